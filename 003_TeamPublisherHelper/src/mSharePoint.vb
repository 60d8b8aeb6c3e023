' Builds the XML snippets used with the SharePoint Lists web service: field definitions for new
' columns, and Method batches that create, update or delete list items, with values encoded by
' fncAddField. Each item routine replaces the shared objSharePoint with a new
' cSharePointConnection and fills its site, list name and GUID from objSelectedConfigureList
' through AssignSharePointPathAndName. It then connects, sends one batch through UpdateListItems
' and reads the item ID or error code from the reply. Outlook attachments take a separate path:
' CopyAttachmentsToTicket saves them into a new temporary folder and records them in a dictionary
' keyed by file name, and PerformSharePointOperation later uploads the recorded files to the item
' and deletes the local copies. Most errors go to subGlobalErrorHandler with the routine's name,
' while file steps run under On Error Resume Next so that one failed file lets the loop go on.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Microsoft.Office.Interop.Outlook

Public Module mSharePoint
    Public Const CONST_NEW_FIELD As String = "[NEW LIST FIELD]"
	Public colCaseFields As cOutlookFields

    Public Const CONST_CONTAINS As String = "Contains"

    ''' <summary>
    ''' Format string for GetSharePointDate. In .NET custom date formats the letters T and Z are not
    ''' specifiers, so they are copied into the output as literal characters between the date and
    ''' time parts and at the end.
    ''' </summary>
    Public Const SHAREPOINT_DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"
    Public Const TTS_SETTINGS_LIST As String = "TeamPublisherSettings"

    Public UserName As String
    Public Password As String

    'Token in the body that is replaced with the case reference number
    Public Const CASE_ID_CID As String = "**X**"

	'-- Used for authentication
    Public RememberCredential As Boolean = False

    Public Cancelled As Boolean = False
    Public blnNotEnoughCredential As Boolean = False

    ''' <summary>
    ''' No return type is declared, so under Option Strict Off the function returns Object holding
    ''' the formatted string. The date is first turned into text and parsed back with the current
    ''' culture, then formatted.
    ''' </summary>
    Public Function GetSharePointDate(ByVal dtDate As Date)
        GetSharePointDate = DateTime.Parse(CStr(dtDate)).ToString(SHAREPOINT_DATE_FORMAT)
    End Function

    ''' <summary>
    ''' Asterisks stand in for double quotes while the string is built and are swapped in at the
    ''' end. As a result, an asterisk inside the name or type also becomes a quote. Example:
    ''' NewSharePointField("Cost", "Currency") gives &lt;Field Type="Currency"
    ''' DisplayName="Cost"/&gt;, with no Method wrapper, unlike NewFieldSP.
    ''' </summary>
    Public Function NewSharePointField(ByVal FieldName As String, ByVal DataType As String) As String

		Dim strBuffer As String

		strBuffer = "<Field Type=" & "*" & DataType & "*" & " DisplayName=*" & FieldName & "*/>"
		strBuffer = Replace(strBuffer, "*", """")
		NewSharePointField = strBuffer

	End Function

    ''' <summary>
    ''' Asks the mappings of the selected list configuration for the SharePoint column paired with
    ''' an Outlook field name. With no list selected, the result is an empty string. After an error
    ''' the handler runs and the function returns Nothing.
    ''' </summary>
    Public Function GetSharePointFieldName(ByVal strOutlookFieldName As String) As String

        On Error GoTo L0

        Dim strReturn As String = ""

        If Not objSelectedConfigureList Is Nothing Then
            strReturn = objSelectedConfigureList.Mappings.GetSharePointField(strOutlookFieldName)
        End If

        GetSharePointFieldName = strReturn

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetSharePointFieldName")

    End Function

    Public Function GetListViewURLRelative(ByVal strRawUrl As String) As String

        On Error GoTo L0

        ' Purpose: retrieve the relative address of a list

        Dim intLocation As Integer
        Dim strReturn As String = ""

        ' The search runs on a lowercased copy, so "/Lists/" and "/LISTS/" match too. InStr is
        ' 1-based and returns 0 when the text is not found.
        intLocation = InStr(LCase(strRawUrl), "/lists/")
        If intLocation > 0 Then
            ' Keeps everything from the slash before "lists". Example:
            ' "site/Lists/Cases/View.aspx" has length 26 and the match is at 5, so Right takes 26
            ' - 4 = 22 characters, giving "/Lists/Cases/View.aspx".
            strReturn = Microsoft.VisualBasic.Right(strRawUrl, Len(strRawUrl) - (intLocation - 1))
        End If
        ' Without a "/lists/" segment the whole input is used unchanged.
        If strReturn = "" Then
            strReturn = strRawUrl
        End If
        ' The result is lowercased in every successful case, including the unchanged input, so the
        ' example above returns "/lists/cases/view.aspx".
        GetListViewURLRelative = LCase(strReturn)
        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.GetListViewURLRelative")

    End Function

	''' <summary>
	''' Maps an Outlook type label to a SharePoint field type name. The match is case-sensitive,
	''' "Numeric" and "Integer" both map to "Number", and any label not listed returns an empty
	''' string.
	''' </summary>
	Public Function GetEquivalentSharePointDataType(ByVal strOutlookDataType As String) As String
		Dim strSPDataType As String = ""
		Select Case strOutlookDataType
			Case "Yes/No"
				strSPDataType = "Boolean"
			Case "Text"
				strSPDataType = "Text"
			Case "Date/Time"
				strSPDataType = "DateTime"
			Case "Numeric", "Integer"
				strSPDataType = "Number"
			Case "Currency"
				strSPDataType = "Currency"
			Case "Note"
				strSPDataType = "Note"
			Case "Choice"
				strSPDataType = "Choice"
			Case "User"
				strSPDataType = "User"
			Case "LookupMulti"
				strSPDataType = "LookupMulti"
		End Select

		GetEquivalentSharePointDataType = strSPDataType
	End Function

    Public Function ChoicesValuesSP(ByVal strName As String, ByVal strDisplayName As String, ByVal VarList As Object) As String

        ' Purpose: Adds new choice columns to the list.
        ' Inputs:
        '   strname:  the internal SharePoint name of the column. Avoid spaces by using the underscore "_".
        '   strdisplayname:   the label of the column.
        '   varlist:  the list of choices

        On Error GoTo L0

        Dim strReturnValue As String
        ' The attribute text is placed into the Field tag as it is, with asterisks still standing
        ' for quotes.
        Dim strMixedContent As String = "FillInChoice=*FALSE*"
        Dim strChoice As String

        ' The Method ID is fixed at 1, so the string holds a single method.
        strReturnValue = "<Method ID=*1*>"

        strReturnValue = strReturnValue & _
            "<Field Type=*Choice* Name=*" & strName & "* DisplayName=*" & strDisplayName & "* " & strMixedContent & " Required=*FALSE* FromBaseType=*TRUE*>"

        ' UBound returns -1 for an empty array, so an empty list leaves out the CHOICES block. A
        ' list of Nothing raises an error, which goes to the handler, and the function then
        ' returns Nothing.
        If UBound(VarList) <> -1 Then


            strReturnValue = strReturnValue & "<CHOICES>"
            For Each strChoice In VarList
                ' SecurityElement.Escape turns <, >, &, quotes and apostrophes in each choice into
                ' entities. An asterisk in a choice is not escaped, so the final Replace turns it
                ' into a quote as well.
                strReturnValue = strReturnValue & "<CHOICE>" & System.Security.SecurityElement.Escape(strChoice) & "</CHOICE>"
            Next
            strReturnValue = strReturnValue & "</CHOICES>"
        End If

        strReturnValue = strReturnValue & "</Field></Method>"

        ' Example: ChoicesValuesSP("Status", "Status", {"Open", "Closed"}) gives <Method
        ' ID="1"><Field Type="Choice" Name="Status" DisplayName="Status" FillInChoice="FALSE"
        ' Required="FALSE"
        ' FromBaseType="TRUE"><CHOICES><CHOICE>Open</CHOICE><CHOICE>Closed</CHOICE></CHOICES></Field></Method>.
        ChoicesValuesSP = Replace(strReturnValue, "*", """")

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.ChoicesValuesSP")
    End Function

    Public Function NoteFieldRTF(ByVal strName As String, ByVal strDisplayName As String) As String

        ' Purpose: Adds new note columns to the list.
        ' Inputs:
        '   strname => the internal SharePoint name of the column. Avoid spaces by using the underscore "_".
        '   strdisplayname => the label of the column.

        On Error GoTo L0

        Dim strReturnValue As String

        strReturnValue = "<Method ID=*1*>"

        ' Always a full-HTML rich text note with 10 lines that is not required. The name and
        ' display name are inserted without escaping.
        strReturnValue = strReturnValue & _
            "<Field Type=*Note* Name=*" & strName & "* DisplayName=*" & strDisplayName & "* RichText=*TRUE* RichTextMode=*FullHtml* NumLines=*10* Required=*FALSE* FromBaseType=*TRUE* />"
        strReturnValue = strReturnValue & "</Method>"
        NoteFieldRTF = Replace(strReturnValue, "*", """")

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.NoteFieldRTF")

    End Function


    Public Function LookUpFieldMultipleValues(ByVal strName As String, ByVal strDisplayName As String) As String

        ' Purpose: Adds new lookup columns to the list.
        ' Inputs:
        '   strName => the internal SharePoint name of the column. Avoid spaces by using the underscore "_".
        '   strdisplayname => the label of the column.

        On Error GoTo L0

        Dim strReturnValue As String
        Dim strTitle As String

        strReturnValue = "<Method ID=*1*>"
        ' The lookup shows the column mapped from the Outlook "Subject" field. When no list
        ' configuration is selected, this is an empty string and ShowField is written empty.
        strTitle = GetSharePointFieldName("Subject")

        ' List="Self" points the lookup at the list that receives the field, and Mult="TRUE"
        ' allows several items to be picked. StaticName is set equal to Name.
        strReturnValue = strReturnValue & _
            "<Field Type=*LookupMulti* Name=*" & strName & "* DisplayName=*" & strDisplayName & "*" & _
            " Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*" & strTitle & "* StaticName=*" & strName & "* />"


        strReturnValue = strReturnValue & "</Method>"
        LookUpFieldMultipleValues = Replace(strReturnValue, "*", """")

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.LookUpFieldMultipleValues")

    End Function


    Public Function NewFieldSP(ByVal FieldName As String, ByVal DataType As String, Optional ByVal ID As Integer = 1, _
                        Optional ByVal blnSameNameAndDisplayName As Boolean = False, Optional ByVal blnPlainNote As Boolean = False) As String
        ' Purpose:   Add a field to a SharePoint List. Returns a string variable in XML format containing the new structure for a field.
        ' Inputs: FieldName (Text) - the name, on screen and internally, for the new field.
        '   DataType (Type) - a Microsoft SharePoint Portal Server Field Type.
        ' Inputs to function should be appropriate text strings or variables of that type. Null inputs are not accepted.
        ' Function Example:  NewFieldSP("Biography", "Note")
        '   Result:  <Method ID="1"><Field Type="Note" DisplayName="Biography" RichText="TRUE" RichTextMode="FullHtml" Required="FALSE" FromBaseType="TRUE" /></Method>

        Dim strName As String = ""
        ' A Name attribute is added only on request, and the Note branch and the general branch
        ' are the only ones that use it. The LookupMulti branch writes Name itself.
        If blnSameNameAndDisplayName Then
            strName = " Name=*" & FieldName & "*"
        End If

        On Error GoTo L0

        Dim strReturnValue As String
        Dim strTitle As String
        Dim strRichText As String

        ' ID lets a caller number several Method blocks that are joined into one batch.
        strReturnValue = "<Method ID=*" & ID & "*>"
        ' The comparison is case-sensitive, so "lookupmulti" falls through to the general branch.
        If DataType = "LookupMulti" Then
            strTitle = GetSharePointFieldName("Subject")
            strReturnValue = strReturnValue & "<Field Type=*LookupMulti* DisplayName=*" & FieldName & "*" & _
                " Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*" & strTitle & "* StaticName=*" & FieldName & "* Name=*" & FieldName & "* />"
        ElseIf DataType = "Note" Then
            ' A plain note is written with RichText="FALSE" and no RichTextMode attribute.
            If Not blnPlainNote Then
                strRichText = "RichText=*TRUE* RichTextMode=*FullHtml*"
            Else
                strRichText = "RichText=*FALSE*"
            End If
            strReturnValue = strReturnValue & "<Field Type=*Note* " & strName & " DisplayName=*" & FieldName & "* " & strRichText & " Required=*FALSE* FromBaseType=*TRUE* />"
        Else
            ' Example: NewFieldSP("Cost", "Currency", 2, True) gives <Method ID="2"><Field
            ' Type="Currency" Name="Cost" DisplayName="Cost"/></Method>.
            strReturnValue = strReturnValue & "<Field Type=*" & DataType & "*" & strName & " DisplayName=*" & FieldName & "*/>"
        End If
        strReturnValue = strReturnValue & "</Method>"

        strReturnValue = Replace(strReturnValue, "*", """")
        NewFieldSP = strReturnValue

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSharePoint.NewFieldSP")

    End Function


    Public Function FileToByte(ByVal fname As String) As Byte()
        'Reads a file into a byte array
        ' This function is for working with Microsoft SharePoint.
        On Error GoTo L0

        Dim fs As System.IO.FileStream, br As System.IO.BinaryReader
        Dim fi As New System.IO.FileInfo(fname)
        ' The length is read before the stream is opened, and ReadBytes takes that many bytes.
        ' Under Option Strict Off the Long is narrowed to Integer, and a length beyond the Integer
        ' range raises an overflow.
        Dim blen As Long = fi.Length
        fs = New System.IO.FileStream(fname, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        br = New System.IO.BinaryReader(fs)
        FileToByte = br.ReadBytes(blen)
        br.Close()
        fs.Close()
        Exit Function
L0:
        ' After the message box the function returns Nothing, which PerformSharePointOperation
        ' passes on to AddAttachment.
        MsgBox("File error: " & Err.Description)
    End Function


    Public Function fncHTMLEncode(ByVal strToEncode As String) As String
        'Purpose:   Translates special characters to entity notation in a string to be used in an XML format
        'Inputs:    A string containing any of the specials
        'Usage: After a field (or any data) has been retrieved it cannot be put directly into setFields or an XML space.
        ' Data should be encoded before.
        Dim strCleaned As String

        On Error Resume Next

        strCleaned = strToEncode
        ' "&" must be replaced first. Otherwise the "&" of the entities added for "<" and ">"
        ' would be encoded again. Example: "a<b & c" becomes "a&lt;b &amp; c".
        strCleaned = Replace(strCleaned, "&", "&amp;")
        ' Quotes and apostrophes are left as they are. fncAddField places the value as element
        ' text, where XML allows them.
        strCleaned = Replace(strCleaned, "<", "&lt;")
        strCleaned = Replace(strCleaned, ">", "&gt;")
        fncHTMLEncode = strCleaned

        'Handy encoding references..
        '" = &quot;
        '' = &apos;
        '< = &lt;
        '> = &gt;
        '& = &amp;

        Err.Clear()

    End Function

    Public Function fncAddField(ByVal strFieldName As String, ByVal strValue As String) As String

        'This function is for working with Microsoft SharePoint.
        ' This function is useful when you need to add fields to a method to create an item.
        ' If you do not know the internal name of a field, you may need to change it to "ID",
        ' which is a discrete value and need not necessarily be encoded.
        ' fncAddField("Field","Value")    =   "<Field Name ="Field">Value</Field>"
        ' You can use concatenation to build strings:
        ' "<Method>" & fncAddField("Field","Value") & "</Method>"
        ' Function will automatically account for special characters by encoding them
        ' as XML entities.

        Dim strXMLElement As String

        ' ChrW(&H22) is the double quote. Only the value is encoded; the field name goes in as
        ' given. Example: fncAddField("Title", "A&B") gives <Field Name ="Title">A&amp;B</Field>.
        strXMLElement = "<Field Name =" & ChrW(&H22)
        strXMLElement = strXMLElement & strFieldName & ChrW(&H22) & ">"
        strXMLElement = strXMLElement & fncHTMLEncode(strValue)
        strXMLElement = strXMLElement & "</Field>"
        fncAddField = strXMLElement

    End Function

    Public Sub AssignSharePointPathAndName(ByVal objSharePoint As cSharePointConnection)

        ' Requires objSelectedConfigureList to be set. Without it the error goes to the handler
        ' and the connection keeps whatever path and name it had.
        On Error GoTo L0

        ' The item routines below call this right after creating the connection and before
        ' ConnectLists, because the connection needs the site and list at that point.
        With objSharePoint
            .ServerPath = objSelectedConfigureList.ListSiteURL
            .ListName = objSelectedConfigureList.ListName
            .ListGUID = objSelectedConfigureList.ListGUID
        End With

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Mappings.AssignSharePointPathAndName")

    End Sub

    'This is for updating the Case Body only
    Public Function UpdateCaseBodyInSharePoint(ByVal strReportID As String, ByVal objBodyNamePair As cNameValuePair, _
                        ByVal blnIncludeBodyUpdate As Boolean) As String

        On Error GoTo L0

        ' Without a body pair the function returns Nothing and no connection is made.
        If objBodyNamePair Is Nothing Then
            Exit Function
        End If

        Dim blnReturnValue As Boolean
        Dim strListGUID As String
        Dim strSearchKey As String
        Dim strListName As String
        Dim objAttributeNode As System.Xml.XmlAttribute
        Dim objResponse As System.Xml.XmlNode
        Dim strReferenceID As String
        Dim strBatchXML As String = ""

        strReferenceID = ""

        blnReturnValue = True

        ' Replaces the module-level connection, so any earlier objSharePoint is dropped.
        objSharePoint = New cSharePointConnection
        AssignSharePointPathAndName(objSharePoint)

        ' If the connection fails, an empty string is returned and nothing is sent.
        blnReturnValue = objSharePoint.ConnectLists(False)

        If Not blnReturnValue Then
            UpdateCaseBodyInSharePoint = ""
            Exit Function
        End If

        strListName = objSharePoint.ListName
        strListGUID = objSharePoint.ListGUID

        If strListGUID <> "" Then
            strSearchKey = strListGUID
        Else
            strSearchKey = strListName
        End If

        Dim strFieldValue As String

        strFieldValue = objBodyNamePair.FieldValue

        On Error GoTo L0
        If objSharePoint Is Nothing = False Then

            'Replace the CID token in the body with cases reference number
            strBatchXML = Replace("<Method ID='1' Cmd='Update'>", "'", """")
            ' The Update command picks the item by the ID field, so strReportID must be the
            ' numeric item ID.
            strBatchXML = strBatchXML & "<Field Name='ID'>" & strReportID & "</Field>"

            ' When the body update is not requested, the batch names only the ID. The reply is
            ' still read for the item's ows_ID.
            If blnIncludeBodyUpdate Then
                ' The token is replaced before encoding. Example: a body "Case **X** opened" with
                ' report ID 42 is sent as "Case 42 opened".
                strBatchXML = strBatchXML & fncAddField(objBodyNamePair.FieldName, _
                                Replace(objBodyNamePair.FieldValue, CASE_ID_CID, strReportID))
            End If
            strBatchXML = strBatchXML & "</Method>"

            objResponse = objSharePoint.UpdateListItems(strBatchXML)

            If Not (objResponse Is Nothing) Then
                If objResponse.HasChildNodes Then
                    If objResponse.FirstChild.HasChildNodes Then
                        ' In the Result element, ChildNodes(0) is the error code. For an Update
                        ' the code reads the item row at index 1, whose ows_ID attribute holds the
                        ' item ID; PerformSharePointOperation reads index 2 for New.
                        For Each objAttributeNode In objResponse.FirstChild.ChildNodes(1).Attributes
                            If objAttributeNode.Name = "ows_ID" Then
                                strReferenceID = objAttributeNode.Value
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' Returns the ows_ID value, or an empty string when the reply has no row or no such
            ' attribute.
            UpdateCaseBodyInSharePoint = strReferenceID
        End If

        objResponse = Nothing
        objAttributeNode = Nothing
        Exit Function
L0:

        ' The batch XML is added to the error text so that the failing request can be seen.
        subGlobalErrorHandler(Err.Description & vbCrLf & vbCrLf & strBatchXML, Err.Number, Erl, "modSharePoint.UpdateCaseBodyInSharePoint")

    End Function


    Public Function DeleteItemFromSharePoint(ByRef strCaseID As String) As Boolean

        Dim blnReturnValue As Boolean
        Dim blnFunctionSuccess As Boolean
        Dim strListGUID As String
        Dim strSearchKey As String
        Dim strListName As String
        Dim objAttributeNode As System.Xml.XmlAttribute
        Dim objResponse As System.Xml.XmlNode
        Dim strError As String
        Dim strBatchXML As String = ""

        blnReturnValue = True
        blnFunctionSuccess = False

        objSharePoint = New cSharePointConnection
        AssignSharePointPathAndName(objSharePoint)

        ' If the connection fails, the function returns False and sends nothing.
        blnReturnValue = objSharePoint.ConnectLists(False)

        If Not blnReturnValue Then
            DeleteItemFromSharePoint = False
            Exit Function
        End If

        strListName = objSharePoint.ListName
        strListGUID = objSharePoint.ListGUID

        If strListGUID <> "" Then
            strSearchKey = strListGUID
        Else
            strSearchKey = strListName
        End If

        ' Errors raised earlier, while connecting, are not caught in this function and reach the
        ' caller.
        On Error GoTo L0
        If objSharePoint Is Nothing = False Then
            strBatchXML = Replace("<Method ID='1' Cmd='Delete'>", "'", """")
            strBatchXML = strBatchXML & "<Field Name='ID'>" & strCaseID & "</Field>"
            strBatchXML = strBatchXML & "</Method>"

            objResponse = objSharePoint.UpdateListItems(strBatchXML)

            If Not (objResponse Is Nothing) Then
                If objResponse.HasChildNodes Then
                    If objResponse.FirstChild.HasChildNodes Then
                        ' The first child of the Result element holds the error code as text.
                        strError = objResponse.FirstChild.ChildNodes(0).InnerText
                        ' Either of these two codes counts as success. Any other code, or a reply
                        ' without the expected nodes, leaves the result False.
                        If strError = "0x00000000" Then
                            blnFunctionSuccess = True
                        ElseIf strError = "0x81020016" Then
                            blnFunctionSuccess = True
                        Else
                            blnFunctionSuccess = False
                        End If
                    End If
                End If
            End If
        End If

        DeleteItemFromSharePoint = blnFunctionSuccess
        objResponse = Nothing
        objAttributeNode = Nothing
        Exit Function
L0:

        ' After the handler the function returns False, its default value.
        subGlobalErrorHandler(Err.Description & vbCrLf & vbCrLf & strBatchXML, Err.Number, Erl, "modSharePoint.DeleteItemFromSharePoint")

    End Function


    ''' <summary>
    ''' The mode is matched case-sensitively against "New", "Update" and "Delete". It is ByRef
    ''' because the retry below can change it to "New". The result is the item ID for New or Update,
    ''' "-1" for a successful Delete, an error code text for a failed Delete, or an empty string.
    ''' </summary>
    Public Function PerformSharePointOperation(ByRef strOperationMode As String, ByVal dicFieldsToUpdate As Dictionary(Of String, cNameValuePair), ByRef dictAttachments As Dictionary(Of String, cNameValuePair), Optional ByVal strReportID As String = "0") As String

        Dim blnReturnValue As Boolean
        Dim strListGUID As String
        Dim strSearchKey As String
        Dim strListName As String
        Dim objAttributeNode As System.Xml.XmlAttribute
        Dim objAttrib As cNameValuePair
        Dim objResponse As System.Xml.XmlNode
        Dim intLoops As Integer
        Dim strAttachFileName As String
        Dim strReferenceID As String
        Dim strBatchXML As String = ""

        strReferenceID = ""

        blnReturnValue = True

        objSharePoint = New cSharePointConnection
        AssignSharePointPathAndName(objSharePoint)

        blnReturnValue = objSharePoint.ConnectLists(False)

        If Not blnReturnValue Then
            PerformSharePointOperation = ""
            Exit Function
        End If


        strListName = objSharePoint.ListName
        strListGUID = objSharePoint.ListGUID

        ' The GUID, when known, is preferred over the list name as the key for the attachment
        ' calls further down.
        If strListGUID <> "" Then
            strSearchKey = strListGUID
        Else
            strSearchKey = strListName
        End If

        ' From here to the end, any error not handled inline jumps to L6.
        On Error GoTo L6
        If Not objSharePoint Is Nothing Then
' Target of the single retry that turns a failed Update into a New.
retryoperation:

            If strOperationMode = "New" Then
                strBatchXML = Replace("<Method ID='1' Cmd='New'>", "'", """")
            ElseIf strOperationMode = "Update" Then
                strBatchXML = Replace("<Method ID='1' Cmd='Update'>", "'", """")
                ' Update and Delete both name the target item by its ID. New leaves it out, so
                ' SharePoint assigns one.
                strBatchXML = strBatchXML & "<Field Name='ID'>" & strReportID & "</Field>"
            ElseIf strOperationMode = "Delete" Then
                strBatchXML = Replace("<Method ID='1' Cmd='Delete'>", "'", """")
                strBatchXML = strBatchXML & "<Field Name='ID'>" & strReportID & "</Field>"
            End If

            ' A Delete sends only the ID. The other modes add every field in the dictionary, with
            ' the values encoded by fncAddField.
            If strOperationMode <> "Delete" Then
                For Each objAttrib In dicFieldsToUpdate.Values
                    strBatchXML = strBatchXML & fncAddField(objAttrib.FieldName, objAttrib.FieldValue)
                Next
            End If

            strBatchXML = strBatchXML & "</Method>"

            objResponse = objSharePoint.UpdateListItems(strBatchXML)

            If Not (objResponse Is Nothing) Then
                If objResponse.HasChildNodes Then
                    If objResponse.FirstChild.HasChildNodes Then
                        If strOperationMode = "New" Then
                            ' For New the item row sits at index 2 of the Result element, after
                            ' the error code at index 0. Its ows_ID attribute is the new item's
                            ' ID.
                            For Each objAttributeNode In objResponse.FirstChild.ChildNodes(2).Attributes
                                If objAttributeNode.Name = "ows_ID" Then
                                    strReferenceID = objAttributeNode.Value
                                    Exit For
                                End If
                            Next
                        ElseIf strOperationMode = "Update" Then
                            For Each objAttributeNode In objResponse.FirstChild.ChildNodes(1).Attributes
                                If objAttributeNode.Name = "ows_ID" Then
                                    strReferenceID = objAttributeNode.Value
                                    Exit For
                                End If
                            Next
                        ElseIf strOperationMode = "Delete" Then
                            ' For Delete the returned value is the error code text. Either success
                            ' code is turned into "-1".
                            strReferenceID = objResponse.FirstChild.ChildNodes(0).InnerText
                            If strReferenceID = "0x00000000" Then
                                strReferenceID = "-1"
                            ElseIf strReferenceID = "0x81020016" Then
                                strReferenceID = "-1"
                            Else
                                Dim strProblem As String
                                ' On any other code the second child holds the message shown to
                                ' the user, and the code text itself is returned.
                                strProblem = objResponse.FirstChild.ChildNodes(1).InnerText

                                MsgBox(strProblem & vbCrLf & "(Error Code: " & strReferenceID & ")", MsgBoxStyle.Information, "Publisher Process Helper")
                            End If
                        End If
                    End If
                End If
            End If

            ' An Update that comes back with no ID is retried once as a New item. intLoops starts
            ' at 0, so the jump back happens at most once. Because strOperationMode is ByRef, the
            ' caller then sees "New". The retry sends the same fields without the ID field. If
            ' that second try also returns nothing, the function returns "".
            If strReferenceID = "" And strOperationMode = "Update" Then
                If intLoops < 1 Then
                    strOperationMode = "New"
                    intLoops = intLoops + 1
                    GoTo retryoperation
                End If
            End If

            ' The result is set before the attachment upload, so an error that reaches L6 during
            ' the upload still leaves the item ID as the result.
            PerformSharePointOperation = strReferenceID

            On Error GoTo L6

            'Attach any attachments
            If strReferenceID <> "" Then
                ' A Delete skips the upload, even though its result is non-empty.
                If strOperationMode <> "Delete" Then
                    Dim objElement As System.Xml.XmlNode
                    If strOperationMode = "Update" Then
                        ' For an Update, the attachments already on the item are listed so that
                        ' files with the same name are not uploaded twice.
                        Dim objAttachments As System.Xml.XmlNode = objSharePoint.objSOAPLists.GetAttachmentCollection(strSearchKey, strReferenceID)
                        If objAttachments.HasChildNodes Then
                            Dim strFileName As String
                            For Each objElement In objAttachments.ChildNodes
                                ' Each entry is an attachment URL. The name after the last slash
                                ' is lowercased to match the dictionary keys.
                                strFileName = LCase(fncGetFileName(objElement.InnerText))
                                If dictAttachments.ContainsKey(strFileName) Then
                                    On Error Resume Next
                                    objAttrib = dictAttachments(strFileName)
                                    Err.Clear()
                                    If Not objAttrib Is Nothing Then
                                        On Error Resume Next
                                        ' The matched local copy is deleted and its entry removed
                                        ' from the caller's dictionary, which is ByRef. Only the
                                        ' files that are not yet on the item stay in it.
                                        My.Computer.FileSystem.DeleteFile(objAttrib.FieldValue)
                                        Err.Clear()
                                    End If
                                    dictAttachments.Remove(strFileName)
                                End If
                            Next
                        End If
                    End If

                    On Error GoTo L6
                    If dictAttachments.Count > 0 Then
                        For Each objAttrib In dictAttachments.Values
                            ' Entries whose file no longer exists are skipped without any message.
                            If My.Computer.FileSystem.FileExists(objAttrib.FieldValue) = True Then
                                strAttachFileName = My.Computer.FileSystem.GetName(objAttrib.FieldValue)
                                On Error Resume Next
                                ' The attachment is stored under the local file name. Upload
                                ' errors are ignored, and the local file is deleted in any case.
                                objSharePoint.objSOAPLists.AddAttachment(strSearchKey, strReferenceID, strAttachFileName, FileToByte(objAttrib.FieldValue))
                                On Error Resume Next
                                My.Computer.FileSystem.DeleteFile(objAttrib.FieldValue)
                                Err.Clear()
                            End If
                        Next
                    End If
                End If
            End If
        End If

        objResponse = Nothing
        objAttributeNode = Nothing
        Exit Function
L6:

        subGlobalErrorHandler(Err.Description & vbCrLf & vbCrLf & strBatchXML, Err.Number, Erl, "modSharePoint.PerformSharePointOperation")
    End Function

    ''' <summary>
    ''' Scans from the end for the last backslash or forward slash and returns the text after it.
    ''' Example: "docs/report.pdf" gives "report.pdf". A trailing slash gives an empty string, and a
    ''' name with no slash leaves the result as Nothing.
    ''' </summary>
    Public Function fncGetFileName(ByVal strLocation As Object) As String
        'takes input like "c:\attachments\happykids.jpg" and returns "happykids.jpg"
        On Error Resume Next
        Dim varIndex As Object
        For varIndex = Len(strLocation) To 1 Step -1
            If Mid(strLocation, varIndex, 1) = "\" Or Mid(strLocation, varIndex, 1) = "/" Then
                fncGetFileName = Mid(strLocation, varIndex + 1)
                Exit For
            End If
        Next
        Err.Clear()
    End Function


    Public Function CopyAttachmentsToTicket(ByRef ouiSource As Object, ByRef dictAttachments As Dictionary(Of String, cNameValuePair)) As String

        Dim strFilePath As String
        Dim strFileName As String = ""
        Dim varItem As Object
        Dim objAttrib As cNameValuePair
        Dim objColl As Object
        Dim strCIDContent As String = ""
        Dim blnAdd As Boolean = False
        Dim strFolder As String

        On Error Resume Next
        ' Without a source item, an empty string is returned and no folder is made.
        If ouiSource Is Nothing Then
            CopyAttachmentsToTicket = ""
            Exit Function
        End If

        ' The item is late-bound, so an object without an Attachments property raises an error
        ' here. That error makes the function return an empty string.
        objColl = ouiSource.Attachments

        If Err.Number <> 0 Then
            Err.Clear()
            CopyAttachmentsToTicket = ""
            Exit Function
        End If

        ' The folder sits under the user's temp directory and is named "TPOS_" followed by a
        ' number from mCommonCodes.GetRandom.
        strFolder = mCommonCodes.fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\" & _
                        "TPOS_" & mCommonCodes.GetRandom(999999, 111111)

        On Error Resume Next
        ' A folder that already exists under that name is removed with its contents, so the new
        ' folder starts empty.
        If My.Computer.FileSystem.DirectoryExists(strFolder) Then
            My.Computer.FileSystem.DeleteDirectory(strFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If

        My.Computer.FileSystem.CreateDirectory(strFolder)
        Err.Clear()

        On Error GoTo L2
        If objColl.Count > 0 Then
            For Each varItem In objColl
                blnAdd = True

                strCIDContent = ""
                ' PR_ATTACH_CONTENT_ID
                strCIDContent = Trim(varItem.Fields(&H3712001E))

                ' Ascertain whether the user wants this added to SharePoint
                If objClientSettings.intRetainAttachmentsInSharePoint = 0 Then
                    ' A setting of 0 blocks ordinary attachments.
                    blnAdd = False
                End If

                ' Is this an embedded image?
                ' If yes, is embedding enabled?
                ' If not, block the adding
                If strCIDContent <> "" Then
                    If objClientSettings.intRetainImagesInSharePoint = 0 Then
                        blnAdd = False
                    Else
                        blnAdd = True
                    End If
                End If

                If blnAdd Then
                    objAttrib = New cNameValuePair

                    On Error Resume Next
                    ' The name is cleaned by getSharePointFriendlyFileName. Two attachments whose
                    ' cleaned names match share one path: the later save replaces the file, and
                    ' the dictionary keeps the first entry.
                    strFileName = getSharePointFriendlyFileName(varItem.FileName)
                    strFilePath = strFolder & "\" & strFileName

                    If My.Computer.FileSystem.FileExists(strFilePath) Then
                        My.Computer.FileSystem.DeleteFile(strFilePath)
                    End If

                    ' Save errors are ignored here. The FileExists check below decides whether the
                    ' attachment is recorded.
                    varItem.SaveAsFile(strFilePath)
                    Err.Clear()

                    On Error GoTo L2
                    If My.Computer.FileSystem.FileExists(strFilePath) Then

                        With objAttrib
                            .FieldValue = strFilePath
                            .FieldName = strFileName
                            .CID = strCIDContent
                        End With

                        On Error Resume Next
                        ' The key is the lowercased file name, which PerformSharePointOperation
                        ' uses to match attachments already on the item.
                        If Not dictAttachments.ContainsKey(LCase(objAttrib.FieldName)) Then
                            dictAttachments.Add(LCase(objAttrib.FieldName), objAttrib)
                        End If
                        Err.Clear()
                    End If
                End If
            Next
        End If

        ' A non-zero setting also saves the whole Outlook item as a .msg file in the same folder.
        If objClientSettings.intUploadOutlookItemAsMSG Then
            On Error Resume Next
            ouiSource.SaveAs(mCommonCodes.fncClearEndSlash(strFolder) & "\OutlookItem.msg", OlSaveAsType.olMSG)
            Err.Clear()
            On Error Resume Next
            objAttrib = New cNameValuePair
            With objAttrib
                .FieldValue = mCommonCodes.fncClearEndSlash(strFolder) & "\OutlookItem.msg"
                .FieldName = "OutlookItem.msg"
            End With
            ' The key "OutlookItem.msg" keeps its capital letters. An Add that fails on a
            ' duplicate key is passed over by Resume Next.
            dictAttachments.Add(objAttrib.FieldName, objAttrib)
        End If

        Err.Clear()

        ' Returns the folder path even when no file was saved into it.
        CopyAttachmentsToTicket = strFolder
        varItem = Nothing
        objColl = Nothing

        Exit Function
L2:
        ' After the handler, the function returns Nothing instead of a folder path.
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CopyAttachmentsToTicket")

    End Function

    ''' <summary>
    ''' Removes or swaps the characters it lists, and characters not listed stay as they are.
    ''' Example: "Q&amp;A: plan #2.docx" becomes "Q-A- plan 2.docx". A double quote becomes an
    ''' apostrophe, and braces become parentheses.
    ''' </summary>
    Public Function getSharePointFriendlyFileName(ByVal strRawFileName As String) As String
        Dim strFileName As String
        strFileName = strRawFileName
        strFileName = Replace(strFileName, "~", "")
        strFileName = Replace(strFileName, "#", "")
        strFileName = Replace(strFileName, "%", "")
        strFileName = Replace(strFileName, "&", "-")
        strFileName = Replace(strFileName, "*", "")
        strFileName = Replace(strFileName, "{", "(")
        strFileName = Replace(strFileName, "}", ")")
        strFileName = Replace(strFileName, "|", "")
        strFileName = Replace(strFileName, "\", "")
        strFileName = Replace(strFileName, ":", "-")
        strFileName = Replace(strFileName, ChrW(34), "'")
        strFileName = Replace(strFileName, "<", "")
        strFileName = Replace(strFileName, ">", "")
        strFileName = Replace(strFileName, "?", "")
        strFileName = Replace(strFileName, "/", "")
        getSharePointFriendlyFileName = strFileName
    End Function

    Public Function TransformToValidFileName(ByVal strRawName As String) As String
        ' Takes the place of getSharePointFriendlyFileName

        On Error GoTo L0

        ' After an error the handler runs and the function returns Nothing.
        TransformToValidFileName = GetValidWindowsFileName(strRawName)
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TransformToValidFileName")


    End Function

    Public Function GetValidWindowsFileName(ByVal strRawFileName As String) As String
        Dim strFileName As String

        ' The colon becomes a hyphen, and the other characters Windows rejects in file names are
        ' dropped. Unlike getSharePointFriendlyFileName, double quotes are removed rather than
        ' turned into apostrophes.
        strFileName = Replace(strRawFileName, ":", "-")
        strFileName = Replace(strFileName, "?", "")
        strFileName = Replace(strFileName, "/", "")
        strFileName = Replace(strFileName, "\", "")
        strFileName = Replace(strFileName, "*", "")
        strFileName = Replace(strFileName, "<", "")
        strFileName = Replace(strFileName, ">", "")
        strFileName = Replace(strFileName, "|", "")
        strFileName = Replace(strFileName, ChrW(34), "")
        strFileName = Replace(strFileName, ChrW(34), "")

        ' When every character was removed, for example "???", a number from
        ' mCommonCodes.GetRandom is used as the name.
        If strFileName = "" Then
            strFileName = CStr(mCommonCodes.GetRandom(100000, 999999))
        End If

        GetValidWindowsFileName = strFileName

    End Function


    ''' <summary>
    ''' Returns True as soon as one entry has a content ID, which CopyAttachmentsToTicket sets for
    ''' inline images. Otherwise the function keeps its default, False. A CID of Nothing compares
    ''' equal to "" in VB and counts as no image.
    ''' </summary>
    Public Function ContainsEmbeddedImage(ByVal dicAttachments As Dictionary(Of String, cNameValuePair)) As Boolean
        On Error GoTo L0

        Dim objAttrib As cNameValuePair

        For Each objAttrib In dicAttachments.Values
            If objAttrib.CID <> "" Then
                ContainsEmbeddedImage = True
                Exit For
            End If
        Next

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.ContainsEmbeddedImage")

    End Function

    Public Function GetSharePointFieldXML(ByVal strField As String) As String
        ' Example: GetSharePointFieldXML("Title") gives <FieldRef Name="Title"/>. Asterisks in the
        ' name become quotes.
        GetSharePointFieldXML = Replace("<FieldRef Name=*" & strField & "*/>", "*", """")
    End Function

    Public Function GetListGUID(ByVal objResponse As System.Xml.XmlNode) As String
        On Error GoTo L0

        Dim objAttributeNode As System.Xml.XmlAttribute

        On Error GoTo L0


        ' Returns the value of the node's "ID" attribute. A node of Nothing, or a node without
        ' that attribute, leaves the result as Nothing.
        If Not (objResponse Is Nothing) Then

            For Each objAttributeNode In objResponse.Attributes
                If objAttributeNode.Name = "ID" Then
                    GetListGUID = objAttributeNode.Value
                    Exit For
                End If
            Next

        End If

        objAttributeNode = Nothing

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetListGUID")
    End Function
End Module
