' Stand-in for the add-in's licence and update server, which is not to be had here. A GET serves
' a file of one folder, as the server hands out the installers; a POST of any operation of the
' licence service is refused with a SOAP fault naming the operation, since a licence server's
' stand-in always refuses. Each request is printed on a line.
Public Class LicenceServer
    Private ReadOnly listener As New HttpListener
    Private ReadOnly folder As String

    Public Sub New(port As Integer, folder As String)
        Me.folder = folder
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        listener.Start()
        listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub OnRequest(ar As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(ar)
            listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As ObjectDisposedException
            Return
        Catch ex As HttpListenerException
            Return
        End Try
        Dim request As HttpListenerRequest = context.Request
        Console.WriteLine(request.HttpMethod & " " & request.Url.AbsolutePath)
        If request.HttpMethod = "POST" Then
            Dim action As String = If(request.Headers("SOAPAction"), "").Trim(""""c)
            Dim operation As String = action.Substring(action.LastIndexOf("/") + 1)
            Reply(context.Response, 500, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(
                "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><soap:Fault>" &
                "<faultcode>soap:Server</faultcode><faultstring>" & operation & " refused: no licence is granted here</faultstring><detail />" &
                "</soap:Fault></soap:Body></soap:Envelope>"))
        Else
            Dim file As String = Path.Combine(folder, Path.GetFileName(request.Url.AbsolutePath))
            If IO.File.Exists(file) Then
                Reply(context.Response, 200, "application/octet-stream", IO.File.ReadAllBytes(file))
            Else
                Reply(context.Response, 404, "text/plain", Encoding.UTF8.GetBytes("not found"))
            End If
        End If
    End Sub

    Private Shared Sub Reply(response As HttpListenerResponse, status As Integer, contentType As String, body As Byte())
        response.StatusCode = status
        response.ContentType = contentType
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
        response.Close()
    End Sub
End Class

Module Program
    ' LicenceServer.exe PORT FOLDER: listens on 127.0.0.1:PORT until it is stopped.
    Sub Main(args As String())
        Dim server As New LicenceServer(Integer.Parse(args(0)), args(1))
        server.Start()
        Console.WriteLine("Licence server stand-in on http://127.0.0.1:" & args(0) & "/, serving " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
