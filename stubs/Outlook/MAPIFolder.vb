' Stand-in for Microsoft Outlook's interop assembly: folders and their Folders and Items
' collections, over the <store> and <folder> elements of the mailbox file.
Imports System.Xml

''' <summary>
''' MAPIFolder wraps one store or folder element, and Folders and Items read that element's children
''' again on every call, so they reflect the file as it stands; Items.Add ties a new item to this
''' folder's element, where its Save appends it.
''' </summary>
Public Class MAPIFolder
    Friend objMailbox As Mailbox
    Friend xmlFolder As XmlElement

    Friend Sub New(ByVal mb As Mailbox, ByVal xmlNode As XmlElement)
        objMailbox = mb
        xmlFolder = xmlNode
    End Sub

    Public ReadOnly Property EntryID() As String
        Get
            Return xmlFolder.GetAttribute("id")
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return xmlFolder.GetAttribute("name")
        End Get
    End Property

    ''' <summary>
    ''' "\\Store\Folder\Subfolder".
    ''' </summary>
    Public ReadOnly Property FolderPath() As String
        Get
            If xmlFolder.Name = "store" Then Return "\\" & Name
            Return New MAPIFolder(objMailbox, xmlFolder.ParentNode).FolderPath & "\" & Name
        End Get
    End Property

    ''' <summary>
    ''' The "itemtype" attribute (e.g. olAppointmentItem); without it, the type of the default
    ''' folder the "default" attribute names; otherwise mail.
    ''' </summary>
    Public ReadOnly Property DefaultItemType() As OlItemType
        Get
            If xmlFolder.GetAttribute("itemtype") <> "" Then
                Return [Enum].Parse(GetType(OlItemType), xmlFolder.GetAttribute("itemtype"))
            End If
            Select Case xmlFolder.GetAttribute("default")
                Case "olFolderCalendar"
                    Return OlItemType.olAppointmentItem
                Case "olFolderContacts"
                    Return OlItemType.olContactItem
                Case "olFolderJournal"
                    Return OlItemType.olJournalItem
                Case "olFolderTasks"
                    Return OlItemType.olTaskItem
            End Select
            Return OlItemType.olMailItem
        End Get
    End Property

    Public ReadOnly Property Items() As Items
        Get
            Return New Items(Me)
        End Get
    End Property

    Public ReadOnly Property Folders() As Folders
        Get
            Return New Folders(objMailbox, xmlFolder)
        End Get
    End Property
End Class

''' <summary>
''' Subfolders, by name.
''' </summary>
Public Class Folders
    Implements IEnumerable
    Private objMailbox As Mailbox
    Private xmlParent As XmlElement

    Friend Sub New(ByVal mb As Mailbox, ByVal xmlNode As XmlElement)
        objMailbox = mb
        xmlParent = xmlNode
    End Sub

    Private Function List() As List(Of MAPIFolder)
        List = New List(Of MAPIFolder)
        For Each xmlNode As XmlNode In xmlParent.ChildNodes
            If xmlNode.Name = "store" Or xmlNode.Name = "folder" Then List.Add(New MAPIFolder(objMailbox, xmlNode))
        Next
    End Function

    ''' <summary>
    ''' Only a name is looked up here, unlike Outlook, whose Folders.Item also takes a 1-based
    ''' index.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As MAPIFolder
        Get
            For Each objFolder As MAPIFolder In List()
                If String.Compare(objFolder.Name, Name, True) = 0 Then Return objFolder
            Next
            Throw New Exception("The folder '" & Name & "' could not be found.")
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class

''' <summary>
''' The items of a folder, 1-based; enumeration runs over the items as they were when it began.
''' </summary>
Public Class Items
    Implements IEnumerable
    Private objFolder As MAPIFolder

    Friend Sub New(ByVal oufFolder As MAPIFolder)
        objFolder = oufFolder
    End Sub

    Private Function List() As List(Of Object)
        List = New List(Of Object)
        For Each xmlNode As XmlElement In objFolder.xmlFolder.SelectNodes("item")
            List.Add(OutlookItem.FromXml(objFolder.objMailbox, xmlNode))
        Next
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return objFolder.xmlFolder.SelectNodes("item").Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            Return OutlookItem.FromXml(objFolder.objMailbox, objFolder.xmlFolder.SelectNodes("item")(Index - 1))
        End Get
    End Property

    ''' <summary>
    ''' A new unsaved item of the given message class (it must start with "IPM.").
    ''' </summary>
    Public Function Add(ByVal Type As String) As Object
        ' Outlook's Items.Add also takes an OlItemType or no type at all; this stub needs a
        ' message class.
        If Not Type.StartsWith("IPM.", StringComparison.OrdinalIgnoreCase) Then
            Throw New Exception("The message class '" & Type & "' is not valid.")
        End If
        Add = OutlookItem.NewItem(objFolder.objMailbox, OutlookItem.TypeOfClass(Type, objFolder.DefaultItemType), objFolder.xmlFolder)
        Add.MessageClass = Type
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class
