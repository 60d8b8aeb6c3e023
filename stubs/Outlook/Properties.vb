' Stand-in for Microsoft Outlook's interop assembly: an item's ItemProperties, UserProperties and
' Attachments, working on the item's values until the item is saved.
Imports System.IO

''' <summary>
''' The built-in properties of the item's type, then its user properties; 0-based.
''' </summary>
Public Class ItemProperties
    Private lstProperties As New List(Of ItemProperty)

    Friend Sub New(ByVal objItem As OutlookItem)
        For Each strField As String In objItem.Fields()
            lstProperties.Add(New ItemProperty(Split(strField, ":")(0), CInt(Split(strField, ":")(1)), False))
        Next
        For Each objProperty As UserProperty In objItem.lstUserProperties
            lstProperties.Add(New ItemProperty(objProperty.Name, objProperty.Type, True))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return lstProperties.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As ItemProperty
        Get
            Return lstProperties(Index)
        End Get
    End Property
End Class

Public Class ItemProperty
    Public ReadOnly Property Name() As String
    Public ReadOnly Property Type() As OlUserPropertyType
    Public ReadOnly Property IsUserProperty() As Boolean

    Friend Sub New(ByVal strName As String, ByVal olType As OlUserPropertyType, ByVal blnUser As Boolean)
        Name = strName
        Type = olType
        IsUserProperty = blnUser
    End Sub
End Class

Public Class UserProperties
    Private objItem As OutlookItem

    Friend Sub New(ByVal objParent As OutlookItem)
        objItem = objParent
    End Sub

    ''' <summary>
    ''' The user property of that name in any case, or Nothing.
    ''' </summary>
    Public Function Find(ByVal Name As String) As UserProperty
        Return objItem.lstUserProperties.Find(Function(p) String.Compare(p.Name, Name, True) = 0)
    End Function

    ''' <summary>
    ''' A new empty user property; the folder keeps no field list, so AddToFolderFields does nothing.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Boolean = True) As UserProperty
        Add = New UserProperty(Name, Type, "")
        objItem.lstUserProperties.Add(Add)
    End Function
End Class

Public Class UserProperty
    Public ReadOnly Property Name() As String
    Public ReadOnly Property Type() As OlUserPropertyType
    Friend strValue As String

    Friend Sub New(ByVal strName As String, ByVal olType As OlUserPropertyType, ByVal strText As String)
        Name = strName
        Type = olType
        strValue = strText
    End Sub

    Public Property Value() As Object
        Get
            Return OutlookItem.FromText(strValue, Type)
        End Get
        Set(ByVal objValue As Object)
            strValue = OutlookItem.ToText(objValue)
        End Set
    End Property
End Class

''' <summary>
''' As in Outlook, Item is 1-based and enumeration walks the live collection by index, so a delete
''' inside a For Each moves the next attachment into the place just read.
''' </summary>
Public Class Attachments
    Implements IEnumerable
    Private objItem As OutlookItem

    Friend Sub New(ByVal objParent As OutlookItem)
        objItem = objParent
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return objItem.lstAttachments.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Attachment
        Get
            Return objItem.lstAttachments(Index - 1)
        End Get
    End Property

    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim intIndex As Integer = 1
        Do While intIndex <= Count
            Yield Item(intIndex)
            intIndex += 1
        Loop
    End Function
End Class

''' <summary>
''' An attachment: a file named relative to the mailbox file, and the content id an HTML body
''' refers to as cid: (PR_ATTACH_CONTENT_ID).
''' </summary>
Public Class Attachment
    Private Const PR_ATTACH_CONTENT_ID As Integer = &H3712001E
    Private objItem As OutlookItem
    Friend strFile As String
    Friend strContentID As String

    Friend Sub New(ByVal objParent As OutlookItem, ByVal strFileName As String, ByVal strCID As String)
        objItem = objParent
        strFile = strFileName
        strContentID = strCID
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return Path.GetFileName(strFile)
        End Get
    End Property

    ''' <summary>
    ''' A MAPI property by its tag; only the content id is kept.
    ''' </summary>
    Public Function Fields(ByVal PropTag As Integer) As Object
        If PropTag = PR_ATTACH_CONTENT_ID Then Return strContentID
        Return Nothing
    End Function

    Public Sub SaveAsFile(ByVal Path As String)
        File.Copy(objItem.objMailbox.FullPath(strFile), Path, True)
    End Sub

    Public Sub Delete()
        objItem.lstAttachments.Remove(Me)
    End Sub
End Class
