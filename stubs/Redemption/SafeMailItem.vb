' Stand-in for the Outlook Redemption library's SafeMailItem: a wrapper that reads an Outlook item
' without Outlook's security prompts. Here it passes straight through to the Outlook stand-in's
' item (late-bound), so a change made through it, such as deleting an attachment, is the item's.

<System.Runtime.InteropServices.ProgId("Redemption.SafeMailItem")>
Public Class SafeMailItem
    ''' <summary>
    ''' The Outlook item wrapped.
    ''' </summary>
    Public Item As Object

    Public ReadOnly Property Body() As String
        Get
            Return Item.Body
        End Get
    End Property

    Public ReadOnly Property HTMLBody() As String
        Get
            Return Item.HTMLBody
        End Get
    End Property

    ''' <summary>
    ''' The item's own attachments (FileName, Fields, SaveAsFile, Delete).
    ''' </summary>
    Public ReadOnly Property Attachments() As Object
        Get
            Return Item.Attachments
        End Get
    End Property

    Public Sub SaveAs(ByVal Path As String, ByVal Type As Object)
        Item.SaveAs(Path, Type)
    End Sub
End Class
