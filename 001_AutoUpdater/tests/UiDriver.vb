' Plays the user for the program's dialogs: a timer on the window's thread answers each frmDialog
' and frmSetting with the next named button (Cancel once the answers run out), after Prepare has
' had its say, and closes message boxes.
Friend Class UiDriver
    Implements IDisposable
    Private WithEvents timer As New Windows.Forms.Timer With {.Interval = 20}
    Private ReadOnly answers As Queue(Of String)
    Private answering As Boolean
    Public ReadOnly Seen As New List(Of String)
    Public MessagesShown As Integer
    Public Prepare As Action(Of Form)

    Public Sub New(ParamArray answers As String())
        Me.answers = New Queue(Of String)(answers)
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                MessagesShown += 1
                f.Close()
            ElseIf Not answering AndAlso (f.Name = "frmDialog" OrElse f.Name = "frmSetting") Then
                answering = True
                Seen.Add(f.Name)
                If Prepare IsNot Nothing Then Prepare(f)
                Dim answer As Button = Find(Of Button)(f, If(answers.Count > 0, answers.Dequeue(), "btnCancel"))
                ' Clicked from the queue, so that this timer ticks on in the message boxes it opens.
                f.BeginInvoke(Sub()
                                  answer.PerformClick()
                                  answering = False
                              End Sub)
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

    ' A running Office program, as the code looks for it: a copy of sleep under the program's name.
    Public Shared Function StartOffice(folder As String, name As String) As Process
        Dim exe As String = IO.Path.Combine(folder, name)
        IO.File.Copy("/bin/sleep", exe)
        Return Process.Start(exe, "60")
    End Function

    Public Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function
End Class
