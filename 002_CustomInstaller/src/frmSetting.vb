''' <summary>
''' Applies optional per-user Office customizations when OK is pressed, one step for each checked
''' box. The three toolbar steps share one pattern: find the user's local Office folder, load an
''' embedded text resource, strip two cmd elements, overwrite the application's .officeUI file, then
''' set QuickAccessToolbarStyle under Office 14.0, 15.0 and 16.0 along with a Setup flag in the
''' add-in's own key. The settings steps write option values into the add-in's CustomSetting keys
''' and, for Word and PowerPoint, into Office's own keys. Every step swallows its own exceptions, so
''' a failure in one does not stop the ones after it.
''' </summary>
Public Class frmSetting

    ''' <summary>
    ''' Runs three Try blocks that each return silently on failure. If the resource cannot be
    ''' loaded, nothing is written; if the file write fails, none of the registry values are set.
    ''' </summary>
    Private Sub SetExcelQAT()
        Dim FS As IO.FileStream
        Dim sUserFolder As String
        Dim sb As Text.StringBuilder
        Try
            sUserFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            sUserFolder = sUserFolder & "\Microsoft\OFFICE"
        Catch ex As Exception
            Return
        End Try

        Try
            ' GetObject returns Nothing for a missing resource, and calling ToString on Nothing
            ' throws, so the Catch below ends the method with no change made.
            sb = New Text.StringBuilder(My.Resources.ResourceManager.GetObject("ExcelUI").ToString)

            ' Replace removes every exact occurrence of this text. A copy with a different
            ' attribute order or different spacing stays in the output.
            sb = sb.Replace("<mso:cmd app=""Excel"" dt=""1"" />", "")
            sb = sb.Replace("<mso:cmd app=""Excel"" dt=""0"" />", "")
        Catch ex As Exception
            Return
        End Try

        Try
            Dim FI As New IO.FileInfo(sUserFolder & "\Excel.officeUI")
            ' The read-only flag is cleared first because FileMode.Create truncates an existing
            ' file, and that cannot be done to a read-only file.
            If FI.Exists = True Then
                FI.IsReadOnly = False
            End If
            ' 写入个性化的工作栏设置文件
            FS = New IO.FileStream(sUserFolder & "\Excel.officeUI", IO.FileMode.Create)
            ' Encoding.Default is used, so the bytes written depend on the runtime and the
            ' machine's code page, not on the resource.
            Dim SW As New IO.StreamWriter(FS, System.Text.Encoding.Default)
            ' The StringBuilder goes in as an Object, so the writer stores its ToString text.
            SW.Write(sb)
            SW.Close()
            SW.Dispose()
            FS.Close()
            FS.Dispose()
            ' SetValue creates missing keys and picks the value kind from the .NET type. The
            ' string "1" becomes REG_SZ, while the integer 1 below becomes REG_DWORD. The style is
            ' set for all three Office versions whether or not each one is installed.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Excel\QAT", "Setup", "1")
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Common\Toolbars\Excel", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\15.0\Common\Toolbars\Excel", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\16.0\Common\Toolbars\Excel", "QuickAccessToolbarStyle", 1)
            ' This message appears only after the file and all four registry writes succeed.
            MsgBox("1")
        Catch ex As Exception
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as the Excel routine but uses the WordUI resource and Word.officeUI.
    ''' The Setup flag is written last here, so a failure in the toolbar writes leaves it unset.
    ''' </summary>
    Public Shared Sub SetWordQAT()
        Dim FS As IO.FileStream
        Dim sUserFolder As String
        Dim sb As Text.StringBuilder
        Try
            sUserFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            sUserFolder = sUserFolder & "\Microsoft\OFFICE"
        Catch ex As Exception
            Return
        End Try

        Try
            sb = New Text.StringBuilder(My.Resources.ResourceManager.GetObject("WordUI").ToString)

            sb = sb.Replace("<mso:cmd app=""Word"" dt=""1"" />", "")
            sb = sb.Replace("<mso:cmd app=""Word"" dt=""0"" />", "")
        Catch ex As Exception
            Return
        End Try

        Try
            Dim FI As New IO.FileInfo(sUserFolder & "\Word.officeUI")
            If FI.Exists Then
                FI.IsReadOnly = False
            End If
            ' 写入个性化的工作栏设置文件
            FS = New IO.FileStream(sUserFolder & "\Word.officeUI", IO.FileMode.Create)
            Dim SW As New IO.StreamWriter(FS, System.Text.Encoding.Default)
            SW.Write(sb)
            SW.Close()
            SW.Dispose()
            FS.Close()
            FS.Dispose()
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Common\Toolbars\Word", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\15.0\Common\Toolbars\Word", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\16.0\Common\Toolbars\Word", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\QAT", "Setup", "1")
            MsgBox("2")
        Catch ex As Exception
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps for PowerPoint, using the PowerPointUI resource and
    ''' PowerPoint.officeUI.
    ''' </summary>
    Public Shared Sub SetPPTQAT()
        Dim FS As IO.FileStream
        Dim sUserFolder As String
        Dim sb As Text.StringBuilder
        Try
            sUserFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            sUserFolder = sUserFolder & "\Microsoft\OFFICE"
        Catch ex As Exception
            Return
        End Try

        Try
            sb = New Text.StringBuilder(My.Resources.ResourceManager.GetObject("PowerPointUI").ToString)

            sb = sb.Replace("<mso:cmd app=""PowerPoint"" dt=""1"" />", "")
            sb = sb.Replace("<mso:cmd app=""PowerPoint"" dt=""0"" />", "")

        Catch ex As Exception
            Return
        End Try

        Try
            Dim FI As New IO.FileInfo(sUserFolder & "\PowerPoint.officeUI")
            If FI.Exists Then
                FI.IsReadOnly = False
            End If

            ' 写入个性化的工作栏设置文件
            FS = New IO.FileStream(sUserFolder & "\PowerPoint.officeUI", IO.FileMode.Create)
            Dim SW As New IO.StreamWriter(FS, System.Text.Encoding.Default)
            SW.Write(sb)
            SW.Close()
            SW.Dispose()
            FS.Close()
            FS.Dispose()
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Common\Toolbars\PowerPoint", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\15.0\Common\Toolbars\PowerPoint", "QuickAccessToolbarStyle", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\16.0\Common\Toolbars\PowerPoint", "QuickAccessToolbarStyle", 1)

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\PowerPoint\QAT", "Setup", "1")
            MsgBox("3")
        Catch ex As Exception
            Return
        End Try

    End Sub

    ''' <summary>
    ''' DisplayPasteOptions and SetAppOptions are stored as the string "1", while the other two
    ''' values are stored as integers. Any code that reads them must accept both kinds.
    ''' </summary>
    Public Shared Sub SetExcelSettings()
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Excel\CustomSetting", "DisplayPasteOptions", "1")
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Excel\CustomSetting", "DisplayInsertOptions", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Excel\CustomSetting", "CheckNumberAsText", 0)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Excel", "SetAppOptions", "1")
            ' The shortcut call happens only when TestShortCutCreate returns True. An exception
            ' from either call skips the message and is ignored.
            If TestShortCutCreate() Then
                SetShortCutAttb("Excel", True)
            End If
            MsgBox("11")
        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The inner Catch swallows every error, and the outer Try has only an empty Finally. Any
    ''' failure ends the remaining steps quietly.
    ''' </summary>
    Private Sub SetWordSetting()
        Try
            Dim settings As Byte()
            Try
                ' &H7 is hexadecimal 7, stored as the DWORD value 7.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "ViewType", &H7)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "ViewTypeFlag", 1)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "DisplayRulers", 1) '显示标尺
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "DocumentMap", 1) '导航窗格
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "StylePanel", 1)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "ShowAll", 1) '显示格式化标记
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "ShowParagraphs", 1)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "Optimization", 1)

                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "AutoFormatAsYouTypeReplaceSymbols", 0) '替换直引号

                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "OpenTypeEnabled", 1) '使用OpenType
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "NewDocNotGrid", 1) '文档网络隐藏

                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word\CustomSetting", "NavAutoCollapse", 1) '导航窗格自动收缩
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\Word", "SetAppOptions", "1")

                ' The key path is built from getOfficeVer; a return of 16 gives
                ' ...\Office\16.0\Word\Data. GetValue returns Nothing when the key or value is
                ' absent, and the block below is then skipped. A value that is not binary fails
                ' the conversion to Byte() and goes to the Catch.
                settings = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & getOfficeVer() & ".0\Word\Data", "Settings", Nothing)
                If settings IsNot Nothing Then
                    ' The array needs at least 319 bytes. A shorter array throws here, which skips
                    ' the shortcut step and the message. Writing a Byte() back stores the value as
                    ' REG_BINARY.
                    settings(318) = 0
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & getOfficeVer() & ".0\Word\Data", "Settings", settings)
                End If

                If TestShortCutCreate() Then
                    SetShortCutAttb("Word", True)
                End If
                MsgBox("21")
            Catch ex As Exception

            End Try
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Writes the add-in's own values, and also writes WordSelection and SmartQuotes straight into
    ''' Office's PowerPoint Options keys for versions 14.0 to 16.0.
    ''' </summary>
    Private Sub SetPowerPointSetting()
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\PowerPoint\CustomSetting", "DisplayRulers", 1) '显示标尺
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\PowerPoint\CustomSetting", "AutoSelectWholeWord", 1)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\PowerPoint\Options", "WordSelection", 1) '选择时自动选择文本
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\15.0\PowerPoint\Options", "WordSelection", 1) '选择时自动选择文本
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\16.0\PowerPoint\Options", "WordSelection", 1) '选择时自动选择文本

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\PowerPoint\CustomSetting", "SmartQuotes", 1)

            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\PowerPoint\Options", "SmartQuotes", 1) '替换直引号
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\15.0\PowerPoint\Options", "SmartQuotes", 1) '替换直引号
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\16.0\PowerPoint\Options", "SmartQuotes", 1) '替换直引号
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\PowerPoint", "SetAppOptions", "1")
            ' Only after every registry write above has succeeded does this shortcut step run.
            If TestShortCutCreate() Then
                SetShortCutAttb("PowerPoint", True)
            End If

            ' Any exception before this line skips the message, and the empty Catch and Finally
            ' hide the failure.
            MsgBox("31")
        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Runs the toolbar steps, then the settings steps, in a fixed order, with each one gated by
    ''' its checkbox. The steps do not depend on each other. The form stays open afterwards.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click


        '    '安装Office快速访问工具栏

        If chbExcelUI.Checked Then
            SetExcelQAT()
        End If

        If chbWordUI.Checked Then
            SetWordQAT()
        End If

        If chbPPTUI.Checked Then
            SetPPTQAT()
        End If

        If chbExcelSetting.Checked Then
            SetExcelSettings()
        End If

        If chbWordSetting.Checked Then
            SetWordSetting()
        End If

        If chbPPTSetting.Checked Then
            SetPowerPointSetting()
        End If

        ' Runs even when no box is checked, so pressing OK always enables the add-in.
        SetAddinEnabled(True)

    End Sub

    ''' <summary>
    ''' Closes the form without writing any file or registry value.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub
End Class
