' Client proxy for the remote search service, sending SOAP RPC calls in the urn:RoboEngineService
' namespace over HTTP. Each operation has a blocking form plus a Begin/End pair built on the base
' SoapHttpClientProtocol, and all of them send their arguments positionally and read a single
' string return value. The default Url targets localhost; CRoboEngine replaces it with the chosen
' server before any call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RoboEngine
    
    <System.Web.Services.WebServiceBindingAttribute(name:="RoboEngineServiceSoap", [Namespace]:="urn:RoboEngineService")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RoboEngineService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            Me.Url = "http://localhost/RoboEngine/RoboEngine.dll?Handler=Default"
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("#Search", RequestNamespace:="urn:RoboEngineService", ResponseNamespace:="urn:RoboEngineService")>  _
        Public Function Search(ByVal bsProject As String, ByVal bsSentence As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Invoke serializes the arguments in array order, so that order must match the
            ' service's parameter list; the first element of the reply is the returned XML string.
            Dim results() As Object = Me.Invoke("Search", New Object() {bsProject, bsSentence})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call without blocking; pass the returned IAsyncResult to EndSearch on this
        ''' same instance to get the string, and any SOAP fault surfaces there.
        ''' </summary>
        Public Function BeginSearch(ByVal bsProject As String, ByVal bsSentence As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Search", New Object() {bsProject, bsSentence}, callback, asyncState)
        End Function
        
        Public Function EndSearch(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("#RoboWindow", RequestNamespace:="urn:RoboEngineService", ResponseNamespace:="urn:RoboEngineService")>  _
        Public Function RoboWindow(ByVal bsType As String, ByVal bsData As String, ByVal bsData2 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Same pattern as Search with three positional arguments; the string is the Window XML
            ' that CRoboEngineWindow.SetData parses.
            Dim results() As Object = Me.Invoke("RoboWindow", New Object() {bsType, bsData, bsData2})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Finish this call with EndRoboWindow, which returns the same string the blocking call
        ''' would.
        ''' </summary>
        Public Function BeginRoboWindow(ByVal bsType As String, ByVal bsData As String, ByVal bsData2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RoboWindow", New Object() {bsType, bsData, bsData2}, callback, asyncState)
        End Function
        
        Public Function EndRoboWindow(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
