' The form lets a user map properties of the items in one Outlook folder onto fields of a chosen
' SharePoint list, and store that mapping. LoadForm reads ConfigureListSetting and resolves the
' folder. LoadFields then fills the grid FPS with the properties of a sample item. LoadSPList
' fetches the list's writable fields, and ApplyMappings turns column 4 into a per-row dropdown and
' writes the stored mappings into it. cmdSave_Click reads the grid back into a cMappings, rejects
' shared non-note targets, stores the setting under a folder-and-list key and pushes choice values
' and schema changes to SharePoint. The blnJustLoaded flag keeps control events raised during
' LoadForm from reloading the grid.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Xml

Public Class fMappings
#Region "Variable Declarations"
    ''' <summary>
    ''' Editable fields of the list now shown, keyed by internal name. LoadSPList rebuilds it. While
    ''' it is Nothing, ApplyMappings returns at once. cmdSave_Click, AddUpdateChoiceItems and
    ''' DuplicateFields use it to turn the captions shown in column 4 back into internal names.
    ''' </summary>
    Private objListFields As cSharePointFields

    ''' <summary>
    ''' cmdSave_Click rebuilds this from the grid. cmdExit_Click sets it to Nothing and
    ''' cmdClearApp_Click empties it, so after those it no longer holds what was saved.
    ''' </summary>
    Public objMappings As cMappings
    ''' <summary>
    ''' The setting being edited. LoadForm reads its list, folder path and form type, and
    ''' cmdSave_Click writes the result back into it. It must be set before LoadForm runs, because
    ''' LoadForm reads it without a check. Choosing another list replaces it with a new or stored
    ''' instance.
    ''' </summary>
    Public ConfigureListSetting As cConfiguredList
    ''' <summary>
    ''' These three name the list chosen on the form. They can differ from ConfigureListSetting
    ''' until a save copies them in. The helper methods that reconnect to SharePoint use them when
    ''' no shared connection exists yet.
    ''' </summary>
    Public tCaseListSiteURL As String
    Public tCaseListName As String
    Public tCaseListGUID As String

    ''' <summary>
    ''' The column number of the SharePoint Field column.
    ''' </summary>
    Const SHAREPOINT_FIELD_COLUMN As Integer = 4
    ''' <summary>
    ''' The folder whose items supply the grid rows. Its EntryID forms part of the key that a
    ''' configuration is stored under.
    ''' </summary>
    Private objFolder As outlook.MAPIFolder
    ''' <summary>
    ''' While True, LoadFields and ApplyMappings return without doing anything. LoadForm sets it
    ''' around the code that checks option buttons and selects combo items, because those controls
    ''' raise events that would otherwise reload the grid once for each control.
    ''' </summary>
    Private blnJustLoaded As Boolean = False

#End Region

    ''' <summary>
    ''' Blanks only column 4 in each data row, so the Outlook field, data type and user-defined
    ''' columns stay. It runs before another list loads, so no caption from the previous list is
    ''' left behind.
    ''' </summary>
    Private Sub ResetGrids()
        On Error GoTo L0
        Dim I As Integer
        Dim vTemp As Object

        'reset grid
        For I = 1 To Me.FPS.DataRowCnt
            With Me.FPS
                vTemp = Nothing
                vTemp = ""

                .SetText(SHAREPOINT_FIELD_COLUMN, I, vTemp)
            End With

        Next I

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ResetGrids")
    End Sub

    ''' <summary>
    ''' Returns True only when the list connects and yields at least one field. It returns False
    ''' when the connection fails or the list comes back empty, and in the empty case it shows a
    ''' warning. blnReload and blnCopyMappingsMessage pass through to ApplyMappings: the first skips
    ''' re-applying stored mappings, the second asks for the applied-count message.
    ''' </summary>
    Private Function LoadSPList(ByVal strURL As String, _
                               ByVal strListName As String, _
                               ByVal strListGUID As String, _
                               Optional ByVal blnReload As Boolean = False, _
                               Optional ByVal blnCopyMappingsMessage As Boolean = False) As Boolean
        Dim dicList As New Dictionary(Of String, XmlNode)
        Dim blnOK As Boolean
        Dim strName As String
        Dim blnTest As Boolean
        Dim objSharePointField As cSharePointField
        Dim objThisNode As XmlNode

        blnOK = True

        ' The shared objSharePoint is replaced here. Afterwards AddNewFieldToSharePointList,
        ' populateFieldsToChoiceFieldSP and UpdateSharePointCaseFieldSchemaSP, which build a
        ' connection only when none exists, work against this list.
        objSharePoint = New cSharePointConnection

        With objSharePoint
            .ServerPath = strURL
            .ListName = strListName
            .ListGUID = strListGUID
        End With

        ' The GUID identifies the list when it is known. Otherwise the display name is passed to
        ' GetListFields.
        If strListGUID <> "" Then
            strName = strListGUID
        Else
            strName = strListName
        End If


        ' No error trap is active yet, so an exception raised while connecting goes to the caller.
        ' A plain False result returns False from this method without a message.
        blnTest = objSharePoint.ConnectLists(False)

        If Not blnTest Then
            LoadSPList = False
            Exit Function
        End If

        On Error GoTo L0

        dicList = objSharePoint.GetListFields(strName, True)

        'check if there are fields in the selected list
        If dicList.Count > 0 Then
            ' The result is True even if the filter below rejects every field; only an empty reply
            ' from SharePoint gives False.
            LoadSPList = True

            objListFields = New cSharePointFields

            For Each objThisNode In dicList.Values
                objSharePointField = New cSharePointField

                objSharePointField.FromXML(objThisNode)

                ' A field is offered only if it is visible, writable and has a caption. It is also
                ' left out when its name is ContentType, its caption is Version, or its type is
                ' Computed or Calculated. When a name repeats, the first definition seen is kept.
                If objSharePointField.Hidden = False And objSharePointField.bReadOnly = False Then
                    If objSharePointField.Caption <> "" Then
                        If objSharePointField.Name <> "ContentType" And objSharePointField.Caption <> "Version" And objSharePointField.FieldType <> "Computed" And objSharePointField.FieldType <> "Calculated" Then
                            If objListFields.dicList.ContainsKey(objSharePointField.Name) = False Then
                                objListFields.dicList.Add(objSharePointField.Name, objSharePointField)
                            End If
                        End If
                    End If
                End If
            Next

            ' Runs only after objListFields is filled, because ApplyMappings builds each row's
            ' dropdown from it.
            Call ApplyMappings(blnReload, blnCopyMappingsMessage)
        Else
            ' The URL box is cleared so the form shows that no list is set. objListFields keeps
            ' whatever an earlier load put there.
            Me.txtSharePointListURL.Text = ""
            lblWarning.Text = "The list '" & strListName & "' under '" & strURL & "' does not exist! Most likely, it might have been removed. Choose and configure a new SharePoint list."
            LoadSPList = False
        End If

        dicList.Clear()
        dicList = Nothing
        objThisNode = Nothing
        objSharePointField = Nothing

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "LoadSPList")
    End Function

    ''' <summary>
    ''' For each grid row with a data type, sets the combo list of column 4 from objListFields,
    ''' filtered by that type and Outlook field. Unless blnReload is set, it then locks columns 1
    ''' and 2 and writes the stored mappings of ConfigureListSetting into column 4.
    ''' </summary>
    Private Sub ApplyMappings(Optional ByVal blnReload As Boolean = False, Optional ByVal blnCopyMappingsMessage As Boolean = False)
        Dim I As Long
        Dim vOutlookField As Object

        On Error GoTo L0

        If blnJustLoaded Then Exit Sub
        If objListFields Is Nothing Then Exit Sub

        'configure grids
        'add list of SharePoint fields to the mapping grid as a dropdown list

        If objListFields.dicList.Count > 0 Then
            For I = 1 To FPS.DataRowCnt
                With Me.FPS
                    ' The spread addresses cells through its Col and Row properties, so these two
                    ' select the cell that TypeComboBoxList changes below.
                    .Col = SHAREPOINT_FIELD_COLUMN
                    .Row = I
                End With

                vOutlookField = Nothing
                Dim vDataType As Object = Nothing

                Me.FPS.GetText(1, I, vOutlookField)

                ' GetText returns False when the data-type cell is empty. Such a row keeps
                ' whatever combo list it had before.
                If Me.FPS.GetText(2, I, vDataType) Then
                    Me.FPS.TypeComboBoxList = objListFields.ToDropDownList(vDataType, vOutlookField)
                End If

            Next I

            ' FPS_ComboSelChange passes True after adding a field, so the user's current choices
            ' in column 4 are not overwritten by the stored mappings.
            If Not blnReload Then
                FPS.BackColorStyle = FPUSpreadADO.BackColorStyleConstants.BackColorStyleOverVertGridOnly
                LockCells(1, 2, 1, FPS.MaxRows, True)

                Call ApplySelectedMapping(ConfigureListSetting.Mappings, blnCopyMappingsMessage)

            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ApplyMappings")
    End Sub

    ''' <summary>
    ''' Writes the caption of each stored target into column 4 of every row whose Outlook field
    ''' matches, ignoring case. A mapping counts only when its SharePoint field still exists in
    ''' objListFields. Example: 5 stored mappings, 2 of whose fields were removed from the list,
    ''' give "Only 3 mapped fields association applied out of 5".
    ''' </summary>
    Private Sub ApplySelectedMapping(ByVal objMappings As cMappings, Optional ByVal blnShowAppliedMappingCount As Boolean = False)

        On Error GoTo L0

        'set mappings from objMappings
        Dim I As Long
        Dim objMapping As cMapping
        Dim objField As cSharePointField
        Dim vOutlookField As Object

        ' The total comes from the stored mappings, not from the grid, so a mapping for an Outlook
        ' field this item lacks lowers the applied count.
        Dim intMappingCount As Integer = objMappings.dicList.Count
        Dim intAppliedMapping As Integer = 0

        For Each objMapping In objMappings.dicList.Values
            For I = 1 To (Me.FPS.DataRowCnt)
                vOutlookField = Nothing
                Me.FPS.GetText(1, I, vOutlookField)

                If LCase(vOutlookField) = LCase(objMapping.OutlookField) Then
                    If objListFields.dicList.ContainsKey(objMapping.SharePointField) Then
                        intAppliedMapping += 1

                        objField = objListFields.dicList(objMapping.SharePointField)

                        ' The grid shows the caption, not the internal name. cmdSave_Click turns
                        ' it back with GetSharePointFieldName.
                        Me.FPS.SetText(SHAREPOINT_FIELD_COLUMN, I, objField.Caption)
                    End If
                End If
            Next I
        Next

        If blnShowAppliedMappingCount Then
            If intAppliedMapping = intMappingCount Then
                lblWarning.Text = "All " & intMappingCount & " mapped fields association applied successfully!"
            Else
                lblWarning.Text = "Only " & intAppliedMapping & " mapped fields association applied out of " & intMappingCount
            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ApplySelectedMapping")
    End Sub

    ''' <summary>
    ''' Builds four columns whose headers sit in row 0: Outlook field, data type, user-defined flag
    ''' and SharePoint field. Only column 4 is a combo box, and users can sort by clicking its
    ''' header.
    ''' </summary>
    Private Sub subSetupGrid()
        On Error GoTo L0

        'mapping FP spread
        With Me.FPS
            .FontName = "Tahoma"
            .UnitType = FPUSpreadADO.UnitTypeConstants.UnitTypeTwips

            .MaxCols = 4
            .SetText(1, 0, "Outlook Field")

            .Col = 1

            .SetText(2, 0, "Data Type")

            .Col = 2
            ' Data type and user-defined columns are centred; the two name columns keep the
            ' default alignment.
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
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.subSetupGrid")

    End Sub

    ''' <summary>
    ''' Column widths follow the control width, scaled by the screen's bits per pixel. Columns 1 and
    ''' 4 get an eighth and columns 2 and 3 a twelfth. Example: a width of 800 at 32 bits gives 3200
    ''' and about 2133. Any error is ignored.
    ''' </summary>
    Public Sub GridResize()
        On Error Resume Next
        With Me.FPS
            .set_ColWidth(1, Me.FPS.Width / 8 * Screen.PrimaryScreen.BitsPerPixel)
            .set_ColWidth(2, Me.FPS.Width / 12 * Screen.PrimaryScreen.BitsPerPixel)
            .set_ColWidth(3, Me.FPS.Width / 12 * Screen.PrimaryScreen.BitsPerPixel)
            .set_ColWidth(SHAREPOINT_FIELD_COLUMN, Me.FPS.Width / 8 * Screen.PrimaryScreen.BitsPerPixel)
        End With
        Err.Clear()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets Lock on the rectangle from Col/Row to Col2/Row2. BlockMode is switched off again so
    ''' that later single-cell Col and Row settings do not act on a block.
    ''' </summary>
    Public Sub LockCells(ByVal Col As Long, ByVal col2 As Long, ByVal Row As Long, ByVal row2 As Long, ByVal celllock As Boolean)
        On Error GoTo L0

        Me.FPS.Col = Col
        Me.FPS.Col2 = col2
        Me.FPS.Row = Row
        Me.FPS.Row2 = row2

        Me.FPS.BlockMode = True
        Me.FPS.Lock = celllock
        Me.FPS.BlockMode = False

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LockCells")
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form instance and its fields stay available to the code
    ''' that showed it. Nothing is written to the stored settings.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles cmdExit.Click

        objMappings = Nothing
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Sends one Update command that sets item ID strReportID's field strName, as a Lookup, to
    ''' strvalue, and returns the ows_ID attribute from the reply. It returns "" when the connection
    ''' fails or the attribute is absent. When an error is handled, the function value is never
    ''' assigned and is Nothing.
    ''' </summary>
    Public Function LoadLookUpSharePointField(ByVal strReportID As String, _
                                              ByVal strName As String, _
                                              ByVal strvalue As String) As String
        Dim blnTest As Boolean
        Dim strLookList As String
        Dim strLookGUID As String
        Dim strName1 As String
        Dim strXML As String = ""
        Dim strOWSID As String = ""
        Dim objReturn As XmlNode
        Dim objAttribute As XmlAttribute

        blnTest = True

        'connect to the list defined in the WSS Configuration section
        objSharePoint = New cSharePointConnection

        ' The connection takes its server path and list from AssignSharePointPathAndName, not from
        ' the list chosen on this form.
        Call AssignSharePointPathAndName(objSharePoint)

        blnTest = objSharePoint.ConnectLists(False)

        If Not blnTest Then
            Return ""
            Exit Function
        End If

        'Key Fields:
        'To the SharePoint list
        strLookList = objSharePoint.ListName
        strLookGUID = objSharePoint.ListGUID

        If strLookGUID <> "" Then
            strName1 = strLookGUID
        Else
            strName1 = strLookList
        End If

        On Error GoTo L0

        If Not objSharePoint Is Nothing Then
            strXML = "<Method ID='1' Cmd='Update'>"
            ' SecurityElement.Escape turns &, <, >, quotes and apostrophes inside the values into
            ' entities, so a value cannot break the markup.
            strXML = strXML & "<Field Name='ID'>" & System.Security.SecurityElement.Escape(strReportID) & "</Field>"
            strXML = strXML & "<Field Name ='" & System.Security.SecurityElement.Escape(strName) & "' Type='Lookup'>" & System.Security.SecurityElement.Escape(strvalue) & "</Field>"
            strXML = strXML & "</Method>"
            ' This runs after escaping, so only the literal attribute quotes change, for example
            ' Name='ID' to Name="ID". Apostrophes inside values are already entities and stay as
            ' they are.
            strXML = Replace(strXML, "'", """")

            objReturn = objSharePoint.UpdateListItems(strXML)

            If Not objReturn Is Nothing Then
                If objReturn.HasChildNodes Then
                    If objReturn.FirstChild.HasChildNodes Then
                        ' ChildNodes is zero-based, so index 1 reads the attributes of the second
                        ' child of the reply's first child.
                        For Each objAttribute In objReturn.FirstChild.ChildNodes(1).Attributes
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

        objReturn = Nothing
        objAttribute = Nothing

        Exit Function
L0:

        ' The request XML goes into the error text, so the failing command can be seen.
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & strXML, Err.Number, Erl, "modSharePoint.LoadLookUpSharePointField")
    End Function

    ''' <summary>
    ''' Each row with a non-empty column 4 becomes a mapping keyed by its trimmed Outlook field
    ''' name; for a repeated name the first row wins. When DuplicateFields returns a message,
    ''' nothing is stored and the form stays open.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim I As Long
        Dim vSharePointField As Object
        Dim vOutlookField As Object
        Dim strMessage As String
        Dim objMapping As cMapping

        On Error GoTo L0

        objMappings = New cMappings

        For I = 1 To (Me.FPS.DataRowCnt)

            vSharePointField = Nothing
            Me.FPS.GetText(SHAREPOINT_FIELD_COLUMN, I, vSharePointField)

            If Trim(vSharePointField) <> "" Then
                vOutlookField = Nothing
                Me.FPS.GetText(1, I, vOutlookField)

                objMapping = New cMapping
                With objMapping
                    .OutlookField = Trim(vOutlookField)
                    ' Column 4 holds captions; the stored mapping needs the internal field name.
                    .SharePointField = objListFields.GetSharePointFieldName(Trim(vSharePointField))
                End With

                If objMappings.dicList.ContainsKey(objMapping.OutlookField) = False Then
                    objMappings.dicList.Add(objMapping.OutlookField, objMapping)
                End If
            End If
        Next

        strMessage = DuplicateFields(objMappings)
        If strMessage <> "" Then
            lblWarning.Text = strMessage
        Else

            With ConfigureListSetting
                ' objFolder is set by LoadForm. If it is Nothing here, the error handler runs and
                ' nothing is saved.
                .EntryID = objFolder.EntryID

                .strFolderPath = txtCurrentFolder.Text
                .ListSiteURL = tCaseListSiteURL
                .ListName = tCaseListName
                .ListGUID = tCaseListGUID

                .Mappings = objMappings

                .blnFolderSpecific = True

                ' The key combines folder EntryID, site URL and list name, so saving the same
                ' folder and list again replaces the earlier entry instead of adding a second one.
                ' The list GUID is not part of the key.
                SelectedKey = GetKeyNameFolder(.EntryID, .ListSiteURL, .ListName)

                If objTeamSettings.objConfiguredLists.DicList.ContainsKey(SelectedKey) = False Then
                    objTeamSettings.objConfiguredLists.DicList.Add(SelectedKey, ConfigureListSetting)
                Else
                    objTeamSettings.objConfiguredLists.DicList(SelectedKey) = ConfigureListSetting
                End If

                objSelectedConfigureList = ConfigureListSetting

                ' The whole collection of configured lists is serialised and saved, not just this
                ' entry.
                objTeamSettings.SaveConfiguredList("strTPS6", objTeamSettings.objConfiguredLists.ToStringValues)

                'Adding choice items to Choice type SharePoint Fields
                Call AddUpdateChoiceItems()

                ' Runs after the settings are saved and the SharePoint fields updated, so the
                ' refresh sees the new configuration.
                Call subSendMessage(enRefreshType.RefreshAddInState)
            End With

            ' Errors from Dispose after Close are ignored, so a failure there never reaches the
            ' handler.
            Me.Close()

            On Error Resume Next

            Me.Dispose()
            Err.Clear()
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.cmdSave.Click")
    End Sub
    ''' <summary>
    ''' The location comes from the encoded strRootFolderPath. The serialised collection is written
    ''' under the value name ConfiguredLists.
    ''' </summary>
    Public Sub SaveConfiguredListsToRegistry(ByVal strSiteAndListPath As String, _
                                             ByVal CommonConfiguredLists As cConfiguredLists)
        On Error GoTo L0

        Call WriteSettingToRegistry(EncodeFolderPath(strRootFolderPath), _
                                    "ConfiguredLists", _
                                    CommonConfiguredLists.ToStringValues)

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.SaveConfiguredListsToRegistry")
    End Sub
    ''' <summary>
    ''' Runs after saving. Each mapped row whose data type reads "Choice" sends its Outlook field's
    ''' choice list to the SharePoint field. The HTMLBody row of Note type changes the target
    ''' field's schema, but only when intRetainImagesInSharePoint is non-zero. Rows without a
    ''' SharePoint field are skipped.
    ''' </summary>
    Private Sub AddUpdateChoiceItems()
        'attempt to articulate if the Outlook Field is a Choice field with any singular or multiple values
        'if yes, then update the SharePoint Choice field with the singular or multiple values accordingly

        Dim I As Long
        Dim vOutlookField As Object
        Dim vDataType As Object
        Dim vSharePointField As Object
        Dim strSharePointField As String
        Dim objChoiceList As Object
        On Error GoTo L0

        For I = 1 To (Me.FPS.DataRowCnt)

            vSharePointField = Nothing
            Me.FPS.GetText(SHAREPOINT_FIELD_COLUMN, I, vSharePointField)

            vDataType = Nothing
            Me.FPS.GetText(2, I, vDataType)

            If Trim(vSharePointField) <> "" Then
                vOutlookField = Nothing
                Me.FPS.GetText(1, I, vOutlookField)

                ' Compares with the text shown in column 2, so it depends on how the Outlook field
                ' list writes its types into the grid.
                If CStr(vDataType) = "Choice" Then
                    strSharePointField = objListFields.GetSharePointFieldName(Trim(vSharePointField))

                    objChoiceList = GetChoiceList(vOutlookField)

                    ' The column-4 caption is passed as the display name, next to the internal
                    ' name.
                    Call populateFieldsToChoiceFieldSP(strSharePointField, vSharePointField, objChoiceList)

                Else
                    'Only for 'HTML' Data Type in Outlook field, the Choice field in SharePoint will be configured
                    'to update with new rich text field type
                    If CStr(vDataType) = "Note" And CStr(vOutlookField) = "HTMLBody" Then
                        If objTeamSettings.intRetainImagesInSharePoint Then
                            strSharePointField = objListFields.GetSharePointFieldName(Trim(vSharePointField))

                            Call UpdateSharePointCaseFieldSchemaSP(strSharePointField, vSharePointField, vDataType)
                        End If
                    End If
                End If
            End If
        Next


        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.AddUpdateChoiceItems")
    End Sub

    ''' <summary>
    ''' Uses objSharePoint as it is when one exists, whatever list it was opened for. Otherwise it
    ''' connects to the form's current list. It returns False when that connection fails, and also,
    ''' being a Boolean function, when an error is handled.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchemaSP(ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal strDataType As String) As Boolean
        Dim blnTest As Boolean

        On Error GoTo L0

        blnTest = True

        'connect to the list defined in the WSS Configuration section
        If objSharePoint Is Nothing Then
            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = Me.tCaseListSiteURL
                .ListName = Me.tCaseListName
                .ListGUID = Me.tCaseListGUID
            End With

            blnTest = objSharePoint.ConnectLists(False)

            If Not blnTest Then
                Return False
                Exit Function
            End If
        End If

        On Error GoTo L0

        If Not objSharePoint Is Nothing Then
            Return objSharePoint.UpdateSharePointCaseFieldSchema(strChoiceSPField, strChoiceDisplayName, strDataType)
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.UpdateSharePointCaseFieldSchemaSP")

    End Function
    ''' <summary>
    ''' Same connection rule as UpdateSharePointCaseFieldSchemaSP. It returns the result of
    ''' PopulateListValuesToChoiceField, or False on a failed connection or a handled error.
    ''' </summary>
    Public Function populateFieldsToChoiceFieldSP(ByVal strChoiceSPField As String, ByVal strChoiceDisplayName As String, ByVal VarList As Object) As Boolean
        Dim blnTest As Boolean

        On Error GoTo L0

        blnTest = True

        'connect to the list defined in the WSS Configuration section
        If objSharePoint Is Nothing Then
            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = Me.tCaseListSiteURL
                .ListName = Me.tCaseListName
                .ListGUID = Me.tCaseListGUID
            End With

            blnTest = objSharePoint.ConnectLists(False)

            If Not blnTest Then
                Return False
                Exit Function
            End If
        End If

        On Error GoTo L0

        If Not objSharePoint Is Nothing Then
            Return objSharePoint.PopulateListValuesToChoiceField(strChoiceSPField, strChoiceDisplayName, VarList)
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.populateFieldsToChoiceFieldSP")
    End Function

    Private Function DuplicateFields(ByVal objMappings As cMappings) As String
        On Error GoTo L1

        Dim objMapping1 As cMapping
        Dim objMapping As cMapping
        Dim strMsg As String = ""
        Dim blnIsNoteType As Boolean

        'identify if the user has already mapped an Outlook field to the selected SharePoint field
        'check if the SharePoint field is a Choice or Note field
        blnIsNoteType = False

        ' A SharePoint field may receive several Outlook fields only when IsNoteField returns True
        ' for it. For any other field, two different Outlook fields mapped to it (e.g. Subject and
        ' Body both to Title) produce the message naming the first such pair. The result is ""
        ' when there is none.
        For Each objMapping In objMappings.dicList.Values
            ' The note check is made for the outer mapping only. The inner loop also meets the
            ' outer mapping itself, and the OutlookField inequality keeps that pair from counting.
            blnIsNoteType = objListFields.IsNoteField(objMapping.SharePointField)
            For Each objMapping1 In objMappings.dicList.Values
                If blnIsNoteType = False And objMapping.SharePointField = objMapping1.SharePointField And objMapping1.OutlookField <> objMapping.OutlookField Then
                    strMsg = "'" & objMapping.OutlookField & "' and '" & objMapping1.OutlookField & "' cannot be mapped to the same SharePoint field." & vbNewLine & "You can map multiple Outlook fields to a single SharePoint field having a note data type (eg. description field) only!"
                    ' Leaves both loops at the first pair found, so only one conflict is reported
                    ' even when several exist.
                    GoTo L0
                End If
            Next
        Next
L0:
        DuplicateFields = strMsg

        Exit Function
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.DuplicateFields")
    End Function

    Private Sub fMappings_Load(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Acts only when the chosen entry is CONST_NEW_FIELD. The user names a new field, which is
    ''' created with the SharePoint type equivalent to the row's Outlook data type. The list is
    ''' reloaded, and the new name is written into the cell. An empty name or a cancelled prompt
    ''' blanks the cell.
    ''' </summary>
    Private Sub FPS_ComboSelChange(ByVal sender As System.Object, _
                                   ByVal e As AxFPUSpreadADO._DSpreadEvents_ComboSelChangeEvent) Handles FPS.ComboSelChange

        On Error GoTo L1

        Dim strDataType As String
        Dim strNewListFieldName As String
        Dim vSharePointField As Object
        Dim vDataType As Object
        Dim strEquivalentListFieldType As String

        vSharePointField = Nothing
        Me.FPS.GetText(e.col, e.row, vSharePointField)

        vDataType = Nothing
        Me.FPS.GetText(2, e.row, vDataType)

        'get the equivalent list field type based on the type of the newly selected outlook item's property
        strEquivalentListFieldType = GetEquivalentSharePointDataType(vDataType)

        If CStr(vSharePointField) = CONST_NEW_FIELD Then
            ' TopMost is dropped so the input box can appear above this form, then restored.
            Me.TopMost = False

            strNewListFieldName = InputBox("Specify a unique name for the new field!", "Field Name")

            vSharePointField = ""

            Me.TopMost = True

            If strNewListFieldName <> "" Then
                vSharePointField = strNewListFieldName

                If AddNewFieldToSharePointList(strNewListFieldName, strEquivalentListFieldType) Then
                    ' Reloading rebuilds objListFields and every row's dropdown so the new field
                    ' can be chosen. Passing True skips the stored mappings, so the other rows
                    ' keep the user's current choices.
                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)

                    Me.FPS.SetText(e.col, e.row, vSharePointField)
                End If
            Else
                Me.FPS.SetText(e.col, e.row, vSharePointField)
            End If

        End If
L0:

        Exit Sub
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmMapping.FPS_ComboSelChange")
        ' Resuming at L0 clears the error state before the handler exits.
        Resume L0

    End Sub

    ''' <summary>
    ''' Same connection rule as the other SharePoint helpers. It returns AddSingleField's result, or
    ''' False on a failed connection or a handled error.
    ''' </summary>
    Public Function AddNewFieldToSharePointList(ByVal strFieldName As String, ByVal strDataType As String) As Boolean
        Dim blnTest As Boolean

        On Error GoTo L0

        blnTest = True

        'connect to the list defined in the WSS Configuration section
        If objSharePoint Is Nothing Then
            objSharePoint = New cSharePointConnection
            With objSharePoint
                .ServerPath = Me.tCaseListSiteURL
                .ListName = Me.tCaseListName
                .ListGUID = Me.tCaseListGUID
            End With

            blnTest = objSharePoint.ConnectLists(False)

            If Not blnTest Then
                Return False
                Exit Function
            End If
        End If

        On Error GoTo L0

        If Not objSharePoint Is Nothing Then
            Return objSharePoint.AddSingleField(strFieldName, strDataType)
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSharePoint.AddNewFieldToSharePointList")
    End Function

    ''' <summary>
    ''' Opens the list chooser. When both site and list name come back, it records them and shows
    ''' the list path. Only if that path differs, ignoring case, from the one shown before does it
    ''' rebuild the setting, reset the grid, load the list and enlarge the form. Picking the same
    ''' list again changes nothing else.
    ''' </summary>
    Private Sub cmdSharePointListURL_Click(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles cmdSharePointListURL.Click

        On Error GoTo L0

        Dim strPreviousSharePointListURL As String

        strPreviousSharePointListURL = ""

        If Trim(txtSharePointListURL.Text) <> "" Then
            strPreviousSharePointListURL = Trim(txtSharePointListURL.Text)
        End If

        'Open the Select SharePoint List form
        Me.TopMost = False
        fChooseList = New fChooseSharePointList

        ' With no list shown yet, the chooser is told not to preload saved list settings.
        If Trim(txtSharePointListURL.Text) = "" Then
            fChooseList.blnLoadSavedListSettings = False
        End If

        fChooseList.ShowDialog()

        ' Under mono, ShowDialog disables the other open forms and enables them again only when the
        ' dialog is closed; the chooser is only hidden, so this form would stay disabled.
        Me.Enabled = True
        Me.TopMost = True

        ' From here on, any error skips the failing statement instead of reaching the handler.
        On Error Resume Next
        If Not fChooseList Is Nothing Then
            Dim strSiteURL As String
            Dim strName As String
            Dim strGUID As String

            strSiteURL = fChooseList.SelectedSiteURL
            strName = fChooseList.SelectedListName
            strGUID = fChooseList.SelectedListGUID

            If strSiteURL <> "" And strName <> "" Then
                tCaseListSiteURL = strSiteURL
                tCaseListName = strName
                tCaseListGUID = strGUID

                ' The displayed path is the site URL, passed through fncClearEndSlash, plus
                ' "/Lists/" and the list name, for example a site "S" and list "Tasks" give
                ' "S/Lists/Tasks".
                Me.txtSharePointListURL.Text = fncClearEndSlash(strSiteURL) & "/Lists/" & strName

                lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"
                FPS.Visible = True

                'To avoid reloading the List if the list name/url remains same
                If LCase(strPreviousSharePointListURL) <> LCase(txtSharePointListURL.Text) Then
                    Call showProgressDialog()

                    ' The setting starts anew, with the type chosen on the form and no mappings, so the
                    ' stored one of the list shown before stays as it was; it is then replaced by the
                    ' stored configuration for this folder and list, if one exists.
                    ConfigureListSetting = New cConfiguredList With {.strFormType = ConfigureListSetting.strFormType, .strMailPostType = ConfigureListSetting.strMailPostType,
                                                                     .strMessageClass = ConfigureListSetting.strMessageClass, .Mappings = New cMappings}

                    ' Uses the same key shape as cmdSave_Click, so a configuration saved earlier
                    ' for this folder and list is found again.
                    Dim strSelectedkey As String = GetKeyNameFolder(objFolder.EntryID, tCaseListSiteURL, tCaseListName)

                    If objTeamSettings.objConfiguredLists.DicList.ContainsKey(strSelectedkey) Then
                        ConfigureListSetting = objTeamSettings.objConfiguredLists.DicList(strSelectedkey)
                    End If

                    Call ResetGrids()
                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID)

                    Call EndProgressDialog()

                    cmdSave.Enabled = True

                    Me.MaximizeBox = True

                    ' The enlarged form is centred vertically in the primary screen's working
                    ' area: with a working area 1040 high, Top becomes (1040 - 650) / 2 = 195.
                    Me.Height = 650
                    On Error Resume Next
                    Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

                    Err.Clear()
                End If
            End If
            fChooseList.Close()
        End If
        On Error Resume Next
        ' The chooser reference is dropped even if Close failed, with errors ignored.
        fChooseList = Nothing
        Err.Clear()

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.cmdSharePointListURL_Click")

    End Sub

    ''' <summary>
    ''' After a Yes, clears the list identity and mappings, disables Save and shrinks the form to
    ''' 285 high. The grid rows and ConfigureListSetting are left unchanged, and nothing is written
    ''' to the stored settings.
    ''' </summary>
    Private Sub cmdClearApp_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles cmdClearApp.Click
        On Error GoTo L0

        If txtSharePointListURL.Text <> "" Then
            Dim intReply As MsgBoxResult

            intReply = MsgBox("Are you sure you want to reset the SharePoint list and the mapping information?", vbQuestion + vbYesNo, "Publisher Process Helper")

            If intReply = vbYes Then

                txtSharePointListURL.Text = ""
                tCaseListSiteURL = ""
                tCaseListName = ""
                tCaseListGUID = ""
                objMappings = New cMappings
                lblWarning.Text = ""
                cmdSave.Enabled = False

                Me.MaximizeBox = False

                Me.Height = 285

            End If
        End If

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSharePointMapping.cmdSharePointListURL_Click")
    End Sub

    ''' <summary>
    ''' Enforces a minimum width of 800 at all times. The 500 minimum height applies only while a
    ''' list is shown, so the collapsed 285-high form is allowed.
    ''' </summary>
    Private Sub fMappings_ResizeEnd(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles Me.ResizeEnd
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
    ''' Order matters here. The grid is set up, the list identity copied and empty types defaulted
    ''' to "0". Then the folder is resolved, the class combos filled and the Outlook fields loaded
    ''' for the stored form type. Option and combo states are set under blnJustLoaded. Only then is
    ''' the list loaded, so ApplyMappings sees a filled grid.
    ''' </summary>
    Public Sub LoadForm()
        On Error GoTo L0

        Dim strSelectedMessageClass As String
        Dim strSPListPathToDisplay As String

        Me.panelCustom.Visible = False
        Me.PanelDefault.Visible = False
        Call subSetupGrid()

        With ConfigureListSetting
            tCaseListSiteURL = .ListSiteURL
            tCaseListName = .ListName
            tCaseListGUID = .ListGUID

            strSPListPathToDisplay = Trim(.ListSiteURL)
            If strSPListPathToDisplay <> "" Then
                strSPListPathToDisplay = fncClearEndSlash(strSPListPathToDisplay) & "/Lists/" & Trim(.ListName)
            End If

            Call subSetupGrid()

            ' Empty types become "0". CInt and SelectedIndex below then get a number, and form
            ' type "0" means the first-item form.
            If .strMailPostType = "" Then
                .strMailPostType = "0"
            End If

            If .strFormType = "" Then
                .strFormType = "0"
            End If

            ' When the stored path gives no folder, the root folder is tried by its IDs, with any
            ' error ignored. If that fails too, the rest is skipped except the grid resize.
            objFolder = funcFolderFromPath(.strFolderPath, False)

            If objFolder Is Nothing Then
                On Error Resume Next
                objFolder = ounCurrNameSpace.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
                Err.Clear()
            End If
        End With

        On Error GoTo L0

        If Not objFolder Is Nothing Then
            txtCurrentFolder.Text = objFolder.FolderPath
            lblFormCaption.Text = "Which form do you like to use for '" & objFolder.Name & "'?"


            With Me
                .cboClass.Items.Clear()
                .cboPostMail.Items.Clear()
                .panelPostMail.Visible = False

                ' Mail and post folders offer both classes and the Mail/Post chooser. Appointment,
                ' task and contact folders get a single class. Other types add no class, so
                ' cboClass stays empty.
                Select Case objFolder.DefaultItemType
                    Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                        .cboClass.Items.Add("IPM.Note")
                        .cboClass.Items.Add("IPM.Post")

                        .cboPostMail.Items.Add("Mail")
                        .cboPostMail.Items.Add("Post")
                        .panelPostMail.Visible = True

                    Case Outlook.OlItemType.olAppointmentItem
                        .lblDefaultClass.Text = "IPM.Appointment"
                        .cboClass.Items.Add("IPM.Appointment")

                    Case Outlook.OlItemType.olTaskItem
                        .lblDefaultClass.Text = "IPM.Task"
                        .cboClass.Items.Add("IPM.Task")

                    Case Outlook.OlItemType.olContactItem
                        .lblDefaultClass.Text = "IPM.Contact"
                        .cboClass.Items.Add("IPM.Contact")

                End Select

                .txtMessageClass.Text = Trim(ConfigureListSetting.strMessageClass)

                ' Form type "0" loads the default sample item. Type "1" loads IPM.Post when the
                ' stored mail/post index is 1, otherwise the default. Any other type builds a
                ' custom class from cboClass and the message class, for example "IPM.Note" and
                ' "Orders" give "IPM.Note.Orders".
                If ConfigureListSetting.strFormType = "0" Then
                    LoadFields()

                ElseIf ConfigureListSetting.strFormType = "1" Then
                    If CInt(ConfigureListSetting.strMailPostType) = 1 Then
                        LoadFields("IPM.Post")
                    Else
                        LoadFields()
                    End If
                Else
                    If .cboClass.Items.Count > 0 Then
                        ' strMailPostType holds the index as text, for example "1" selects the
                        ' second class.
                        .cboClass.SelectedIndex = ConfigureListSetting.strMailPostType
                    End If

                    If Trim(ConfigureListSetting.strMessageClass) <> "" Then
                        strSelectedMessageClass = .cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
                    Else
                        strSelectedMessageClass = .cboClass.Text
                    End If

                    LoadFields(strSelectedMessageClass)
                End If

                ' While this is True, the events raised by checking options and selecting combo
                ' items reach LoadFields, ApplyMappings or LoadDefault and do nothing.
                Me.blnJustLoaded = True

                Select Case CInt(ConfigureListSetting.strFormType)
                    Case FormType.FirstItemInFolder
                        .optRetrieveFirstItem.Checked = True
                    Case FormType.DefaultForm
                        .optDefaultForm.Checked = True
                    Case FormType.CustomForm
                        .optCustomForm.Checked = True
                End Select

                If .cboClass.Items.Count > 0 Then
                    .cboClass.SelectedIndex = ConfigureListSetting.strMailPostType
                End If

                If .cboPostMail.Items.Count > 0 Then
                    .cboPostMail.SelectedIndex = ConfigureListSetting.strMailPostType
                End If

                Me.blnJustLoaded = False

            End With

            ' blnJustLoaded is False again here, so the ApplyMappings called from LoadSPList fills
            ' the grid's dropdowns and stored mappings.
            Me.txtSharePointListURL.Text = strSPListPathToDisplay

            If Trim(Me.txtSharePointListURL.Text) <> "" Then
                Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID)
            Else
                ' Without a list the form is collapsed to 285 high and Save is disabled until a
                ' list is chosen.
                Me.cmdSave.Enabled = False
                Me.MaximizeBox = False
                Me.Height = 285
            End If

            ' Ends a progress dialog the caller may have opened. It is reached only when a folder
            ' was found.
            Call EndProgressDialog()

        End If

        Call GridResize()

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadForm")
    End Sub

    ''' <summary>
    ''' Works like cmdSharePointListURL_Click but returns whether a list was chosen, and it never
    ''' tells the chooser to skip saved settings. When the form is not yet visible and a list was
    ''' chosen, it shows the form modally and returns only after that dialog closes.
    ''' </summary>
    Public Function SelectSiteList() As Boolean
        Dim blnListChosen As Boolean
        On Error GoTo L0

        Dim strPreviousSharePointListURL As String

        strPreviousSharePointListURL = ""

        If Trim(txtSharePointListURL.Text) <> "" Then
            strPreviousSharePointListURL = Trim(txtSharePointListURL.Text)
        End If

        'Open the Select SharePoint List form
        Me.TopMost = False

        fChooseList = New fChooseSharePointList

        fChooseList.ShowDialog()

        Me.TopMost = True

        On Error Resume Next
        If Not fChooseList Is Nothing Then
            Dim strSiteURL As String
            Dim strName As String
            Dim strGUID As String

            strSiteURL = fChooseList.SelectedSiteURL
            strName = fChooseList.SelectedListName

            strGUID = fChooseList.SelectedListGUID

            If strSiteURL <> "" And strName <> "" Then
                blnListChosen = True
                tCaseListSiteURL = strSiteURL
                tCaseListName = strName
                tCaseListGUID = strGUID

                Me.txtSharePointListURL.Text = fncClearEndSlash(strSiteURL) & "/Lists/" & strName

                lblWarning.Text = "Now configure fields mapping between Outlook and SharePoint"
                FPS.Visible = True

                'To avoid reloading the List if the list name/url remains same
                If LCase(strPreviousSharePointListURL) <> LCase(txtSharePointListURL.Text) Then
                    Call showProgressDialog()

                    ' A new setting, so the stored one of the list shown before stays as it was; the type
                    ' chosen on the form carries over.
                    ConfigureListSetting = New cConfiguredList With {.strFormType = ConfigureListSetting.strFormType, .strMailPostType = ConfigureListSetting.strMailPostType,
                                                                     .strMessageClass = ConfigureListSetting.strMessageClass, .Mappings = New cMappings}

                    ' The same folder-and-list key as in cmdSave_Click finds a configuration saved
                    ' earlier.
                    Dim strSelectedkey As String = GetKeyNameFolder(objFolder.EntryID, tCaseListSiteURL, tCaseListName)

                    If objTeamSettings.objConfiguredLists.DicList.ContainsKey(strSelectedkey) Then
                        ConfigureListSetting = objTeamSettings.objConfiguredLists.DicList(strSelectedkey)
                    End If

                    Call ResetGrids()
                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID)

                    Call EndProgressDialog()

                    cmdSave.Enabled = True

                    Me.MaximizeBox = True

                    Me.Height = 650
                    On Error Resume Next
                    Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

                    Err.Clear()
                End If
            Else
                blnListChosen = False
            End If
            fChooseList.Close()
        End If
        On Error Resume Next
        fChooseList = Nothing
        Err.Clear()

        ' Called before the form was shown, a chosen list opens the mapping form here, so the
        ' return value arrives after the user closes it.
        If Me.Visible = False And blnListChosen = True Then
            Me.ShowDialog()
        End If

        Return blnListChosen

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMappings.SelectSiteList")
    End Function

#Region "Load fields to spread"
    ''' <summary>
    ''' Picks a sample item, reads its properties and fills the grid. With no class, it takes the
    ''' folder's first item when the folder has items and the form type is "0", otherwise a new item
    ''' of the folder's default type. "IPM.Post" works the same with a post item. Any other class is
    ''' added to the folder by name.
    ''' </summary>
    Public Sub LoadFields(Optional ByVal strCustomMessageClass As String = "")

        ' This early return leaves blnJustLoaded True. Only LoadForm clears it in that case.
        If blnJustLoaded Then Exit Sub

        Dim blnHTMLBody As Boolean
        Dim objItem As Object
        Dim intIndex As Integer
        Dim objItemProperties As outlook.ItemProperties
        Dim objItemProperty As outlook.ItemProperty
        Dim objOutlookField As cOutlookField
        Dim objOutlookFields As cOutlookFields
        Dim blnExistingItem As Boolean

        On Error GoTo L0

        objItem = Nothing
        blnHTMLBody = False

        intIndex = 0

        On Error GoTo L0

        If Not objFolder Is Nothing Then

            ' HTMLBody is offered only for mail and post folders.
            If objFolder.DefaultItemType = outlook.OlItemType.olMailItem Or objFolder.DefaultItemType = outlook.OlItemType.olPostItem Then
                blnHTMLBody = True
            End If

            If strCustomMessageClass = "" Then
                Select Case objFolder.DefaultItemType
                    Case outlook.OlItemType.olMailItem, outlook.OlItemType.olPostItem
                        If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                            ' Outlook item collections start at 1, so this is the folder's first
                            ' item.
                            objItem = objFolder.items(1)
                            blnExistingItem = True
                        Else
                            objItem = oua.CreateItem(outlook.OlItemType.olMailItem)
                        End If

                    Case outlook.OlItemType.olAppointmentItem
                        If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                            objItem = objFolder.items(1)
                            blnExistingItem = True
                        Else
                            objItem = oua.CreateItem(outlook.OlItemType.olAppointmentItem)
                        End If

                    Case outlook.OlItemType.olContactItem
                        If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                            objItem = objFolder.items(1)
                            blnExistingItem = True
                        Else
                            objItem = oua.CreateItem(outlook.OlItemType.olContactItem)
                        End If

                    Case outlook.OlItemType.olTaskItem
                        If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                            objItem = objFolder.items(1)
                            blnExistingItem = True
                        Else
                            objItem = oua.CreateItem(outlook.OlItemType.olTaskItem)
                        End If

                    Case outlook.OlItemType.olJournalItem
                        If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                            objItem = objFolder.items(1)
                            blnExistingItem = True
                        Else
                            objItem = oua.CreateItem(outlook.OlItemType.olJournalItem)
                        End If

                End Select
            ElseIf strCustomMessageClass = "IPM.Post" Then
                If objFolder.items.Count > 0 And ConfigureListSetting.strFormType = "0" Then
                    blnExistingItem = True
                    objItem = objFolder.items(1)
                Else
                    objItem = oua.CreateItem(outlook.OlItemType.olPostItem)
                End If
            Else
                On Error Resume Next
                ' An unknown class makes Add fail. The error is ignored, objItem stays Nothing and
                ' the grid keeps its earlier rows.
                objItem = objFolder.items.Add(strCustomMessageClass)
                Err.Clear()
            End If

            objOutlookFields = New cOutlookFields

            On Error GoTo L0

            If Not objItem Is Nothing Then
                objItemProperties = objItem.ItemProperties

                If Not objItemProperties Is Nothing Then
                    If objItemProperties.Count > 0 Then
                        objOutlookFields = New cOutlookFields

                        Dim blnUnwantedField As Boolean

                        For intIndex = 0 To objItemProperties.Count - 1
                            blnUnwantedField = False
                            objItemProperty = objItemProperties.Item(intIndex)

                            If Not objItemProperty Is Nothing Then
                                ' Only user properties and built-in names listed in
                                ' dicSupportFields pass this test.
                                If IsUnwantedFields(objItemProperty) = False Then
                                    objOutlookField = New cOutlookField

                                    With objOutlookField
                                        .FieldName = objItemProperty.Name

                                        ' Outlook-internal properties are kept only when they
                                        ' hold dates. All other internal properties are dropped.
                                        If objItemProperty.Type = outlook.OlUserPropertyType.olOutlookInternal Then
                                            If IsDateFieldOutlookInternal(objItemProperty.Name) Then
                                                'its actually a field with date values
                                                .FieldType = cOutlookField.TypeConstants.DateInternal
                                            Else
                                                blnUnwantedField = True

                                                ' The type is still set, but the flag keeps the
                                                ' field out of the collection.
                                                .FieldType = objItemProperty.Type
                                            End If
                                        Else
                                            ' Names in IsChoiceDataType are shown as Choice
                                            ' whatever type Outlook reports, which drives
                                            ' AddUpdateChoiceItems.
                                            If IsChoiceDataType(objItemProperty.Name) Then
                                                .FieldType = cOutlookField.TypeConstants.Choice
                                            Else
                                                .FieldType = objItemProperty.Type
                                            End If
                                        End If

                                        ' Column 3 carries this flag; LoadBackColorForGrid colours
                                        ' rows by its text.
                                        .UserDefined = objItemProperty.IsUserProperty

                                        .SharePointField = ""
                                    End With

                                    If blnUnwantedField = False Then
                                        ' When two properties share a name, the first one seen is
                                        ' kept.
                                        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
                                            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' Body is always added and HTMLBody only for mail and post folders, each
                        ' only if the item did not already list it.
                        Call AddBodyFields(objOutlookFields, blnHTMLBody)

                        If objOutlookFields.dicList.Count > 0 Then
                            ' The array is written from column 1, row 1, and MaxRows is set so the
                            ' grid has one row per field.
                            FPS.SetArray(1, 1, objOutlookFields.ToArray)
                            FPS.MaxRows = objOutlookFields.dicList.Count
                        End If

                        'sort grid fields
                        Call SortCol(1)

                        FPS.BackColorStyle = FPUSpreadADO.BackColorStyleConstants.BackColorStyleOverVertGridOnly

                        'colour user defined fields
                        With Me.FPS
                            .Row = 1
                            .Row2 = objOutlookFields.dicList.Count
                            .Col = 1
                            .Col2 = 3
                            .BlockMode = True
                            .BlockMode = False
                        End With

                        ' Colours are applied after sorting, so they follow each row's own column
                        ' 3.
                        LoadBackColorForGrid()
                        ' Locks the first three columns, leaving only the SharePoint column
                        ' editable.
                        LockCells(1, 3, 1, FPS.MaxRows, True)

                    End If
                End If

                objOutlookFields = Nothing
                objItemProperties = Nothing

                ' Only an item taken from the folder itself has blnExistingItem set. Items created with
                ' CreateItem or Items.Add exist only to read their properties, so they are deleted
                ' here.
                If blnExistingItem = False Then
                    objItem.Delete()
                End If

                objItem = Nothing
            End If
        End If

        ' Clearing the flag here ends any suppression that was active before this call.
        Me.blnJustLoaded = False

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.Form_Load")
    End Sub

    ''' <summary>
    ''' Rows with an empty column 3 keep their colour. "False" gives beige, any other text misty
    ''' rose.
    ''' </summary>
    Private Sub LoadBackColorForGrid()
        'change the backcolor of the row of User Defined fields to Red so as to identify them in the grid
        On Error GoTo L0

        Dim lngRow As Long
        Dim vUserDefinedField As Object

        For lngRow = 1 To FPS.DataRowCnt
            vUserDefinedField = Nothing

            If FPS.GetText(3, lngRow, vUserDefinedField) Then
                If CStr(vUserDefinedField) <> "" Then
                    FPS.Row = lngRow
                    FPS.Col = 1
                    FPS.Col2 = 3

                    FPS.BlockMode = True

                    If CStr(vUserDefinedField) = "False" Then
                        FPS.BackColor = System.Drawing.Color.Beige
                    Else
                        FPS.BackColor = System.Drawing.Color.MistyRose
                    End If

                    FPS.BlockMode = False
                End If
            End If
        Next

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.LoadBackColorForGrid")
    End Sub

    ''' <summary>
    ''' The match ignores case. Any other name returns the Boolean default, False.
    ''' </summary>
    Public Function IsChoiceDataType(ByVal strOutlookProperty As String) As Boolean
        Select Case LCase(strOutlookProperty)
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", "busystatus", "downloadstate", "status", "meetingstatus", "netmeetingtype", "gender", "selectedmailingaddress", "delegationstate", "ownership", "responsestatus", "recurrencestate"
                Return True
        End Select

    End Function

    ''' <summary>
    ''' Sorts all data rows across every column with column Col as the key, so the cells of each row
    ''' stay together.
    ''' </summary>
    Public Sub SortCol(ByVal Col As Long)
        On Error GoTo L0
        With Me.FPS
            .Sort(1, 1, .MaxCols, .DataRowCnt, FPUSpreadADO.SortByConstants.SortByRow, Col, 1)
        End With
        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.SortCol")
    End Sub

    ''' <summary>
    ''' Adds only what is missing, so a Body or HTMLBody the item already reported keeps its own
    ''' type.
    ''' </summary>
    Private Sub AddBodyFields(ByRef objOutlookFields As cOutlookFields, Optional ByVal blnHTMLBody As Boolean = False)
        On Error GoTo L0
        Dim objOutlookField As cOutlookField

        objOutlookField = New cOutlookField
        With objOutlookField
            .FieldName = "Body"
            .FieldType = cOutlookField.TypeConstants.MultiLineText
            .UserDefined = False
            .SharePointField = ""
        End With

        If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
            objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
        End If

        If blnHTMLBody Then
            objOutlookField = New cOutlookField
            With objOutlookField
                .FieldName = "HTMLBody"
                .FieldType = cOutlookField.TypeConstants.MultiLineText
                .UserDefined = False
                .SharePointField = ""
            End With


            If objOutlookFields.dicList.ContainsKey(objOutlookField.FieldName) = False Then
                objOutlookFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
            End If
        End If


        objOutlookField = Nothing
        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.AddBodyFields")
    End Sub

    ''' <summary>
    ''' Starts from True. Because of this, an error in the tests below leaves True and the property
    ''' is skipped.
    ''' </summary>
    Private Function IsUnwantedFields(ByVal objItemProperty As outlook.ItemProperty) As Boolean
        On Error GoTo L0
        IsUnwantedFields = True
        If objItemProperty.IsUserProperty = False Then
            If dicSupportFields.ContainsKey(LCase(objItemProperty.Name)) Then
                IsUnwantedFields = False
            End If
        Else
            IsUnwantedFields = False
        End If

        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.IsUnwantedFields")

    End Function

#End Region

    ''' <summary>
    ''' Returns the base class for the folder's default item type, or "" for any other type. When
    ''' there is no folder it shows a message box and returns "".
    ''' </summary>
    Public Function GetMessageClass() As String
        Dim strType As String = ""
        On Error GoTo L0
        If Not objFolder Is Nothing Then
            Select Case objFolder.DefaultItemType
                Case outlook.OlItemType.olMailItem
                    strType = "IPM.Note"

                Case outlook.OlItemType.olPostItem
                    strType = "IPM.Post"

                Case outlook.OlItemType.olAppointmentItem
                    strType = "IPM.Appointment"

                Case outlook.OlItemType.olTaskItem
                    strType = "IPM.Task"

                Case outlook.OlItemType.olContactItem
                    strType = "IPM.Contact"

                Case outlook.OlItemType.olJournalItem
                    strType = "IPM.Journal"

            End Select
        Else
            MsgBox("empty")
        End If

        Return strType
        Exit Function
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.GetMessageClass")

    End Function

    Private Sub optRetrieveFirstItem_CheckedChanged(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) Handles optRetrieveFirstItem.CheckedChanged

        ' Stores the first-item form type, then reloads the grid from the folder's first item and
        ' re-applies the stored mappings.
        ConfigureListSetting.strFormType = "0"

        Me.panelCustom.Visible = False
        Me.PanelDefault.Visible = False


        Call LoadFields()
        Call LoadFields()
        Call ApplyMappings()

    End Sub

    Private Sub optDefaultForm_CheckedChanged(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) Handles optDefaultForm.CheckedChanged
        Dim strMessageClass As String

        ' Stores the default form type. For mail and post folders the Mail/Post choice is restored
        ' before LoadDefault reloads the fields.
        ConfigureListSetting.strFormType = "1"

        Me.panelCustom.Visible = False
        Me.PanelDefault.Visible = True

        strMessageClass = GetMessageClass()
        Me.lblDefaultClass.Text = strMessageClass

        If strMessageClass = "IPM.Note" Or strMessageClass = "IPM.Post" Then
            If Me.cboPostMail.Items.Count > 0 Then Me.cboPostMail.SelectedIndex = ConfigureListSetting.strMailPostType
        End If

        Call LoadDefault()
        Call ApplyMappings()

    End Sub

    Private Sub optCustomForm_CheckedChanged(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) Handles optCustomForm.CheckedChanged

        ' Only stores the type and shows the custom panel with its sample class text. The fields
        ' reload when cmdRetrieve is clicked.
        ConfigureListSetting.strFormType = "2"

        Me.panelCustom.Visible = True
        Me.PanelDefault.Visible = False

        If Trim(ConfigureListSetting.strMessageClass) <> "" Then
            Me.lblCustomFormEg.Text = Me.cboClass.Text & "." & ConfigureListSetting.strMessageClass
        Else
            Me.lblCustomFormEg.Text = Me.cboClass.Text
        End If

    End Sub

    Private Sub cmdRetrieve_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles cmdRetrieve.Click


        Call Retrieve_Custom_Form_fields()

    End Sub

    ''' <summary>
    ''' Does nothing while the message-class box is empty. Otherwise it stores the text as typed and
    ''' loads the fields of the composed class, for example "IPM.Note" and "Orders" give
    ''' "IPM.Note.Orders".
    ''' </summary>
    Public Sub Retrieve_Custom_Form_fields()
        On Error GoTo L0
        Dim strSelectedMessageClass As String

        If Me.txtMessageClass.Text <> "" Then
            ConfigureListSetting.strMessageClass = Me.txtMessageClass.Text

            If Trim(ConfigureListSetting.strMessageClass) <> "" Then
                strSelectedMessageClass = Me.cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
            Else
                strSelectedMessageClass = Me.cboClass.Text
            End If

            Call LoadFields(strSelectedMessageClass)
            Call LoadFields(strSelectedMessageClass)
            Call ApplyMappings()
        End If

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.Retrieve_Custom_Form_fields")
    End Sub

    Private Sub cmdLoadDefault_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles cmdLoadDefault.Click

        Call LoadDefault()

    End Sub

    ''' <summary>
    ''' For mail and post folders, index 1 of the Mail/Post combo loads IPM.Post. Every other case
    ''' passes "", which makes LoadFields use the folder's default item type.
    ''' </summary>
    Public Sub LoadDefault()
        On Error GoTo L0

        Dim strMessageClass As String
        Dim strLoadDefault As String = ""

        strMessageClass = GetMessageClass()

        If strMessageClass = "IPM.Note" Or strMessageClass = "IPM.Post" Then
            If Me.cboPostMail.SelectedIndex = 1 Then
                strLoadDefault = "IPM.Post"
            Else
                strLoadDefault = ""
            End If
        End If

        Call LoadFields(strLoadDefault)
        Call LoadFields(strLoadDefault)
        Call ApplyMappings()

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.cmdLoadDefault_Click")
    End Sub

    ''' <summary>
    ''' The example label combines class and typed suffix. The selected index is stored in
    ''' strMailPostType, the same field that the Mail/Post combo's index is restored from.
    ''' </summary>
    Private Sub cboClass_SelectedIndexChanged(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) Handles cboClass.SelectedIndexChanged

        On Error GoTo L0

        If Trim(Me.txtMessageClass.Text) <> "" Then
            Me.lblCustomFormEg.Text = Me.cboClass.Text & "." & Trim(Me.txtMessageClass.Text)
        Else
            Me.lblCustomFormEg.Text = Me.cboClass.Text
        End If

        ConfigureListSetting.strMailPostType = Me.cboClass.SelectedIndex

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.cboClass_Click")
    End Sub

    ''' <summary>
    ''' Index 1 means Post; every other index, including -1 for no selection, shows IPM.Note. The
    ''' fields reload only outside LoadForm's initialisation.
    ''' </summary>
    Private Sub cboPostMail_SelectedIndexChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) Handles cboPostMail.SelectedIndexChanged

        On Error GoTo L0

        If cboPostMail.SelectedIndex <> 1 Then
            Me.lblDefaultClass.Text = "IPM.Note"
        Else
            Me.lblDefaultClass.Text = "IPM.Post"
        End If

        If Me.blnJustLoaded = False Then
            LoadDefault()
        End If

        Exit Sub
L0:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmFields.cboPostMail_Click")
    End Sub

    ''' <summary>
    ''' Gives the type name used in the message asking for a folder of the same type.
    ''' </summary>
    Private Function GetDefaultItemTypeName(ByVal intType As outlook.OlItemType) As String
        Dim strType As String = ""

        Select Case intType
            Case outlook.OlItemType.olAppointmentItem
                strType = "Appointment"

            Case outlook.OlItemType.olContactItem
                strType = "Contact"

            Case outlook.OlItemType.olJournalItem
                strType = "Journal"

            Case outlook.OlItemType.olMailItem, outlook.OlItemType.olPostItem
                strType = "Mail or Post"

            Case outlook.OlItemType.olTaskItem
                strType = "Task"

        End Select

        Return strType
    End Function

    Private Sub cmdCopyFromFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyFromFolder.Click
        Call CopyFromFolderPool()
    End Sub

    Private Sub menuMapping_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuMapping.ButtonClick
        ' Clicking the button part opens the drop-down, so both parts of the split button show the
        ' copy commands.
        Me.menuMapping.ShowDropDown()
    End Sub

    Private Sub cmdCopyFromCommon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyFromCommon.Click
        Call CopyFromCommonPool()
    End Sub

    ''' <summary>
    ''' Asks for another folder of the same item type, other than the root folder, until one is
    ''' chosen or the picker is cancelled. Its saved configurations are listed, and the chosen one
    ''' comes back through the shared SelectedKey. Without blnCopyBothListAndMapping only the
    ''' mappings are copied onto the form's list and a count message is shown. With it the list is
    ''' switched too.
    ''' </summary>
    Private Sub CopyFromFolderPool(Optional ByVal blnCopyBothListAndMapping As Boolean = False)
        On Error GoTo L1
        Dim newConfigureListSetting As cConfiguredList

        Dim objFolder1 As Outlook.MAPIFolder

        Do While 1
            Me.TopMost = False
            ' The form is hidden while the folder picker and the chooser are open; L0 shows it
            ' again.
            Me.Visible = False

            SelectedKey = ""
            lblWarning.Text = ""

            objFolder1 = funcPickOutlookFolder(Me)

            ' Cancelling the picker jumps straight to restoring the form.
            If objFolder1 Is Nothing Then GoTo L0

            If objFolder1.DefaultItemType = objFolder.DefaultItemType Then
                If objFolder1.FolderPath = strRootFolderPath Then
                    MsgBox("Please select an Outlook folder other than '" & objFolder1.Name & "'", MsgBoxStyle.Information)
                    Continue Do
                End If

                Dim fChooseMapping1 As fChooseMapping

                fChooseMapping1 = New fChooseMapping

                fChooseMapping1.FolderPath = objFolder1.FolderPath
                fChooseMapping1.FolderName = objFolder1.Name
                fChooseMapping1.Load_ConfiguredLists()

                fChooseMapping1.ShowDialog()

                ' An empty key means the chooser closed without a selection. The form is restored
                ' and nothing changes.
                If SelectedKey <> "" Then
                    Call showProgressDialog()

                    newConfigureListSetting = New cConfiguredList
                    ' The instance made just above is replaced by the stored configuration for the
                    ' key.
                    newConfigureListSetting = objTeamSettings.GetConfigureListFromKey(SelectedKey)

                    newConfigureListSetting.strFolderPath = objFolder1.FolderPath

                    If blnCopyBothListAndMapping Then
                        tCaseListSiteURL = newConfigureListSetting.ListSiteURL
                        tCaseListName = newConfigureListSetting.ListName
                        tCaseListGUID = newConfigureListSetting.ListGUID
                    End If


                    FPS.Visible = True
                    cmdSave.Enabled = True
                    Me.MaximizeBox = True
                    Me.Height = 650


                    ' With no list set and none copied, nothing loads, although the form is
                    ' already enlarged and Save enabled.
                    If tCaseListSiteURL <> "" And tCaseListName <> "" Then
                        Call ResetGrids()

                        txtSharePointListURL.Text = fncClearEndSlash(tCaseListSiteURL) & "/Lists/" & tCaseListName
                        ' Only the mappings are copied into the current setting. The list identity
                        ' is saved later from the tCaseList fields.
                        ConfigureListSetting.Mappings = newConfigureListSetting.Mappings

                        ' blnReload stays False, so the copied mappings are written into the grid.
                        ' The count message is shown only when the mappings alone were copied.
                        Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, , Not blnCopyBothListAndMapping)
                    End If
                End If

                ' Any folder of the right type ends the loop, whether or not a configuration was
                ' picked.
                Exit Do

            Else
                MsgBox("Please select an Outlook folder of '" & GetDefaultItemTypeName(objFolder.DefaultItemType) & "' Type", MsgBoxStyle.Information)
            End If
        Loop
L0:

        ' Under mono, ShowDialog disables the other open forms and enables them again only when the
        ' dialog is closed; fChooseMapping is only hidden, so this form would stay disabled.
        Me.Enabled = True
        Me.Visible = True

        Me.TopMost = True

        Call EndProgressDialog()

        objFolder1 = Nothing
        Exit Sub
L1:

        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MappingForm.CopyFromFolderPool")
        ' The form is shown again and the progress dialog ended, as after a copy.
        Resume L0
    End Sub

    ''' <summary>
    ''' Like CopyFromFolderPool, but it has no folder picker and lists the common configurations for
    ''' the current folder. The chosen one is taken from the common pool. When objFolder is Nothing,
    ''' only the form is restored.
    ''' </summary>
    Private Sub CopyFromCommonPool(Optional ByVal blnCopyBothListAndMapping As Boolean = False)
        On Error GoTo L0

        Dim newConfigureListSetting As cConfiguredList

        Me.TopMost = False
        Me.Visible = False

        SelectedKey = ""
        lblWarning.Text = ""

        If Not objFolder Is Nothing Then

            Dim fChooseMapping1 As fChooseMapping

            fChooseMapping1 = New fChooseMapping

            fChooseMapping1.FolderPath = ""
            fChooseMapping1.FolderName = ""
            fChooseMapping1.oufFolder = objFolder
            fChooseMapping1.Load_ConfiguredLists()

            fChooseMapping1.ShowDialog()

            If SelectedKey <> "" Then
                Call showProgressDialog()

                newConfigureListSetting = New cConfiguredList
                newConfigureListSetting = objTeamSettings.GetCommonConfigureListFromKey(SelectedKey)

                ' A common configuration belongs to no folder, so its path is cleared.
                newConfigureListSetting.strFolderPath = ""

                If blnCopyBothListAndMapping Then
                    tCaseListSiteURL = newConfigureListSetting.ListSiteURL
                    tCaseListName = newConfigureListSetting.ListName
                    tCaseListGUID = newConfigureListSetting.ListGUID
                End If

                FPS.Visible = True
                cmdSave.Enabled = True
                Me.MaximizeBox = True
                Me.Height = 650


                If tCaseListSiteURL <> "" And tCaseListName <> "" Then
                    Call ResetGrids()

                    Me.txtSharePointListURL.Text = fncClearEndSlash(tCaseListSiteURL) & "/Lists/" & tCaseListName
                    ConfigureListSetting.Mappings = newConfigureListSetting.Mappings

                    ' The message flag works as in CopyFromFolderPool: the count message is shown
                    ' only when the mappings alone were copied.
                    Call LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, , Not blnCopyBothListAndMapping)
                End If
            End If
        End If

L1:
        ' For mono's modal handling, as in CopyFromFolderPool.
        Me.Enabled = True
        Me.Visible = True
        Me.TopMost = True

        Call EndProgressDialog()
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MappingForm.CopyFromCommonPool")
        ' The form is shown again and the progress dialog ended, as after a copy.
        Resume L1
    End Sub

    Private Sub cmdCopyListAndMappingFromCommon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyListAndMappingFromCommon.Click
        ' Copies both list and mappings from the common pool.
        Call CopyFromCommonPool(True)
    End Sub

    Private Sub cmdCopyListAndMappingFromFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyListAndMappingFromFolder.Click
        ' Copies both list and mappings from another folder's configuration.
        Call CopyFromFolderPool(True)
    End Sub

End Class
