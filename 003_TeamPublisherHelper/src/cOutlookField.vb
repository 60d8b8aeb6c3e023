' Describes Outlook fields (name, type, user-defined flag, mapped SharePoint field) and keeps them
' in a dictionary keyed by field name. FromString parses "name;type;userdefined[;sharepoint]"
' records separated by ":". ToStringValues writes the first three of those parts back. ToArray
' exports the dictionary as a four-column grid for display.
Imports TeamPublisherHelper.modErrorHandling
Imports TeamPublisherHelper.mOutlookCode
Imports TeamPublisherHelper.mOutlookSupportedFields

Public Class cOutlookField
    Public FieldName As String
    Public FieldType As Long
    Public UserDefined As Boolean
    Public SharePointField As String

    ' Field types beyond Outlook's OlUserPropertyType values, as mOutlookSupportedFields.GetDataType reads them.
    Public Enum TypeConstants
        DateInternal = 5
        Choice = 2000000
        MultiLineText = 1000000
    End Enum
End Class
''' <summary>
''' Keys are field names; the first record with a given name wins.
''' </summary>
Public Class cOutlookFields
    Public dicList As Dictionary(Of String, cOutlookField)

    Sub New()
        dicList = New Dictionary(Of String, cOutlookField)
    End Sub

    Public Function ToArray() As Object
        Dim intCount As Integer
        On Error GoTo L0
        ' One row per dictionary entry with four columns; an empty dictionary gives bounds (-1,
        ' 3), which is an array with no rows.
        Dim objArray As Object = New Object(dicList.Count - 1, 3) {}
        For Each objOFField As cOutlookField In dicList.Values
            If Not objOFField Is Nothing Then
                With objOFField
                    objArray(intCount, 0) = .FieldName
                    objArray(intCount, 1) = GetDataType(.FieldType)
                    ' Negating the Boolean turns True into 1 and False into 0 before it is passed
                    ' to GetBoolean.
                    objArray(intCount, 2) = GetBoolean(-.UserDefined)
                    objArray(intCount, 3) = .SharePointField
                    intCount = intCount + 1
                End With
            End If
        Next
        ToArray = objArray
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSPFields.ToArray")

    End Function
    ''' <summary>
    ''' Adds to the existing dictionary without clearing it, so entries from earlier calls are kept.
    ''' </summary>
    Sub FromString(ByVal StringToParse As String)
        On Error GoTo L0
        Dim objOFField As cOutlookField
        Dim objArray As Object = Split(StringToParse, ":")
        For Each objFieldRecord As Object In objArray
            Dim objFields As Object = Split(objFieldRecord, ";")
            objOFField = New cOutlookField
            With objOFField
                .FieldName = objFields(0)
                ' Parts after the name are optional; a missing type, flag or SharePoint field is
                ' skipped. This handler stays active for the rest of the method, including later
                ' records.
                On Error Resume Next
                .FieldType = objFields(1)
                .UserDefined = objFields(2)
                .SharePointField = objFields(3)
                Err.Clear()
            End With
            ' When a name appears twice, the first record is kept.
            If Not dicList.ContainsKey(objOFField.FieldName) Then
                dicList.Add(objOFField.FieldName, objOFField)
            End If
        Next
L1:
        objOFField = Nothing
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookFields.SetString")

    End Sub
    ''' <summary>
    ''' Writes name, type and 1 or 0 for UserDefined, joined by ";", with records joined by ":";
    ''' SharePointField is not written. For example, "Mileage;1;1" reads back through FromString as
    ''' UserDefined True.
    ''' </summary>
    Function ToStringValues() As String
        Dim strDictionary As String
        Dim strText As String = ""
        Dim objOFField As cOutlookField
        On Error GoTo L0
        If dicList.Count > 0 Then
            For Each objOFField In dicList.Values
                If Not objOFField Is Nothing Then
                    With objOFField
                        strDictionary = .FieldName & ";"
                        strDictionary &= .FieldType & ";"
                        strDictionary &= -.UserDefined
                        If strText <> "" Then
                            strText &= ":" & strDictionary
                        Else
                            strText = strDictionary
                        End If
                    End With
                End If
            Next
        End If
L1:
        objOFField = Nothing
        ToStringValues = strText
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cOutlookFields.ToString")
    End Function
    ''' <summary>
    ''' The comparison ignores case; any other name returns the default False.
    ''' </summary>
    Private Function IsBodyField(ByVal strFieldName As String) As Boolean
        If LCase(strFieldName) = "body" Or LCase(strFieldName) = "htmlbody" Then
            IsBodyField = True
        End If
    End Function
    Sub LoadHelpdeskFields()
        On Error GoTo L0
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookFields.LoadTaskFields")
    End Sub
End Class
