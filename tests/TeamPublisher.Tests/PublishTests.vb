Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports TeamPublisherHelper
Imports TeamPublisherClient

''' <summary>
''' The Client's publishing (mMain over cData) against the SharePoint stand-in's list "Issues" and a
''' temp mailbox whose Inbox holds a mail with an attachment (M1) and one with an embedded image (M2).
''' The informer stand-in beside the tests logs each code the Client sends to TPS_INFORMER_LOG.
''' </summary>
Public Class PublishTests
    Implements IDisposable

    Private Const MAILBOX As String = "<mailbox user='Test User'><store id='S1' name='Mailbox'><folder id='F1' name='Inbox' default='olFolderInbox'>" &
        "<item id='M1'><Subject>Report</Subject><SenderName>Anna</SenderName><ReceivedTime>2024-05-02T09:30:00</ReceivedTime><Importance>1</Importance>" &
        "<HTMLBody>&lt;p&gt;Report&lt;/p&gt;</HTMLBody><attachment file='notes.txt'/></item>" &
        "<item id='M2'><Subject>Logo</Subject><SenderName>Ben</SenderName><Importance>2</Importance>" &
        "<HTMLBody>&lt;p&gt;Logo: &lt;img src=""cid:logo1@x""&gt;&lt;/p&gt;</HTMLBody><attachment file='logo.png' cid='logo1@x'/></item>" &
        "</folder></store></mailbox>"

    ''' <summary>
    ''' Field initializers run in declaration order for each new test instance, so the server object
    ''' exists before fncStartServer starts it and yields the base URL that every later setup step
    ''' uses.
    ''' </summary>
    Private objServer As New SharePointStandIn.cSharePointServer
    Private objCloser As New cDialogCloser
    Private strBaseURL As String = fncStartServer(objServer)
    Private strFolder As String = Path.Combine(Path.GetTempPath(), "tps-publish-" & Guid.NewGuid().ToString("N"))
    Private strMailbox As String = Path.Combine(strFolder, "mailbox.xml")
    ''' <summary>
    ''' The previous values of both environment variables are read here, before the constructor
    ''' overwrites them, so that Dispose can restore them.
    ''' </summary>
    Private strOldMailbox As String = Environment.GetEnvironmentVariable("TPS_OUTLOOK_MAILBOX")
    Private strLog As String = Path.Combine(strFolder, "informer.log")
    Private strOldLog As String = Environment.GetEnvironmentVariable("TPS_INFORMER_LOG")

    ''' <summary>
    ''' Order matters: the mailbox file, the attachment files and an empty log are written, and both
    ''' variables are set, before subOpenMailbox reads the mailbox. Otherwise the Client would open
    ''' another mailbox or log to another file.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strFolder)
        File.WriteAllText(strMailbox, MAILBOX)
        File.WriteAllText(Path.Combine(strFolder, "notes.txt"), "notes")
        File.WriteAllText(Path.Combine(strFolder, "logo.png"), "png")
        ' Emptying the log means subAssertInformed counts only the codes sent during this test.
        File.WriteAllText(strLog, "")
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strMailbox)
        Environment.SetEnvironmentVariable("TPS_INFORMER_LOG", strLog)
        subOpenMailbox()
        ' Store S1 and folder F1 are the Inbox declared in MAILBOX, so the Client's root folder is
        ' that Inbox.
        RootFolderStoreID = "S1"
        RootFolderEntryID = "F1"
        strRootFolderPath = ""
        blnSkipBatchProcessing = False

        ' The list "Issues" and its configured list, set up as the Admin does.
        Dim objConnection As New cSharePointConnection With {.ServerPath = strBaseURL, .ListName = "Issues"}
        ' Each fragment from NewFieldSP is concatenated into one batch. Assert.True stops the test
        ' at once if the list or its fields cannot be made.
        Assert.True(objConnection.AddList(""))
        Assert.True(objConnection.AddNewFields(NewFieldSP("Received", "DateTime", 1, True) & NewFieldSP("Priority", "Choice", 2, True) & NewFieldSP("Details", "Note", 3, True)))
        ' The GUID is read from the server's data, so the configured list points at exactly the
        ' list just created.
        objSelectedConfigureList = New cConfiguredList With {.ListSiteURL = strBaseURL, .ListName = "Issues", .ListGUID = fncList().GetAttribute("ID"), .Mappings = New cMappings}
        ' Pairs are separated by ':' and each is written as Outlook field;column. HTMLBody and
        ' SenderName both map to Details, which is why the Create test expects the body HTML, then
        ' CRLF, then the sender name in that one column.
        objSelectedConfigureList.Mappings.FromString("Subject;Title:ReceivedTime;Received:Importance;Priority:HTMLBody;Details:SenderName;Details")
        objClientSettings = New cGlobalSettings With {.intRetainAttachmentsInSharePoint = 1, .intRetainImagesInSharePoint = 1, .intEmbedSharePointURLToOutlook = 1}
        objClientSettings.GetDateTimeFormat()
    End Sub

    ''' <summary>
    ''' Shared Outlook globals and root IDs are cleared so the next test opens its own mailbox. The
    ''' temp folder, with its log and any mono registry, is deleted recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objCloser.Dispose()
        objServer.Stop()
        oua = Nothing
        ounCurrNameSpace = Nothing
        RootFolderStoreID = ""
        RootFolderEntryID = ""
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strOldMailbox)
        Environment.SetEnvironmentVariable("TPS_INFORMER_LOG", strOldLog)
        Directory.Delete(strFolder, True)
    End Sub

    ''' <summary>
    ''' Clearing oua and ounCurrNameSpace makes subGetRootCurrent open the mailbox file anew. Tests
    ''' call this after rewriting mailbox.xml or to see what the Client saved.
    ''' </summary>
    Private Sub subOpenMailbox()
        oua = Nothing
        ounCurrNameSpace = Nothing
        subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End Sub

    Private Function fncList() As XmlElement
        Return objServer.Data.SelectSingleNode("//List[@Title='Issues']")
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has that ows_ID, which the Delete test relies on.
    ''' </summary>
    Private Function fncRow(ByVal strID As String) As XmlElement
        Return fncList().SelectSingleNode("Item[@ows_ID='" & strID & "']")
    End Function

    Private Function fncItem(ByVal strEntryID As String) As Object
        Return ounCurrNameSpace.GetItemFromID(strEntryID, "S1")
    End Function

    ''' <summary>
    ''' The Client sent these codes (given sorted) and showed no dialog. Each is logged by its own
    ''' informer process, so the log is awaited up to 5 s.
    ''' </summary>
    Private Sub subAssertInformed(ByVal ParamArray aryCodes() As String)
        ' The loop waits until the log holds at least as many lines as codes are expected, or
        ' until 5 s pass. With no codes it ends at once, which checks that nothing was logged.
        Dim dtmEnd As Date = Now.AddSeconds(5)
        Do While File.ReadAllLines(strLog).Length < aryCodes.Length And Now < dtmEnd
            Threading.Thread.Sleep(100)
        Loop
        Dim aryLines() As String = File.ReadAllLines(strLog)
        ' Sorting is needed because separate processes may write their codes in any order. Callers
        ' pass the codes already sorted, e.g. ("10001", "20001").
        Array.Sort(aryLines)
        Assert.Equal(aryCodes, aryLines)
        Assert.Empty(objCloser.Closed)
    End Sub

    ''' <summary>
    ''' Runs the Client as the add-in does to delete item 1 (M1), given the settings list and, in the
    ''' mono registry of its own HOME, the settings site, the Inbox's list and the delete option.
    ''' </summary>
    Private Sub subRunClientDelete(ByVal intDeleteOutlookItem As Integer)
        Dim objSettings As New cSharePointConnection With {.ServerPath = strBaseURL, .ListName = "TeamPublisherSettings"}
        ' `And` does not short-circuit, so all three calls always run, and the assert fails if any
        ' of them returns False.
        Assert.True(objSettings.AddList("") And objSettings.AddNewFields(New cTeamSettings().GetAddSettingsFieldsXML()) And objSettings.AddSettingItem())
        Dim strKey As String = Path.Combine(strFolder, ".mono/registry/CurrentUser/software/peldenor/tps")
        Directory.CreateDirectory(strKey)
        ' values.xml in this folder under HOME is where mono keeps CurrentUser registry values.
        ' The child process therefore reads these settings instead of the test user's.
        File.WriteAllText(Path.Combine(strKey, "values.xml"), String.Format("<values><value name='SharePointSettingsSiteURL' type='string'>{0}</value>" &
            "<value name='intDeleteOutlookItem' type='string'>{1}</value><value name='ConfiguredListsMail' type='string'>|||0|0|{0}|Issues||</value></values>", strBaseURL, intDeleteOutlookItem))
        Dim objStart As New ProcessStartInfo("mono", """" & GetType(mMain).Assembly.Location & """ ""3||S1|F1|M1|" & strBaseURL & "/Issues|1|1""") With {.UseShellExecute = False}
        objStart.EnvironmentVariables("HOME") = strFolder
        Using objClient As Process = Process.Start(objStart)
            ' A client that hangs is killed after 30 s. The second WaitForExit makes sure it has
            ' ended before ExitCode is read.
            If Not objClient.WaitForExit(30000) Then objClient.Kill()
            objClient.WaitForExit()
            Assert.Equal(0, objClient.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub Create_PublishesMappedValuesAttachmentsAndTheImageAtItsURL()
        ' M1 gets a second attachment without content id; both leave Outlook once published.
        File.WriteAllText(strMailbox, Replace(MAILBOX, "<attachment file='notes.txt'/>", "<attachment file='notes.txt'/><attachment file='logo.png'/>"))
        ' Reopened because the mailbox file was just rewritten, so M1 now carries both
        ' attachments.
        subOpenMailbox()
        objClientSettings.intRemoveAttachmentsFromOutlook = 1
        ' M1 is published first and becomes row 1, then M2 becomes row 2.
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        mMain.CreateUpdateItemToSharePoint("S1", "M2")

        subAssertInformed("10001", "10002")
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("2024-05-02T09:30:00Z", fncRow("1").GetAttribute("ows_Received"))
        Assert.Equal("Normal", fncRow("1").GetAttribute("ows_Priority"))
        Assert.Equal("High", fncRow("2").GetAttribute("ows_Priority"))
        ' The body is wrapped in an html/head/title shell, followed by CRLF and the sender name
        ' from the second Details mapping.
        Assert.Equal("<html><head><title></title></head><p>Report</p>" & vbCrLf & "Anna", fncRow("1").GetAttribute("ows_Details"))
        ' M2's cid reference is replaced by the URL of the image attached to list item 2.
        Assert.Contains("<img src=""" & strBaseURL & "/Lists/Issues/Attachments/2/logo.png"">", fncRow("2").GetAttribute("ows_Details"))
        Assert.Equal("bm90ZXM=", fncRow("1").SelectSingleNode("Attachment[1][@Name='notes.txt']").InnerText)
        Assert.Equal("logo.png", fncRow("2").SelectSingleNode("Attachment/@Name").Value)

        ' Reopened so the assertions read what the Client saved, not cached objects.
        subOpenMailbox()
        Dim objItem As Object = fncItem("M2")
        Assert.Equal("2", GetFieldValueFromItem(objItem, "SharePointItemID", vbString))
        Assert.Equal(strBaseURL, GetFieldValueFromItem(objItem, "SharePointSite", vbString))
        Assert.Equal("Issues", GetFieldValueFromItem(objItem, "SharePointList", vbString))
        Assert.Equal(1, objItem.FlagStatus)
        ' The Client puts a right-aligned block at the top of the body linking to the item's
        ' DispForm page.
        Assert.StartsWith("<div align=""right"">", objItem.HTMLBody)
        Assert.Contains("/Lists/Issues/DispForm.aspx?ID=2""", objItem.HTMLBody)
        ' M2 keeps its one attachment, the cid image, while M1 has none left because
        ' intRemoveAttachmentsFromOutlook is 1.
        Assert.Equal(1, objItem.Attachments.Count)
        Assert.Equal(0, fncItem("M1").Attachments.Count)
    End Sub

    <Fact>
    Public Sub Update_OfAPublishedItemSendsItsChanges()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        Dim objItem As Object = fncItem("M1")
        objItem.Subject = "Report v2"
        objItem.Save()

        ' The second call on a tagged item updates row 1 in place, and the attachment count
        ' staying at 1 shows notes.txt is not uploaded twice.
        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        subAssertInformed("10001", "20001")
        Assert.Equal("Report v2", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal(1, fncRow("1").SelectNodes("Attachment").Count)
    End Sub

    <Fact>
    Public Sub Update_OfAnItemGoneFromTheListPublishesItAnew()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        Assert.True(DeleteItemFromSharePoint("1"))

        ' Row 1 is gone, so the item is published as a new row 2. Its body link is replaced rather
        ' than added to.
        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        subAssertInformed("10001", "10002")
        Assert.Equal("Report", fncRow("2").GetAttribute("ows_Title"))
        Assert.Contains("DispForm.aspx?ID=2""", fncItem("M1").HTMLBody)
        Assert.DoesNotContain("DispForm.aspx?ID=1""", fncItem("M1").HTMLBody)
    End Sub

    <Fact>
    Public Sub PublishedToAnotherListOfTheSite_IsPublishedAnewToTheSelectedList()
        Dim objItem As Object = fncItem("M1")
        ' The item is tagged with this site but with list Tasks and ID 7. ToSharePoint creates row
        ' 1 in Issues and retags the list as Issues.
        subSetUserDefinedFieldValue(objItem, "SharePointSite", strBaseURL, vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointList", "Tasks", vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointItemID", "7", vbString, True, True)

        Assert.True(mMain.ToSharePoint(objItem))

        subAssertInformed("10001")
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("Issues", GetFieldValueFromItem(objItem, "SharePointList", vbString))
    End Sub

    <Fact>
    Public Sub FromItem_TellsPublishedHereFromElsewhereAndNever()
        Dim objData As New cData
        Dim objItem As Object = fncItem("M1")

        ' An untagged item gives "", an item tagged for another site gives "0", and an item whose
        ' site matches gives its item ID. The match ignores case, as UCase shows.
        Assert.Equal("", objData.FromItem(objItem))
        subSetUserDefinedFieldValue(objItem, "SharePointItemID", "7", vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointSite", "http://other/site", vbString, True, True)
        Assert.Equal("0", objData.FromItem(objItem))
        subSetUserDefinedFieldValue(objItem, "SharePointSite", UCase(strBaseURL), vbString, True, True)
        Assert.Equal("7", objData.FromItem(objItem))
        subAssertInformed()
    End Sub

    <Fact>
    Public Sub WholeFolder_WithSkipFlagPublishesOnlyTheUnpublished()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        fncItem("M1").Subject = "Report v2"
        fncItem("M1").Save()

        ' With flag 1 the already published M1 is skipped, so its new subject is not sent, and
        ' only M2 is published as row 2.
        mMain.PublishWholeFolder(objSelectedConfigureList, 1)

        subAssertInformed("10001", "10002")
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("Logo", fncRow("2").GetAttribute("ows_Title"))
        ' The publish leaves SelectedKey set to the configured list's key.
        Assert.Equal(strBaseURL & "/Issues", SelectedKey)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheItemThenTheOutlookItem()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        subRunClientDelete(1)

        subAssertInformed("10001", "30001")
        ' With delete option 1 both the row and the mailbox item are removed, and the mailbox is
        ' checked through its file as the child process saved it.
        Assert.Null(fncRow("1"))
        Dim objDoc As New XmlDocument
        objDoc.Load(strMailbox)
        Assert.Null(objDoc.SelectSingleNode("//item[@id='M1']"))
    End Sub

    <Fact>
    Public Sub Delete_OfAnItemGoneFromTheListClearsTheOutlookTagsAndLink()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        ' The row is removed straight from the server's data, not through the Client.
        fncList().RemoveChild(fncRow("1"))

        ' With option 0 the Outlook item is kept, and its tags, flag and link are cleared, leaving
        ' the original body.
        subRunClientDelete(0)

        subAssertInformed("10001", "30001")
        subOpenMailbox()
        Dim objItem As Object = fncItem("M1")
        Assert.Equal("", GetFieldValueFromItem(objItem, "SharePointItemID", vbString))
        Assert.Equal("", GetFieldValueFromItem(objItem, "SharePointSite", vbString))
        Assert.Equal(0, objItem.FlagStatus)
        Assert.Equal("<p>Report</p>", objItem.HTMLBody.Trim())
    End Sub
End Class
