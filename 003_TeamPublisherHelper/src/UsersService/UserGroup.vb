Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace UsersService

    ''' <summary>
    ''' Client of the SharePoint UserGroup web service (_vti_bin/usergroup.asmx) with only the method
    ''' this project calls. Failures reach the caller as exceptions (Err.Number 5).
    ''' </summary>
    <WebServiceBinding(Name:="UserGroupSoap", Namespace:=UserGroup.NS), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class UserGroup
        Inherits SoapHttpClientProtocol

        Friend Const NS As String = "http://schemas.microsoft.com/sharepoint/soap/directory/"

        ''' <summary>
        ''' Returns the site's users as Users/User elements carrying ID, Name, LoginName and Email.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetUserCollectionFromSite", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetUserCollectionFromSite() As XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromSite", New Object() {})
            Return CType(results(0), XmlNode)
        End Function
    End Class

End Namespace
