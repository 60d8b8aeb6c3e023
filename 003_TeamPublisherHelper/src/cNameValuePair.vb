' used for storing property and value information during import
' from SharePoint to Outlook
Public Class cNameValuePair
    Public FieldName As String
    ''' <summary>
    ''' Held as a string whatever the field's type.
    ''' </summary>
    Public FieldValue As String
    Public CID As String    ' Content ID
End Class
