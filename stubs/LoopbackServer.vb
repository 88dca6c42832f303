' The HTTP listener that the server stand-ins (stubs/RoboHelpServer, stubs/LicenseServer) share:
' it listens on 127.0.0.1 only and answers each request with what the stand-in's Respond gives.
Imports System.Net
Imports System.Text

Public MustInherit Class LoopbackServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener

    Protected Sub New(ByVal port As Integer)
        _listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        _listener.Start()
        _listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    ''' <summary>Sets the status and content type on the response and returns its body.</summary>
    Protected MustOverride Function Respond(ByVal request As HttpListenerRequest, ByVal response As HttpListenerResponse) As String

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(result)
            _listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is HttpListenerException
            Return
        End Try
        Using response As HttpListenerResponse = context.Response
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(Respond(context.Request, response))
            response.ContentLength64 = bytes.Length
            response.OutputStream.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
