' Starts the updater as a single instance. After the user authorization check passes, a named
' mutex decides whether this process is the first one. The first instance sets the UI culture from
' a registry language setting and runs frmAutoUpdater, passing the first argument on when it
' contains "http:". A later instance looks for another process running the same executable and
' brings that process's main window forward.
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Management

Module Main
	Private Const SW_SHOWNORMAL = 1
	Private Const SW_SHOW = 5
	Private Const SW_RESTORE = 9
	Private Const SW_SHOWNOACTIVATE = 4

	Private Declare Function ShowWindowAsync Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
	Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long
    Private Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hWnd As IntPtr, ByVal prmstrString As String, ByVal nMaxCount As Integer) As Long
	Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
	Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Long

    '自动判别操作系统语言环境
    Private Function GetCurrentCulture() As Integer
        '自动判别操作系统语言环境
        Dim locale_id As Integer = 0
        Dim locale_language As String

        Try
            ' When the value is missing, GetValue returns the default "AUTO". When the key is
            ' absent, it returns Nothing, which also matches no case.
            locale_language = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin", "LanguageUI", "AUTO")

            Select Case locale_language
                Case "CHS"
                    locale_id = 2052
                Case "CHT"
                    locale_id = 1028
                Case "ENU"
                    locale_id = 1033
                ' Any unrecognized value, including "AUTO", maps to 2052, and the Catch returns
                ' 2052 too, so Simplified Chinese is the fallback.
                Case Else
                    locale_id = 2052
            End Select
            Return locale_id
        Catch ex As Exception
            Return 2052
        End Try
		
    End Function

	Sub Main()

		Dim myMutex As Mutex
		Dim isNewInstance As Boolean = False
		Dim MutexName As String = "dalbenor"

		'========================================================
        '授权判别
        Dim result_auth_check As Boolean
        ' Authorization runs before the mutex is created, so a failed check exits without claiming
        ' the single-instance name.
        result_auth_check = common.CheckUserAuth()
        If result_auth_check = False Then
            Exit Sub
        End If

		'========================================================
		'多线程运行判断
		myMutex = New Mutex(True, MutexName, isNewInstance)
		If isNewInstance Then
			Dim args() As String
			args = System.Environment.GetCommandLineArgs()

            '=====================设置界面语言=========================================
            Dim LocaleID As Integer = GetCurrentCulture()
            ' GetCurrentCulture returns only 1028, 2052 or 1033, so every path sets a culture.
            Select Case LocaleID
                Case 1028
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("zh-tw")
                Case 2052
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("zh-cn")
                Case 1033
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("en-us")
            End Select

			System.Windows.Forms.Application.EnableVisualStyles()
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
            ' args(0) is the executable path, so args(1) is the first user argument. It goes to
            ' the two-argument constructor only when it contains "http:".
            If args.Length > 1 AndAlso args(1).IndexOf("http:") >= 0 Then
				System.Windows.Forms.Application.Run(New frmAutoUpdater(args(1), ""))
			Else
				System.Windows.Forms.Application.Run(New frmAutoUpdater())
			End If
			' Application.Run blocks until the form closes, so the mutex stays owned for the whole
			' session. It is released here by the same thread that acquired it.
			myMutex.ReleaseMutex()
		Else
            ' 20130108 修复在线更新未完全安装，还是会弹出已安装的提示(即使杀掉进程或已卸载)
            Dim procCurrent As Process = Process.GetCurrentProcess()
            Dim procs() As Process = Process.GetProcessesByName(procCurrent.ProcessName)
            ' A matching process name could belong to an unrelated program, so this process is
            ' excluded here and the module path is compared below.
            Dim otherProcs() As Process = procs.Where(Function(proc) proc.Id <> procCurrent.Id).ToArray
			Dim windowHandle As Long = 0     ' 初始化窗口句柄
            For Each p As Process In otherProcs
                ' Another user's process, or one of other bitness, does not let its module be read;
                ' it is passed over.
                Try
                    If p.MainModule.FileName = System.Reflection.Assembly.GetExecutingAssembly().Location.Replace("/", "\\") Then
                        windowHandle = p.MainWindowHandle()
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next
            ' A zero handle means either no match or a match with no main window; in both cases
            ' nothing is shown.
            If windowHandle <> 0 Then
                ShowWindowAsync(windowHandle, SW_SHOWNORMAL)
                SetForegroundWindow(windowHandle)
            End If
		End If

		' Close runs on both paths. The second instance never owned the mutex, so for it this only
		' frees the handle.
		myMutex.Close()
    End Sub
End Module
