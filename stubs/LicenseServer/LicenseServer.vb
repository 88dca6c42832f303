' Stand-in for the licence service that the licence core's Activate calls. It listens on 127.0.0.1
' only and refuses every activation: its reply is one ActivationEnvelope whose Error says so, and
' it never signs or issues a licence.
Imports System.Net
Imports System.Text

Public Class LicenseServer
    Implements IDisposable

    Public Const Refusal As String = "Activation refused: this licence service issues no licences."

    Private ReadOnly _listener As New HttpListener

    ''' <summary>The address that Core is given.</summary>
    Public ReadOnly Property Url As String

    Public Sub New(ByVal port As Integer)
        Url = String.Format("http://127.0.0.1:{0}/LicenseService/license.asmx", port)
        _listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        _listener.Start()
        _listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(result)
            _listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is HttpListenerException
            Return
        End Try
        Using response As HttpListenerResponse = context.Response
            Dim body As String =
                "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                "<ActivateResponse xmlns=""http://www.dalteno.net/LicenseService/License""><ActivateResult><ActivationEnvelope>" &
                "<Error>" & Refusal & "</Error>" &
                "</ActivationEnvelope></ActivateResult></ActivateResponse></soap:Body></soap:Envelope>"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            response.ContentType = "text/xml; charset=utf-8"
            response.ContentLength64 = bytes.Length
            response.OutputStream.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
