' Exposes a remote SOAP service as a client class in which every operation has one shape. A
' blocking method packs its arguments into an object array, passes it with the operation name to
' the inherited Invoke, and casts the first returned element. A Begin/End pair does the same
' through BeginInvoke and EndInvoke. The constructor fixes the default endpoint, and every call on
' an instance shares that Url and the other inherited connection settings, such as Timeout and
' Credentials. Apart from those inherited settings, no state is kept between calls.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Ping.com.wealthpoint.www
    
    ''' <summary>
    ''' Each method attribute below repeats this namespace explicitly, so a namespace change here
    ''' must be made in every method attribute as well.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="WealthPointSoap", [Namespace]:="http://tempuri.org/DES/WealthPoint"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class WealthPoint
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New
            ' Callers may assign Url after construction to reach another host; every later
            ' blocking or Begin call uses the value current at that moment.
            Me.Url = "https://www.wealthpoint.com/des/wealthpoint.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/Ping", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping() As Boolean
            ' New Object(-1) {} has upper bound -1 and therefore zero elements, matching an
            ' operation with no parameters; the name string must equal this method's name because
            ' Invoke uses it to find the attribute above.
            Dim results() As Object = Me.Invoke("Ping", New Object(-1) {})
            ' With Option Strict Off, CType turns a Nothing element into False, so a missing value
            ' and an explicit false both come back as False.
            Return CType(results(0),Boolean)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginPing(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke returns at once; the callback runs when the response arrives, and
            ' asyncState comes back through the IAsyncResult so the caller can match replies to
            ' requests.
            Return Me.BeginInvoke("Ping", New Object(-1) {}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' EndInvoke blocks until the request begun by BeginPing completes, and any failure is
            ' thrown here rather than from BeginPing.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/SetIP", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetIP(ByVal sIP As String)
            ' The result array is discarded because nothing is returned, but a fault or transport
            ' error still raises an exception from this call.
            Me.Invoke("SetIP", New Object() {sIP})
        End Sub
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginSetIP(ByVal sIP As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetIP", New Object() {sIP}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub EndSetIP(ByVal asyncResult As System.IAsyncResult)
            ' Calling EndSetIP is the only way to observe a failure of the asynchronous call,
            ' since it returns nothing and only throws on error.
            Me.EndInvoke(asyncResult)
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/Abandon", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Abandon()
            ' Same zero-argument pattern as Ping, with no result to cast.
            Me.Invoke("Abandon", New Object(-1) {})
        End Sub
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginAbandon(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Abandon", New Object(-1) {}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub EndAbandon(ByVal asyncResult As System.IAsyncResult)
            ' EndAbandon completes the call begun by BeginAbandon; skipping it leaves any failure
            ' unobserved.
            Me.EndInvoke(asyncResult)
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/Authenticate", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Authenticate(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSiteId As String, ByVal sWPClientUserName As String) As System.Data.DataSet
            ' Elements are written in array order, so this order must follow the signature;
            ' nApplication is an enumeration, which the XML serializer writes as its member name
            ' rather than its number.
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {sAccountName, sPassword, nApplication, sSiteId, sWPClientUserName})
            ' A response holding anything other than a DataSet raises InvalidCastException here
            ' instead of returning partial data.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginAuthenticate(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSiteId As String, ByVal sWPClientUserName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same five values in the same order as the blocking form; callback and asyncState
            ' stay out of the array because they are used only on the client.
            Return Me.BeginInvoke("Authenticate", New Object() {sAccountName, sPassword, nApplication, sSiteId, sWPClientUserName}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndAuthenticate(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The cast mirrors the blocking Authenticate, so an unexpected response type fails the
            ' same way in both forms.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/AuthenticateVersion", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AuthenticateVersion(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSiteId As String, ByVal sWPClientUserName As String, ByVal sClientVersion As String) As System.Data.DataSet
            ' Identical to Authenticate except that sClientVersion is appended as a sixth element,
            ' so the arrays differ only in length and last slot.
            Dim results() As Object = Me.Invoke("AuthenticateVersion", New Object() {sAccountName, sPassword, nApplication, sSiteId, sWPClientUserName, sClientVersion})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginAuthenticateVersion(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSiteId As String, ByVal sWPClientUserName As String, ByVal sClientVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AuthenticateVersion", New Object() {sAccountName, sPassword, nApplication, sSiteId, sWPClientUserName, sClientVersion}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndAuthenticateVersion(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/AuthenticateSerialNo", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AuthenticateSerialNo(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSerialNo As String, ByVal sWPClientUserName As String) As System.Data.DataSet
            ' Arguments are positional: sSerialNo sits where Authenticate has sSiteId, so a site
            ' id passed here would go out under the serial-number element with no client-side
            ' check.
            Dim results() As Object = Me.Invoke("AuthenticateSerialNo", New Object() {sAccountName, sPassword, nApplication, sSerialNo, sWPClientUserName})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginAuthenticateSerialNo(ByVal sAccountName As String, ByVal sPassword As String, ByVal nApplication As SourceApplication, ByVal sSerialNo As String, ByVal sWPClientUserName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Packs the arguments in the same order as AuthenticateSerialNo, so the blocking and
            ' asynchronous forms send identical requests.
            Return Me.BeginInvoke("AuthenticateSerialNo", New Object() {sAccountName, sPassword, nApplication, sSerialNo, sWPClientUserName}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndAuthenticateSerialNo(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetSiteInformation", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteInformation(ByVal sSiteId As String) As System.Data.DataSet
            ' The site id is the only argument and travels as one child element of the wrapped
            ' request.
            Dim results() As Object = Me.Invoke("GetSiteInformation", New Object() {sSiteId})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetSiteInformation(ByVal sSiteId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSiteInformation", New Object() {sSiteId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetSiteInformation(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The cast matches GetSiteInformation, so both forms return the same DataSet type.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/Search", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Search(ByVal oDataset As System.Data.DataSet) As String
            ' The DataSet argument is serialized into the request body by the XML serializer, and
            ' the reply is a single string in the first result element.
            Dim results() As Object = Me.Invoke("Search", New Object() {oDataset})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginSearch(ByVal oDataset As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Search", New Object() {oDataset}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndSearch(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A Nothing element casts to Nothing for String, so callers should check for it before
            ' use.
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetRequests", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRequests() As System.Data.DataSet
            ' No arguments are sent; the whole reply DataSet is the first result element.
            Dim results() As Object = Me.Invoke("GetRequests", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetRequests(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetRequests", New Object(-1) {}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetRequests(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetRequestStatus", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRequestStatus(ByVal nClientRequestId As Integer) As String
            ' The integer id is boxed into the object array and sent as given, with no range check
            ' on the client.
            Dim results() As Object = Me.Invoke("GetRequestStatus", New Object() {nClientRequestId})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetRequestStatus(ByVal nClientRequestId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetRequestStatus", New Object() {nClientRequestId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetRequestStatus(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetRequestClientDataId", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRequestClientDataId(ByVal nClientRequestId As Integer) As String
            ' This takes the same request-id argument as GetRequestStatus, so only the operation
            ' name passed to Invoke tells the two calls apart.
            Dim results() As Object = Me.Invoke("GetRequestClientDataId", New Object() {nClientRequestId})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetRequestClientDataId(ByVal nClientRequestId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetRequestClientDataId", New Object() {nClientRequestId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetRequestClientDataId(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetRequest", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRequest(ByVal nClientRequestId As Integer) As System.Data.DataSet
            ' Same single-id shape as GetRequestStatus, but the first result element is cast to
            ' DataSet instead of String.
            Dim results() As Object = Me.Invoke("GetRequest", New Object() {nClientRequestId})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetRequest(ByVal nClientRequestId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetRequest", New Object() {nClientRequestId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetRequest(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetClientData", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientData(ByVal nClientRequestId As Integer, ByVal nClientDataId As Integer) As System.Data.DataSet
            ' The two ids are sent request id first, then data id; swapping them would send each
            ' value under the other element's name.
            Dim results() As Object = Me.Invoke("GetClientData", New Object() {nClientRequestId, nClientDataId})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetClientData(ByVal nClientRequestId As Integer, ByVal nClientDataId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetClientData", New Object() {nClientRequestId, nClientDataId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetClientData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The cast matches GetClientData, so both forms return the reply as a DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/DeleteJobs", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteJobs(ByVal sIDs As String)
            ' sIDs travels as one string element exactly as given; the client does no splitting or
            ' validation, and no value comes back.
            Me.Invoke("DeleteJobs", New Object() {sIDs})
        End Sub
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginDeleteJobs(ByVal sIDs As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteJobs", New Object() {sIDs}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub EndDeleteJobs(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/GetPDF", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPDF(ByVal iClientRequestId As Integer, ByVal iClientDataId As Integer) As System.Data.DataSet
            ' Same argument order as GetClientData, request id first and data id second, although
            ' here the names use an i prefix.
            Dim results() As Object = Me.Invoke("GetPDF", New Object() {iClientRequestId, iClientDataId})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginGetPDF(ByVal iClientRequestId As Integer, ByVal iClientDataId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetPDF", New Object() {iClientRequestId, iClientDataId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndGetPDF(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DES/WealthPoint/SiteHasWealthPoint", RequestNamespace:="http://tempuri.org/DES/WealthPoint", ResponseNamespace:="http://tempuri.org/DES/WealthPoint", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SiteHasWealthPoint(ByVal siteId As String) As Boolean
            ' siteId is the only argument and is sent as a single element.
            Dim results() As Object = Me.Invoke("SiteHasWealthPoint", New Object() {siteId})
            ' As in Ping, CType maps a Nothing element to False, so callers cannot tell an absent
            ' value from an explicit false.
            Return CType(results(0),Boolean)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginSiteHasWealthPoint(ByVal siteId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SiteHasWealthPoint", New Object() {siteId}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndSiteHasWealthPoint(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' The cast matches the blocking form, so both return False for a missing value.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
    End Class
End Namespace
