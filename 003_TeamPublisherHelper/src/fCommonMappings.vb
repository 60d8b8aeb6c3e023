' Lets the user pick a SharePoint list and map the fields of the default Outlook folder's item
' type onto that list's fields in the grid FPS. LoadForm fills columns 1 to 3 from a temporary
' Outlook item, and LoadSPList reads the list's field definitions into objListFields.
' ApplyMappings then fills each row's combo in column 4, and ApplySelectedMapping writes the saved
' choices into that column. SelectSiteList and LoadCommonMappingDialog switch to another list by
' rebuilding ConfigureListSetting from CommonConfiguredLists. The Save button reads column 4 back
' into a cMappings, checks for clashes, stores and persists the configuration, and pushes choice
' and schema changes to SharePoint. The shared objSharePoint connection is replaced on each list
' load and reused by the helper functions, which connect only when it is Nothing.
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Public Class fCommonMappings

#Region " Class Variables and objects "
    ''' <summary>
    ''' Fields of the loaded SharePoint list, keyed by internal name. It stays Nothing until
    ''' LoadSPList finds fields, and ApplyMappings exits early while it is Nothing. Save,
    ''' AddUpdateChoiceItems and DuplicateFields use it to turn the captions shown in column 4 back
    ''' into internal names and to test for note fields.
    ''' </summary>
    Dim objListFields As cSharePointFields
    ''' <summary>
    ''' Rebuilt from the grid on each Save. The Exit button sets it to Nothing and cmdClearApp sets
    ''' it to an empty cMappings, so it holds the last built mapping only until one of those runs.
    ''' </summary>
    Public objMappings As cMappings
    ''' <summary>
    ''' The configuration being edited. LoadForm reads its list and defaults its form and mail/post
    ''' types. Switching lists replaces it with the stored entry or a fresh one. Save writes the
    ''' current list and mappings into it and stores it in CommonConfiguredLists.
    ''' </summary>
    Public ConfigureListSetting As cConfiguredList
    ''' <summary>
    ''' Site URL, name and GUID of the list shown in the grid. LoadSPList, the connect-on-demand
    ''' helpers and Save all read these three fields rather than the URL text box, and cmdClearApp
    ''' empties them.
    ''' </summary>
    Public tCaseListSiteURL As String
    Public tCaseListName As String
    Public tCaseListGUID As String
    ''' <summary>
    ''' The column number of the SharePoint Field combo column.
    ''' </summary>
    Private Const SHAREPOINT_FIELD_COLUMN = 4
    ''' <summary>
    ''' Default Outlook folder for DefaultFolderMode, set by LoadForm. LoadFields returns at once
    ''' while it is Nothing and otherwise uses its DefaultItemType to choose which kind of item to
    ''' create.
    ''' </summary>
    Private objFolder As Outlook.MAPIFolder

#End Region

#Region " Private Sub/Functions "
    ''' <summary>
    ''' Blanks the SharePoint Field cell in every data row so captions from the previously shown
    ''' list do not survive a list change; columns 1 to 3 are left as they are.
    ''' </summary>
    Private Sub ResetGrids()
        On Error GoTo ErrHandler
        Dim intcount As Integer
        Dim objItemData As Object = Nothing

        For intcount = 1 To FPS.DataRowCnt
            With FPS
                objItemData = Nothing
                objItemData = ""
                .SetText(SHAREPOINT_FIELD_COLUMN, intcount, objItemData)
            End With
        Next
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ResetGrids")
    End Sub


    ''' <summary>
    ''' Connects to the list, keeps the field definitions a user can map, then fills the combos. It
    ''' returns False when the connection fails or the list returns no fields; in the second case it
    ''' also empties the URL box and shows a warning. With blnReload True, as after adding a field,
    ''' only the combo contents are refreshed, so the user's current choices, colours and locks
    ''' stay.
    ''' </summary>
    Private Function LoadSPList(ByVal strURL As String, ByVal strListName As String, ByVal strListGUID As String, Optional ByVal blnReload As Boolean = False) As Boolean
        Dim objSharePointField As cSharePointField
        Dim dicListFields As New Generic.Dictionary(Of String, Xml.XmlNode)
        Dim objField As Xml.XmlNode
        Dim strListSelect As String
        Dim blnConnect As Boolean = True

        ' A new connection replaces the shared objSharePoint, so the helpers below that connect
        ' only when it is Nothing reuse this connection to the same list.
        objSharePoint = New cSharePointConnection

        With objSharePoint
            .ServerPath = strURL
            .ListName = strListName
            .ListGUID = strListGUID
        End With

        ' The GUID is preferred for finding the list; when no GUID was stored, the list is looked
        ' up by its name.
        If strListGUID <> "" Then
            strListSelect = strListGUID
        Else
            strListSelect = strListName
        End If
        ' A False result from ConnectLists ends the function with False before any grid change.
        blnConnect = objSharePoint.ConnectLists(False)
        If Not blnConnect Then
            LoadSPList = False
            Exit Function
        End If

        On Error GoTo ErrHandler
        'If the SharePoint List exist, the list settings will be loaded.
        dicListFields = objSharePoint.GetListFields(strListSelect, True)
        ' An empty result is taken to mean the list no longer exists at the stored location.
        If dicListFields.Count > 0 Then
            LoadSPList = True
            objListFields = New cSharePointFields
            For Each objField In dicListFields.Values

                objSharePointField = New cSharePointField
                objSharePointField.FromXML(objField)
                ' Only fields that are visible, writable and captioned are offered. ContentType, a
                ' field captioned Version, and Computed and Calculated fields are also left out.
                If objSharePointField.Hidden = False And objSharePointField.bReadOnly = False Then
                    If objSharePointField.Caption <> "" Then
                        If objSharePointField.Name <> "ContentType" And objSharePointField.Caption <> "Version" And _
                            objSharePointField.FieldType <> "Computed" And objSharePointField.FieldType <> "Calculated" Then
                            ' When two definitions share an internal name, the first one seen is
                            ' kept.
                            If Not objListFields.dicList.ContainsKey(objSharePointField.Name) Then
                                objListFields.dicList.Add(objSharePointField.Name, objSharePointField)
                            End If
                        End If
                    End If
                End If

            Next

            ' ApplyMappings reads objListFields, so it must run after the loop above has filled
            ' it.
            ApplyMappings(blnReload)
        Else
            txtSharePointListURL.Text = ""
            lblWarning.Text = "The list '" & strListName & "' under '" & strURL & "' does not exist! Most likely, it might have been removed. Choose and configure a new SharePoint list."
            LoadSPList = False
        End If

        dicListFields.Clear()
        dicListFields = Nothing
        objSharePointField = Nothing
        Exit Function
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "LoadSPList")
    End Function

    ''' <summary>
    ''' For each data row, replaces the combo list of column 4 with objListFields.ToDropDownList,
    ''' given the row's data type from column 2 and its Outlook field name from column 1. A row
    ''' whose data type cell returns no text keeps its old list. On a first load it also locks
    ''' columns 1 and 2 and writes the saved mappings of ConfigureListSetting into column 4. On a
    ''' reload the values already chosen are kept.
    ''' </summary>
    Private Sub ApplyMappings(Optional ByVal blnReload As Boolean = False)
        On Error GoTo ErrHandler


        If objListFields Is Nothing Then
            Exit Sub
        End If

        If objListFields.dicList.Count > 0 Then

            For lngCount As Long = 1 To FPS.DataRowCnt
                With FPS
                    ' Col and Row choose the cell that the TypeComboBoxList assignment below
                    ' applies to.
                    .Col = SHAREPOINT_FIELD_COLUMN
                    .Row = lngCount
                    Dim objDataType, objOutlookField As Object
                    objDataType = Nothing
                    objOutlookField = Nothing
                    FPS.GetText(1, lngCount, objOutlookField)
                    If FPS.GetText(2, lngCount, objDataType) Then
                        .TypeComboBoxList = objListFields.ToDropDownList(objDataType, objOutlookField)
                    End If

                End With
            Next

            If blnReload = False Then
                FPS.BackColorStyle = FPUSpreadADO.BackColorStyleConstants.BackColorStyleOverVertGridOnly
                ' Locks the field name and data type columns from row 1 to MaxRows so that only
                ' the other columns stay editable from here.
                LockCells(1, 2, 1, FPS.MaxRows, True)

                ' ConfigureListSetting must not be Nothing here; every caller sets it before
                ' loading a list.
                ApplySelectedMapping(ConfigureListSetting.Mappings)
            End If
        End If
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ApplyMappings")
    End Sub

    ''' <summary>
    ''' For each saved mapping, every row whose Outlook field matches it without regard to case gets
    ''' the SharePoint field's caption in column 4, because the combo shows captions rather than
    ''' internal names. A mapping whose field is no longer in objListFields is skipped, and its cell
    ''' stays blank. Example: a saved mapping from subject to a field captioned Title makes the row
    ''' Subject show Title.
    ''' </summary>
    Private Sub ApplySelectedMapping(ByVal objMappings As cMappings)
        On Error GoTo ErrHandler

        Dim objMapping As cMapping
        Dim lngCount As Long
        Dim objSPField As cSharePointField
        Dim objOutlookFieldText As Object
        For Each objMapping In objMappings.dicList.Values

            For lngCount = 1 To FPS.DataRowCnt

                objOutlookFieldText = Nothing
                FPS.GetText(1, lngCount, objOutlookFieldText)

                ' The grid is scanned in full for each mapping, so the cost is mappings times
                ' rows, and every matching row is filled, not only the first.
                If LCase(objOutlookFieldText) = LCase(objMapping.OutlookField) Then
                    If objListFields.dicList.ContainsKey(objMapping.SharePointField) Then
                        objSPField = objListFields.dicList(objMapping.SharePointField)

                        FPS.SetText(SHAREPOINT_FIELD_COLUMN, lngCount, objSPField.Caption)
                    End If

                End If

            Next

        Next

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ApplySelectedMapping")
    End Sub

#End Region


#Region " Subs relating to the Form "

    ''' <summary>
    ''' Sets up four columns, with header texts written into row 0, centres columns 2 and 3, and
    ''' makes column 4 a combo box whose entries ApplyMappings fills in row by row. Column 4 also
    ''' allows sorting from its header.
    ''' </summary>
    Private Sub subSetupGrid()
        On Error GoTo ErrHandler

        With FPS
            .FontName = "Tahoma"
            .UnitType = FPUSpreadADO.UnitTypeConstants.UnitTypeTwips
            .MaxCols = 4
            .SetText(1, 0, "Outlook Field")
            .Col = 1

            .SetText(2, 0, "Data Type")
            .Col = 2
            .TypeHAlign = FPUSpreadADO.TypeHAlignConstants.TypeHAlignCenter

            .SetText(3, 0, "User Defined Field")
            .Col = 3

            .TypeHAlign = FPUSpreadADO.TypeHAlignConstants.TypeHAlignCenter

            .SetText(SHAREPOINT_FIELD_COLUMN, 0, "SharePoint Field")
            .Col = SHAREPOINT_FIELD_COLUMN
            .CellType = FPUSpreadADO.CellTypeConstants.CellTypeComboBox
            .UserColAction = FPUSpreadADO.UserColActionConstants.UserColActionSort

        End With
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.subSetupGrid")
    End Sub

    ''' <summary>
    ''' Sets the Lock flag on the rectangle from (Col, Row) to (col2, row2). BlockMode is on while
    ''' Lock is set so that the flag covers the whole block, and it is turned off afterwards so that
    ''' later Col and Row settings address single cells again.
    ''' </summary>
    Sub LockCells(ByVal Col As Long, ByVal col2 As Long, ByVal Row As Long, ByVal row2 As Long, ByVal celllock As Boolean)
        On Error GoTo ErrHandler
        With FPS
            .Col = Col
            .Col2 = col2
            .Row = Row
            .Row2 = row2
            .BlockMode = True
            .Lock = celllock
            .BlockMode = False
        End With
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LockCells")
    End Sub
#End Region

#Region " Exit Button"
    ''' <summary>
    ''' Drops any mapping built by an earlier Save attempt and only hides the form. A successful
    ''' save, by contrast, closes and disposes it.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        objMappings = Nothing
        Me.Hide()
    End Sub
#End Region

    ''' <summary>
    ''' Sends an Update batch that sets the lookup field strName of item strReportID to strvalue in
    ''' the list chosen by AssignSharePointPathAndName. It returns the ows_ID attribute from the
    ''' response, or an empty string when the connection fails or no such attribute is found. It
    ''' replaces the shared objSharePoint with a new connection.
    ''' </summary>
    Function LoadLookUpSharePointField(ByVal strReportID As String, ByVal strName As String, ByVal strvalue As String) As String
        Dim strXML As String = ""
        Dim blnConnect As Boolean = True
        Dim strCaseListSelect As String
        Dim strCaseListGUID As String
        Dim strCaseListName As String
        Dim objAttribute As Xml.XmlAttribute
        Dim objNode As Xml.XmlNode
        Dim strOWSID As String = ""

        objSharePoint = New cSharePointConnection
        Call AssignSharePointPathAndName(objSharePoint)

        blnConnect = objSharePoint.ConnectLists(False)
        If Not blnConnect Then
            Return ""
        End If


        strCaseListName = objSharePoint.ListName
        strCaseListGUID = objSharePoint.ListGUID
        If strCaseListGUID <> "" Then
            strCaseListSelect = strCaseListGUID
        Else
            strCaseListSelect = strCaseListName
        End If

        On Error GoTo SubErrHandler
        If Not (objSharePoint Is Nothing) Then

            ' Worked example: with ID 7, field Project and value 3, the batch is <Method ID='1'
            ' Cmd='Update'><Field Name='ID'>7</Field><Field Name ='Project'
            ' Type='Lookup'>3</Field></Method>, before the quotes are swapped.
            strXML = "<Method ID='1' Cmd='Update'>"
            strXML = strXML & "<Field Name='ID'>" & System.Security.SecurityElement.Escape(strReportID) & "</Field>"
            strXML = strXML & "<Field Name ='" & System.Security.SecurityElement.Escape(strName) & "' Type='Lookup'>" & System.Security.SecurityElement.Escape(strvalue) & "</Field>"
            strXML = strXML & "</Method>"

            ' SecurityElement.Escape has already turned every apostrophe inside a value into
            ' &apos;, so this Replace only swaps the attribute quotes. For example, O'Neil stays
            ' O&apos;Neil and is not broken.
            strXML = Replace(strXML, "'", """")

            objNode = objSharePoint.UpdateListItems(strXML)

            If Not (objNode Is Nothing) Then
                If objNode.HasChildNodes Then
                    If objNode.FirstChild.HasChildNodes Then
                        ' Reads the attributes of the second child node (index 1) under the
                        ' response's first child and stops at the first ows_ID.
                        For Each objAttribute In objNode.FirstChild.ChildNodes(1).Attributes
                            If objAttribute.Name = "ows_ID" Then
                                strOWSID = objAttribute.Value
                                Exit For
                            End If
                        Next
                    End If
                End If

            End If

            LoadLookUpSharePointField = strOWSID
        End If

        objNode = Nothing
        objAttribute = Nothing
        Exit Function
SubErrHandler:
        ' The request XML is appended to the logged error text, so the failing batch can be read
        ' in the log.
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strXML, Err.Number, Erl, "modSharePoint.LoadLookUpSharePointField")
        Exit Function
    End Function

    ''' <summary>
    ''' Builds a fresh cMappings from every row whose column 4 is not blank. It is keyed by the
    ''' trimmed Outlook name, so a repeated name keeps its first row. If DuplicateFields reports a
    ''' clash, the message is shown and nothing is stored. Otherwise the list and the mappings are
    ''' saved into ConfigureListSetting, which is added to CommonConfiguredLists or replaces the
    ''' existing entry there. All lists are then persisted and the SharePoint fields are updated.
    ''' Last, a refresh message is sent and the form closes.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        On Error GoTo ErrHandler


        objMappings = New cMappings
        Dim lngCount As Long
        Dim objMapping As cMapping

        For lngCount = 1 To FPS.DataRowCnt
            Dim objSPField As Object = Nothing

            FPS.GetText(SHAREPOINT_FIELD_COLUMN, lngCount, objSPField)

            If Trim(objSPField) <> "" Then
                Dim objOutlookField As Object = Nothing
                FPS.GetText(1, lngCount, objOutlookField)
                objMapping = New cMapping
                With objMapping
                    .OutlookField = Trim(objOutlookField)
                    ' Turns the caption shown in the grid back into the internal field name;
                    ' ApplySelectedMapping does the reverse when a list loads.
                    .SharePointField = objListFields.GetSharePointFieldName(Trim(objSPField))

                End With

                If Not objMappings.dicList.ContainsKey(objMapping.OutlookField) Then
                    objMappings.dicList.Add(objMapping.OutlookField, objMapping)
                End If
            End If
        Next

        Dim strDuplicateFields As String
        strDuplicateFields = DuplicateFields(objMappings)
        If strDuplicateFields <> "" Then
            lblWarning.Text = strDuplicateFields
        Else
            With ConfigureListSetting

                .strFolderPath = ""
                .ListSiteURL = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID

                .Mappings = objMappings
                ' SelectedKey and objSelectedConfigureList are shared variables, and after a save
                ' they point at the list just saved. The key comes from the site URL and the list
                ' name, not the GUID.
                SelectedKey = GetKeyName(tCaseListSiteURL, tCaseListName)
                If Not CommonConfiguredLists.DicList.ContainsKey(SelectedKey) Then
                    CommonConfiguredLists.DicList.Add(SelectedKey, ConfigureListSetting)
                Else
                    CommonConfiguredLists.DicList(SelectedKey) = ConfigureListSetting
                End If


            End With

            objSelectedConfigureList = ConfigureListSetting



            ' The whole CommonConfiguredLists collection is written, not only this entry, under
            ' the setting name for DefaultFolderMode.
            SaveConfiguredListsToSharePointSettings(DefaultFolderMode, CommonConfiguredLists)
            ' Runs before the form closes because it still reads the grid rows and objListFields.
            AddUpdateChoiceItems()

            Call subSendMessage(enRefreshType.RefreshAddInState)

            ' Dispose runs under Resume Next, so a failure while disposing never reaches
            ' ErrHandler.
            Me.Close()
            On Error Resume Next
            Me.Dispose()

            Err.Clear()
        End If

        Exit Sub

ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.cmdSave.Click")

    End Sub


    ''' <summary>
    ''' Maps the folder mode to one of five setting names and gives objTeamSettings the string form
    ''' of all configured lists; for example TaskFolder is stored under strTPS3. An unmatched mode
    ''' leaves the name empty, and then nothing is saved.
    ''' </summary>
    Public Sub SaveConfiguredListsToSharePointSettings(ByVal intFolderMode As enDefaultFolderMode, ByVal CommonConfiguredLists As cConfiguredLists)

        On Error GoTo ErrHandler

        Dim strRegistryKeyName As String
        strRegistryKeyName = ""
        Select Case intFolderMode
            Case enDefaultFolderMode.MailFolder
                strRegistryKeyName = "strTPS1"
            Case enDefaultFolderMode.AppointmentFolder
                strRegistryKeyName = "strTPS2"
            Case enDefaultFolderMode.TaskFolder
                strRegistryKeyName = "strTPS3"
            Case enDefaultFolderMode.JournalFolder
                strRegistryKeyName = "strTPS4"
            Case enDefaultFolderMode.ContactFolder
                strRegistryKeyName = "strTPS5"
        End Select


        If strRegistryKeyName <> "" Then
            objTeamSettings.SaveConfiguredList(strRegistryKeyName, CommonConfiguredLists.ToStringValues())
        End If

        Exit Sub

ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.SaveConfiguredListsToSharePointSettings")
    End Sub

    ''' <summary>
    ''' Uses the same mode mapping, but with names of the form ConfiguredLists followed by the item
    ''' kind, written through WriteSettingToRegistry with an empty first argument; for example
    ''' AppointmentFolder is written as ConfiguredListsAppointment. An unmatched mode writes
    ''' nothing.
    ''' </summary>
    Public Sub SaveConfiguredListsToRegistry(ByVal strSiteAndListPath As String, ByVal intFolderMode As enDefaultFolderMode, ByVal CommonConfiguredLists As cConfiguredLists)

        On Error GoTo ErrHandler

        Dim strRegistryKeyName As String
        strRegistryKeyName = ""
        Select Case intFolderMode
            Case enDefaultFolderMode.MailFolder
                strRegistryKeyName = "ConfiguredListsMail"
            Case enDefaultFolderMode.AppointmentFolder
                strRegistryKeyName = "ConfiguredListsAppointment"
            Case enDefaultFolderMode.TaskFolder
                strRegistryKeyName = "ConfiguredListsTask"
            Case enDefaultFolderMode.JournalFolder
                strRegistryKeyName = "ConfiguredListsJournal"
            Case enDefaultFolderMode.ContactFolder
                strRegistryKeyName = "ConfiguredListsContact"
        End Select


        If strRegistryKeyName <> "" Then

            WriteSettingToRegistry("", strRegistryKeyName, CommonConfiguredLists.ToStringValues())
        End If
        Exit Sub

ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.SaveConfiguredListsToRegistry")
    End Sub
    ''' <summary>
    ''' Goes through every mapped row. For a row of type Choice, it sends the Outlook field's choice
    ''' values from GetChoiceList to the mapped SharePoint field. For the HTMLBody row whose type
    ''' text is Note, it updates that field's schema, but only while intRetainImagesInSharePoint is
    ''' set. Rows of any other type cause no SharePoint call.
    ''' </summary>
    Private Sub AddUpdateChoiceItems()
        Dim lngCount As Long
        Dim strCaseListSelect As String
        Dim strSPFieldName As String

        Dim objOutlookField, objChoiceList, objDataType, objSPFieldName As Object

        On Error GoTo ErrHandler

        For lngCount = 1 To FPS.DataRowCnt


            objSPFieldName = Nothing
            FPS.GetText(SHAREPOINT_FIELD_COLUMN, lngCount, objSPFieldName)
            objDataType = Nothing
            FPS.GetText(2, lngCount, objDataType)
            If Trim(objSPFieldName) <> "" Then

                objOutlookField = Nothing
                FPS.GetText(1, lngCount, objOutlookField)

                If CStr(objDataType) = "Choice" Then

                    strSPFieldName = objListFields.GetSharePointFieldName(Trim(objSPFieldName))
                    objChoiceList = GetChoiceList(objOutlookField)
                    ' The internal name identifies the field, and the caption shown in the grid is
                    ' passed as the display name.
                    populateFieldsToChoiceFieldSP(strSPFieldName, objSPFieldName, objChoiceList)

                ElseIf CStr(objDataType) = "Note" And CStr(objOutlookField) = "HTMLBody" Then
                    If objTeamSettings.intRetainImagesInSharePoint Then
                        strSPFieldName = objListFields.GetSharePointFieldName(Trim(objSPFieldName))
                        UpdateSharePointCaseFieldSchemaSP(strSPFieldName, objSPFieldName, CStr(objDataType))
                    End If

                End If


            End If
        Next

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.AddUpdateChoiceItems")
    End Sub

    ''' <summary>
    ''' Connects on demand: a connection to the tCaseList list is made only while objSharePoint is
    ''' Nothing, and otherwise the existing connection is reused as it is. It returns False when
    ''' that connection fails. On an error it logs and returns False, the Boolean default; otherwise
    ''' it returns what UpdateSharePointCaseFieldSchema reports.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchemaSP(ByVal strChoiceSPField As String,
    ByVal strChoiceDisplayName As String, ByVal strDataType As String) As Boolean
        On Error GoTo SubErrHandler

        Dim blnConnect As Boolean = True


        If objSharePoint Is Nothing Then
            'Make connection to SharePoint using Web Service

            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID
            End With
            blnConnect = objSharePoint.ConnectLists(False)
            If Not blnConnect Then
                UpdateSharePointCaseFieldSchemaSP = False
                Exit Function
            End If

        End If

        On Error GoTo SubErrHandler
        If Not (objSharePoint Is Nothing) Then

            UpdateSharePointCaseFieldSchemaSP = objSharePoint.UpdateSharePointCaseFieldSchema(strChoiceSPField, _
            strChoiceDisplayName, strDataType)
        End If

        Exit Function
SubErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.UpdateSharePointCaseFieldSchemaSP")
        Exit Function

    End Function

    ''' <summary>
    ''' Uses the same connect-on-demand rule as the schema update above. VarList is handed on
    ''' unchanged to PopulateListValuesToChoiceField, whose result is returned, and the function
    ''' gives False when connecting fails or an error is logged.
    ''' </summary>
    Function populateFieldsToChoiceFieldSP(ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal VarList As Object) As Boolean
        On Error GoTo SubErrHandler

        Dim blnConnect As Boolean = True

        If objSharePoint Is Nothing Then
            'Make connection to SharePoint using Web Service

            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID
            End With
            blnConnect = objSharePoint.ConnectLists(False)
            If Not blnConnect Then
                populateFieldsToChoiceFieldSP = False
                Exit Function
            End If

        End If

        On Error GoTo SubErrHandler
        If Not (objSharePoint Is Nothing) Then

            populateFieldsToChoiceFieldSP = objSharePoint.PopulateListValuesToChoiceField(strChoiceSPField, strChoiceDisplayName, VarList)
        End If

        Exit Function
SubErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.populateFieldsToChoiceFieldSP")
        Exit Function
    End Function


    ''' <summary>
    ''' Compares every mapping with every other one. Two different Outlook fields that target the
    ''' same SharePoint field clash, unless that field is a note field. The message for the first
    ''' clash found is returned. Example: Subject to Title together with Categories to Title is
    ''' rejected. Body to Comments together with HTMLBody to Comments passes when Comments is a note
    ''' field.
    ''' </summary>
    Private Function DuplicateFields(ByVal objMappings As cMappings) As String

        On Error GoTo ErrHandler
        Dim objMapping1 As cMapping
        Dim objMapping As cMapping
        Dim blnIsNoteType As Boolean
        Dim strMsg As String = ""

        For Each objMapping In objMappings.dicList.Values

            blnIsNoteType = objListFields.IsNoteField(objMapping.SharePointField)

            For Each objMapping1 In objMappings.dicList.Values
                ' Keys are unique Outlook names, so the last condition excludes only the pairing
                ' of a mapping with itself.
                If Not blnIsNoteType And objMapping.SharePointField = objMapping1.SharePointField And objMapping1.OutlookField <> objMapping.OutlookField Then
                    strMsg = "'" & objMapping.OutlookField & "' and '" & _
                        objMapping1.OutlookField & "' cannot be mapped to the same SharePoint field." & vbNewLine & _
                        "You can map multiple Outlook fields to a single SharePoint field having a note data type (eg. description field) only!"
                    GoTo ExitHandler
                End If
            Next

        Next
' The result is "" only when no pair clashed. After an error the result is Nothing, which VB
' compares equal to "", so the caller treats that as no duplicates.
ExitHandler:
        DuplicateFields = strMsg
        Exit Function
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.DuplicateFields")
    End Function

    ''' <summary>
    ''' Acts only when the chosen entry is CONST_NEW_FIELD. It asks for a name and creates the field
    ''' with a SharePoint type derived from the row's Outlook data type. It then reloads the list
    ''' with blnReload True, so the new field appears in every combo while other choices stay, and
    ''' puts the name into the cell. A cancelled or blank prompt writes empty text back into the
    ''' cell.
    ''' </summary>
    Private Sub FPS_ComboSelChange(ByVal sender As System.Object, ByVal e As AxFPUSpreadADO._DSpreadEvents_ComboSelChangeEvent) Handles FPS.ComboSelChange
        On Error GoTo ErrHandler

        Dim objSPField As Object = Nothing

        FPS.GetText(e.col, e.row, objSPField)


        Dim objDataType As Object = Nothing
        FPS.GetText(2, e.row, objDataType)

        ' The type is derived on every combo change, even when no field ends up being created.
        Dim strSPDataType As String = GetEquivalentSharePointDataType(objDataType)

        If CStr(objSPField) = CONST_NEW_FIELD Then
            Dim strFieldName As String

            ' TopMost is turned off around the prompt so the InputBox can appear above this form,
            ' and it is turned back on afterwards.
            Me.TopMost = False
            strFieldName = InputBox("Specify a unique name for the new field!", "Field Name")
            objSPField = ""
            Me.TopMost = True
            If strFieldName <> "" Then
                objSPField = strFieldName
                If AddNewFieldToSharePointList(strFieldName, strSPDataType) Then
                    ' Reloading rebuilds objListFields, so a later Save can turn the new caption
                    ' into its internal name.
                    LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)
                    FPS.SetText(e.col, e.row, objSPField)
                End If
            Else
                FPS.SetText(e.col, e.row, objSPField)
            End If
        End If

' The error path resumes here after logging.
ExitHandler:
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.FPS_ComboSelChange")
        Resume ExitHandler
    End Sub


    ''' <summary>
    ''' Uses the same connect-on-demand rule as the other helpers. It returns the result of
    ''' AddSingleField, or False when connecting fails or an error is logged.
    ''' </summary>
    Function AddNewFieldToSharePointList(ByVal strFieldName As String, ByVal strDataType As String) As Boolean
        On Error GoTo SubErrHandler

        Dim blnConnect As Boolean = True

        If objSharePoint Is Nothing Then
            'Make connection to SharePoint using Web Service

            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID
            End With
            blnConnect = objSharePoint.ConnectLists(False)
            If Not blnConnect Then
                AddNewFieldToSharePointList = False
                Exit Function
            End If

        End If

        On Error GoTo SubErrHandler
        If Not (objSharePoint Is Nothing) Then

            AddNewFieldToSharePointList = objSharePoint.AddSingleField(strFieldName, strDataType)
        End If

        Exit Function
SubErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.AddNewFieldToSharePointList")
        Exit Function
    End Function

    ''' <summary>
    ''' Opens the mapping for a list supplied by the caller and does nothing when either the URL or
    ''' the name is empty. It records the list and shows its path. It loads the stored configuration
    ''' if there is one, clears column 4 and reloads the fields with the saved mapping applied.
    ''' Last, it makes the form 650 high and centres it vertically.
    ''' </summary>
    Public Sub LoadCommonMappingDialog(ByVal tListURL_temp As String, ByVal tListName_temp As String, ByVal tListGUID_temp As String)
        Dim strSelectedList As String
        On Error GoTo ErrHandler

        If tListURL_temp <> "" And tListName_temp <> "" Then

            tCaseListSiteURL = tListURL_temp
            tCaseListName = tListName_temp
            tCaseListGUID = tListGUID_temp

            ' The path is the site URL after fncClearEndSlash, then /Lists/ and the list name.
            ' SelectSiteList compares this text without regard to case to tell whether the list
            ' changed.
            txtSharePointListURL.Text = fncClearEndSlash(tListURL_temp) & "/Lists/" & tListName_temp
            lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"
            FPS.Visible = True
            showProgressDialog()

            ' The copy below reads the type fields of the current setting, so a setting must exist
            ' first.
            If ConfigureListSetting Is Nothing Then
                ConfigureListSetting = New cConfiguredList
            End If

            ' The setting starts anew, with the type chosen on the form and no mappings, so the
            ' stored one of the list shown before stays as it was. With no saved configuration for
            ' this list, the mapping stays empty and column 4 stays blank.
            ConfigureListSetting = New cConfiguredList With {.strFormType = ConfigureListSetting.strFormType, .strMailPostType = ConfigureListSetting.strMailPostType,
                                                             .strMessageClass = ConfigureListSetting.strMessageClass, .Mappings = New cMappings}
            Dim strSelectedKey As String
            strSelectedKey = GetKeyName(tCaseListSiteURL, tCaseListName)
            ' A stored configuration replaces the fresh one completely, including the types that
            ' were carried over.
            If CommonConfiguredLists.DicList.ContainsKey(strSelectedKey) Then
                ConfigureListSetting = CommonConfiguredLists.DicList(strSelectedKey)

            End If

            ' Must run before LoadSPList, because ApplySelectedMapping writes only the cells it
            ' has a mapping for.
            ResetGrids()

            Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)
            EndProgressDialog()

            cmdSave.Enabled = True
            MaximizeBox = True
            Me.Height = 650
            On Error Resume Next

            ' Worked example: on a working area 1040 high, the top is (1040 - 650) / 2 = 195; any
            ' failure here is ignored.
            Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

            Err.Clear()

        End If

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.LoadCommonMappingDialog")

    End Sub

    ''' <summary>
    ''' Shows the list chooser as a modal dialog. When a site and a list are picked, it records
    ''' them. Only if the new path differs from the one shown before, ignoring case, it reloads the
    ''' configuration and the grid as LoadCommonMappingDialog does. Picking the same list again
    ''' keeps the current edits in the grid. It returns whether a list was picked.
    ''' </summary>
    Public Function SelectSiteList() As Boolean
        On Error GoTo ErrHandler

        Dim strCaseListSiteURL As String
        Dim strCaseListName As String
        Dim strCaseListGUID As String
        Dim strPrevSPListPath As String = ""
        Dim blnListChosen As Boolean

        If Trim(txtSharePointListURL.Text) <> "" Then
            strPrevSPListPath = Trim(txtSharePointListURL.Text)
        End If

        Me.TopMost = False
        fChooseList = New fChooseSharePointList
        If Trim(txtSharePointListURL.Text) = "" Then
            ' With no list shown yet, the chooser is told not to load saved list settings.
            fChooseList.blnLoadSavedListSettings = False
        End If
        fChooseList.ShowDialog()

        ' Under mono, ShowDialog disables the other open forms and enables them again only when the
        ' dialog is closed; the chooser is only hidden, so this form would stay disabled.
        Me.Enabled = True
        Me.TopMost = True
        ' From here on errors are skipped rather than passed to ErrHandler, so the function still
        ' reaches its return value.
        On Error Resume Next
        If Not (fChooseList Is Nothing) Then
            strCaseListSiteURL = fChooseList.SelectedSiteURL
            strCaseListName = fChooseList.SelectedListName
            strCaseListGUID = fChooseList.SelectedListGUID

            If strCaseListSiteURL <> "" And strCaseListName <> "" Then
                blnListChosen = True
                tCaseListSiteURL = strCaseListSiteURL
                tCaseListName = strCaseListName
                tCaseListGUID = strCaseListGUID

                txtSharePointListURL.Text = fncClearEndSlash(strCaseListSiteURL) & "/Lists/" & strCaseListName
                lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"
                FPS.Visible = True
                ' Example: a path shown before that ends in /Lists/Tasks and a new one ending in
                ' /lists/tasks compare equal, so nothing reloads.
                If LCase(strPrevSPListPath) <> LCase(txtSharePointListURL.Text) Then
                    showProgressDialog()


                    ' A new setting, so the stored one of the list shown before stays as it was; the type
                    ' chosen on the form carries over.
                    ConfigureListSetting = New cConfiguredList With {.strFormType = ConfigureListSetting.strFormType, .strMailPostType = ConfigureListSetting.strMailPostType,
                                                                     .strMessageClass = ConfigureListSetting.strMessageClass, .Mappings = New cMappings}

                    Dim strSelectedKey As String
                    strSelectedKey = GetKeyName(tCaseListSiteURL, tCaseListName)
                    If CommonConfiguredLists.DicList.ContainsKey(strSelectedKey) Then
                        ConfigureListSetting = CommonConfiguredLists.DicList(strSelectedKey)
                    End If

                    ResetGrids()

                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)
                    EndProgressDialog()
                    cmdSave.Enabled = True
                    MaximizeBox = True
                    Me.Height = 650

                    On Error Resume Next

                    Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

                    Err.Clear()
                End If


            Else

                blnListChosen = False
            End If

            ' The chooser is closed only after its Selected values have been read.
            fChooseList.Close()
        End If

        On Error Resume Next
        fChooseList = Nothing
        Err.Clear()

        If (Me.Visible = False) And blnListChosen Then
            ' If the form was hidden and a list was picked, this opens it as a modal dialog, so
            ' the function returns only after the form closes.
            Me.ShowDialog()
        End If

        SelectSiteList = blnListChosen

        Exit Function
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.SelectSiteList")
        Exit Function
    End Function

    Private Sub cmdSharePointListURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSharePointListURL.Click
        Call SelectSiteList()
    End Sub

    ''' <summary>
    ''' After a Yes answer, forgets the chosen list, empties the URL box and objMappings, disables
    ''' Save and shrinks the form to 285 high. The grid cells and ConfigureListSetting are left as
    ''' they are.
    ''' </summary>
    Private Sub cmdClearApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearApp.Click
        On Error GoTo ErrHandler

        If txtSharePointListURL.Text <> "" Then

            Dim objResponse As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Are you sure you want to reset the SharePoint list and the mapping information?", _
            MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Publisher Process Helper")

            If objResponse = vbYes Then
                txtSharePointListURL.Text = ""
                tCaseListSiteURL = ""
                tCaseListName = ""
                tCaseListGUID = ""
                objMappings = New cMappings
                lblWarning.Text = ""
                cmdSave.Enabled = False
                MaximizeBox = False
                Me.Height = 285
            End If

        End If

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.cmdSharePointListURL_Click")
    End Sub

    ''' <summary>
    ''' Keeps the width at 800 or more. While a list is shown, the height is kept at 500 or more;
    ''' with no list, the 285 compact height is allowed.
    ''' </summary>
    Private Sub fCommonMappings_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

        On Error Resume Next
        If Me.Width < 800 Then
            Me.Width = 800
        End If

        If txtSharePointListURL.Text <> "" Then
            If Me.Height < 500 Then
                Me.Height = 500
            End If
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Gets the default folder for DefaultFolderMode through ounCurrNameSpace. Any other mode
    ''' returns Nothing, and LoadForm then skips loading the fields.
    ''' </summary>
    Private Function GetDefaultOutlookFolder() As Outlook.MAPIFolder

        Select Case DefaultFolderMode
            Case enDefaultFolderMode.MailFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
            Case enDefaultFolderMode.AppointmentFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)
            Case enDefaultFolderMode.TaskFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)
            Case enDefaultFolderMode.JournalFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderJournal)
            Case enDefaultFolderMode.ContactFolder
                Return ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        End Select
    End Function

    ''' <summary>
    ''' Label for the folder mode, shown in txtCurrentFolder; any other mode returns Nothing.
    ''' </summary>
    Private Function GetFolderTypeName() As String

        Select Case DefaultFolderMode
            Case enDefaultFolderMode.MailFolder
                Return "Mail or Post Items"
            Case enDefaultFolderMode.AppointmentFolder
                Return "Appointment Items"
            Case enDefaultFolderMode.TaskFolder
                Return "Task Items"
            Case enDefaultFolderMode.JournalFolder
                Return "Journal Items"
            Case enDefaultFolderMode.ContactFolder
                Return "Contact Items"
        End Select

    End Function

    Public Sub LoadForm()
        '---------------------------------------------------------------------------------------
        ' Procedure : Load
        ' Purpose   : Load the form
        '---------------------------------------------------------------------------------------
        '
        On Error GoTo ErrHandler

        ' ConfigureListSetting must already be set, because it is read below without a Nothing
        ' check. When no list is configured, Save is disabled and the form shows at its compact
        ' height of 285.
        Dim strSelectedListURL As String


        subSetupGrid()

        With ConfigureListSetting

            tCaseListSiteURL = .ListSiteURL
            tCaseListName = .ListName
            tCaseListGUID = .ListGUID

            strSelectedListURL = Trim(.ListSiteURL)

            If strSelectedListURL <> "" Then
                ' Built the same way as in SelectSiteList, so that its comparison of paths
                ' matches.
                strSelectedListURL = fncClearEndSlash(strSelectedListURL) & "/Lists/" & Trim(.ListName)
            End If

            subSetupGrid()
            ' Empty types are set to "0" on the setting itself, so the next Save stores them that
            ' way.
            If .strMailPostType = "" Then .strMailPostType = "0"
            If .strFormType = "" Then .strFormType = "0"

            objFolder = GetDefaultOutlookFolder()

        End With

        On Error GoTo ErrHandler
        If Not objFolder Is Nothing Then

            txtCurrentFolder.Text = GetFolderTypeName()

            Call LoadFields()

            txtSharePointListURL.Text = strSelectedListURL

            'Load existing list
            If Trim(txtSharePointListURL.Text) <> "" Then
                ' blnReload defaults to False here, so the columns are locked and the saved
                ' mapping is applied.
                Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID)
            Else

                cmdSave.Enabled = False
                MaximizeBox = False
                Me.Height = 285
            End If

            EndProgressDialog()
        End If

        GridResize()

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadForm")
    End Sub


    Sub GridResize()
        On Error Resume Next

        With FPS
            ' Widths scale with the grid width and the colour depth. With a width of 8000 and 32
            ' bits per pixel, columns 1 and 4 get 8000 / 8 * 32 = 32000 and columns 2 and 3 get
            ' about 21333. Errors are swallowed.
            .ColWidth(1) = FPS.Width / 8 * Screen.PrimaryScreen.BitsPerPixel
            .ColWidth(2) = FPS.Width / 12 * Screen.PrimaryScreen.BitsPerPixel
            .ColWidth(3) = FPS.Width / 12 * Screen.PrimaryScreen.BitsPerPixel
            .ColWidth(SHAREPOINT_FIELD_COLUMN) = FPS.Width / 8 * Screen.PrimaryScreen.BitsPerPixel
        End With

        Err.Clear()

    End Sub


    ''' <summary>
    ''' Load the fields
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadFields()

        ' Creates a new item of the folder's default type only to read its ItemProperties. It
        ' keeps the wanted fields, adds the body fields, writes them into columns 1 to 3, sorts,
        ' colours and locks them, and finally deletes the item.
        On Error GoTo ErrHandler

        Dim objItem As Object = Nothing
        Dim objItemProperties As Outlook.ItemProperties
        Dim objItemProperty As Outlook.ItemProperty

        Dim objOutlookField As cOutlookField
        Dim objOutlookFields As cOutlookFields

        Dim blnHTMLBody As Boolean = False
        Dim intCount As Integer = 0

        If objFolder Is Nothing Then
            Exit Sub

        End If

        ' Mail and post folders also get an HTMLBody row, and both read their properties from a
        ' mail item.
        If objFolder.DefaultItemType = Outlook.OlItemType.olMailItem Or objFolder.DefaultItemType = Outlook.OlItemType.olPostItem Then blnHTMLBody = True

        Select Case objFolder.DefaultItemType
            Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                objItem = oua.CreateItem(Outlook.OlItemType.olMailItem)

            Case Outlook.OlItemType.olAppointmentItem
                objItem = oua.CreateItem(Outlook.OlItemType.olAppointmentItem)

            Case Outlook.OlItemType.olTaskItem
                objItem = oua.CreateItem(Outlook.OlItemType.olTaskItem)

            Case Outlook.OlItemType.olJournalItem
                objItem = oua.CreateItem(Outlook.OlItemType.olJournalItem)

            Case Outlook.OlItemType.olContactItem
                objItem = oua.CreateItem(Outlook.OlItemType.olContactItem)

        End Select

        objOutlookFields = New cOutlookFields


        On Error GoTo ErrHandler
        If Not objItem Is Nothing Then
            objItemProperties = objItem.ItemProperties
            If Not objItemProperties Is Nothing Then
                If objItemProperties.Count > 0 Then

                    objOutlookFields = New cOutlookFields

                    For intCount = 0 To objItemProperties.Count - 1
                        Dim blnUnwantedField As Boolean = False
                        objItemProperty = objItemProperties(intCount)
                        If Not objItemProperty Is Nothing Then
                            ' IsUnwantedFields keeps a built-in property only when it is listed in
                            ' dicSupportFields, and keeps a user property unless it is a
                            ' date-time.
                            If IsUnwantedFields(objItemProperty) = False Then
                                objOutlookField = New cOutlookField
                                With objOutlookField
                                    .FieldName = objItemProperty.Name

                                    ' Of Outlook's internal properties, only date fields are kept.
                                    ' blnUnwantedField drops all the others.
                                    If objItemProperty.Type = Outlook.OlUserPropertyType.olOutlookInternal Then
                                        If IsDateFieldOutlookInternal(objItemProperty.Name) Then
                                            .FieldType = cOutlookField.TypeConstants.DateInternal
                                        Else
                                            blnUnwantedField = True
                                            .FieldType = objItemProperty.Type
                                        End If

                                    Else
                                        If Me.IsChoiceDataType(objItemProperty.Name) = True Then
                                            ' Choice is one of the code's own type codes, not an
                                            ' Outlook property type.
                                            .FieldType = cOutlookField.TypeConstants.Choice
                                        Else
                                            .FieldType = objItemProperty.Type

                                        End If

                                    End If
                                    ' The flag ends up as the True or False text in column 3,
                                    ' which LoadBackColorForGrid uses to colour the row.
                                    .UserDefined = objItemProperty.IsUserProperty
                                    .SharePointField = ""
                                End With

                                If blnUnwantedField = False Then
                                    ' When two properties share a name, the first one read is
                                    ' kept.
                                    If Not objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) Then

                                        objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
                                    End If
                                End If
                            End If
                        End If

                    Next

                    ' Runs after the loop, so a Body property already read from the item keeps its
                    ' own entry.
                    Call AddBodyFields(objOutlookFields, blnHTMLBody)

                    If objOutlookFields.dicList.Count > 0 Then

                        FPS.SetArray(1, 1, objOutlookFields.ToArray)
                        ' MaxRows is set to the field count, so LockCells and the sort cover
                        ' exactly the loaded rows.
                        FPS.MaxRows = objOutlookFields.dicList.Count

                    End If
                    ' Sorting by Outlook field name comes before colouring and locking because
                    ' both of those act row by row.
                    SortCol(1)
                    FPS.BackColorStyle = FPUSpreadADO.BackColorStyleConstants.BackColorStyleOverVertGridOnly


                    With FPS
                        .Row = 1
                        .Row2 = objOutlookFields.dicList.Count
                        .Col = 1
                        .Col2 = 3
                        .BlockMode = True
                        .BlockMode = False

                    End With

                    LoadBackColorForGrid()
                    LockCells(1, 3, 1, FPS.MaxRows, True)
                End If
            End If

            objOutlookFields = Nothing
            objItemProperties = Nothing
            ' Deletes the temporary item once its properties have been read.
            objItem.Delete()
            objItem = Nothing
        End If
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.Form_Load")
    End Sub

    ''' <summary>
    ''' Colours columns 1 to 3 of each row from its column 3 text: False (a built-in property) gives
    ''' beige, and any other non-empty text gives misty rose. Rows with an empty column 3 keep the
    ''' default colour.
    ''' </summary>
    Private Sub LoadBackColorForGrid()
        Dim lngRow As Long
        Dim objData As Object = Nothing

        On Error GoTo ErrHandler

        For lngRow = 1 To FPS.DataRowCnt
            objData = Nothing
            If FPS.GetText(3, lngRow, objData) Then
                If CStr(objData) <> "" Then

                    FPS.Row = lngRow
                    FPS.Col = 1
                    FPS.Col2 = 3
                    FPS.BlockMode = True
                    If CStr(objData) = "False" Then
                        FPS.BackColor = Color.Beige
                    Else
                        FPS.BackColor = Color.MistyRose
                    End If
                    FPS.BlockMode = False
                End If
            End If
        Next

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadBackColorForGrid")
    End Sub

    ''' <summary>
    ''' Matches a fixed list of Outlook property names without regard to case; a matching name is
    ''' given the Choice type in the grid. Example: Importance gives True, and Subject gives False,
    ''' the Boolean default.
    ''' </summary>
    Public Function IsChoiceDataType(ByVal strOutlookProperty As String) As Boolean
        Select Case LCase(strOutlookProperty)
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", _
            "busystatus", "downloadstate", "status", "meetingstatus", "netmeetingtype", "gender", _
            "selectedmailingaddress", "delegationstate", "ownership", "responsestatus", "recurrencestate"

                Return True

        End Select

    End Function

    ''' <summary>
    ''' Sorts the data rows 1 to DataRowCnt across all columns, keyed on the given column, so each
    ''' row stays together.
    ''' </summary>
    Sub SortCol(ByVal Col As Long)
        On Error GoTo ErrHandler
        With FPS
            Call .Sort(1, 1, FPS.MaxCols, FPS.DataRowCnt, FPUSpreadADO.SortByConstants.SortByRow, Col, 1)
        End With
        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.SortCol")
    End Sub

    ''' <summary>
    ''' Adds a multi-line Body row, and for mail or post an HTMLBody row, unless a field of that
    ''' name is already present. Neither is user-defined, so both are coloured beige.
    ''' </summary>
    Private Sub AddBodyFields(ByRef objOutlookFields As cOutlookFields, Optional ByVal blnHTMLBody As Boolean = False)
        On Error GoTo ErrHandler

        Dim objOutlookField As cOutlookField

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "Body"
            .FieldType = cOutlookField.TypeConstants.MultiLineText
            .UserDefined = False
            .SharePointField = ""
        End With

        If Not objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) Then objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)

        If blnHTMLBody Then
            objOutlookField = New cOutlookField
            With objOutlookField
                .FieldName = "HTMLBody"
                .FieldType = cOutlookField.TypeConstants.MultiLineText
                .UserDefined = False
                .SharePointField = ""
            End With

            If Not objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) Then objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)

        End If
        objOutlookField = Nothing

        Exit Sub
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.AddBodyFields")
    End Sub

    ''' <summary>
    ''' Starts from unwanted. A built-in property is kept only if its lower-cased name is a key of
    ''' dicSupportFields, and a user property is kept unless it is a date-time. Example: a user text
    ''' property is kept and a user date property is dropped. An error after the first assignment
    ''' leaves the result True, so the property is dropped.
    ''' </summary>
    Private Function IsUnwantedFields(ByVal objItemProperty As Outlook.ItemProperty) As Boolean
        On Error GoTo ErrHandler

        IsUnwantedFields = True
        If objItemProperty.IsUserProperty = False Then
            If dicSupportFields.ContainsKey(LCase(objItemProperty.Name)) Then IsUnwantedFields = False
        Else
            If objItemProperty.Type <> Outlook.OlUserPropertyType.olDateTime Then IsUnwantedFields = False
        End If


        Exit Function
ErrHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.IsUnwantedFields")
    End Function

End Class
