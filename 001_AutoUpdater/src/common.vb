''' <summary>
''' Derives a numeric authorization level from the registration string and checks it against the
''' UpdateLevel attribute in the embedded version XML, with CheckUserAuth relying on
''' GetUserAuthLevel for that comparison.
''' </summary>
Module common
    Function GetUserAuthLevel() As Integer
        'do we have a user at all?
        Dim ui As Register.UserInfo = Nothing
        Dim tmp As String = Register.GetRegInfo(ui)
        ' An empty string, "-1" or the text of False means there is no usable registration, which
        ' yields -1.
        If tmp.Length > 0 And tmp <> "-1" And tmp <> CStr(False) Then
            Dim ret As Integer = 0
            Dim it As Integer
            ' The level is the largest digit, or the largest hex value of a non-digit at an odd
            ' index; for example, "a3fB" gives 11.
            For i = 0 To tmp.Length - 1
                If IsNumeric(tmp.Substring(i, 1)) Then
                    If Integer.Parse(tmp.Substring(i, 1)) > ret Then
                        ret = Integer.Parse(tmp.Substring(i, 1))
                    End If
                    Continue For
                End If
                If i Mod 2 > 0 Then
                    Try
                        it = Convert.ToInt32(tmp.Substring(i, 1), 16)
                        If it > ret Then ret = it
                    Catch ex As Exception

                    End Try
                End If
            Next
            Return ret
        Else
            Return -1
        End If
    End Function
    Function CheckUserAuth() As Boolean
        Dim ThisVersion As New Xml.XmlDocument
        Dim xeMain As Xml.XmlElement = Nothing
        Dim xnHead As Xml.XmlNode = Nothing
        Try
            ThisVersion.Load(My.Resources.ThisVersion)
            xnHead = ThisVersion.FirstChild
            If Not xnHead Is Nothing Then
                xeMain = xnHead.FirstChild
            End If
            Dim UpdateLevel As String = xeMain.GetAttribute("UpdateLevel")
            ' Val turns a missing or non-numeric attribute into 0.
            If Val(UpdateLevel) <= GetUserAuthLevel() Then Return True
            Return False
        Catch ex As Exception
            Return False
        Finally

        End Try

    End Function

End Module
