' Runs as the setup's custom action for an Excel add-in. Before install and before uninstall, it
' loops until Excel, Word, PowerPoint and Visio are all closed, letting the user retry, cancel
' setup, or have those processes killed through frmDialog. After the base install it shows
' frmSetting. On commit it re-registers the add-in assembly for COM and the GAC, adds an OPEN
' entry under the Excel options key for the Office version in LastVer, and clears one byte of
' Word's Settings value. LastVer is set when the installer is constructed and may be changed to
' "14" during commit.
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.EnterpriseServices.Internal
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Security
Imports System.Windows.Forms
Imports System.IO
<RunInstallerAttribute(True)> _
Public Class CustomInstaller
    Inherits System.Configuration.Install.Installer
    Dim isUpdate As Boolean = False
    Dim preVersion As String
    Dim thisVersion As String
    ''' <summary>
    ''' Office major version used as the "NN.0" part of every registry path in OnCommitted;
    ''' OnCommitted may overwrite it with "14" when the key for this version is missing.
    ''' </summary>
    Dim LastVer As String = getOfficeVer()

#Region " Override Installer Methods "
    ''' <summary>
    ''' Blocks installation until none of the four Office processes is running. Each pass counts
    ''' processes by name and, if any is found, lets frmDialog decide: Cancel throws
    ''' InstallException so setup stops, Abort kills every matching process and leaves the loop, and
    ''' Retry or any other result loops to check again.
    ''' </summary>
    Protected Overrides Sub OnBeforeInstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnBeforeInstall(savedState)
        Dim myCount As Integer
        Dim isActive As Boolean = True
        Dim isWordActive As Boolean = False
        Dim isPPTActive As Boolean = False
        Dim isVisioActive As Boolean
        '检测Word、Excel、PPT是否运行，退出安装 
        Try
            Dim dresults As DialogResult
            Call getOfficeVer()
            While (isActive)

                myCount = Process.GetProcessesByName("WINWORD").Count
                If myCount > 0 Then isWordActive = True Else isWordActive = False
                myCount = Process.GetProcessesByName("POWERPNT").Count
                If myCount > 0 Then isPPTActive = True Else isPPTActive = False
                myCount = Process.GetProcessesByName("VISIO").Count
                If myCount > 0 Then isVisioActive = True Else isVisioActive = False
                myCount = Process.GetProcessesByName("EXCEL").Count
                ' Excel is counted last, so myCount here holds only the Excel count, while the
                ' other three programs come from their flags.
                If myCount > 0 Or isWordActive Or isPPTActive Or isVisioActive Then

                    Dim f As New frmDialog
                    f.TopMost = True
                    dresults = f.ShowDialog()
                    If dresults = DialogResult.Cancel Then
                        isActive = False
                        Throw New InstallException("Setup is terminated！")
                    ElseIf dresults = DialogResult.Abort Then
                        ' Kill failures are ignored, for example a process that has already
                        ' exited; after killing, the loop ends without checking again, so setup
                        ' proceeds.
                        For Each p As Process In Process.GetProcessesByName("EXCEL")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("WINWORD")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("POWERPNT")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("VISIO")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        isActive = False
                    End If
                Else
                    isActive = False
                End If
            End While
        Catch ex As InstallException
            Throw ex
        End Try
    End Sub

    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        MyBase.Commit(savedState)
    End Sub

    ''' <summary>
    ''' Runs after Commit; each of its three steps has its own Try, so an exception caught in one
    ''' step does not stop the next.
    ''' </summary>
    Protected Overrides Sub OnCommitted(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnCommitted(savedState)

        '注册插件
        Try
            Dim mypath As String = Context.Parameters("arg1").Trim
            Dim file As String = Context.Parameters("arg2").Trim
            ' Cuts one trailing character from each trimmed value, so "C:\App\" becomes "C:\App"
            ' before Path.Combine adds its own separator; an empty parameter makes Substring
            ' throw, the outer Catch absorbs it, and registration is skipped.
            file = Path.Combine(mypath.Substring(0, mypath.Length - 1), file.Substring(0, file.Length - 1))
            Dim config As New EnterpriseServices.Internal.Publish
            ' Removing and unregistering first lets a reinstall replace an earlier registration;
            ' only InstallException is absorbed here, so any other error goes to the outer Catch
            ' and nothing is registered.
            Try
                config.GacRemove(file)
                config.UnRegisterAssembly(file)
            Catch ex As InstallException
            End Try
            Try
                ' Registers the assembly for COM first, then places it in the GAC.
                config.RegisterAssembly(file)
                config.GacInstall(file)
            Catch ex As InstallException
            End Try

        Catch ex As Exception

        End Try
        '设置开机自动加载
        Try
            Dim IsAutoOpen As Boolean = True
            Call getOfficeVer()
            Dim getReg As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & LastVer & ".0\Excel\Options")
            ' Falls back to the 14.0 key when the key for LastVer does not exist and LastVer
            ' compares below "14" as a string, e.g. "12" retries with 14.0; LastVer itself
            ' changes, so the Word step below uses 14 as well.
            If getReg Is Nothing And LastVer < "14" Then
                LastVer = "14"
                getReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & LastVer & ".0\Excel\Options")
            End If
            ' Requires at least two values under Options; with zero or one value the key is only
            ' closed and no OPEN entry is added.
            If Not getReg Is Nothing AndAlso getReg.ValueCount > 1 Then
                Dim listName As New ArrayList(getReg.GetValueNames.Where(Function(d) d.Contains("OPEN")).ToArray)
                ' The sort is by string, so "OPEN10" comes before "OPEN2"; the number is taken
                ' from the highest one, not from the name that sorts last.
                listName.Sort()
                IsAutoOpen = False
                For i = 0 To listName.Count - 1
                    ' An OPEN value that already names the add-in means it is registered, so
                    ' nothing new is written and no duplicate entry appears.
                    If getReg.GetValue(listName(i)).ToString.IndexOf("pridetoExcelAddin.Functions") >= 0 Then
                        IsAutoOpen = True
                        Exit For
                    End If
                Next

                If Not IsAutoOpen Then
                    Dim newName As String
                    If listName.Count > 0 Then
                        ' Val reads the first digit run of each name, and a name with no digits
                        ' counts as 0; for OPEN, OPEN2 and OPEN10 that gives 0, 2 and 10, so
                        ' highestNumber is "10" and the new entry becomes OPEN11.
                        Dim highestNumber As String = listName.Cast(Of String).Max(Function(n) Val(System.Text.RegularExpressions.Regex.Match(n, "\d+").Value)).ToString

                        If highestNumber <> "" Then
                            newName = "OPEN" & (Integer.Parse(highestNumber) + 1).ToString
                        Else
                            newName = "OPEN1"
                        End If

                    Else
                        ' With no OPEN values yet, the first entry is named plain OPEN.
                        newName = "OPEN"
                    End If
                    ' The value /A "pridetoExcelAddin.Functions" makes Excel load the automation
                    ' add-in with that ProgID when it starts.
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & LastVer & ".0\Excel\Options", newName, "/A " & Chr(34) & "pridetoExcelAddin.Functions" & Chr(34))
                End If
                ' OPEN1 under 14.0 is written only where it is free, so another add-in's entry stays.
                If LastVer <> "14" AndAlso CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Excel\Options", "OPEN1", "")) = "" Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Excel\Options", "OPEN1", "/A " & Chr(34) & "pridetoExcelAddin.Functions" & Chr(34))
                getReg.Close()
            ElseIf Not getReg Is Nothing Then
                getReg.Close()
            End If
        Catch ex As InstallException
        End Try
        '互联网选项
        Try
            ' Reads Word's binary Settings value for the same Office version; when the value is
            ' absent, nothing is written.
            Dim settings As Byte() = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & LastVer & ".0\Word\Data", "Settings", Nothing)
            If Not settings Is Nothing Then
                ' Clears a single byte at offset &H13E and writes the whole array back unchanged
                ' otherwise.
                settings(&H13E) = 0
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & LastVer & ".0\Word\Data", "Settings", settings)
            End If
        Catch ex As InstallException
        End Try
    End Sub

    Protected Overrides Sub OnCommitting(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnCommitting(savedState)
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.Rollback(savedState)
    End Sub

    Protected Overrides Sub OnAfterUninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnAfterUninstall(savedState)
    End Sub

    Protected Overrides Sub OnBeforeUninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnBeforeUninstall(savedState)
    End Sub

    Protected Overrides Sub OnBeforeRollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnBeforeRollback(savedState)
    End Sub

    Protected Overrides Sub OnAfterRollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnAfterRollback(savedState)
    End Sub

    ''' <summary>
    ''' Applies the same Office-process check as OnBeforeInstall before MyBase.Uninstall, so removal
    ''' proceeds only once the programs are closed or killed; Cancel throws InstallException and the
    ''' base uninstall never runs.
    ''' </summary>
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.Demand)> _
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        Dim myCount As Integer
        Dim isActive As Boolean = True
        Dim isWordActive As Boolean = False
        Dim isPPTActive As Boolean = False
        Dim isVisioActive As Boolean
        '检测Word、Excel、PPT是否运行，退出安装 
        Try
            Dim dresults As DialogResult
            While (isActive)

                myCount = Process.GetProcessesByName("WINWORD").Count
                If myCount > 0 Then isWordActive = True Else isWordActive = False
                myCount = Process.GetProcessesByName("POWERPNT").Count
                If myCount > 0 Then isPPTActive = True Else isPPTActive = False
                myCount = Process.GetProcessesByName("VISIO").Count
                If myCount > 0 Then isVisioActive = True Else isVisioActive = False
                myCount = Process.GetProcessesByName("EXCEL").Count
                If myCount > 0 Or isWordActive Or isPPTActive Or isVisioActive Then

                    Dim f As New frmDialog
                    f.TopMost = True
                    dresults = f.ShowDialog()
                    If dresults = DialogResult.Cancel Then
                        isActive = False
                        Throw New InstallException("Setup is terminated！")
                    ElseIf dresults = DialogResult.Abort Then
                        For Each p As Process In Process.GetProcessesByName("EXCEL")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("WINWORD")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("POWERPNT")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        For Each p As Process In Process.GetProcessesByName("VISIO")
                            Try
                                p.Kill()
                            Catch ex As Exception
                            End Try
                            p.Close()
                            p.Dispose()
                        Next
                        isActive = False
                    End If
                Else
                    isActive = False
                End If
            End While
        Catch ex As InstallException
            Throw ex
        End Try
        MyBase.Uninstall(savedState)
    End Sub
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        MyBase.Install(stateSaver)
    End Sub

    Protected Overrides Sub OnAfterInstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnAfterInstall(savedState)
        ' Shows frmSetting modally after the base install, before Commit and OnCommitted run, so
        ' setup waits until the user closes it.
        Call New frmSetting().ShowDialog()
    End Sub
#End Region


End Class
