' Stand-in for the framework's System.Configuration.Install, used where Windows is not: Mono's
' Installer leaves Install, Commit, Uninstall and Rollback empty, so a custom action's Before and
' After steps never run there. This one runs them, with the members the custom action calls.

Namespace System.Configuration.Install

    Public Class InstallException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ' The parameters of a setup run: "/name=value" gives name, "/name" alone gives "true".
    Public Class InstallContext
        Public ReadOnly Property Parameters As New StringDictionary

        ''' <summary>
        ''' The log path is ignored here. The framework's InstallContext writes its log to that file
        ''' when a path is given.
        ''' </summary>
        Public Sub New(logFilePath As String, commandLine As String())
            For Each arg As String In If(commandLine, New String() {})
                Dim pair As String() = arg.TrimStart("/"c, "-"c).Split(New Char() {"="c}, 2)
                Parameters(pair(0)) = If(pair.Length > 1, pair(1), "true")
            Next
        End Sub

        Public Function IsParameterTrue(paramName As String) As Boolean
            Dim value As String = Parameters(paramName)
            Return value IsNot Nothing AndAlso (value = "" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(value, "yes", StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class Installer
        Inherits ComponentModel.Component

        Public Property Context As InstallContext

        ''' <summary>
        ''' Only the two overridable steps run here. The framework's Installer also runs its
        ''' Installers collection between them and raises the matching events.
        ''' </summary>
        Public Overridable Sub Install(stateSaver As IDictionary)
            If stateSaver Is Nothing Then Throw New ArgumentException("stateSaver")
            OnBeforeInstall(stateSaver)
            OnAfterInstall(stateSaver)
        End Sub

        Public Overridable Sub Commit(savedState As IDictionary)
            If savedState Is Nothing Then Throw New ArgumentException("savedState")
            OnCommitting(savedState)
            OnCommitted(savedState)
        End Sub

        Public Overridable Sub Rollback(savedState As IDictionary)
            If savedState Is Nothing Then Throw New ArgumentException("savedState")
            OnBeforeRollback(savedState)
            OnAfterRollback(savedState)
        End Sub

        Public Overridable Sub Uninstall(savedState As IDictionary)
            OnBeforeUninstall(savedState)
            OnAfterUninstall(savedState)
        End Sub

        Protected Overridable Sub OnBeforeInstall(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnAfterInstall(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnCommitting(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnCommitted(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnBeforeRollback(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnAfterRollback(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnBeforeUninstall(savedState As IDictionary)
        End Sub

        Protected Overridable Sub OnAfterUninstall(savedState As IDictionary)
        End Sub
    End Class
End Namespace
