' Stand-in for a SharePoint server's Lists, Webs and UserGroup SOAP services: lists.asmx, webs.asmx
' and usergroup.asmx under /_vti_bin/ of every site, for the methods TeamPublisherHelper calls.
' It listens on http://127.0.0.1:<port>/ and keeps sites, lists, fields, items and attachments in one
' XML document (Data), loaded from and saved to the file named by TPS_SP_DATA when that is set. When
' TPS_SP_USER is set, only Basic credentials TPS_SP_USER / TPS_SP_PASSWORD are let in.
' From the command line: mono SharePointStandIn.exe (port TPS_SP_PORT, default 8471).
' In-process: New cSharePointServer, then Start(port) and Stop().

Imports System.Net
Imports System.Xml

Public Class cSharePointServer
    Private Const NS_LISTS As String = "http://schemas.microsoft.com/sharepoint/soap/"
    Private Const NS_DIRECTORY As String = "http://schemas.microsoft.com/sharepoint/soap/directory/"
    Private Const NS_SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const NS_ROWSET As String = "#RowsetSchema"
    Private Const NS_RS As String = "urn:schemas-microsoft-com:rowset"
    Private Const ERR_OK As String = "0x00000000"
    Private Const ERR_NO_ITEM As String = "0x81020016"
    Private Const ERR_NO_LIST As String = "0x82000006"
    Private Const ERR_FAILED As String = "0x80004005"
    ''' <summary>
    ''' The columns every new list starts with.
    ''' </summary>
    Private Const DEFAULT_FIELDS As String = "<Field Type=""Counter"" Name=""ID"" DisplayName=""ID"" ReadOnly=""TRUE""/>" & _
        "<Field Type=""Text"" Name=""Title"" DisplayName=""Title""/><Field Type=""Attachments"" Name=""Attachments"" DisplayName=""Attachments""/>" & _
        "<Field Type=""Computed"" Name=""ContentType"" DisplayName=""Content Type"" Hidden=""TRUE""/>" & _
        "<Field Type=""DateTime"" Name=""Created"" DisplayName=""Created"" ReadOnly=""TRUE""/><Field Type=""DateTime"" Name=""Modified"" DisplayName=""Modified"" ReadOnly=""TRUE""/>" & _
        "<Field Type=""User"" Name=""Author"" DisplayName=""Created By"" ReadOnly=""TRUE""/><Field Type=""User"" Name=""Editor"" DisplayName=""Modified By"" ReadOnly=""TRUE""/>"

    Public UserName As String = Environment.GetEnvironmentVariable("TPS_SP_USER")
    Public Password As String = "" & Environment.GetEnvironmentVariable("TPS_SP_PASSWORD")
    Public DataFile As String = Environment.GetEnvironmentVariable("TPS_SP_DATA")
    ''' <summary>
    ''' SharePoint/User and SharePoint/Web; a Web (Title, Path such as "" or "/sites/team") holds its
    ''' sub-site Webs and its Lists (ID, Title, Description, Created, BaseType, NextID). A List holds
    ''' Fields/Field schemas and Items whose attributes are the ows_ columns, with Attachment children
    ''' (Name, base64 content).
    ''' </summary>
    Public Data As New XmlDocument

    Private objListener As HttpListener
    Private objReply As XmlDocument
    Private strNS As String
    Private strHost As String

    Private Class cFault
        Inherits Exception
        Public Code As String
        Public Sub New(ByVal strCode As String, ByVal strText As String)
            MyBase.New(strText)
            Code = strCode
        End Sub
    End Class

    Public Sub Start(ByVal intPort As Integer)
        If DataFile <> "" AndAlso IO.File.Exists(DataFile) Then
            Data.Load(DataFile)
        Else
            Data.LoadXml("<SharePoint><User ID=""1"" Name=""Administrator"" LoginName=""administrator"" Email=""administrator@localhost""/>" & _
                         "<Web Title=""Home"" Path=""""><Web Title=""Team"" Path=""/sites/team""/></Web></SharePoint>")
        End If
        objListener = New HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
        objListener.Start()
        Dim objThread As New Threading.Thread(AddressOf subListen)
        objThread.IsBackground = True
        objThread.Start()
    End Sub

    Public Sub [Stop]()
        objListener.Close()
    End Sub

    ''' <summary>
    ''' Answers one request after the other until the listener is closed. A client that goes away
    ''' before its answer is written is skipped.
    ''' </summary>
    Private Sub subListen()
        Dim objContext As HttpListenerContext
        Do
            Try
                objContext = objListener.GetContext()
            Catch
                Exit Do
            End Try
            Try
                subAnswer(objContext)
            Catch
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' 401 for wrong credentials, 404 for a path that is no site's service, otherwise the SOAP reply
    ''' or fault of the method named in the body.
    ''' </summary>
    Private Sub subAnswer(ByVal objContext As HttpListenerContext)
        Dim objResponse As HttpListenerResponse = objContext.Response
        Dim strPath As String = LCase(objContext.Request.Url.AbsolutePath)
        Dim intBin As Integer = InStr(strPath, "/_vti_bin/")
        Dim objWeb As XmlElement = Nothing
        Dim objBody As XmlElement

        objReply = New XmlDocument
        strHost = LCase(objContext.Request.Url.GetLeftPart(UriPartial.Authority))
        If intBin > 0 Then objWeb = fncFindWeb(Left(strPath, intBin - 1))
        Try
            If UserName <> "" AndAlso objContext.Request.Headers("Authorization") <> "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(UserName & ":" & Password)) Then
                objResponse.StatusCode = 401
                objResponse.AddHeader("WWW-Authenticate", "Basic realm=""SharePoint""")
            ElseIf objWeb Is Nothing OrElse objContext.Request.HttpMethod <> "POST" Then
                ' A GET, including one for a service's WSDL or for an attachment URL that
                ' AddAttachment or GetAttachmentCollection hands out, gets 404 in this stub.
                ' ASP.NET web services answer a GET on a .asmx with a help page or the WSDL, and
                ' SharePoint serves the attachment file itself at that URL.
                objResponse.StatusCode = 404
            Else
                Dim objRequest As New XmlDocument
                objRequest.PreserveWhitespace = True
                objRequest.Load(objContext.Request.InputStream)
                Dim objCall As XmlElement = objRequest.DocumentElement.SelectSingleNode("*[local-name()='Body']/*")
                Dim strService As String = Mid(strPath, intBin + 10)
                strNS = If(strService = "usergroup.asmx", NS_DIRECTORY, NS_LISTS)
                Dim objResult As Object = fncCall(strService & "/" & objCall.LocalName, objWeb, objCall)
                objBody = fncNew(objCall.LocalName & "Response")
                Dim objResultNode As XmlNode = objBody.AppendChild(fncNew(objCall.LocalName & "Result"))
                If TypeOf objResult Is String Then objResultNode.InnerText = objResult Else objResultNode.AppendChild(objResult)
                If DataFile <> "" AndAlso Not objCall.LocalName.StartsWith("Get") Then subSave()
                subWrite(objResponse, 200, objBody)
            End If
        Catch ex As Exception
            strNS = NS_LISTS
            objBody = objReply.CreateElement("soap", "Fault", NS_SOAP)
            objBody.AppendChild(objReply.CreateElement("faultcode")).InnerText = "soap:Server"
            objBody.AppendChild(objReply.CreateElement("faultstring")).InnerText = ex.Message
            Dim objDetail As XmlNode = objBody.AppendChild(objReply.CreateElement("detail"))
            objDetail.AppendChild(fncNew("errorstring")).InnerText = ex.Message
            objDetail.AppendChild(fncNew("errorcode")).InnerText = If(TypeOf ex Is cFault, CType(ex, cFault).Code, ERR_FAILED)
            subWrite(objResponse, 500, objBody)
        End Try
        objResponse.Close()
    End Sub

    ''' <summary>
    ''' Returns the payload of one method: an element, or a String for AddAttachment.
    ''' </summary>
    Private Function fncCall(ByVal strMethod As String, ByVal objWeb As XmlElement, ByVal objCall As XmlElement) As Object
        Dim objRoot As XmlElement
        Dim objList As XmlElement
        Dim objItem As XmlElement
        Dim objNode As XmlElement

        Select Case strMethod
            Case "lists.asmx/GetListCollection"
                objRoot = fncNew("Lists")
                For Each objList In objWeb.SelectNodes("List")
                    objRoot.AppendChild(fncListNode(objWeb, objList, False))
                Next
            Case "lists.asmx/GetList"
                objRoot = fncListNode(objWeb, fncList(objWeb, fncParam(objCall, "listName")), True)
            Case "lists.asmx/AddList"
                Dim strTitle As String = fncParam(objCall, "listName")
                If fncFindList(objWeb, strTitle) IsNot Nothing Then Throw New cFault(ERR_FAILED, "A list with the title '" & strTitle & "' already exists.")
                objList = objWeb.AppendChild(Data.CreateElement("List"))
                objList.SetAttribute("ID", "{" & UCase(Guid.NewGuid.ToString) & "}")
                objList.SetAttribute("Title", strTitle)
                objList.SetAttribute("Description", fncParam(objCall, "description"))
                objList.SetAttribute("Created", Now.ToString("yyyyMMdd HH:mm:ss"))
                ' The templateID parameter of AddList is never read, so every new list is a
                ' generic list with BaseType 0. In SharePoint, the template decides the kind of
                ' list; a document library, for example, gets BaseType 1.
                objList.SetAttribute("BaseType", "0")
                objList.SetAttribute("NextID", "1")
                objList.AppendChild(Data.CreateElement("Fields")).InnerXml = DEFAULT_FIELDS
                objRoot = fncListNode(objWeb, objList, True)
            Case "lists.asmx/UpdateList"
                objList = fncList(objWeb, fncParam(objCall, "listName"))
                objRoot = fncNew("Results")
                Dim objNewFields As XmlNode = objRoot.AppendChild(fncNew("NewFields"))
                Dim objUpdateFields As XmlNode = objRoot.AppendChild(fncNew("UpdateFields"))
                        For Each objNode In objCall.SelectNodes("*[local-name()='newFields']/Fields/Method")
                    objList("Fields").AppendChild(fncFieldSchema(objList, objNode("Field"), True))
                    objNewFields.AppendChild(fncMethodResult(objNode, ERR_OK))
                Next
                For Each objNode In objCall.SelectNodes("*[local-name()='updateFields']/Fields/Method")
                    Dim objOld As XmlElement = fncField(objList, objNode("Field").GetAttribute("Name"))
                    If objOld IsNot Nothing Then objList("Fields").ReplaceChild(fncFieldSchema(objList, objNode("Field"), False), objOld)
                    objUpdateFields.AppendChild(fncMethodResult(objNode, If(objOld Is Nothing, ERR_FAILED, ERR_OK)))
                Next
            Case "lists.asmx/UpdateListItems"
                objList = fncList(objWeb, fncParam(objCall, "listName"))
                objRoot = fncNew("Results")
                For Each objNode In objCall.SelectNodes("*[local-name()='updates']/Batch/Method")
                    objRoot.AppendChild(fncUpdateItem(objList, objNode))
                Next
            Case "lists.asmx/GetListItems"
                objRoot = fncListItems(fncList(objWeb, fncParam(objCall, "listName")), objCall)
            Case "lists.asmx/GetAttachmentCollection"
                objList = fncList(objWeb, fncParam(objCall, "listName"))
                objItem = fncItemOrFault(objList, fncParam(objCall, "listItemID"))
                objRoot = fncNew("Attachments")
                For Each objNode In objItem.SelectNodes("Attachment")
                    objRoot.AppendChild(fncNew("Attachment")).InnerText = fncAttachmentURL(objWeb, objList, objItem, objNode.GetAttribute("Name"))
                Next
            Case "lists.asmx/AddAttachment"
                objList = fncList(objWeb, fncParam(objCall, "listName"))
                objItem = fncItemOrFault(objList, fncParam(objCall, "listItemID"))
                Dim strFileName As String = fncParam(objCall, "fileName")
                For Each objNode In objItem.SelectNodes("Attachment")
                    If LCase(objNode.GetAttribute("Name")) = LCase(strFileName) Then Throw New cFault(ERR_FAILED, "The specified name is already in use.")
                Next
                objNode = objItem.AppendChild(Data.CreateElement("Attachment"))
                objNode.SetAttribute("Name", strFileName)
                objNode.InnerText = fncParam(objCall, "attachment")
                Return fncAttachmentURL(objWeb, objList, objItem, strFileName)
            Case "webs.asmx/GetWebCollection", "webs.asmx/GetAllSubWebCollection"
                objRoot = fncNew("Webs")
                For Each objNode In objWeb.SelectNodes(If(strMethod.EndsWith("GetWebCollection"), "Web", "//Web"))
                    objRoot.AppendChild(fncWebNode(objNode))
                Next
            Case "webs.asmx/GetWeb"
                objNode = fncFindWeb(New Uri(fncParam(objCall, "webUrl")).AbsolutePath)
                If objNode Is Nothing Then Throw New cFault(ERR_FAILED, "The site does not exist.")
                objRoot = fncWebNode(objNode)
            Case "usergroup.asmx/GetUserCollectionFromSite"
                objRoot = fncNew("GetUserCollectionFromSite")
                Dim objUsers As XmlNode = objRoot.AppendChild(fncNew("Users"))
                For Each objNode In Data.DocumentElement.SelectNodes("User")
                    objUsers.AppendChild(fncCopy(objReply, objNode, strNS))
                Next
            Case Else
                ' Methods of these services that are not in the cases above, such as DeleteList or
                ' GetListAndView, give a SOAP fault with ERR_FAILED here. SharePoint's services
                ' carry them out.
                Throw New cFault(ERR_FAILED, "The method " & strMethod & " is not served.")
        End Select
        Return objRoot
    End Function

    ''' <summary>
    ''' Runs one Batch Method (New, Update, Delete) and returns its Result: the code, then for New an
    ''' ID element and the row, for Update the row; a failure gives the code and an ErrorText.
    ''' </summary>
    Private Function fncUpdateItem(ByVal objList As XmlElement, ByVal objMethod As XmlElement) As XmlElement
        Dim strCmd As String = objMethod.GetAttribute("Cmd")
        Dim objResult As XmlElement = fncNew("Result")
        Dim objItem As XmlElement = Nothing
        Dim objField As XmlElement
        Dim strCode As String = ERR_OK
        Dim strError As String = ""

        objResult.SetAttribute("ID", objMethod.GetAttribute("ID") & "," & strCmd)
        If strCmd = "Update" Or strCmd = "Delete" Then
            For Each objField In objMethod.SelectNodes("Field[@Name='ID']")
                objItem = fncItem(objList, objField.InnerText)
            Next
            If objItem Is Nothing Then
                strCode = ERR_NO_ITEM
                strError = "Item does not exist. It may have been deleted by another user."
            End If
        ElseIf strCmd <> "New" Then
            strCode = ERR_FAILED
            strError = "Unknown command " & strCmd & "."
        End If
        If strCode = ERR_OK And strCmd <> "Delete" Then
            For Each objField In objMethod.SelectNodes("Field")
                If fncField(objList, objField.GetAttribute("Name")) Is Nothing Then
                    strCode = ERR_FAILED
                    strError = "The field " & objField.GetAttribute("Name") & " does not exist."
                End If
            Next
        End If
        objResult.AppendChild(fncNew("ErrorCode")).InnerText = strCode
        If strCode <> ERR_OK Then
            objResult.AppendChild(fncNew("ErrorText")).InnerText = strError
            Return objResult
        End If

        If strCmd = "Delete" Then
            objList.RemoveChild(objItem)
            Return objResult
        End If
        If strCmd = "New" Then
            ' SharePoint ignores a sent ID and gives the next one, never used before.
            objItem = objList.AppendChild(Data.CreateElement("Item"))
            ' A new item gets only its ows_ID and the columns sent in the Method. SharePoint also
            ' fills Created, Modified, Author and Editor, so those columns stay empty here,
            ' although every list declares them.
            objItem.SetAttribute("ows_ID", objList.GetAttribute("NextID"))
            objList.SetAttribute("NextID", CStr(CInt(objList.GetAttribute("NextID")) + 1))
            objResult.AppendChild(fncNew("ID"))
        End If
        For Each objField In objMethod.SelectNodes("Field[@Name!='ID']")
            If objField.InnerText = "" Then
                objItem.RemoveAttribute("ows_" & objField.GetAttribute("Name"))
            Else
                objItem.SetAttribute("ows_" & objField.GetAttribute("Name"), objField.InnerText)
            End If
        Next
        objResult.AppendChild(fncRow(objItem, Nothing))
        Return objResult
    End Function

    ''' <summary>
    ''' The rows matching an empty query or a Where/Eq on one column (text compared without case),
    ''' laid out with SharePoint's whitespace: a line break before rs:data, and before and after
    ''' each row.
    ''' </summary>
    Private Function fncListItems(ByVal objList As XmlElement, ByVal objCall As XmlElement) As XmlElement
        Dim objRoot As XmlElement = fncNew("listitems")
        Dim objData As XmlElement = objReply.CreateElement("rs", "data", NS_RS)
        Dim objEq As XmlElement = objCall.SelectSingleNode("*[local-name()='query']/Query/Where/Eq")
        Dim objViewFields As XmlNode = objCall.SelectSingleNode("*[local-name()='viewFields']/ViewFields")
        Dim intCount As Integer = 0

        objRoot.SetAttribute("xmlns:rs", NS_RS)
        objRoot.SetAttribute("xmlns:z", NS_ROWSET)
        For Each objItem As XmlElement In objList.SelectNodes("Item")
            ' Only a Where holding a single Eq filters the rows. Any other CAML is skipped: a
            ' Where built from Neq, Contains, And or Or returns every item, and OrderBy and
            ' rowLimit are never read. SharePoint applies the whole query and caps the rows at the
            ' row limit or the view's limit.
            If objEq Is Nothing OrElse LCase(objItem.GetAttribute("ows_" & objEq("FieldRef").GetAttribute("Name"))) = LCase(objEq("Value").InnerText) Then
                objData.AppendChild(objReply.CreateWhitespace(vbLf & "   "))
                objData.AppendChild(fncRow(objItem, objViewFields))
                intCount = intCount + 1
            End If
        Next
        objData.AppendChild(objReply.CreateWhitespace(vbLf))
        objData.SetAttribute("ItemCount", CStr(intCount))
        objRoot.AppendChild(objReply.CreateWhitespace(vbLf))
        objRoot.AppendChild(objData)
        objRoot.AppendChild(objReply.CreateWhitespace(vbLf))
        Return objRoot
    End Function

    ''' <summary>
    ''' A z:row with ows_ID and the item's columns, only those in objViewFields when it names any.
    ''' </summary>
    Private Function fncRow(ByVal objItem As XmlElement, ByVal objViewFields As XmlNode) As XmlElement
        Dim objRow As XmlElement = objReply.CreateElement("z", "row", NS_ROWSET)
        For Each objAttribute As XmlAttribute In objItem.Attributes
            If objViewFields Is Nothing OrElse Not objViewFields.HasChildNodes OrElse objAttribute.Name = "ows_ID" OrElse _
               objViewFields.SelectSingleNode("FieldRef[@Name='" & Mid(objAttribute.Name, 5) & "']") IsNot Nothing Then
                objRow.SetAttribute(objAttribute.Name, objAttribute.Value)
            End If
        Next
        Return objRow
    End Function

    ''' <summary>
    ''' The List element as GetListCollection (no fields) and GetList (Fields first) give it.
    ''' </summary>
    Private Function fncListNode(ByVal objWeb As XmlElement, ByVal objList As XmlElement, ByVal blnFields As Boolean) As XmlElement
        Dim objNode As XmlElement = fncNew("List")
        For Each strName As String In New String() {"ID", "Title", "Description", "Created"}
            objNode.SetAttribute(strName, objList.GetAttribute(strName))
        Next
        objNode.SetAttribute("DefaultViewUrl", objWeb.GetAttribute("Path") & "/Lists/" & objList.GetAttribute("Title") & "/AllItems.aspx")
        objNode.SetAttribute("BaseType", objList.GetAttribute("BaseType"))
        If blnFields Then objNode.AppendChild(fncCopy(objReply, objList("Fields"), strNS))
        Return objNode
    End Function

    ''' <summary>
    ''' A stored copy of a sent Field with Type and Name as its first two attributes. A new field
    ''' without Name gets one from DisplayName (a space becomes _x0020_), made unique in the list.
    ''' </summary>
    Private Function fncFieldSchema(ByVal objList As XmlElement, ByVal objSent As XmlElement, ByVal blnNew As Boolean) As XmlElement
        Dim objField As XmlElement = fncCopy(Data, objSent, "")
        Dim strName As String = objSent.GetAttribute("Name")
        Dim intSuffix As Integer = 0

        If strName = "" Then strName = XmlConvert.EncodeLocalName(objSent.GetAttribute("DisplayName"))
        If blnNew Then
            Dim strBase As String = strName
            Do While fncField(objList, strName) IsNot Nothing
                strName = strBase & intSuffix
                intSuffix = intSuffix + 1
            Loop
        End If
        objField.SetAttribute("Name", strName)
        objField.Attributes.Prepend(objField.GetAttributeNode("Name"))
        If objField.HasAttribute("Type") Then objField.Attributes.Prepend(objField.GetAttributeNode("Type"))
        Return objField
    End Function

    Private Function fncMethodResult(ByVal objMethod As XmlElement, ByVal strCode As String) As XmlElement
        Dim objResult As XmlElement = fncNew("Method")
        objResult.SetAttribute("ID", objMethod.GetAttribute("ID"))
        objResult.AppendChild(fncNew("ErrorCode")).InnerText = strCode
        Return objResult
    End Function

    Private Function fncWebNode(ByVal objWeb As XmlElement) As XmlElement
        Dim objNode As XmlElement = fncNew("Web")
        objNode.SetAttribute("Title", objWeb.GetAttribute("Title"))
        objNode.SetAttribute("Url", strHost & LCase(objWeb.GetAttribute("Path")))
        Return objNode
    End Function

    Private Function fncAttachmentURL(ByVal objWeb As XmlElement, ByVal objList As XmlElement, ByVal objItem As XmlElement, ByVal strFileName As String) As String
        Return strHost & objWeb.GetAttribute("Path") & "/Lists/" & objList.GetAttribute("Title") & "/Attachments/" & objItem.GetAttribute("ows_ID") & "/" & strFileName
    End Function

    ''' <summary>
    ''' The site whose Path equals strPath without case (a trailing slash ignored), or Nothing.
    ''' </summary>
    Private Function fncFindWeb(ByVal strPath As String) As XmlElement
        For Each objWeb As XmlElement In Data.SelectNodes("//Web")
            If LCase(objWeb.GetAttribute("Path")) = LCase(strPath.TrimEnd("/"c)) Then Return objWeb
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The list named by its GUID (braces optional) or its title, without case, or Nothing.
    ''' </summary>
    Private Function fncFindList(ByVal objWeb As XmlElement, ByVal strName As String) As XmlElement
        For Each objList As XmlElement In objWeb.SelectNodes("List")
            If LCase(objList.GetAttribute("ID").Trim("{"c, "}"c)) = LCase(strName.Trim("{"c, "}"c)) Or LCase(objList.GetAttribute("Title")) = LCase(strName) Then Return objList
        Next
        Return Nothing
    End Function

    Private Function fncList(ByVal objWeb As XmlElement, ByVal strName As String) As XmlElement
        fncList = fncFindList(objWeb, strName)
        If fncList Is Nothing Then Throw New cFault(ERR_NO_LIST, "List does not exist.")
    End Function

    Private Function fncField(ByVal objList As XmlElement, ByVal strName As String) As XmlElement
        For Each objField As XmlElement In objList("Fields").ChildNodes
            If objField.GetAttribute("Name") = strName Then Return objField
        Next
        Return Nothing
    End Function

    Private Function fncItem(ByVal objList As XmlElement, ByVal strID As String) As XmlElement
        For Each objItem As XmlElement In objList.SelectNodes("Item")
            If objItem.GetAttribute("ows_ID") = Trim(strID) Then Return objItem
        Next
        Return Nothing
    End Function

    Private Function fncItemOrFault(ByVal objList As XmlElement, ByVal strID As String) As XmlElement
        fncItemOrFault = fncItem(objList, strID)
        If fncItemOrFault Is Nothing Then Throw New cFault(ERR_NO_ITEM, "Item does not exist. It may have been deleted by another user.")
    End Function

    ''' <summary>
    ''' The text of a string (or base64) parameter; "" when it was left out.
    ''' </summary>
    Private Function fncParam(ByVal objCall As XmlElement, ByVal strName As String) As String
        Dim objParam As XmlNode = objCall.SelectSingleNode("*[local-name()='" & strName & "']")
        If objParam Is Nothing Then Return ""
        Return objParam.InnerText
    End Function

    ''' <summary>
    ''' A new element of the reply in the current service's namespace.
    ''' </summary>
    Private Function fncNew(ByVal strName As String) As XmlElement
        Return objReply.CreateElement(strName, strNS)
    End Function

    ''' <summary>
    ''' Copies an element with its attributes (namespace declarations left out), text and children
    ''' into objDoc, moving the elements to namespace strNamespace.
    ''' </summary>
    Private Function fncCopy(ByVal objDoc As XmlDocument, ByVal objSource As XmlNode, ByVal strNamespace As String) As XmlNode
        If Not TypeOf objSource Is XmlElement Then Return objDoc.ImportNode(objSource, True)
        Dim objCopy As XmlElement = objDoc.CreateElement(objSource.LocalName, strNamespace)
        For Each objAttribute As XmlAttribute In objSource.Attributes
            If objAttribute.Name <> "xmlns" And objAttribute.Prefix <> "xmlns" Then objCopy.SetAttribute(objAttribute.Name, objAttribute.Value)
        Next
        For Each objChild As XmlNode In objSource.ChildNodes
            objCopy.AppendChild(fncCopy(objDoc, objChild, strNamespace))
        Next
        Return objCopy
    End Function

    ''' <summary>
    ''' Writes objBody in a SOAP envelope. Line breaks and tabs in attribute values go out as
    ''' character references, so the client reads them back unchanged.
    ''' </summary>
    Private Sub subWrite(ByVal objResponse As HttpListenerResponse, ByVal intStatus As Integer, ByVal objBody As XmlElement)
        Dim objStream As New IO.MemoryStream
        Dim objSettings As New XmlWriterSettings
        objSettings.Encoding = New Text.UTF8Encoding(False)
        objSettings.NewLineHandling = NewLineHandling.Entitize
        Using objWriter As XmlWriter = XmlWriter.Create(objStream, objSettings)
            objWriter.WriteStartElement("soap", "Envelope", NS_SOAP)
            objWriter.WriteStartElement("soap", "Body", NS_SOAP)
            objBody.WriteTo(objWriter)
            objWriter.WriteEndDocument()
        End Using
        objResponse.StatusCode = intStatus
        objResponse.ContentType = "text/xml; charset=utf-8"
        objResponse.ContentLength64 = objStream.Length
        objResponse.OutputStream.Write(objStream.ToArray(), 0, CInt(objStream.Length))
    End Sub

    Private Sub subSave()
        Dim objSettings As New XmlWriterSettings
        objSettings.Indent = True
        objSettings.NewLineHandling = NewLineHandling.Entitize
        Using objWriter As XmlWriter = XmlWriter.Create(DataFile, objSettings)
            Data.Save(objWriter)
        End Using
    End Sub
End Class

Module mSharePointStandIn
    ''' <summary>
    ''' Serves on 127.0.0.1 at port TPS_SP_PORT (default 8471) until the process is ended.
    ''' </summary>
    Public Sub Main()
        Dim objServer As New cSharePointServer
        Dim strPort As String = Environment.GetEnvironmentVariable("TPS_SP_PORT")
        If strPort = "" Then strPort = "8471"
        objServer.Start(CInt(strPort))
        Console.WriteLine("SharePoint stand-in listening on http://127.0.0.1:" & strPort & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
