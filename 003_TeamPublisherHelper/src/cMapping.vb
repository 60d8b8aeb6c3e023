' Holds the mapping between Outlook field names and SharePoint field names, keyed by the Outlook
' field, with a text form of "Outlook;SharePoint" pairs joined by ":". FromString rebuilds the
' dictionary from that text, and ToStringText produces it again. The two Get functions translate
' in each direction.
Imports TeamPublisherHelper.modErrorHandling

Public Class cMapping
    Public OutlookField As String
    Public SharePointField As String
End Class

Public Class cMappings

    ' used for storing field mappings information between Outlook and selected SharePoint Library
    Public dicList As Dictionary(Of String, cMapping)


    Sub New()
        dicList = New Dictionary(Of String, cMapping)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the Outlook field has no mapping.
    ''' </summary>
    Public Function GetSharePointField(ByVal strOutlookField As String) As String
        On Error GoTo L0
        If dicList.ContainsKey(strOutlookField) Then
            Dim objMapping As cMapping = dicList.Item(strOutlookField)
            Return objMapping.SharePointField
        Else
            Return ""
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.GetSharePointField")
    End Function
    ''' <summary>
    ''' Scans the mappings in dictionary order and returns on the first mapping checked. A
    ''' SharePoint name of "ID" or "Created" returns that same name, unless the first mapping
    ''' checked maps it. An empty dictionary or no match returns Nothing.
    ''' </summary>
    Public Function GetOutlookField(ByVal strSharePointField As String) As String
        On Error GoTo L0

        For Each objMapping As cMapping In dicList.Values
            If objMapping.SharePointField = strSharePointField Then
                Return objMapping.OutlookField
            ElseIf strSharePointField = "ID" Then
                Return "ID"
            ElseIf strSharePointField = "Created" Then
                Return "Created"
            End If
        Next

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.GetOutlookField")
    End Function

    ''' <summary>
    ''' For example, Subject→Title and Body→Description become "Subject;Title:Body;Description"; the
    ''' ":" is added only between pairs, so an empty dictionary gives "".
    ''' </summary>
    Function ToStringText() As String
        Dim strDictionary As String = ""
        Dim strText As String = ""
        Dim objMapping As cMapping
        On Error GoTo L0
        If dicList.Count > 0 Then
            For Each objMapping In dicList.Values
                If Not objMapping Is Nothing Then
                    With objMapping
                        strDictionary = .OutlookField & ";"
                        strDictionary &= .SharePointField
                    End With
                    If strText <> "" Then
                        strText &= ":" & strDictionary
                    Else
                        strText = strDictionary
                    End If
                End If
            Next
        End If
L1:
        ToStringText = strText
        objMapping = Nothing
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cMappings.ToStringText")
    End Function

    Sub FromString(ByVal strFieldMappings As String)
        Dim objMapping As cMapping
        On Error GoTo L0

        ' The dictionary is replaced before the blank check, so blank input clears all existing
        ' mappings.
        dicList = New Dictionary(Of String, cMapping)

        If Trim(strFieldMappings) = "" Then Exit Sub

        ' Example String Would be:
        ' OutlookFieldName;SharePointField:SecondOutlookFieldName;SecondSharePointField

        Dim aryAllFields As Object = Split(strFieldMappings, ":")

        Dim intCounter As Long = 0

        For Each strPropertyMapping As Object In aryAllFields

            intCounter = intCounter + 1

            ' A part with no ";" has no second element, which raises and jumps to the handler;
            ' mappings added before that point remain.
            Dim aryMappingParts As Object = Split(strPropertyMapping, ";")

            objMapping = New cMapping
            With objMapping
                .OutlookField = aryMappingParts(0)
                .SharePointField = aryMappingParts(1)
            End With

            ' When an Outlook field appears twice, the first pair is kept and later ones are
            ' ignored.
            If Not dicList.ContainsKey(objMapping.OutlookField) Then
                dicList.Add(objMapping.OutlookField, objMapping)
            End If
        Next
        objMapping = Nothing
        Exit Sub
L0:
        ' The full input string is passed to the handler so the failing mapping text can be seen.
        subGlobalErrorHandler(Err.Description & vbCrLf & "Count=" & strFieldMappings, Err.Number, Erl, "cMappings.FromString")
    End Sub
End Class
