' Stand-in for Microsoft Outlook's interop assembly: the item classes over the <item> elements of
' the mailbox file. Built-in properties (Subject, ReceivedTime, FlagStatus, ...) are reached by name
' (late-bound or CallByName) and kept as child elements; user properties are <user> elements and
' attachments <attachment> elements. Changes stay on the item until Save writes the file.
Imports System.Dynamic
Imports System.Globalization
Imports System.IO
Imports System.Xml

Public Interface _MailItem
    Sub Close(ByVal SaveMode As OlInspectorClose)
End Interface

Public Class MailItem
    Inherits OutlookItem
    Implements _MailItem

    Private Sub CloseMail(ByVal SaveMode As OlInspectorClose) Implements _MailItem.Close
        Close(SaveMode)
    End Sub
End Class

Public Class PostItem
    Inherits OutlookItem
End Class

''' <summary>
''' Any item; only mail and post items have classes of their own, as only they are told apart.
''' </summary>
Public Class OutlookItem
    Inherits DynamicObject

    ' The built-in properties of each item type as Name:OlUserPropertyType.
    Private Const COMMON_FIELDS As String = "Subject:1,Body:1,Categories:1,MessageClass:1,CreationTime:5,LastModificationTime:5,Importance:3,Sensitivity:3"
    ' The message class of each OlItemType, by its number.
    Private Shared ReadOnly strClasses() As String = {"IPM.Note", "IPM.Appointment", "IPM.Contact", "IPM.Task", "IPM.Activity", "-", "IPM.Post"}

    Friend objMailbox As Mailbox
    Friend intType As OlItemType
    ' The saved element (Nothing until a new item is saved) and the folder a new item goes to.
    Friend xmlItem As XmlElement
    Friend xmlFolder As XmlElement
    Friend dicValues As Dictionary(Of String, String)
    Friend lstUserProperties As List(Of UserProperty)
    Friend lstAttachments As List(Of Attachment)

    Friend Shared Function NewItem(ByVal mb As Mailbox, ByVal olType As OlItemType, ByVal xmlParent As XmlElement) As OutlookItem
        Select Case olType
            Case OlItemType.olMailItem
                NewItem = New MailItem
            Case OlItemType.olPostItem
                NewItem = New PostItem
            Case Else
                NewItem = New OutlookItem
        End Select
        NewItem.objMailbox = mb
        NewItem.intType = olType
        NewItem.xmlFolder = xmlParent
        NewItem.Load()
    End Function

    ''' <summary>
    ''' The item of an <item> element; its type follows its MessageClass, else its folder's type.
    ''' One object per item, as in Outlook, so every reference sees the same unsaved changes.
    ''' </summary>
    Friend Shared Function FromXml(ByVal mb As Mailbox, ByVal xmlNode As XmlElement) As OutlookItem
        Dim strClass As String = xmlNode.SelectSingleNode("MessageClass")?.InnerText

        If mb.dicItems.TryGetValue(xmlNode, FromXml) Then Exit Function
        FromXml = NewItem(mb, TypeOfClass(strClass, New MAPIFolder(mb, xmlNode.ParentNode).DefaultItemType), xmlNode.ParentNode)
        FromXml.xmlItem = xmlNode
        FromXml.Load()
        mb.dicItems.Add(xmlNode, FromXml)
    End Function

    Friend Shared Function TypeOfClass(ByVal strClass As String, ByVal olDefault As OlItemType) As OlItemType
        For intIndex As Integer = 0 To strClasses.Length - 1
            If (strClass & ".").StartsWith(strClasses(intIndex) & ".", StringComparison.OrdinalIgnoreCase) Then Return intIndex
        Next
        Return olDefault
    End Function

    ''' <summary>
    ''' Reads the values, user properties and attachments from the element (none for a new item).
    ''' </summary>
    Private Sub Load()
        dicValues = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        lstUserProperties = New List(Of UserProperty)
        lstAttachments = New List(Of Attachment)
        dicValues("MessageClass") = strClasses(intType)
        If xmlItem Is Nothing Then Exit Sub
        For Each xmlNode As XmlElement In xmlItem.SelectNodes("*")
            Select Case xmlNode.Name
                Case "user"
                    lstUserProperties.Add(New UserProperty(xmlNode.GetAttribute("name"), If(xmlNode.GetAttribute("type") = "", OlUserPropertyType.olText, CInt(xmlNode.GetAttribute("type"))), xmlNode.InnerText))
                Case "attachment"
                    lstAttachments.Add(New Attachment(Me, xmlNode.GetAttribute("file"), xmlNode.GetAttribute("cid")))
                Case Else
                    dicValues(xmlNode.Name) = xmlNode.InnerText
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The built-in properties of this item's type, each as Name:type.
    ''' </summary>
    Friend Function Fields() As String()
        Dim strFields As String = ""
        Select Case intType
            Case OlItemType.olMailItem
                strFields = ",To:1,CC:1,BCC:1,SenderName:1,SenderEmailAddress:1,ReceivedTime:5,SentOn:5,HTMLBody:1,FlagRequest:1,FlagStatus:3,UnRead:6"
            Case OlItemType.olPostItem
                strFields = ",SenderName:1,ReceivedTime:5,HTMLBody:1"
            Case OlItemType.olAppointmentItem
                strFields = ",Start:5,End:5,Location:1,AllDayEvent:6,BusyStatus:3,Organizer:1,RequiredAttendees:1"
            Case OlItemType.olTaskItem
                strFields = ",StartDate:5,DueDate:5,Status:3,Owner:1,Complete:6,DateCompleted:5"
            Case OlItemType.olContactItem
                strFields = ",FullName:1,FirstName:1,LastName:1,CompanyName:1,JobTitle:1,Email1Address:1,BusinessTelephoneNumber:1,MobileTelephoneNumber:1,Birthday:5"
            Case OlItemType.olJournalItem
                strFields = ",Type:1,Start:5,End:5,Duration:3,Companies:1"
        End Select
        Return Split(COMMON_FIELDS & strFields, ",")
    End Function

    ''' <summary>
    ''' The built-in field (Name:type) of that name in any case, or Nothing.
    ''' </summary>
    Private Function FindField(ByVal strName As String) As String
        For Each strField As String In Fields()
            If String.Compare(Split(strField, ":")(0), strName, True) = 0 Then Return strField
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A stored value as its type: dates (unset: 1/1/4501), numbers, yes/no, or text.
    ''' </summary>
    Friend Shared Function FromText(ByVal strValue As String, ByVal olType As OlUserPropertyType) As Object
        Select Case olType
            Case OlUserPropertyType.olDateTime
                If strValue = "" Then Return #1/1/4501#
                Return Date.Parse(strValue, CultureInfo.InvariantCulture)
            Case OlUserPropertyType.olNumber
                If strValue = "" Then Return 0
                Return Integer.Parse(strValue, CultureInfo.InvariantCulture)
            Case OlUserPropertyType.olYesNo
                Return strValue = "true"
        End Select
        Return strValue
    End Function

    Friend Shared Function ToText(ByVal objValue As Object) As String
        If TypeOf objValue Is Date Then Return CDate(objValue).ToString("s")
        If TypeOf objValue Is Boolean Then Return If(objValue, "true", "false")
        Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
        Dim strField As String = FindField(binder.Name)
        If strField Is Nothing Then Return False
        Dim strName As String = Split(strField, ":")(0)
        result = FromText(If(dicValues.ContainsKey(strName), dicValues(strName), ""), CInt(Split(strField, ":")(1)))
        Return True
    End Function

    Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
        Dim strField As String = FindField(binder.Name)
        If strField Is Nothing Then Return False
        dicValues(Split(strField, ":")(0)) = ToText(value)
        Return True
    End Function

    Public ReadOnly Property ItemProperties() As ItemProperties
        Get
            Return New ItemProperties(Me)
        End Get
    End Property

    Public ReadOnly Property UserProperties() As UserProperties
        Get
            Return New UserProperties(Me)
        End Get
    End Property

    Public ReadOnly Property Attachments() As Attachments
        Get
            Return New Attachments(Me)
        End Get
    End Property

    ''' <summary>
    ''' The item as an element of the mailbox file.
    ''' </summary>
    Private Function ToXml() As XmlElement
        Dim xmlNew As XmlElement = objMailbox.objDoc.CreateElement("item")
        Dim xmlChild As XmlElement

        xmlNew.SetAttribute("id", If(xmlItem Is Nothing, Mailbox.NewID(), xmlItem.GetAttribute("id")))
        For Each strName As String In dicValues.Keys
            xmlChild = xmlNew.AppendChild(objMailbox.objDoc.CreateElement(strName))
            If dicValues(strName) <> "" Then xmlChild.InnerText = dicValues(strName)
        Next
        For Each objProperty As UserProperty In lstUserProperties
            xmlChild = xmlNew.AppendChild(objMailbox.objDoc.CreateElement("user"))
            xmlChild.SetAttribute("name", objProperty.Name)
            xmlChild.SetAttribute("type", CInt(objProperty.Type))
            If objProperty.strValue <> "" Then xmlChild.InnerText = objProperty.strValue
        Next
        For Each objAttachment As Attachment In lstAttachments
            xmlChild = xmlNew.AppendChild(objMailbox.objDoc.CreateElement("attachment"))
            xmlChild.SetAttribute("file", objAttachment.strFile)
            If objAttachment.strContentID <> "" Then xmlChild.SetAttribute("cid", objAttachment.strContentID)
        Next
        Return xmlNew
    End Function

    ''' <summary>
    ''' Writes the item to the mailbox file; a new item goes to the folder it was added to or the
    ''' default folder of its type. Raises when the item is gone or the file cannot be written.
    ''' </summary>
    Public Sub Save()
        Dim xmlNew As XmlElement = ToXml()

        If xmlItem Is Nothing Then
            If xmlFolder Is Nothing Then
                Dim olFolders() As OlDefaultFolders = {OlDefaultFolders.olFolderInbox, OlDefaultFolders.olFolderCalendar, OlDefaultFolders.olFolderContacts, OlDefaultFolders.olFolderTasks, OlDefaultFolders.olFolderJournal, 0, OlDefaultFolders.olFolderInbox}
                xmlFolder = New [NameSpace](objMailbox).GetDefaultFolder(olFolders(intType)).xmlFolder
            End If
            xmlFolder.AppendChild(xmlNew)
        Else
            If xmlItem.ParentNode Is Nothing Then Throw New Exception("The item has been deleted.")
            xmlItem.ParentNode.ReplaceChild(xmlNew, xmlItem)
            objMailbox.dicItems.Remove(xmlItem)
        End If
        xmlItem = xmlNew
        objMailbox.dicItems.Add(xmlItem, Me)
        objMailbox.Write()
    End Sub

    ''' <summary>
    ''' Removes a saved item from the mailbox file (there is no Deleted Items folder).
    ''' </summary>
    Public Sub Delete()
        If xmlItem Is Nothing OrElse xmlItem.ParentNode Is Nothing Then Exit Sub
        xmlItem.ParentNode.RemoveChild(xmlItem)
        objMailbox.Write()
    End Sub

    ''' <summary>
    ''' There is no .msg format here: the file gets the item's XML element.
    ''' </summary>
    Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As OlSaveAsType = OlSaveAsType.olMSG)
        File.WriteAllText(Path, ToXml().OuterXml)
    End Sub

    ''' <summary>
    ''' Closing drops the unsaved changes.
    ''' </summary>
    Public Sub Close(ByVal SaveMode As OlInspectorClose)
        Load()
    End Sub

    ''' <summary>
    ''' No inspector window is shown.
    ''' </summary>
    Public Sub Display()
    End Sub
End Class
