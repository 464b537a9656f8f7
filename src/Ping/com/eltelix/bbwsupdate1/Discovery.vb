' Wraps a remote SOAP service in ordinary methods. Each operation comes as a blocking call plus a
' Begin/End pair for the asynchronous pattern. Every call passes the operation name and an
' argument array to the inherited Invoke machinery. That machinery serializes the request, posts
' it to the Url set in the constructor, and returns the response elements as an object array whose
' first slot holds the return value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Ping.com.eltelix.bbwsupdate1
    
    ''' <summary>
    ''' The binding namespace matches the RequestNamespace and ResponseNamespace that each method
    ''' attribute repeats, so a namespace change must be made in every place.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DiscoverySoap", [Namespace]:="http://tempuri.org/WSEServer/Service1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Discovery
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.Url = "http://bbwsupdate1.eltelix.com/780/Discovery.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSEServer/Service1/GetAllServiceInfo", RequestNamespace:="http://tempuri.org/WSEServer/Service1", ResponseNamespace:="http://tempuri.org/WSEServer/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllServiceInfo() As String
            ' Invoke looks up this method by the name given, so the string must equal the method's
            ' own name; New Object(-1) {} has upper bound -1 and so holds zero arguments.
            Dim results() As Object = Me.Invoke("GetAllServiceInfo", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetAllServiceInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetAllServiceInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetAllServiceInfo(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits for the request started by the Begin call and throws here if that
            ' call failed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSEServer/Service1/Ping", RequestNamespace:="http://tempuri.org/WSEServer/Service1", ResponseNamespace:="http://tempuri.org/WSEServer/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping(ByVal s As String) As String
            ' The single argument is sent as one child element of the wrapped request.
            Dim results() As Object = Me.Invoke("Ping", New Object() {s})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginPing(ByVal s As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Ping", New Object() {s}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
