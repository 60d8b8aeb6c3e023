''' <summary>
''' One Outlook item on its way to the selected configured list (objSelectedConfigureList):
''' FromItem takes the item and tells where it was published before, ToSharePoint sends its mapped
''' values, attachments and .msg to the list.
''' </summary>
Public Class cData
    Private objItem As Object

    ''' <summary>
    ''' Keeps the item for ToSharePoint. Returns its SharePoint ID when it was published to the
    ''' selected list's site, "0" when it was published to another site, "" when never published.
    ''' </summary>
    Public Function FromItem(ByVal ouiItem As Object) As String
        On Error GoTo L0

        Dim strID As String
        Dim strSite As String

        objItem = ouiItem

        strID = GetFieldValueFromItem(ouiItem, "SharePointItemID", vbString)
        strSite = GetFieldValueFromItem(ouiItem, "SharePointSite", vbString)

        If strID <> "" And LCase(strSite) <> LCase(objSelectedConfigureList.ListSiteURL) Then
            strID = "0"
        End If

        FromItem = strID

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cData.FromItem")
    End Function

    ''' <summary>
    ''' strMode is "New" or "Update" (of item strID; a vanished item is published anew). Field values
    ''' come from the list's mappings; several Outlook fields mapped to one (Note) field are joined
    ''' line by line. Returns the item's ID, "" on failure.
    ''' </summary>
    Public Function ToSharePoint(ByVal strMode As String, ByVal strID As String, ByVal blnCreateHTML As Boolean) As String
        On Error GoTo L0

        Dim dicFields As New Dictionary(Of String, cNameValuePair)
        Dim dicAttachments As New Dictionary(Of String, cNameValuePair)
        Dim objMapping As cMapping
        Dim objPair As cNameValuePair
        Dim objBodyPair As cNameValuePair = Nothing
        Dim objSafeItem As Object
        Dim strValue As String
        Dim strFolder As String
        Dim blnEmbeddedImage As Boolean
        Dim strReturn As String

        objSafeItem = GetSafeObject(objItem)

        For Each objMapping In objSelectedConfigureList.Mappings.dicList.Values
            If objMapping.OutlookField = "HTMLBody" And blnCreateHTML Then
                ' Embedded images point at the list's attachments, with **X** for the item ID.
                strValue = GetCaseBodyOptimizedForSharePoint(objSafeItem)
            Else
                strValue = GetItemValue(objMapping.OutlookField)
            End If

            If dicFields.ContainsKey(objMapping.SharePointField) Then
                objPair = dicFields(objMapping.SharePointField)
                objPair.FieldValue = objPair.FieldValue & vbCrLf & strValue
            Else
                objPair = New cNameValuePair
                objPair.FieldName = objMapping.SharePointField
                objPair.FieldValue = strValue
                dicFields.Add(objPair.FieldName, objPair)
            End If

            If objMapping.OutlookField = "HTMLBody" Then
                objBodyPair = objPair
            End If
        Next

        ' Attachments, embedded images and the .msg as objClientSettings says.
        strFolder = CopyAttachmentsToTicket(objSafeItem, dicAttachments)
        blnEmbeddedImage = ContainsEmbeddedImage(dicAttachments)

        strReturn = PerformSharePointOperation(strMode, dicFields, dicAttachments, strID)

        ' Once the ID is known, the body's image URLs get it in place of **X**.
        If strReturn <> "" And blnEmbeddedImage And Not objBodyPair Is Nothing Then
            UpdateCaseBodyInSharePoint(strReturn, objBodyPair, True)
        End If

        On Error Resume Next
        If strFolder <> "" Then
            My.Computer.FileSystem.DeleteDirectory(strFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        Err.Clear()

        ToSharePoint = strReturn

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cData.ToSharePoint")
    End Function

    ''' <summary>
    ''' The item's value of one Outlook field as SharePoint takes it: dates in SharePoint's format
    ''' ("" when unset), choice fields by label, bodies as plain text, user-defined fields as text; a
    ''' field the item lacks gives "".
    ''' </summary>
    Private Function GetItemValue(ByVal strField As String) As String
        Dim objValue As Object = Nothing
        Dim objChoices As Object

        On Error Resume Next
        If strField = "Body" Or strField = "HTMLBody" Then
            objValue = GetSafeBodyFromOutlookItem(objItem, True)
        Else
            objValue = CallByName(objItem, strField, CallType.Get)
        End If
        ' A name the item has no property for is a user-defined field.
        If Err.Number <> 0 Then
            Err.Clear()
            objValue = GetFieldValueFromItem(objItem, strField, vbString)
        End If

        On Error GoTo L0

        If TypeOf objValue Is Date Or (IsDateFieldOutlookInternal(strField) And IsDate(objValue)) Then
            If SafeDateStringValue(CDate(objValue)) = "" Then
                GetItemValue = ""
            Else
                GetItemValue = GetSharePointDate(CDate(objValue))
            End If
        ElseIf IsChoiceField(strField) And IsNumeric(objValue) Then
            ' The labels follow Outlook's values 1, 2, ... with 0 as the last label.
            objChoices = GetChoiceList(strField)
            If CInt(objValue) = 0 Then
                GetItemValue = objChoices(UBound(objChoices))
            Else
                GetItemValue = objChoices(CInt(objValue) - 1)
            End If
        Else
            GetItemValue = CStr(objValue)
        End If

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cData.GetItemValue")
    End Function

    ''' <summary>
    ''' The Outlook fields that are SharePoint Choice fields, as fMappings.IsChoiceDataType lists them.
    ''' </summary>
    Private Function IsChoiceField(ByVal strField As String) As Boolean
        Select Case LCase(strField)
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", "busystatus", "downloadstate", "status", "meetingstatus", "netmeetingtype", "gender", "selectedmailingaddress", "delegationstate", "ownership", "responsestatus", "recurrencestate"
                Return True
        End Select
    End Function
End Class
