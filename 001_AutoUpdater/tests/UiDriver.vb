Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

' Plays the user for the updater's windows: a timer on the window's thread answers each frmDialog
' with the next named button (Cancel once the answers run out) and closes message boxes.
Friend Class UiDriver
    Implements IDisposable
    Private WithEvents timer As New Timer With {.Interval = 20}
    Private ReadOnly answers As Queue(Of String)
    Public DialogsShown As Integer
    Public MessagesShown As Integer

    Public Sub New(ParamArray answers As String())
        Me.answers = New Queue(Of String)(answers)
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible Then Continue For
            If f.Name = "frmDialog" Then
                DialogsShown += 1
                Find(Of Button)(f, If(answers.Count > 0, answers.Dequeue(), "btnCancel")).PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                MessagesShown += 1
                f.Close()
            End If
        Next
    End Sub

    Public Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub

    <DllImport("libc")>
    Private Shared Function chmod(path As String, mode As Integer) As Integer
    End Function

    ' Windows runs a downloaded installer; Mono runs a file only where it is executable, so this
    ' marks the file so as soon as the download creates it.
    Public Shared Sub MarkExecutableWhenCreated(file As String)
        Dim t As New Threading.Thread(
            Sub()
                Dim until As DateTime = DateTime.Now.AddSeconds(30)
                While Not IO.File.Exists(file) AndAlso DateTime.Now < until
                    Threading.Thread.Sleep(1)
                End While
                chmod(file, &O755)
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function
End Class
