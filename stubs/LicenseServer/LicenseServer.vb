' Stand-in for the licence service that the licence core's Activate calls. It listens on 127.0.0.1
' only and refuses every activation: its reply is one ActivationEnvelope whose Error says so, and
' it never signs or issues a licence.
Imports System.Net

Public Class LicenseServer
    Inherits LoopbackServer

    Public Const Refusal As String = "Activation refused: this licence service issues no licences."

    ''' <summary>The address that Core is given.</summary>
    Public ReadOnly Property Url As String

    Public Sub New(ByVal port As Integer)
        MyBase.New(port)
        Url = String.Format("http://127.0.0.1:{0}/LicenseService/license.asmx", port)
    End Sub

    Protected Overrides Function Respond(ByVal request As HttpListenerRequest, ByVal response As HttpListenerResponse) As String
        response.ContentType = "text/xml; charset=utf-8"
        Return "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<ActivateResponse xmlns=""http://www.dalteno.net/LicenseService/License""><ActivateResult><ActivationEnvelope>" &
            "<Error>" & Refusal & "</Error>" &
            "</ActivationEnvelope></ActivateResult></ActivateResponse></soap:Body></soap:Envelope>"
    End Function
End Class
