Option Strict On
Option Explicit On 
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace ActivatorService
    ''' <summary>
    ''' SOAP client proxy for the license service. The binding namespace here and in the method
    ''' attribute must match the service contract for requests to be accepted.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="Connect Licensing ServiceSoap", [Namespace]:="http://www.dalteno.net/LicenseService/License"), _
     DesignerCategoryAttribute("code"), DebuggerStepThroughAttribute()> _
    Public Class ConnectLicensingService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Starts with a built-in endpoint. Core replaces Url when it gets a non-empty base URL or
        ''' when LicenseServiceURLBase is set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = "http://license1.licensing-vendor.example/LicenseService/license.asmx"
        End Sub

        ''' <summary>
        ''' Sends the four strings as one wrapped, literal SOAP request. Core treats each envelope
        ''' in the returned array as one licensed class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.dalteno.net/LicenseService/License/Activate", RequestNamespace:="http://www.dalteno.net/LicenseService/License", ResponseNamespace:="http://www.dalteno.net/LicenseService/License", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Overloads Function Activate(ByVal softwareID As String, ByVal email As String, ByVal licenseKey As String, ByVal UniqueID As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> ActivationEnvelope()
            ' Invoke finds the SOAP attribute through the method name passed here, so the string
            ' must stay equal to this method's name.
            Dim results() As Object = Me.Invoke("Activate", New Object() {softwareID, email, licenseKey, UniqueID})
            Return CType(results(0), ActivationEnvelope())
        End Function

        ''' <summary>
        ''' BeginActivate and EndActivate are the asynchronous pair. EndActivate must receive
        ''' BeginActivate's IAsyncResult to return the envelopes or rethrow the call's failure.
        ''' </summary>
        Public Function BeginActivate(ByVal softwareID As String, ByVal email As String, ByVal licenseKey As String, ByVal UniqueID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Activate", New Object() {softwareID, email, licenseKey, UniqueID}, callback, asyncState)
        End Function

        Public Function EndActivate(ByVal asyncResult As System.IAsyncResult) As ActivationEnvelope()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), ActivationEnvelope())
        End Function
    End Class


    ''' <summary>
    ''' Core checks each key/signature pair. A non-empty Error means the service refused to issue
    ''' that entry.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.dalteno.net/LicenseService/License")> _
    Public Class ActivationEnvelope
        Public HardwareKey As String
        Public HardwareSig As String
        Public CompiledKey As String
        Public CompiledSig As String
        Public LicensedClass As String
        Public [Error] As String
    End Class
End Namespace
