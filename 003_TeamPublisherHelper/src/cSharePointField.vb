''' <summary>
''' One column of a SharePoint list, read from a Field node of the list's schema.
''' </summary>
Public Class cSharePointField
    ' Internal name, the key of mappings
    Public Name As String
    ' Display name, shown in the mapping grid
    Public Caption As String
    Public FieldType As String
    Public Hidden As Boolean
    Public bReadOnly As Boolean

    ''' <summary>
    ''' Reads Name, DisplayName and Type; Hidden and ReadOnly are True only when "TRUE".
    ''' </summary>
    Public Sub FromXML(ByVal objNode As Xml.XmlNode)
        On Error GoTo L0
        Dim objField As Xml.XmlElement = objNode

        Name = objField.GetAttribute("Name")
        Caption = objField.GetAttribute("DisplayName")
        FieldType = objField.GetAttribute("Type")
        Hidden = (UCase(objField.GetAttribute("Hidden")) = "TRUE")
        bReadOnly = (UCase(objField.GetAttribute("ReadOnly")) = "TRUE")
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointField.FromXML")
    End Sub
End Class
