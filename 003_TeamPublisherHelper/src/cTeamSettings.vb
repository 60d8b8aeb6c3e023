' Holds the team-wide add-in settings and keeps them in step with a single item in the SharePoint
' list "TeamPublisherSettings", whose Title is "TeamPublisherSettingsItem", and with the registry.
' ReadSettingsData first calls SetupSettingsDataList to make sure the list, its columns and its
' item exist. It then fetches columns strTPS0 to strTPS9, parses strTPS0 into objGeneralSettings
' and the nine integer fields, and parses strTPS1 to strTPS6 into the five item-type collections
' and the folder collection. Saving runs the other way: the fields are copied into
' objGeneralSettings or a list is serialized, sent by UpdateSettingsDataItem as an Update on item
' SettingsItemID, and then mirrored to the registry. The class shares module-level state, chiefly
' objSettingsDataSharePoint, objMySettings and mLicense.strLicenseXML.
#Region "Imports"

Imports System.Xml
Imports TeamPublisherHelper.mVariables

#End Region

''' <summary>
''' Nearly all state is public fields that other code reads directly. ReadSettingsData replaces the
''' list and settings objects with new instances rather than clearing them, so references taken
''' earlier keep pointing at the previous objects.
''' </summary>
Public Class cTeamSettings

#Region "Configured Lists settings"

    'Outlook Items configuration
    Public objConfiguredListsMail As New cConfiguredLists
    Public objConfiguredListsAppointment As New cConfiguredLists
    Public objConfiguredListsTask As New cConfiguredLists
    Public objConfiguredListsJournal As New cConfiguredLists
    Public objConfiguredListsContact As New cConfiguredLists
    'Folder configuration
    Public objConfiguredLists As New cConfiguredLists

    'Outlook Items configuration
    Public strConfiguredListsMail As String
    ''' <summary>
    ''' Raw column text exactly as last read from SharePoint, kept next to the parsed object. When
    ''' the text is empty, the matching object is left as a fresh, empty cConfiguredLists.
    ''' </summary>
    Public strConfiguredListsAppointment As String
    Public strConfiguredListsTask As String
    Public strConfiguredListsJournal As String
    Public strConfiguredListsContact As String
    'Folder configuration
    Public strFolderSpecificLists As String

#End Region

#Region "Other Settings. Will be populated when syncing with SharePoint"

    ''' <summary>
    ''' These zeros stay in force until a sync. ReadAllGeneralSettingsFromDictionary overwrites all
    ''' nine from objGeneralSettings, and InitializeSettingsListData sets three of them to -1 before
    ''' a newly created settings item is first saved.
    ''' </summary>
    Public intAllowUpdateToExistingSharePointItem As Integer = 0 '0 = No, 1 = Yes
    Public intRetainAttachmentsInSharePoint As Integer = 0 '0 = No, 1 = Selected List Items Only, 2 = All Lists
    Public intRemoveAttachmentsFromOutlook As Integer = 0 '0 = No, 1 = Yes
    Public intUploadOutlookItemAsMSG As Integer = 0 '0 = No, 1 = Selected List Items Only, 2 = All Lists
    Public intRetainImagesInSharePoint As Integer = 0 '0 = No, 1 = Selected List Items Only, 2 = All Lists
    Public intEmbedSharePointURLToOutlook As Integer = 0 '0 = No, 1 = Selected List Items Only, 2 = All Lists
    Public intDeleteSharePointItemWhenOutlookItemIsDeleted As Integer = 0 '0 = No, 1 = Yes
    Public intDeleteOutlookItem As Integer = 0 '0 = No, 1 = Yes
    Public intAutoSyncSettingsAtOutlookStartup As Integer = 0 '0 = No, 1 = Yes

#End Region

#Region "Properties"

    'To be used to create column by default
    Public dtSettingsListCreatedDate As Date
    'SharePoint Settings/Specific List Share point Item ID
    Public SettingsItemID As Long = 1
    'Indicator for Client or Site Owner
    Public blnClientMode As Boolean = False


    ''' <summary>
    ''' Key/value store that is serialized into column strTPS0. It is replaced with a new instance
    ''' each time ReadSettingsData meets that column, even when the column is empty.
    ''' </summary>
    Public objGeneralSettings As New cGeneralSettings

#End Region

    ''' <summary>
    ''' Builds field-creation XML for strTPS0, strTPS7, strTPS8 and strTPS9 only.
    ''' SetupSettingsDataList adds these to an existing list that has no strTPS0 column, leaving
    ''' strTPS1 to strTPS6 as they are; the third argument counts 1 to 4 in call order.
    ''' </summary>
    Public Function AddAdditionalFields() As String
        Dim strFieldsXML As String = ""
        strFieldsXML = mSharePoint.NewFieldSP("strTPS0", "Note", 1, True, True)
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS7", "Note", 2, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS8", "Note", 3, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS9", "Note", 4, True, True))
        AddAdditionalFields = strFieldsXML
    End Function

    ''' <summary>
    ''' Concatenates the definitions of all ten Note columns, strTPS0 to strTPS9, for use when
    ''' SetupSettingsDataList creates the list from scratch. The third argument runs from 1 to 10 in
    ''' the same order.
    ''' </summary>
    Public Function GetAddSettingsFieldsXML() As String
        Dim strFieldsXML As String = ""

        strFieldsXML = mSharePoint.NewFieldSP("strTPS0", "Note", 1, True, True)
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS1", "Note", 2, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS2", "Note", 3, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS3", "Note", 4, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS4", "Note", 5, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS5", "Note", 6, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS6", "Note", 7, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS7", "Note", 8, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS8", "Note", 9, True, True))
        strFieldsXML = strFieldsXML & (mSharePoint.NewFieldSP("strTPS9", "Note", 10, True, True))

        GetAddSettingsFieldsXML = strFieldsXML
    End Function

    ''' <summary>
    ''' Concatenates field references for the same ten columns so that GetListItems returns each of
    ''' them. ReadSettingsData acts only on strTPS0 to strTPS6, so strTPS7 to strTPS9 are fetched
    ''' but not used there.
    ''' </summary>
    Public Function GetSettingsDataFieldsXML() As String
        Dim strColumns As String = ""
        strColumns = mSharePoint.GetSharePointFieldXML("strTPS0")
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS1"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS2"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS3"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS4"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS5"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS6"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS7"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS8"))
        strColumns = strColumns & (mSharePoint.GetSharePointFieldXML("strTPS9"))
        GetSettingsDataFieldsXML = strColumns
    End Function

    ''' <summary>
    ''' Copies the nine integers out of objGeneralSettings, then loads the license text. It has to
    ''' run after objGeneralSettings.FromString, and ReadSettingsData calls it in that order.
    ''' </summary>
    Private Sub ReadAllGeneralSettingsFromDictionary()
        ' Any error jumps to the shared handler. A failure part-way through therefore leaves the
        ' earlier fields updated and the later ones at their previous values.
        On Error GoTo ErrorHandler

        With objGeneralSettings

            Me.intAllowUpdateToExistingSharePointItem = .GetValue("intAllowUpdateToExistingSharePointItem", VariantType.Integer) '0 = No, 1 = Yes
            Me.intRetainAttachmentsInSharePoint = .GetValue("intRetainAttachmentsInSharePoint", VariantType.Integer) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            Me.intRemoveAttachmentsFromOutlook = .GetValue("intRemoveAttachmentsFromOutlook", VariantType.Integer) '0 = No, 1 = Yes
            Me.intUploadOutlookItemAsMSG = .GetValue("intUploadOutlookItemAsMSG", VariantType.Integer) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            Me.intRetainImagesInSharePoint = .GetValue("intRetainImagesInSharePoint", VariantType.Integer) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            Me.intEmbedSharePointURLToOutlook = .GetValue("intEmbedSharePointURLToOutlook", VariantType.Integer) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            Me.intDeleteSharePointItemWhenOutlookItemIsDeleted = .GetValue("intDeleteSharePointItemWhenOutlookItemIsDeleted", VariantType.Integer) '0 = No, 1 = Yes
            Me.intDeleteOutlookItem = .GetValue("intDeleteOutlookItem", VariantType.Integer) '0 = No, 1 = Yes
            Me.intAutoSyncSettingsAtOutlookStartup = .GetValue("intAutoSyncSettingsAtOutlookStartup", VariantType.Integer) '0 = No, 1 = Yes

            ' The "tpsLinfo" value goes through mEncrypt.fncDecrypt into mLicense.strLicenseXML.
            ' Only when that result is an empty string does subMarkItem(False) supply the value
            ' instead.
            mLicense.strLicenseXML = mEncrypt.fncDecrypt(CStr(objGeneralSettings.GetValue("tpsLinfo", VariantType.String)))
            If mLicense.strLicenseXML = "" Then
                'mark this sp folder with license info
                mLicense.strLicenseXML = mLicense.subMarkItem(False)
            End If
        End With
Exit Sub
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.ReadAllGeneralSettingsFromDictionary")
End Sub

    ''' <summary>
    ''' Reverse of ReadAllGeneralSettingsFromDictionary, covering the nine integers only. It does
    ''' not set "tpsLinfo", so whatever objGeneralSettings already holds for that key is what
    ''' ToStringText later serializes.
    ''' </summary>
    Private Sub SaveAllGeneralSettingsToDictionary()
        On Error GoTo ErrorHandler

        With objGeneralSettings
            .SetValue("intAllowUpdateToExistingSharePointItem", Me.intAllowUpdateToExistingSharePointItem) '0 = No, 1 = Yes
            .SetValue("intRetainAttachmentsInSharePoint", Me.intRetainAttachmentsInSharePoint) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            .SetValue("intRemoveAttachmentsFromOutlook", Me.intRemoveAttachmentsFromOutlook) '0 = No, 1 = Yes
            .SetValue("intUploadOutlookItemAsMSG", Me.intUploadOutlookItemAsMSG) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            .SetValue("intRetainImagesInSharePoint", Me.intRetainImagesInSharePoint) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            .SetValue("intEmbedSharePointURLToOutlook", Me.intEmbedSharePointURLToOutlook) '0 = No, 1 = Selected List Items Only, 2 = All Lists
            .SetValue("intDeleteSharePointItemWhenOutlookItemIsDeleted", Me.intDeleteSharePointItemWhenOutlookItemIsDeleted) '0 = No, 1 = Yes
            .SetValue("intDeleteOutlookItem", Me.intDeleteOutlookItem) '0 = No, 1 = Yes
            .SetValue("intAutoSyncSettingsAtOutlookStartup", Me.intAutoSyncSettingsAtOutlookStartup) '0 = No, 1 = Yes
        End With

Exit Sub
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveAllGeneralSettingsFromDictionary")
End Sub

    Public Function ReadSettingsData() As Boolean
    ''=============================================================================
    ''Function will be called to read settings data From SharePoint TeamPublisherSettings List
    ''Called From:Ribbon onaction from Sync with SharePoint
    ''Purpose: to read settings data + framework license information
    ''=============================================================================
    'ReturnValue - the outcome of loading Framework license is returned

    Dim SettingsData As XmlNode
    Dim strQueryXML As String = ""
    Dim strFieldsXML As String = ""
    Dim Response As XmlNode
    Dim node As Object
    Dim attrib As XmlAttribute
    Dim strColumnName As String = ""
    Dim strGeneralSettings As String = ""
    Dim strColumnValue As String = ""
    Dim strConfiguredLists As String = ""
    On Error GoTo ErrorHandler

    ' Without a usable list the function leaves before any setting changes and returns False, the
    ' Boolean default.
    If SetupSettingsDataList() = False Then
        Exit Function
    End If

    strFieldsXML = GetSettingsDataFieldsXML
    strQueryXML = GetSettingsDataQueryXML

    ' objSettingsDataSharePoint was just pointed at the TeamPublisherSettings list by
    ' SetupSettingsDataList. The query filters on Title equal to TeamPublisherSettingsItem.
    SettingsData = objSettingsDataSharePoint.GetListItems(strFieldsXML, strQueryXML)
    Response = SettingsData

    ' A row is parsed only when ChildNodes(1) of the response has more than one child.
    ' SettingsItemExists applies the same test to decide whether the item exists.
    If Response.ChildNodes(1).ChildNodes.Count > 1 Then
        For Each node In SettingsData.ChildNodes(1).ChildNodes
            ' DoEvents lets the host process pending window messages while the loop runs.
            System.Windows.Forms.Application.DoEvents()
            ' Whitespace nodes are skipped, and the first node that has attributes is treated as
            ' the settings row. The Exit For after its attributes means any later matching rows
            ' are ignored.
            If Not TypeOf node Is XmlWhitespace Then
                If node.Attributes IsNot Nothing Then
                    For Each attrib In node.Attributes
                        System.Windows.Forms.Application.DoEvents()
                        ' Attributes arrive with an "ows_" prefix; for example, ows_strTPS3
                        ' becomes strTPS3. Names that match no case, such as ows_ID, fall through
                        ' untouched. An object whose column has no attribute in the row keeps
                        ' whatever it held before.
                        strColumnName = Replace(attrib.Name, "ows_", "")
                        Select Case strColumnName
                            Case "strTPS0"
                                '========================================
                                'Read settings data
                                '========================================
                                objGeneralSettings = New cGeneralSettings
                                strGeneralSettings = attrib.InnerText
                                ' General settings are parsed and copied into the fields only for
                                ' non-empty text. An empty strTPS0 leaves the new
                                ' objGeneralSettings empty and the integer fields and license text
                                ' unchanged.
                                If strGeneralSettings <> "" Then
                                    'collect general settings
                                    objGeneralSettings.FromString(strGeneralSettings)
                                    Call ReadAllGeneralSettingsFromDictionary()
                                End If

                            Case "strTPS1"
                                strConfiguredListsMail = attrib.InnerText
                                ' Every list column follows the same pattern: keep the raw text,
                                ' replace the object with a new empty one, then parse only
                                ' non-empty text.
                                objConfiguredListsMail = New cConfiguredLists
                                If strConfiguredListsMail <> "" Then
                                    objConfiguredListsMail.FromString(strConfiguredListsMail)
                                End If

                            Case "strTPS2"
                                strConfiguredListsAppointment = attrib.InnerText
                                objConfiguredListsAppointment = New cConfiguredLists
                                If strConfiguredListsAppointment <> "" Then
                                    objConfiguredListsAppointment.FromString(strConfiguredListsAppointment)
                                End If

                            Case "strTPS3"
                                strConfiguredListsTask = attrib.InnerText
                                objConfiguredListsTask = New cConfiguredLists
                                If strConfiguredListsTask <> "" Then
                                    objConfiguredListsTask.FromString(strConfiguredListsTask)
                                End If

                            Case "strTPS4"
                                strConfiguredListsJournal = attrib.InnerText
                                objConfiguredListsJournal = New cConfiguredLists
                                If strConfiguredListsJournal <> "" Then
                                    objConfiguredListsJournal.FromString(strConfiguredListsJournal)
                                End If

                            Case "strTPS5"
                                strConfiguredListsContact = attrib.InnerText
                                objConfiguredListsContact = New cConfiguredLists
                                If strConfiguredListsContact <> "" Then
                                    objConfiguredListsContact.FromString(strConfiguredListsContact)
                                End If

                            Case "strTPS6"
                                strFolderSpecificLists = attrib.InnerText
                                objConfiguredLists = New cConfiguredLists
                                ' The flag is set before FromString, so it is already in place
                                ' while the text is parsed. It also stays set when the column is
                                ' empty.
                                objConfiguredLists.blnFolderOnlyMode = True
                                If strFolderSpecificLists <> "" Then
                                    objConfiguredLists.FromString(strFolderSpecificLists)
                                End If

                        End Select
                    Next attrib
                    Exit For
                End If
            End If
        Next node
    End If

    ' The result comes from mLicense.subGetLicense, not from whether a row was found. An empty
    ' query result still reaches this call.
    ReadSettingsData = mLicense.subGetLicense()
    Exit Function
ErrorHandler:
	' After an error anywhere above, the function ends here without setting its result, so it
	' returns False.
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.ReadSettingsData")
End Function

    ''' <summary>
    ''' Writes the nine integers to the registry under the same names used as keys in
    ''' objGeneralSettings. With blnOnlyOtherSettings True, the six list serializations are skipped.
    ''' The RefreshAddInState message is sent on both paths, after the writes.
    ''' </summary>
    Public Sub SaveTeamSettingsToRegistry(Optional ByVal blnOnlyOtherSettings As Boolean = False)
        On Error GoTo ErrorHandler

        mCommonCodes.WriteSettingToRegistry("", "intAllowUpdateToExistingSharePointItem", intAllowUpdateToExistingSharePointItem)
        mCommonCodes.WriteSettingToRegistry("", "intRetainAttachmentsInSharePoint", intRetainAttachmentsInSharePoint)
        mCommonCodes.WriteSettingToRegistry("", "intRemoveAttachmentsFromOutlook", intRemoveAttachmentsFromOutlook)
        mCommonCodes.WriteSettingToRegistry("", "intUploadOutlookItemAsMSG", intUploadOutlookItemAsMSG)
        mCommonCodes.WriteSettingToRegistry("", "intRetainImagesInSharePoint", intRetainImagesInSharePoint)
        mCommonCodes.WriteSettingToRegistry("", "intEmbedSharePointURLToOutlook", intEmbedSharePointURLToOutlook)
        mCommonCodes.WriteSettingToRegistry("", "intDeleteSharePointItemWhenOutlookItemIsDeleted", intDeleteSharePointItemWhenOutlookItemIsDeleted)
        mCommonCodes.WriteSettingToRegistry("", "intDeleteOutlookItem", intDeleteOutlookItem)
        mCommonCodes.WriteSettingToRegistry("", "intAutoSyncSettingsAtOutlookStartup", intAutoSyncSettingsAtOutlookStartup)

        If Not blnOnlyOtherSettings Then
            Call WriteSettingToRegistry("", "ConfiguredListsMail", objConfiguredListsMail.ToStringValues)
            Call WriteSettingToRegistry("", "ConfiguredListsAppointment", objConfiguredListsAppointment.ToStringValues)
            Call WriteSettingToRegistry("", "ConfiguredListsTask", objConfiguredListsTask.ToStringValues)
            Call WriteSettingToRegistry("", "ConfiguredListsJournal", objConfiguredListsJournal.ToStringValues)
            Call WriteSettingToRegistry("", "ConfiguredListsContact", objConfiguredListsContact.ToStringValues)
            Call WriteSettingToRegistry("", "ConfiguredLists", objConfiguredLists.ToStringValues)
        End If
        mCommonCodes.subSendMessage(enRefreshType.RefreshAddInState)
Exit Sub
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveTeamSettingsToRegistry")
End Sub

    ''' <summary>
    ''' Order of steps: copy the fields into objGeneralSettings, serialize it into column strTPS0,
    ''' update the SharePoint item, then mirror the integers to the registry. The return value is
    ''' whatever UpdateSettingsDataItem gives, and the registry write happens whether or not that
    ''' update succeeded.
    ''' </summary>
    Public Function SaveOtherSettingsToSharePointItem()
        '=================================================================================
        'Function will save other settings data to SharePoint TeamPublisherSettings List
        'Called From:Ribbon onaction from import settings
        'Saving item process separately because we can use different sharepoint site for 
        'settings for each client
        '=================================================================================

        Dim strFieldsXML As String
        On Error GoTo ErrorHandler

        'Save all settings
        Call SaveAllGeneralSettingsToDictionary()
        strFieldsXML = mSharePoint.fncAddField("strTPS0", objGeneralSettings.ToStringText)
        SaveOtherSettingsToSharePointItem = UpdateSettingsDataItem(strFieldsXML)

        ' True skips the configured lists, because only strTPS0 was changed here.
        SaveTeamSettingsToRegistry(True)
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveOtherSettingsToSharePointItem")
End Function

    ''' <summary>
    ''' SetupSettingsDataList calls this right after a new settings item is created and
    ''' InitializeSettingsListData has run. The -1 values set there are therefore what gets written.
    ''' </summary>
    Public Sub SaveInitialSettings()
        On Error GoTo ErrorHandler
        Call SaveOtherSettingsToSharePointItem()
Exit Sub
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveInitialSettings")
End Sub

    ''' <summary>
    ''' strFieldName is a column name such as strTPS6, and strFieldValue is its serialized text.
    ''' Afterwards the full registry set, lists included, is rewritten from the in-memory objects
    ''' rather than from strFieldValue.
    ''' </summary>
    Public Function SaveConfiguredList(ByVal strFieldName As String, ByVal strFieldValue As String)
        '=================================================================================
        'Function will save a configured list to SharePoint TeamPublisherSettings List
        'Saving item process separately because we can use different sharepoint site for 
        'settings for each client
        '=================================================================================

        Dim strFieldsXML As String
        On Error GoTo ErrorHandler

        strFieldsXML = mSharePoint.fncAddField(strFieldName, strFieldValue)
        SaveConfiguredList = UpdateSettingsDataItem(strFieldsXML)

        SaveTeamSettingsToRegistry()
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SaveConfiguredList")
End Function

    Public Function UpdateSettingsDataItem(ByVal strFieldsAndValueXML As String) As Boolean
    ''=============================================================================
    ''Function will update the settings data into  TeamPublisherSettings
    ''Called From: VariousRutins
    ''Purpose: to update the current SharePoint settings Data
    ''=============================================================================
    ''ReturnValue - outcome of updating the SharePoint item(Boolean)

    Dim blnConnected As Boolean
    Dim attrib As XmlAttribute
    Dim Response As XmlNode
    Dim strID As String = ""
    Dim UpdateItemQuery As String

    blnConnected = True
    ' A new connection is built on every call and replaces the shared objSettingsDataSharePoint.
    ' Any code using that object afterwards works with this connection.
    objSettingsDataSharePoint = New cSharePointConnection
    objSettingsDataSharePoint.ServerPath = objMySettings.SharePointSettingsSiteURL
    objSettingsDataSharePoint.ListName = "TeamPublisherSettings"
    blnConnected = objSettingsDataSharePoint.ConnectLists(False)
    ' A failed connection returns False before the error handler is installed.
    If blnConnected = False Then
        UpdateSettingsDataItem = False
        Exit Function
    End If
    On Error GoTo ErrorHandler
    ' Replace runs on the Method tag alone, turning its single quotes into double quotes. With
    ' SettingsItemID 1 the text starts <Method ID="1" Cmd="Update"><Field Name='ID'>1</Field>,
    ' followed by the caller's field XML and </Method>. The ID field keeps its single quotes
    ' because it is appended after the Replace.
    UpdateItemQuery = Replace("<Method ID='1' Cmd='Update'>", "'", Chr(34))
    UpdateItemQuery = UpdateItemQuery & "<Field Name='ID'>" & SettingsItemID & "</Field>"
    UpdateItemQuery = UpdateItemQuery & strFieldsAndValueXML
    UpdateItemQuery = UpdateItemQuery & "</Method>"
    Response = objSettingsDataSharePoint.UpdateListItems(UpdateItemQuery)
    If Response IsNot Nothing Then
        ' ows_ID is read from the second child of the response's first child, which is taken to be
        ' the updated row.
        For Each attrib In Response.FirstChild.ChildNodes(1).Attributes
            If attrib.Name = "ows_ID" Then
                strID = attrib.Value
                Exit For
            End If
        Next
    End If
    ' Success means the returned ID is the literal string "1", not a match against SettingsItemID.
    ' Any other ID, or none at all, leaves the result False.
    If strID = "1" Then
        UpdateSettingsDataItem = True
    End If
    Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.UpdateSettingsDataItem")
End Function

    Public Function SetupSettingsDataList() As Boolean
    ''=============================================================================
    ''Function will setup/create the settings data list
    ''Called From:importListData 
    ''Purpose: to setup the settings data list
    ''=============================================================================
    ''ReturnValue - the outcome of setting up of SharePoint checklist is returned(Boolean)

    Dim blnListExists As Boolean = False
    Dim blnSettingsItemCreated As Boolean = False

    On Error GoTo ErrorHandler
    blnSettingsItemCreated = False

    objSettingsDataSharePoint = New cSharePointConnection
    ' objMySettings is created and read here when no other code has done so yet, since the site
    ' URL comes from it.
    If objMySettings Is Nothing Then
        objMySettings = New cMySettings()
        objMySettings.ReadSettings()
    End If
    ' With no settings site URL configured, the whole setup is skipped and False is returned.
    If objMySettings.SharePointSettingsSiteURL <> "" Then
        objSettingsDataSharePoint.ServerPath = objMySettings.SharePointSettingsSiteURL
        objSettingsDataSharePoint.ListName = "TeamPublisherSettings"

        If objSettingsDataSharePoint.SettingsListExists() = False Then
            ' A missing list is created only outside client mode, in three steps: add the list,
            ' add all ten columns, add the settings item. Each step runs only if the one before
            ' returned True, and blnListExists becomes True only when all three succeed.
            If blnClientMode = False Then
                With objSettingsDataSharePoint
                    If .AddList("Settings data for Team Publisher for Outlook and SharePoint") Then
                        If .AddNewFields(GetAddSettingsFieldsXML()) Then
                            If .AddSettingItem() Then
                                blnSettingsItemCreated = True
                                blnListExists = True
                            End If
                        End If
                    End If
                End With
            End If
        Else
            'Settings exists
            blnListExists = True
            ' When the list exists but the item does not, client mode reports no list and changes
            ' nothing. Otherwise the item is added again, and a failure there also reports no
            ' list.
            If Not Me.SettingsItemExists() Then
                'if setting item is not available
                If blnClientMode Then
                    'silently dont update/exit for user without setting(page) access but with outlook access
                    blnListExists = False
                Else
                    'Setting list is there but the setting item is not there
                    'Seems like admin deleted the data like 'team rule/names
                    If objSettingsDataSharePoint.AddSettingItem() Then
                        blnSettingsItemCreated = True
                    Else
                        blnListExists = False
                    End If
                End If
            End If
        End If
        If blnListExists = True Then
            '========================================================
            'Review the fields and add if missing
            '========================================================
            Dim ListInfoXML As XmlNode
            ' For any usable list, the list info is read to record the creation date. strTPS0,
            ' strTPS7, strTPS8 and strTPS9 are added when no Note field strTPS0 is found.
            ListInfoXML = objSettingsDataSharePoint.GetListInfo("", "TeamPublisherSettings", False)
            dtSettingsListCreatedDate = Me.GetListCreationDate(ListInfoXML)
            If Me.FieldExistInSharePointList(ListInfoXML, "strTPS0") = False Then
                objSettingsDataSharePoint.AddNewFields(AddAdditionalFields())
            End If
        End If
        ' Initial values are written only for a newly created item. This method leaves an existing
        ' item's settings as they are.
        If blnSettingsItemCreated Then
            Call Me.InitializeSettingsListData()
            Call Me.SaveInitialSettings()
        End If
    End If

    SetupSettingsDataList = blnListExists
    Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SetupSettingsDataList")
End Function

    ''' <summary>
    ''' Sets three integer settings to -1 ahead of SaveInitialSettings; the other six keep their
    ''' current values.
    ''' </summary>
    Private Sub InitializeSettingsListData()

        On Error GoTo ErrorHandler
        Me.intRetainAttachmentsInSharePoint = -1 '0 = No, 1 = Selected List Items Only, 2 = All Lists
        Me.intRetainImagesInSharePoint = -1 '0 = No, 1 = Selected List Items Only, 2 = All Lists
        Me.intEmbedSharePointURLToOutlook = -1 '0 = No, 1 = Selected List Items Only, 2 = All Lists
Exit Sub
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.Initialize")
End Sub

    ''' <summary>
    ''' Queries only the Title column, using the same Title filter as ReadSettingsData. It relies on
    ''' objSettingsDataSharePoint already pointing at the list, as SetupSettingsDataList arranges.
    ''' </summary>
    Public Function SettingsItemExists() As Boolean
        Dim Response As XmlNode
        Dim strQueryXML As String = ""
        Dim strFieldsXML As String = ""

        strFieldsXML = mSharePoint.GetSharePointFieldXML("Title")
        strQueryXML = GetSettingsDataQueryXML
        ' Errors from GetListItems are cleared. A failing call leaves Response as Nothing, and the
        ' function then returns False.
        On Error Resume Next
        Response = objSettingsDataSharePoint.GetListItems(strFieldsXML, strQueryXML)
        Err.Clear()
        On Error GoTo ErrorHandler
        If Response Is Nothing Then
            Exit Function
        End If
        If Response.ChildNodes(1).ChildNodes.Count > 1 Then
            SettingsItemExists = True
        End If
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.SettingsItemExists")
End Function

    Public Function GetSettingsDataQueryXML() As String
    ''=============================================================================
    ''Function will setup the XML to GetListItems/Read the record
    ''Called From: SettingsItemExists()
    ''Purpose: To create XML to read the record from TeamPublisherSettings
    '-============================================================================
    ''ReturnValue - the formated XML string with columns and blank values String

        Dim strQueryXML As String
        strQueryXML = "<Where><Eq>"
        strQueryXML = strQueryXML & "<FieldRef Name=*Title*/>"
        strQueryXML = strQueryXML & "<Value Type =*Text*>" & "TeamPublisherSettingsItem" & "</Value>"
        strQueryXML = strQueryXML & "</Eq></Where>"
        ' Replace turns every asterisk into a double quote, producing <Where><Eq><FieldRef
        ' Name="Title"/><Value Type ="Text">TeamPublisherSettingsItem</Value></Eq></Where>.
        strQueryXML = Replace(strQueryXML, "*", Chr(34))
        GetSettingsDataQueryXML = strQueryXML
    End Function

    ''' <summary>
    ''' Plain text search over the response's InnerXml, not XML parsing. It matches only when the
    ''' text contains &lt;Field Type="Note" Name="..." with the attributes in exactly that order and
    ''' spacing. A null response gives False.
    ''' </summary>
    Public Function FieldExistInSharePointList(ByVal objResponse As XmlNode, ByVal strFieldName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim FieldAttribute As XmlAttribute
        Dim blnFieldExists As Boolean = False
        On Error GoTo ErrorHandler
        If objResponse IsNot Nothing Then
            Dim strResponseXML As String = objResponse.InnerXml
            If InStr(strResponseXML, "<Field Type=" & Chr(34) & "Note" & Chr(34) & " Name=" & Chr(34) & strFieldName & Chr(34)) > 0 Then
                blnFieldExists = True
            End If
        End If
        FieldExistInSharePointList = blnFieldExists
        FieldAttribute = Nothing
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.FieldExistInSharePointList")
End Function

    ''' <summary>
    ''' Looks for a Created attribute on the response node itself. Without one, or with a null
    ''' response, the default Date is returned.
    ''' </summary>
    Public Function GetListCreationDate(ByVal objResponse As XmlNode) As Date
        On Error GoTo ErrorHandler
        Dim FieldAttribute As XmlAttribute
        On Error GoTo ErrorHandler
        If objResponse IsNot Nothing Then
            For Each FieldAttribute In objResponse.Attributes
                If FieldAttribute.Name = "Created" Then
                    ' The parsed date is turned into short-date text by FormatDateTime and
                    ' converted back to Date on return. This round trip goes through the current
                    ' culture's date format.
                    GetListCreationDate = FormatDateTime(GetFormattedDateFromListCreatedDate(FieldAttribute.Value), DateFormat.ShortDate)
                    Exit For
                End If
            Next FieldAttribute
        End If
        FieldAttribute = Nothing
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetListCreationDate")
End Function

    ''' <summary>
    ''' Reads the first eight characters as four year digits, two month digits and two day digits,
    ''' in that order. Text shorter than that, or with non-digits there, makes CInt fail and the
    ''' handler runs, returning the default Date.
    ''' </summary>
    Public Function GetFormattedDateFromListCreatedDate(ByVal strDate As String) As Date
        On Error GoTo ErrorHandler
        Dim strDateValue As String = Left(strDate, 8)
        Dim strMonthDay As String = Right(strDateValue, 4)
        Dim strYear As String = Left(strDateValue, 4)
        Dim strMonth As String = Left(strMonthDay, 2)
        Dim strDay As String = Right(strMonthDay, 2)

        ' DateSerial rolls out-of-range parts over, so month 13 becomes January of the following
        ' year rather than an error.
        GetFormattedDateFromListCreatedDate = DateSerial(CInt(strYear), CInt(strMonth), CInt(strDay))
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetFormattedDateFromListCreatedDate")
End Function

#Region "Configure List management"

    ''' <summary>
    ''' Picks one of the five item-type collections from GetOutlookFolderType. Any other folder type
    ''' leaves the result Nothing, and so does a key that is not in the chosen collection.
    ''' </summary>
    Public Function GetCommonConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        On Error GoTo ErrorHandler
        Dim objConfiguredList As cConfiguredList = Nothing

        Select Case GetOutlookFolderType()
            Case mVariables.enDefaultFolderMode.MailFolder
                objConfiguredList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsMail)
            Case mVariables.enDefaultFolderMode.AppointmentFolder
                objConfiguredList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsAppointment)
            Case mVariables.enDefaultFolderMode.TaskFolder
                objConfiguredList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsTask)
            Case mVariables.enDefaultFolderMode.JournalFolder
                objConfiguredList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsJournal)
            Case mVariables.enDefaultFolderMode.ContactFolder
                objConfiguredList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsContact)
        End Select
        GetCommonConfigureListFromKey = objConfiguredList
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetCommonConfigureListFromKey")
End Function

    ''' <summary>
    ''' Same lookup, but against the folder collection objConfiguredLists, whatever the current
    ''' folder type.
    ''' </summary>
    Public Function GetConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        On Error GoTo ErrorHandler
        GetConfigureListFromKey = GetConfigureObjectFromDictionary(strKey, objConfiguredLists)
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetCommonConfigureListFromKey")
End Function

    ''' <summary>
    ''' ContainsKey is checked first, so a missing key returns Nothing without reaching the Item
    ''' lookup.
    ''' </summary>
    Private Function GetConfigureObjectFromDictionary(ByVal strKey As String, ByVal objLists As cConfiguredLists) As cConfiguredList
        If objLists.DicList.ContainsKey(strKey) Then
            GetConfigureObjectFromDictionary = objLists.DicList.Item(strKey)
        Else
            GetConfigureObjectFromDictionary = Nothing
        End If
    End Function

    ''' <summary>
    ''' Removes the key in memory, then saves the remaining folder lists to column strTPS6 and
    ''' rewrites the registry through SaveConfiguredList. True reports only that the key was
    ''' present, not that the save succeeded. An absent key changes nothing and returns False.
    ''' </summary>
    Public Function RemoveFolderConfiguredListFromSharePoint(ByVal strKey As String) As Boolean
        On Error GoTo ErrorHandler
        RemoveFolderConfiguredListFromSharePoint = False
        If objConfiguredLists.DicList.ContainsKey(strKey) Then
            objConfiguredLists.DicList.Remove(strKey)
            SaveConfiguredList("strTPS6", objConfiguredLists.ToStringValues)
            RemoveFolderConfiguredListFromSharePoint = True
        End If
Exit Function
ErrorHandler:
	subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.RemoveFolderConfiguredListFromSharePoint")
End Function

#End Region

End Class
