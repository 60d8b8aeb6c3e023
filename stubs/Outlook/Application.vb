' Stand-in for Microsoft Outlook (the host program) as its interop assembly shows it: the
' application, its MAPI namespace and the mailbox behind them. There is no MAPI store: the mailbox
' is one XML file named by the environment variable TPS_OUTLOOK_MAILBOX (format in
' sample-mailbox.xml), read when the namespace is first asked for and written by every Save and
' Delete.
Imports System.IO
Imports System.Xml

<System.Runtime.InteropServices.ProgId("Outlook.Application")>
Public Class Application
    Private objNameSpace As [NameSpace]

    Public ReadOnly Property Version() As String
        Get
            Return "12.0.0.0"
        End Get
    End Property

    ''' <summary>
    ''' The one namespace ("MAPI"); its mailbox file is read on the first call.
    ''' </summary>
    Public Function GetNamespace(ByVal Type As String) As [NameSpace]
        If objNameSpace Is Nothing Then
            objNameSpace = New [NameSpace](New Mailbox)
        End If
        Return objNameSpace
    End Function

    ''' <summary>
    ''' A new unsaved item; Save puts it in the default folder of its type.
    ''' </summary>
    Public Function CreateItem(ByVal ItemType As OlItemType) As Object
        Return OutlookItem.NewItem(GetNamespace("MAPI").objMailbox, ItemType, Nothing)
    End Function

    Public Function ActiveExplorer() As Explorer
        Return New Explorer(GetNamespace("MAPI"))
    End Function
End Class

''' <summary>
''' The main window; it shows the folder whose EntryID is in TPS_OUTLOOK_CURRENT_FOLDER, else the Inbox.
''' </summary>
Public Class Explorer
    Private objNameSpace As [NameSpace]

    Friend Sub New(ByVal ns As [NameSpace])
        objNameSpace = ns
    End Sub

    Public ReadOnly Property CurrentFolder() As MAPIFolder
        Get
            Dim strEntryID As String = Environment.GetEnvironmentVariable("TPS_OUTLOOK_CURRENT_FOLDER")
            If strEntryID <> "" Then Return objNameSpace.GetFolderFromID(strEntryID)
            Return objNameSpace.GetDefaultFolder(OlDefaultFolders.olFolderInbox)
        End Get
    End Property
End Class

Public Class Recipient
    Public ReadOnly Property Name() As String
    Friend Sub New(ByVal strName As String)
        Name = strName
    End Sub
End Class

Public Class [NameSpace]
    Friend objMailbox As Mailbox

    Friend Sub New(ByVal mb As Mailbox)
        objMailbox = mb
    End Sub

    ''' <summary>
    ''' The user named by the mailbox element's "user" attribute.
    ''' </summary>
    Public ReadOnly Property CurrentUser() As Recipient
        Get
            Return New Recipient(objMailbox.objDoc.DocumentElement.GetAttribute("user"))
        End Get
    End Property

    ''' <summary>
    ''' The root folders of the stores.
    ''' </summary>
    Public ReadOnly Property Folders() As Folders
        Get
            Return New Folders(objMailbox, objMailbox.objDoc.DocumentElement)
        End Get
    End Property

    ''' <summary>
    ''' The folder whose "default" attribute names f, e.g. default="olFolderInbox".
    ''' </summary>
    Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
        Dim xmlFolder As XmlElement = objMailbox.objDoc.SelectSingleNode("//folder[@default='" & FolderType.ToString() & "']")
        If xmlFolder Is Nothing Then Throw New Exception("The mailbox has no " & FolderType.ToString() & " folder.")
        Return New MAPIFolder(objMailbox, xmlFolder)
    End Function

    Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As String = "") As MAPIFolder
        Dim xmlFolder As XmlElement = objMailbox.FindByID(EntryIDFolder, EntryIDStore)
        If xmlFolder Is Nothing OrElse xmlFolder.Name = "item" Then Throw New Exception("The folder could not be found.")
        Return New MAPIFolder(objMailbox, xmlFolder)
    End Function

    ''' <summary>
    ''' The item's class follows its MessageClass, so a non-mail item is no MailItem.
    ''' </summary>
    Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As String = "") As Object
        Dim xmlItem As XmlElement = objMailbox.FindByID(EntryIDItem, EntryIDStore)
        If xmlItem Is Nothing OrElse xmlItem.Name <> "item" Then Throw New Exception("The item could not be found.")
        Return OutlookItem.FromXml(objMailbox, xmlItem)
    End Function

    ''' <summary>
    ''' A modal tree of the folders; Nothing on Cancel.
    ''' </summary>
    Public Function PickFolder() As MAPIFolder
        Dim frmPick As New Form
        Dim tvwFolders As New TreeView
        Dim cmdOK As New Button
        Dim cmdCancel As New Button
        Dim objPicked As MAPIFolder = Nothing

        frmPick.Text = "Select Folder"
        frmPick.Size = New Drawing.Size(320, 380)
        frmPick.StartPosition = FormStartPosition.CenterScreen
        tvwFolders.SetBounds(8, 8, 290, 290)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.SetBounds(142, 306, 75, 25)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.SetBounds(223, 306, 75, 25)
        frmPick.Controls.AddRange(New Control() {tvwFolders, cmdOK, cmdCancel})
        frmPick.AcceptButton = cmdOK
        frmPick.CancelButton = cmdCancel
        AddNodes(tvwFolders.Nodes, Folders)
        tvwFolders.ExpandAll()
        ' The selection is kept as it is made: the tree may drop it when the form closes.
        AddHandler tvwFolders.AfterSelect, Sub(sender As Object, e As TreeViewEventArgs) objPicked = e.Node.Tag

        PickFolder = Nothing
        If frmPick.ShowDialog() = DialogResult.OK Then
            PickFolder = objPicked
        End If
        frmPick.Dispose()
    End Function

    Private Sub AddNodes(ByVal nodes As TreeNodeCollection, ByVal objFolders As Folders)
        For Each objFolder As MAPIFolder In objFolders
            Dim nodFolder As TreeNode = nodes.Add(objFolder.Name)
            nodFolder.Tag = objFolder
            AddNodes(nodFolder.Nodes, objFolder.Folders)
        Next
    End Sub
End Class

''' <summary>
''' The mailbox file: stores, folders and items as XML elements, with attachment files named
''' relative to it.
''' </summary>
Friend Class Mailbox
    Friend strPath As String
    Friend objDoc As New XmlDocument
    ' The item objects made so far, by their element.
    Friend dicItems As New Dictionary(Of XmlElement, OutlookItem)

    Friend Sub New()
        strPath = Environment.GetEnvironmentVariable("TPS_OUTLOOK_MAILBOX")
        If String.IsNullOrEmpty(strPath) Then Throw New Exception("TPS_OUTLOOK_MAILBOX names no mailbox file.")
        objDoc.Load(strPath)
        ' Elements written without an id get one, kept once the file is next written.
        For Each xmlNode As XmlElement In objDoc.SelectNodes("//store|//folder|//item")
            If xmlNode.GetAttribute("id") = "" Then xmlNode.SetAttribute("id", NewID())
        Next
    End Sub

    Friend Shared Function NewID() As String
        Return Guid.NewGuid().ToString("N").ToUpper()
    End Function

    Friend Sub Write()
        objDoc.Save(strPath)
    End Sub

    ''' <summary>
    ''' The store, folder or item with that id; with a store id, only within that store.
    ''' </summary>
    Friend Function FindByID(ByVal strID As String, ByVal strStoreID As String) As XmlElement
        Dim xmlFound As XmlElement = objDoc.SelectSingleNode("//*[@id='" & strID & "']")
        If xmlFound Is Nothing Or strStoreID = "" Then Return xmlFound
        If StoreOf(xmlFound).GetAttribute("id") <> strStoreID Then Return Nothing
        Return xmlFound
    End Function

    Friend Function StoreOf(ByVal xmlNode As XmlElement) As XmlElement
        Do Until xmlNode.Name = "store"
            xmlNode = xmlNode.ParentNode
        Loop
        Return xmlNode
    End Function

    ''' <summary>
    ''' A file name as given in the mailbox, relative to the mailbox file's folder.
    ''' </summary>
    Friend Function FullPath(ByVal strFile As String) As String
        Return Path.Combine(Path.GetDirectoryName(Path.GetFullPath(strPath)), strFile)
    End Function
End Class
