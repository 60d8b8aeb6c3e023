''' <summary>
''' The columns of a SharePoint list that Outlook fields may be mapped to, keyed by internal name.
''' </summary>
Public Class cSharePointFields
    Public dicList As New Dictionary(Of String, cSharePointField)

    ''' <summary>
    ''' The captions offered for an Outlook field of the given data type (mapping grid column 2),
    ''' separated by Chr(9) and ending with CONST_NEW_FIELD. Text and Note fields take any value;
    ''' other fields only the values of their equivalent type (e.g. DateTime for "Date/Time").
    ''' "Note" values are offered Note fields only. The Outlook field name does not change the list.
    ''' </summary>
    Public Function ToDropDownList(ByVal strDataType As String, ByVal strOutlookField As String) As String
        On Error GoTo L0
        Dim objField As cSharePointField
        Dim strList As String = ""
        Dim strEquivalentType As String = GetEquivalentSharePointDataType(strDataType)

        For Each objField In dicList.Values
            If objField.FieldType = "Note" Or (strDataType <> "Note" And (objField.FieldType = "Text" Or objField.FieldType = strEquivalentType)) Then
                strList = strList & objField.Caption & Chr(9)
            End If
        Next
        ToDropDownList = strList & CONST_NEW_FIELD
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSharePointFields.ToDropDownList")
    End Function

    ''' <summary>
    ''' The internal name of the field with this caption, "" when there is none.
    ''' </summary>
    Public Function GetSharePointFieldName(ByVal strCaption As String) As String
        Dim objField As cSharePointField

        GetSharePointFieldName = ""
        For Each objField In dicList.Values
            If objField.Caption = strCaption Then
                GetSharePointFieldName = objField.Name
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' True when the field is a Note field, the only kind several Outlook fields may be mapped to.
    ''' </summary>
    Public Function IsNoteField(ByVal strName As String) As Boolean
        IsNoteField = dicList.ContainsKey(strName) AndAlso dicList(strName).FieldType = "Note"
    End Function
End Class
