Module common
    Private Const AddinKey As String = "HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin"

    ' The installed Office's major version, from Excel.Application's CurVer ("Excel.Application.16"
    ' gives "16"); "" where the key is missing.
    Function getOfficeVer() As String
        Dim curVer As String = CStr(My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\Excel.Application\CurVer", "", Nothing))
        If String.IsNullOrEmpty(curVer) Then Return ""
        Return curVer.Substring(curVer.LastIndexOf(".") + 1)
    End Function

    ' True when the add-in's ShortCut key can be created or opened for writing.
    Function TestShortCutCreate() As Boolean
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\PRIDETO\Office\Addin\ShortCut")
                Return key IsNot Nothing
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Sub SetShortCutAttb(AppName As String, Value As Boolean)
        My.Computer.Registry.SetValue(AddinKey & "\ShortCut", AppName, If(Value, "1", "0"))
    End Sub

    Sub SetAddinEnabled(Value As Boolean)
        My.Computer.Registry.SetValue(AddinKey, "Enabled", If(Value, "1", "0"))
    End Sub
End Module
