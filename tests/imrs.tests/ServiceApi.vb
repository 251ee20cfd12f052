Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description

''' <summary>SOAP client of the site's service-api.asmx (the web methods of netshell_manager.ServiceGx).</summary>
<WebServiceBinding(Name:="ServiceGxSoap", [Namespace]:=ServiceApi.NS)>
Public Class ServiceApi
    Inherits SoapHttpClientProtocol
    ''' <summary>
    ''' Namespace of the SOAP binding, the requests and the responses; each SOAPAction is this
    ''' namespace followed by the method's name.
    ''' </summary>
    Public Const NS As String = "http://www.service.example/"

    Public Sub New()
        ' Same base as SitePages.Site; the trailing slash is trimmed so that "/service-api.asmx"
        ' joins with exactly one slash.
        Url = If(Environment.GetEnvironmentVariable("IMRS_URL"), "http://127.0.0.1:8080/").TrimEnd("/"c) & "/service-api.asmx"
    End Sub

    <SoapDocumentMethod(NS & "getSetting", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal)>
    Public Function getSetting(ByVal user As String, ByVal password As String, ByVal key As String) As DataSet
        ' Invoke returns the response's out values as an object array; element 0 is the method's
        ' result, converted to DataSet by late binding.
        Return Invoke("getSetting", New Object() {user, password, key})(0)
    End Function

    <SoapDocumentMethod(NS & "updateSetting", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal)>
    Public Function updateSetting(ByVal user As String, ByVal password As String, ByVal obj As DataSet, ByVal key As String) As Boolean
        ' The DataSet goes over the wire with its row states, which lets the service leave out
        ' rows marked Deleted.
        Return Invoke("updateSetting", New Object() {user, password, obj, key})(0)
    End Function

    <SoapDocumentMethod(NS & "getProposal", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal)>
    Public Function getProposal(ByVal user As String, ByVal password As String, ByVal key As String) As DataSet
        Return Invoke("getProposal", New Object() {user, password, key})(0)
    End Function

    <SoapDocumentMethod(NS & "updateProposal", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal)>
    Public Function updateProposal(ByVal user As String, ByVal password As String, ByVal obj As DataSet, ByVal key As String) As Boolean
        Return Invoke("updateProposal", New Object() {user, password, obj, key})(0)
    End Function

    <SoapDocumentMethod(NS & "getMessage", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal)>
    Public Function getMessage(ByVal user As String, ByVal password As String, ByVal packectDATA As Byte(), ByVal key As String) As messageProtocol.message()
        ' packectDATA holds a message packed by message.Pack; the answer is an array of messages,
        ' or Nothing when the call is refused.
        Return Invoke("getMessage", New Object() {user, password, packectDATA, key})(0)
    End Function
End Class
