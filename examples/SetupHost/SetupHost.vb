' Example setup host: does with the custom action what Windows Installer does, and no more. It runs
' the CustomInstaller class with the command line's parameters as custom action data
' (/arg1=FOLDER /arg2=FILE) through Install then Commit, or through Uninstall with /u.
Module SetupHost
    Function Main(args As String()) As Integer
        Dim setup As New CustomInstaller.CustomInstaller()
        setup.Context = New InstallContext(Nothing, args)
        Dim state As New Hashtable()
        Try
            If setup.Context.IsParameterTrue("u") Then
                setup.Uninstall(state)
            Else
                setup.Install(state)
                setup.Commit(state)
            End If
        Catch ex As InstallException
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        Console.WriteLine("Setup finished.")
        Return 0
    End Function
End Module
