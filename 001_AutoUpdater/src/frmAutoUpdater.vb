Imports System.Net
Imports System.io
Imports Microsoft.VisualBasic
Imports common
Imports System.Windows.Forms
Imports System.ComponentModel
''' <summary>
''' Downloads an installer in the background and runs it, while a form and a tray icon show
''' progress. Each constructor fixes the update URL, wires the WebClient events and calls
''' UpdateFile. UpdateFile asks a registration service for the newest version label, then calls
''' StartDownload. StartDownload names the local file in the TEMP folder, deletes an old copy and
''' starts an asynchronous download. Progress events update the bar and record the expected size;
''' the completion event checks the error and the size, then RunUpdate waits until Excel, Word and
''' PowerPoint are closed and launches the installer. The shared isFinished flag lets a cancel close
''' the form without running anything.
''' </summary>
Public Class frmAutoUpdater
    ''' <summary>
    ''' Shared by StartDownload, which starts the download, and btnCancel_Click, which cancels and
    ''' disposes it; its two events are wired with AddHandler in each constructor.
    ''' </summary>
    Private WithEvents client As WebClient
    Private updateUrl As String
    Private fileName As String
    ''' <summary>
    ''' TEMP folder set by StartDownload; joined with fileName it locates the installer for the size
    ''' check, the deletion and the launch.
    ''' </summary>
    Private path As String
    Private applicationFile As String = "data2010"
    ''' <summary>
    ''' Set by RunUpdate after launching and by the cancel button; while true, the completion
    ''' handler only closes the form.
    ''' </summary>
    Private isFinished As Boolean = False
    Private latestVersion As String = ""
    ''' <summary>
    ''' Last TotalBytesToReceive seen by a progress event; it stays 0 until the first progress event
    ''' arrives.
    ''' </summary>
    Private fileLength As Long

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' A message numbered 274 whose WParam is 61536 minimizes the form instead of reaching the
        ' base handler; every other message is passed on unchanged.
        If m.Msg = 274 And m.WParam.ToInt32 = 61536 Then
            Me.WindowState = FormWindowState.Minimized
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' Restores the form from the tray, undoing the hide done in the constructor and any minimize.
    ''' </summary>
    Private Sub icon_notify_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles icon_notify.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub frmAutoUpdater_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    Private Sub frmAutoUpdater_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
        End If
    End Sub

    ''' <summary>
    ''' Uses the given URL as is; NewVersion stays the shown label only if the service call in
    ''' UpdateFile throws before it assigns a value. Because UpdateFile runs here, the download
    ''' starts before the caller shows the form.
    ''' </summary>
    Public Sub New(ByVal Url As String, Optional ByVal NewVersion As String = "")
        InitializeComponent()
        updateUrl = Url
        Me.latestVersion = NewVersion
        If System.Environment.Is64BitOperatingSystem Then
            applicationFile &= "_x64"
        End If

        client = New WebClient
        AddHandler client.DownloadProgressChanged, AddressOf client_DownloadProgressChanged
        AddHandler client.DownloadFileCompleted, AddressOf client_DownloadFileCompleted

        '使用默认代理
        client.Proxy = System.Net.WebRequest.DefaultWebProxy

        '使用证书
        client.Proxy.Credentials = New System.Net.NetworkCredential()

        '设置默认的为隐藏
        Me.Hide()
        icon_notify.ShowBalloonTip(1000, "PRIDETO 效率专家", "PRIDETO 效率专家自动更新正在运行，双击图标显示更新进度窗口。", ToolTipIcon.Info)
        UpdateFile()
    End Sub

    Public Sub New()
        InitializeComponent()
        '从数据资源中获取更新地址 

        Dim CommandLineArgs As String() = System.Environment.GetCommandLineArgs

        ' Only an argument containing "http:" is taken as the URL; otherwise the URL comes from
        ' the embedded resource.
        If CommandLineArgs.Length > 1 AndAlso CommandLineArgs(1).IndexOf("http:") >= 0 Then
            updateUrl = CommandLineArgs(1)
        Else
            updateUrl = My.Resources.UpdateUrl
        End If

        ' A URL containing data2010pro switches the base name, and 64-bit systems then add the
        ' suffix, giving data2010pro_x64.
        If updateUrl.IndexOf("data2010pro") >= 0 Then
            applicationFile = "data2010pro"
        End If
        If System.Environment.Is64BitOperatingSystem Then
            applicationFile &= "_x64"
        End If

        client = New WebClient
        AddHandler client.DownloadProgressChanged, AddressOf client_DownloadProgressChanged
        AddHandler client.DownloadFileCompleted, AddressOf client_DownloadFileCompleted

        '使用默认代理
        client.Proxy = System.Net.WebRequest.DefaultWebProxy

        '使用证书
        client.Proxy.Credentials = New System.Net.NetworkCredential()

        '设置默认的为隐藏
        Me.Hide()
        icon_notify.ShowBalloonTip(1000, "PRIDETO 效率专家", "PRIDETO 效率专家自动更新正在运行，双击图标显示更新进度窗口。", ToolTipIcon.Info)
        UpdateFile()
    End Sub

    Private Sub client_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        label3.Text = "文件接收完成"
        ' A cancelled download also raises this event, and btnCancel_Click has already set
        ' isFinished by then, so that path only closes.
        If Not isFinished Then
            If e.Error IsNot Nothing Then
                MessageBox.Show("PRIDETO 效率专家自动升级失败！" & vbCrLf & e.Error.Message, "自动升级", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.icon_notify.Dispose()
                Me.Close()
                Exit Sub
            End If
            ' The file's size must equal the last reported total; a mismatch deletes the partial
            ' installer so that the next run starts from nothing.
            If My.Computer.FileSystem.FileExists(path & "\" & fileName) Then
                Dim myFileInfo As New FileInfo(System.IO.Path.Combine(path, fileName))
                ' A total of -1 means the server sent no length, and then no length is compared.
                If fileLength >= 0 And myFileInfo.Length <> fileLength Then
                    MessageBox.Show("PRIDETO 效率专家自动升级失败！" & vbCrLf & "安装包下载不完整，请重新运行升级程序！", "自动升级", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    myFileInfo.Delete()
                    Me.icon_notify.Dispose()
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' Reached when there is no error and the size matches, or when the file is missing;
            ' RunUpdate launches only a file that exists.
            RunUpdate()

        Else
            Me.icon_notify.Dispose()
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub client_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' Sizes are shown in KB with one decimal, so 1536 bytes received displays as 1.5.
        progressBar1.Value = e.ProgressPercentage
        icon_notify.Text = "PRIDETO 效率专家自动更新程序正在运行 (" & e.ProgressPercentage & "%)"
        Label1.Text = "已复制 " & (e.BytesReceived / 1024).ToString("f1") & "KB，共" & (e.TotalBytesToReceive / 1024).ToString("f1") & "KB"
        fileLength = e.TotalBytesToReceive
    End Sub

    Private Sub StartDownload()
        ' Takes everything after the last slash, so a URL ending in /setup.exe gives setup.exe.
        fileName = updateUrl.Substring(updateUrl.LastIndexOf("/") + 1, updateUrl.Length - updateUrl.LastIndexOf("/") - 1)
        If System.Environment.Is64BitOperatingSystem Then
            Dim oldfileName As String = fileName
            ' On 64-bit systems setup.exe becomes setup_x64.exe, and Replace changes every
            ' occurrence of the old name in the URL so the 64-bit package is fetched.
            fileName = System.IO.Path.GetFileNameWithoutExtension(fileName) & "_x64" & System.IO.Path.GetExtension(fileName)
            updateUrl = updateUrl.Replace(oldfileName, fileName)
        End If

        path = GetTempFolder()
        Try
            WebRequest.Create(updateUrl)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PRIDETO 效率专家")
        End Try

        ' Must run after fileName is set above, because it deletes the file of that name in TEMP
        ' before the new download writes it.
        RemoveSetupFile()
        Try
            label3.Text = "开始下载文件..."
            ' Returns at once; the result arrives through the progress and completion handlers.
            client.DownloadFileAsync(New Uri(updateUrl), path & "\" & fileName)            '开始异步下载文件
        Catch ex As System.Net.WebException
            label3.Text = ex.Message
        End Try


    End Sub

    Private Function GetTempFolder() As String
        ' DirectoryInfo turns the TEMP variable into a full absolute path.
        Dim localtemp As String = Environment.GetEnvironmentVariable("TEMP")
        Dim path As New DirectoryInfo(localtemp)
        Return path.FullName
    End Function

    Private Sub UpdateFile()
        Dim service As New RegAuthV2.AddinRegAuthV2
        Try
            ' Turned off for the whole process before the service call is made.
            System.Net.ServicePointManager.Expect100Continue = False
            service.Proxy = WebRequest.GetSystemWebProxy
            Dim result As RegAuthV2.UpdateNoteItem = service.GetUpdateState(My.Computer.Name, common.GetUserAuthLevel(), "000000")
            If result IsNot Nothing Then
                Dim _sVersion As String = result.UpdateVersion
                ' UpdateVersion is read as six digits in pairs, so 210315 becomes 2021.03.15; a
                ' string shorter than six characters throws, which the empty Catch swallows.
                Me.latestVersion = "20" & _sVersion.Substring(0, 2) & "." & _sVersion.Substring(2, 2) & "." & _sVersion.Substring(4, 2)
            Else
                latestVersion = ""
            End If
        Catch ex As Exception
        Finally

        End Try


        ' An empty label hides the version line, whether the service returned nothing or no
        ' version was ever supplied.
        If latestVersion = "" Then
            Me.lblNewVersion.Visible = False
        Else
            Me.lblNewVersion.Visible = True
            Me.lblNewVersion.Text = "最新版本：" & latestVersion
        End If
        label3.Text = "正在连接服务器..."
        icon_notify.Text = "PRIDETO 效率专家自动更新程序正在运行 (正在连接服务器...)"

        ' Runs whether or not the version lookup succeeded.
        StartDownload()
    End Sub

    ' 删除旧的安装源文件
    Private Sub RemoveSetupFile()
        ' Exceptions are ignored, so a file that can't be deleted doesn't stop the download.
        Try
            Dim path As String = GetTempFolder()
            If File.Exists(path + "\" + fileName) Then
                File.Delete(path + "\" + fileName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs only from the completion handler, after the size check passes; its Finally closes the
    ''' form on every route, including the early Exit Sub on Cancel.
    ''' </summary>
    Private Sub RunUpdate()
        Try
            '----检查PowerPoint 和word 是否打开
            Dim retPPT, retWord, retXls As Integer
            Dim existPowerPointProcess As Boolean = False
            Dim existWordProcess As Boolean = False

            Dim isChecking As Boolean = True
            Try
                Dim officeDialog As New frmDialog()
                ' Rechecks the three Office process names after each dialog, so any result other
                ' than Cancel or Abort shows the dialog again while an instance is still running.
                While isChecking
                    retXls = System.Diagnostics.Process.GetProcessesByName("EXCEL").Count
                    retWord = System.Diagnostics.Process.GetProcessesByName("WINWORD").Count
                    If retWord > 0 Then
                        existWordProcess = True
                    Else
                        existWordProcess = False
                    End If
                    retPPT = System.Diagnostics.Process.GetProcessesByName("POWERPNT").Count
                    If retPPT > 0 Then
                        existPowerPointProcess = True
                    Else
                        existPowerPointProcess = False
                    End If
                    If retXls > 0 Or existPowerPointProcess Or existWordProcess Then
                        ' Clears TopMost so the modal dialog isn't hidden behind this form.
                        TopMost = False
                        Dim retVal As DialogResult = officeDialog.ShowDialog()
                        ' Cancel ends the update without launching the installer.
                        If retVal = DialogResult.Cancel Then
                            isChecking = False
                            Me.icon_notify.Dispose()
                            Me.Close()
                            Exit Sub
                        ElseIf retVal = DialogResult.Abort Then
                            ' Abort kills every running Excel, Word and PowerPoint process and
                            ' then stops checking without counting them again.
                            Dim myProcess() As Process
                            Dim singleP As Process
                            myProcess = System.Diagnostics.Process.GetProcessesByName("EXCEL")
                            For Each singleP In myProcess
                                ' A process that can't be killed, for example one that has already
                                ' exited, is skipped, but its handle is still released.
                                Try
                                    singleP.Kill()
                                Catch ex As Exception

                                End Try
                                singleP.Close()
                                singleP.Dispose()
                            Next

                            myProcess = System.Diagnostics.Process.GetProcessesByName("WINWORD")
                            For Each singleP In myProcess
                                Try
                                    singleP.Kill()
                                Catch ex As Exception

                                End Try
                                singleP.Close()
                                singleP.Dispose()
                            Next
                            myProcess = System.Diagnostics.Process.GetProcessesByName("POWERPNT")
                            For Each singleP In myProcess
                                Try
                                    singleP.Kill()
                                Catch ex As Exception

                                End Try
                                singleP.Close()
                                singleP.Dispose()
                            Next
                            myProcess = Nothing
                            isChecking = False
                        End If
                    Else
                        ' No Office process is running, so the loop ends and the installer can
                        ' start.
                        isChecking = False
                    End If
                End While
            Catch ex As Exception

            End Try

            ' Any exception in the checking loop is swallowed above, so the installer is still
            ' launched.
            If My.Computer.FileSystem.FileExists(path & "\" & fileName) Then
                System.Diagnostics.Process.Start(path & "\" & fileName)
            End If
            ' Set after the launch; the form closes in the Finally block right after.
            isFinished = True
        Catch ex As Exception
            MessageBox.Show("PRIDETO 效率专家自动升级失败！" & vbCrLf & ex.Message, "自动升级", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposing the icon first removes it from the tray before the form closes.
            Me.icon_notify.Dispose()
            Me.Close()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The flag is set after CancelAsync, and the completion event it triggers is raised later,
        ' so that event only sees isFinished true and closes.
        client.CancelAsync()
        client.Dispose()
        isFinished = True
        Me.icon_notify.Dispose()
        Me.Close()
    End Sub

    Private Sub btnHideMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideMe.Click
        ' Hides to the taskbar, matching what the WndProc override does for the intercepted
        ' message; double-clicking the tray icon restores the form.
        Me.WindowState = FormWindowState.Minimized
    End Sub
End Class
