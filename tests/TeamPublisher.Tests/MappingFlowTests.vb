Imports System.Linq
Imports System.Reflection
Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' The Admin's folder and common mappings as the mapping dialogs store them through cTeamSettings in
''' the settings item of the SharePoint stand-in (strTPS1..strTPS5 per item type, strTPS6 per folder),
''' under a test application code whose registry key is removed afterwards.
''' </summary>
Public Class MappingFlowTests
    Implements IDisposable

    Private objServer As New SharePointStandIn.cSharePointServer
    Private strBaseURL As String = fncStartServer(objServer)
    ''' <summary>
    ''' This initializer runs before the constructor body, so it captures the application code in
    ''' force before the test switches to "TPSTestMap"; Dispose puts it back.
    ''' </summary>
    Private strOldAppCode As String = APP_CODE
    Private objCloser As New cDialogCloser

    Public Sub New()
        APP_CODE = "TPSTestMap"
        DefaultFolderMode = 0
        objMySettings = New cMySettings With {.SharePointSettingsSiteURL = strBaseURL, .HideProgressBar = 1}
        objTeamSettings = New cTeamSettings
        Assert.True(objTeamSettings.ReadSettingsData())
    End Sub

    ''' <summary>
    ''' Everything the constructor changed in shared state is undone: the closer and server first,
    ''' then the test registry key, then the globals, so the next test class starts from the
    ''' defaults again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objCloser.Dispose()
        objServer.Stop()
        mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\TPSTestMap")
        APP_CODE = strOldAppCode
        DefaultFolderMode = 0
        objTeamSettings = Nothing
        objMySettings = Nothing
    End Sub

    ''' <summary>
    ''' A configured list of the team site's list "Cases" with the given folder (or none) and mappings.
    ''' </summary>
    Private Function fncList(ByVal strEntryID As String, ByVal strFolderPath As String, ByVal strFields As String) As cConfiguredList
        ' A non-empty entry ID marks the list as folder specific, so fncList("F1", …) builds a
        ' folder mapping and fncList("", "", …) a common one; the ListGUID is left empty.
        fncList = New cConfiguredList With {.EntryID = strEntryID, .strFolderPath = strFolderPath, .ListSiteURL = strBaseURL & "/sites/team",
                                            .ListName = "Cases", .ListGUID = "", .Mappings = New cMappings, .blnFolderSpecific = strEntryID <> ""}
        ' The mapping string pairs an Outlook field with a SharePoint field by ";" and separates
        ' pairs by ":", so "Subject;Title:Body;Notes" maps Subject to Title and Body to Notes, as
        ' the asserts below read them back.
        fncList.Mappings.FromString(strFields)
    End Function

    ''' <summary>
    ''' Lists are keyed as the assertions look them up: folder lists by entry ID, site and list
    ''' name, common lists by site and list name only. Dictionary.Add throws if the same key is
    ''' added twice.
    ''' </summary>
    Private Sub subAdd(ByVal objLists As cConfiguredLists, ByVal objList As cConfiguredList)
        If objList.blnFolderSpecific Then
            objLists.DicList.Add(GetKeyNameFolder(objList.EntryID, objList.ListSiteURL, objList.ListName), objList)
        Else
            objLists.DicList.Add(GetKeyName(objList.ListSiteURL, objList.ListName), objList)
        End If
    End Sub

    Private Function fncStored(ByVal strColumn As String) As String
        Return CType(objServer.Data.SelectSingleNode("//List[@Title='TeamPublisherSettings']/Item[@ows_ID='1']"), XmlElement).GetAttribute("ows_" & strColumn)
    End Function

    ''' <summary>
    ''' Reads the settings item anew, as the next start of the Admin does.
    ''' </summary>
    Private Sub subReadAgain()
        ' A new cTeamSettings is built, so only what was written to the server can show up in the
        ' assertions, not what the previous instance still held in memory.
        objTeamSettings = New cTeamSettings
        Assert.True(objTeamSettings.ReadSettingsData())
    End Sub

    <Fact>
    Public Sub FolderMapping_ComesBackThroughReadSettingsDataAndReachesTheClient()
        subAdd(objTeamSettings.objConfiguredLists, fncList("F1", "\\Mailbox\Inbox", "Subject;Title:Body;Notes"))
        ' The whole folder collection is serialized into the single column strTPS6.
        objTeamSettings.SaveConfiguredList("strTPS6", objTeamSettings.objConfiguredLists.ToStringValues)

        subReadAgain()
        Dim strKey As String = GetKeyNameFolder("F1", strBaseURL & "/sites/team", "Cases")
        Dim objRead As cConfiguredList = objTeamSettings.GetConfigureListFromKey(strKey)
        Assert.True(objRead.blnFolderSpecific)
        Assert.Equal("Notes", objRead.Mappings.GetSharePointField("Body"))
        ' An empty strTPS1 shows the folder mapping went only to strTPS6 and not into a per-type
        ' column.
        Assert.Equal("", fncStored("strTPS1"))

        ' cGlobalSettings reads the same settings on its own and must find the list under the same
        ' folder key.
        Dim objClient As New cGlobalSettings
        objClient.ReadGeneralSettings()
        Assert.Equal("Title", objClient.GetConfigureListFromKey(strKey).Mappings.GetSharePointField("Subject"))
    End Sub

    <Fact>
    Public Sub RemoveFolderConfiguredList_TakesOnlyThatListOffTheServer()
        subAdd(objTeamSettings.objConfiguredLists, fncList("F1", "\\Mailbox\Inbox", "Subject;Title"))
        subAdd(objTeamSettings.objConfiguredLists, fncList("F2", "\\Mailbox\Cases", "Subject;Title"))
        objTeamSettings.SaveConfiguredList("strTPS6", objTeamSettings.objConfiguredLists.ToStringValues)
        Dim strKey As String = GetKeyNameFolder("F1", strBaseURL & "/sites/team", "Cases")

        ' The first removal finds the list and returns True; the second finds nothing left under
        ' that key and returns False.
        Assert.True(objTeamSettings.RemoveFolderConfiguredListFromSharePoint(strKey))
        Assert.False(objTeamSettings.RemoveFolderConfiguredListFromSharePoint(strKey))

        ' A folder record begins with its entry ID and "|", so the absence of "F1|" shows F1's
        ' record is gone while F2's stays.
        Assert.DoesNotContain("F1|", fncStored("strTPS6"))
        subReadAgain()
        Assert.Equal({GetKeyNameFolder("F2", strBaseURL & "/sites/team", "Cases")}, objTeamSettings.objConfiguredLists.DicList.Keys)
    End Sub

    ''' <summary>
    ''' The same list mapped for mail and for tasks: the type chosen in fChooseCommonLists is the one
    ''' read, saved and deleted.
    ''' </summary>
    <Fact>
    Public Sub CommonMapping_IsSavedReadAndDeletedForTheChosenTypeOnly()
        Dim fCommon As New fCommonMappings
        subAdd(objTeamSettings.objConfiguredListsMail, fncList("", "", "Subject;Title"))
        ' Mail and task mappings of the same list share one key, because GetKeyName has no folder
        ' part; they differ only in which collection and which column they are saved to.
        fCommon.SaveConfiguredListsToSharePointSettings(enDefaultFolderMode.MailFolder, objTeamSettings.objConfiguredListsMail)
        subAdd(objTeamSettings.objConfiguredListsTask, fncList("", "", "Subject;Notes"))
        fCommon.SaveConfiguredListsToSharePointSettings(enDefaultFolderMode.TaskFolder, objTeamSettings.objConfiguredListsTask)
        fCommon.Dispose()

        subReadAgain()
        Dim strKey As String = GetKeyName(strBaseURL & "/sites/team", "Cases")
        ' DefaultFolderMode picks the collection GetCommonConfigureListFromKey searches: with Task
        ' the result maps Subject to Notes, where the mail entry would give Title.
        DefaultFolderMode = enDefaultFolderMode.TaskFolder
        Assert.Equal("Notes", objTeamSettings.GetCommonConfigureListFromKey(strKey).Mappings.GetSharePointField("Subject"))

        ' Opened from an appointment folder (no lists), then switched to Task in the combo.
        DefaultFolderMode = enDefaultFolderMode.AppointmentFolder
        Dim fChoose As New fChooseCommonLists
        ' Form.OnLoad is invoked through reflection so the Load handlers run without the form
        ' being shown.
        GetType(Form).GetMethod("OnLoad", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fChoose, {EventArgs.Empty})
        ' No common list was saved for appointments, so the option to pick an existing list starts
        ' disabled.
        Assert.False(fChoose.Controls.Find("optExisting", True).Single().Enabled)
        ' Selecting index 2 switches the combo to Task; the option becoming enabled shows the form
        ' now finds the task lists.
        CType(fChoose.Controls.Find("cbTypes", True).Single(), ComboBox).SelectedIndex = 2
        Assert.True(fChoose.Controls.Find("optExisting", True).Single().Enabled)
        Assert.True(GetType(fChooseCommonLists).GetMethod("DeleteCommonMapping", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fChoose, {strKey}))
        fChoose.Dispose()

        ' After the delete the task column strTPS3 is empty and the mail column strTPS1 keeps its
        ' list, which the re-read then confirms.
        Assert.Equal("", fncStored("strTPS3"))
        Assert.NotEqual("", fncStored("strTPS1"))
        subReadAgain()
        Assert.Empty(objTeamSettings.objConfiguredListsTask.DicList)
        Assert.True(objTeamSettings.objConfiguredListsMail.DicList.ContainsKey(strKey))
    End Sub

    ''' <summary>
    ''' Choosing in the common mapping dialog another list, one without saved mappings, leaves the
    ''' saved mappings of the list shown before as they were.
    ''' </summary>
    <Fact>
    Public Sub CommonMapping_AnotherListChosenLeavesTheSavedOneAlone()
        For Each strList As String In {"Cases", "Tasks"}
            Assert.True(New cSharePointConnection With {.ServerPath = strBaseURL & "/sites/team", .ListName = strList}.AddList(""))
        Next
        DefaultFolderMode = enDefaultFolderMode.MailFolder
        CommonConfiguredLists = objTeamSettings.objConfiguredListsMail
        ' The same object is both the selected list and the form's ConfigureListSetting and is
        ' stored in the dictionary, so any overwrite of its mappings would show in the assertion
        ' on Cases below.
        objSelectedConfigureList = fncList("", "", "Subject;Title")
        subAdd(CommonConfiguredLists, objSelectedConfigureList)
        Dim fCommon As New fCommonMappings With {.ConfigureListSetting = objSelectedConfigureList}
        Dim txtListURL As Control = fCommon.Controls.Find("txtSharePointListURL", True).Single()
        txtListURL.Text = strBaseURL & "/sites/team/Lists/Cases"
        fCommon.Show()
        ' Only fChooseSharePointList is answered here: it gets the site and the list Tasks and is
        ' hidden; for any other form the callback returns False.
        objCloser.Answer = Function(objForm As Form)
                               Dim fChoose As fChooseSharePointList = TryCast(objForm, fChooseSharePointList)
                               If fChoose Is Nothing Then Return False
                               fChoose.SelectedSiteURL = strBaseURL & "/sites/team"
                               fChoose.SelectedListName = "Tasks"
                               fChoose.Hide()
                               Return True
                           End Function

        Assert.True(fCommon.SelectSiteList())

        ' The URL box now points at Tasks, and the Cases entry must still map Subject to Title.
        Assert.EndsWith("/Lists/Tasks", txtListURL.Text)
        Assert.Equal("Title", CommonConfiguredLists.DicList(GetKeyName(strBaseURL & "/sites/team", "Cases")).Mappings.GetSharePointField("Subject"))
        fCommon.Dispose()
    End Sub

    ''' <summary>
    ''' "Copy from another folder" offers the lists that folder has in the team settings (strTPS6).
    ''' </summary>
    <Fact>
    Public Sub ChooseMapping_OffersThePickedFolderListsOnly()
        subAdd(objTeamSettings.objConfiguredLists, fncList("F1", "\\Mailbox\Inbox", "Subject;Title"))
        subAdd(objTeamSettings.objConfiguredLists, fncList("F2", "\\Mailbox\Cases", "Subject;Title"))
        ' Only F2 has the strFolderPath "\\Mailbox\Cases", so the chooser must offer F2's list
        ' alone and leave out F1's.
        Dim fChoose As New fChooseMapping With {.FolderPath = "\\Mailbox\Cases", .FolderName = "Cases"}

        fChoose.Load_ConfiguredLists()

        Dim lvLists As ListView = fChoose.Controls.Find("lvLists", True).Single()
        Assert.Equal(GetKeyNameFolder("F2", strBaseURL & "/sites/team", "Cases"), Assert.Single(lvLists.Items.Cast(Of ListViewItem)).Tag)
        fChoose.Dispose()
    End Sub
End Class

''' <summary>
''' fMappings over a mailbox of the Outlook stand-in: the Outlook fields it offers for a folder's first
''' item, and its copy commands.
''' </summary>
Public Class FolderFieldsTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID in "N" form, 32 hex digits with no hyphens, gives each test instance a file of its
    ''' own in the temp folder.
    ''' </summary>
    Private strMailbox As String = IO.Path.Combine(IO.Path.GetTempPath(), "tps-fields-" & Guid.NewGuid().ToString("N") & ".xml")
    Private strOldMailbox As String = Environment.GetEnvironmentVariable("TPS_OUTLOOK_MAILBOX")
    Private objCloser As New cDialogCloser

    ''' <summary>
    ''' The Outlook globals are cleared so the next test opens its own mailbox, and the variable is
    ''' restored; Dispose passes the saved value even when it is Nothing, which removes the
    ''' variable.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objCloser.Dispose()
        oua = Nothing
        ounCurrNameSpace = Nothing
        objTeamSettings = Nothing
        DefaultFolderMode = 0
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strOldMailbox)
        IO.File.Delete(strMailbox)
    End Sub

    ''' <summary>
    ''' Opens the mailbox of the store S1 with these folders.
    ''' </summary>
    Private Sub subOpenMailbox(ByVal strFolders As String)
        ' The file is written and the variable set before the globals are reset and
        ' subGetRootCurrent runs again, so the namespace it builds reads this mailbox and not an
        ' earlier one.
        IO.File.WriteAllText(strMailbox, "<mailbox user='T'><store id='S1' name='Mailbox'>" & strFolders & "</store></mailbox>")
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strMailbox)
        oua = Nothing
        ounCurrNameSpace = Nothing
        subGetRootCurrent(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
    End Sub

    <Fact>
    Public Sub FirstItem_OffersTextFieldsSuchAsSubject()
        subOpenMailbox("<folder id='F1' name='Inbox' default='olFolderInbox'><item id='M1'><Subject>Report</Subject></item></folder>")
        LoadSupportFields()
        Dim fMapping As New fMappings With {.ConfigureListSetting = New cConfiguredList With {.strFormType = "0"}}
        ' The private objFolder is set through reflection to folder F1 of store S1, the folder
        ' whose first item LoadFields inspects.
        GetType(fMappings).GetField("objFolder", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(fMapping, ounCurrNameSpace.GetFolderFromID("F1", "S1"))

        fMapping.LoadFields()

        Dim objGrid As AxFPUSpreadADO.AxfpSpread = fMapping.Controls.Find("FPS", True).Single()
        Dim lstFields As New List(Of String)
        ' The grid is 1-based, and column 1 holds the Outlook field name of each filled row.
        For intRow As Integer = 1 To objGrid.DataRowCnt
            Dim vText As Object = ""
            objGrid.GetText(1, intRow, vText)
            lstFields.Add(vText)
        Next
        Assert.Contains("Subject", lstFields)
        ' CreationTime is offered although the item XML has no such element, so the offered fields
        ' do not come only from the item's data.
        Assert.Contains("CreationTime", lstFields)
        fMapping.Dispose()
    End Sub

    ''' <summary>
    ''' A copy from the common pool or from another folder that fails after the mapping dialog was
    ''' hidden (here: a mapping gone from the pool) is reported, and the dialog comes back.
    ''' </summary>
    <Fact>
    Public Sub CopyMapping_ThatFailsShowsTheMappingDialogAgain()
        subOpenMailbox("<folder id='F1' name='Inbox' default='olFolderInbox'/><folder id='F2' name='Cases'/>")
        ' A new cTeamSettings is built and never read, so its common pool holds no list and the
        ' key for "Gone" cannot be found.
        objTeamSettings = New cTeamSettings
        DefaultFolderMode = enDefaultFolderMode.MailFolder
        Dim fMapping As New fMappings With {.ConfigureListSetting = New cConfiguredList With {.strFormType = "0"}}
        GetType(fMappings).GetField("objFolder", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(fMapping, ounCurrNameSpace.GetFolderFromID("F1", "S1"))
        fMapping.Show()
        ' The fChooseMapping dialog is given a key for a list that is not in the pool; the "Select
        ' Folder" dialog gets the second child of the first top node and OK; any other form
        ' returns False.
        objCloser.Answer = Function(objForm As Form)
                               If TypeOf objForm Is fChooseMapping Then
                                   SelectedKey = GetKeyName("http://server/sites/team", "Gone")
                                   objForm.Hide()
                               ElseIf objForm.Text = "Select Folder" Then
                                   Dim tvwFolders As TreeView = objForm.Controls.OfType(Of TreeView).Single()
                                   tvwFolders.SelectedNode = tvwFolders.Nodes(0).Nodes(1)
                                   objForm.DialogResult = DialogResult.OK
                               Else
                                   Return False
                               End If
                               Return True
                           End Function

        ' Both copy commands are run with False in turn; after each one the mapping form must be
        ' visible again.
        For Each strCopy As String In {"CopyFromCommonPool", "CopyFromFolderPool"}
            GetType(fMappings).GetMethod(strCopy, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fMapping, {False})
            Assert.True(fMapping.Visible, strCopy)
        Next
        ' One error report is expected for each of the two copies, so exactly two.
        Assert.Equal(2, objCloser.Closed.Where(Function(strClosed) strClosed.StartsWith("Error Report")).Count)
        fMapping.Dispose()
    End Sub
End Class
