Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace WebsService

    ''' <summary>
    ''' Client of the SharePoint Webs web service (_vti_bin/Webs.asmx) with only the methods this
    ''' project calls. Failures reach the caller as exceptions (Err.Number 5).
    ''' </summary>
    <WebServiceBinding(Name:="WebsSoap", Namespace:=Webs.NS), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class Webs
        Inherits SoapHttpClientProtocol

        Friend Const NS As String = "http://schemas.microsoft.com/sharepoint/soap/"

        ''' <summary>
        ''' The direct sub-sites of the site in Url.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetWebCollection", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetWebCollection() As XmlNode
            Dim results() As Object = Me.Invoke("GetWebCollection", New Object() {})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' Every site of the site collection, the top site included.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetAllSubWebCollection", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetAllSubWebCollection() As XmlNode
            Dim results() As Object = Me.Invoke("GetAllSubWebCollection", New Object() {})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' webUrl is the absolute site URL without a trailing slash.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetWeb", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetWeb(ByVal webUrl As String) As XmlNode
            Dim results() As Object = Me.Invoke("GetWeb", New Object() {webUrl})
            Return CType(results(0), XmlNode)
        End Function
    End Class

End Namespace
