' Stand-in for the Outlook Redemption library's SafeMailItem: a wrapper that reads an Outlook item
' without Outlook's security prompts. Here it passes straight through to the Outlook stand-in's
' item (late-bound), so a change made through it, such as deleting an attachment, is the item's.

<System.Runtime.InteropServices.ProgId("Redemption.SafeMailItem")>
Public Class SafeMailItem
    Private objItem As Object

    ''' <summary>
    ''' The Outlook item wrapped.
    ''' </summary>
    Public Property Item() As Object
        Get
            Return objItem
        End Get
        Set(ByVal objValue As Object)
            objItem = objValue
        End Set
    End Property

    Public Property Body() As String
        Get
            Return objItem.Body
        End Get
        Set(ByVal strValue As String)
            objItem.Body = strValue
        End Set
    End Property

    Public Property HTMLBody() As String
        Get
            Return objItem.HTMLBody
        End Get
        Set(ByVal strValue As String)
            objItem.HTMLBody = strValue
        End Set
    End Property

    ''' <summary>
    ''' The item's own attachments (FileName, Fields, SaveAsFile, Delete).
    ''' </summary>
    Public ReadOnly Property Attachments() As Object
        Get
            Return objItem.Attachments
        End Get
    End Property

    Public Sub SaveAs(ByVal Path As String, ByVal Type As Object)
        objItem.SaveAs(Path, Type)
    End Sub
End Class
