Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace ListService

    ''' <summary>
    ''' Client of the SharePoint Lists web service (_vti_bin/lists.asmx) with only the methods this
    ''' project calls. The caller sets Url and Credentials. Every failure (refused, fault, reply that
    ''' is not XML) reaches the caller as an exception, which VB reports as Err.Number 5.
    ''' </summary>
    <WebServiceBinding(Name:="ListsSoap", Namespace:=Lists.NS), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class Lists
        Inherits SoapHttpClientProtocol

        Friend Const NS As String = "http://schemas.microsoft.com/sharepoint/soap/"

        <SoapDocumentMethod(NS & "GetListCollection", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListCollection() As XmlNode
            Dim results() As Object = Me.Invoke("GetListCollection", New Object() {})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' listName is the list's GUID in braces or its title.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetList", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetList(ByVal listName As String) As XmlNode
            Dim results() As Object = Me.Invoke("GetList", New Object() {listName})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' The XmlNode arguments are sent inside elements of the parameter's name; one that is
        ''' Nothing is left out. The reply keeps SharePoint's whitespace nodes.
        ''' </summary>
        <SoapDocumentMethod(NS & "GetListItems", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As XmlNode, ByVal viewFields As XmlNode, ByVal rowLimit As String, ByVal queryOptions As XmlNode, ByVal webID As String) As XmlNode
            Dim results() As Object = Me.Invoke("GetListItems", New Object() {listName, viewName, query, viewFields, rowLimit, queryOptions, webID})
            Return CType(results(0), XmlNode)
        End Function

        <SoapDocumentMethod(NS & "UpdateListItems", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As XmlNode) As XmlNode
            Dim results() As Object = Me.Invoke("UpdateListItems", New Object() {listName, updates})
            Return CType(results(0), XmlNode)
        End Function

        <SoapDocumentMethod(NS & "UpdateList", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function UpdateList(ByVal listName As String, ByVal listProperties As XmlNode, ByVal newFields As XmlNode, ByVal updateFields As XmlNode, ByVal deleteFields As XmlNode, ByVal listVersion As String) As XmlNode
            Dim results() As Object = Me.Invoke("UpdateList", New Object() {listName, listProperties, newFields, updateFields, deleteFields, listVersion})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' templateID 100 is a custom list.
        ''' </summary>
        <SoapDocumentMethod(NS & "AddList", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function AddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As XmlNode
            Dim results() As Object = Me.Invoke("AddList", New Object() {listName, description, templateID})
            Return CType(results(0), XmlNode)
        End Function

        ''' <summary>
        ''' The file goes up as base64. Returns the URL of the new attachment.
        ''' </summary>
        <SoapDocumentMethod(NS & "AddAttachment", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function AddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte) As String
            Dim results() As Object = Me.Invoke("AddAttachment", New Object() {listName, listItemID, fileName, attachment})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethod(NS & "GetAttachmentCollection", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetAttachmentCollection(ByVal listName As String, ByVal listItemID As String) As XmlNode
            Dim results() As Object = Me.Invoke("GetAttachmentCollection", New Object() {listName, listItemID})
            Return CType(results(0), XmlNode)
        End Function
    End Class

End Namespace
