' Names the calling client application as an enum. The XML serializer writes it by member name
' under the schema namespace given in the attribute.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Ping.com.wealthpoint.www
    
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/DES/WealthPoint")>  _
    Public Enum SourceApplication
        
        WealthPointClient
        
        WealthPointOnline
        
        RaisersEdge
    End Enum
End Namespace
