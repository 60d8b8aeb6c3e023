Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Office.Interop
Imports TeamPublisherHelper
Imports TeamPublisherClient

''' <summary>
''' The Client's publishing (mMain over cData) against the SharePoint stand-in's list "Issues" and a
''' temp mailbox whose Inbox holds a mail with an attachment (M1) and one with an embedded image (M2).
''' In-process the informer is looked for beside xunit.console.exe, so each message the Client sends
''' shows LaunchDPSInformer's "does not exists" box, which the dialog closer counts.
''' </summary>
Public Class PublishTests
    Implements IDisposable

    Private Const MAILBOX As String = "<mailbox user='Test User'><store id='S1' name='Mailbox'><folder id='F1' name='Inbox' default='olFolderInbox'>" &
        "<item id='M1'><Subject>Report</Subject><SenderName>Anna</SenderName><ReceivedTime>2024-05-02T09:30:00</ReceivedTime><Importance>1</Importance>" &
        "<HTMLBody>&lt;p&gt;Report&lt;/p&gt;</HTMLBody><attachment file='notes.txt'/></item>" &
        "<item id='M2'><Subject>Logo</Subject><SenderName>Ben</SenderName><Importance>2</Importance>" &
        "<HTMLBody>&lt;p&gt;Logo: &lt;img src=""cid:logo1@x""&gt;&lt;/p&gt;</HTMLBody><attachment file='logo.png' cid='logo1@x'/></item>" &
        "</folder></store></mailbox>"

    Private objServer As New SharePointStandIn.cSharePointServer
    Private objCloser As New cDialogCloser
    Private strBaseURL As String
    Private strFolder As String = Path.Combine(Path.GetTempPath(), "tps-publish-" & Guid.NewGuid().ToString("N"))
    Private strMailbox As String = Path.Combine(strFolder, "mailbox.xml")
    Private strOldMailbox As String = Environment.GetEnvironmentVariable("TPS_OUTLOOK_MAILBOX")

    Public Sub New()
        Dim objProbe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objProbe.Start()
        Dim intPort As Integer = CType(objProbe.LocalEndpoint, Net.IPEndPoint).Port
        objProbe.Stop()
        objServer.DataFile = ""
        objServer.UserName = ""
        objServer.Start(intPort)
        strBaseURL = "http://127.0.0.1:" & intPort
        mSharePoint.UserName = ""
        mSharePoint.Password = ""

        Directory.CreateDirectory(strFolder)
        File.WriteAllText(strMailbox, MAILBOX)
        File.WriteAllText(Path.Combine(strFolder, "notes.txt"), "notes")
        File.WriteAllText(Path.Combine(strFolder, "logo.png"), "png")
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strMailbox)
        subOpenMailbox()
        RootFolderStoreID = "S1"
        RootFolderEntryID = "F1"
        strRootFolderPath = ""
        blnSkipBatchProcessing = False

        ' The list "Issues" and its configured list, set up as the Admin does.
        Dim objConnection As New cSharePointConnection With {.ServerPath = strBaseURL, .ListName = "Issues"}
        Assert.True(objConnection.AddList(""))
        Assert.True(objConnection.AddNewFields(NewFieldSP("Received", "DateTime", 1, True) & NewFieldSP("Priority", "Choice", 2, True) & NewFieldSP("Details", "Note", 3, True)))
        objSelectedConfigureList = New cConfiguredList With {.ListSiteURL = strBaseURL, .ListName = "Issues", .ListGUID = fncList().GetAttribute("ID"), .Mappings = New cMappings}
        objSelectedConfigureList.Mappings.FromString("Subject;Title:ReceivedTime;Received:Importance;Priority:HTMLBody;Details:SenderName;Details")
        objClientSettings = New cGlobalSettings With {.intRetainAttachmentsInSharePoint = 1, .intRetainImagesInSharePoint = 1, .intEmbedSharePointURLToOutlook = 1}
        objClientSettings.GetDateTimeFormat()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objCloser.Dispose()
        objServer.Stop()
        oua = Nothing
        ounCurrNameSpace = Nothing
        RootFolderStoreID = ""
        RootFolderEntryID = ""
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strOldMailbox)
        Directory.Delete(strFolder, True)
    End Sub

    Private Sub subOpenMailbox()
        oua = Nothing
        ounCurrNameSpace = Nothing
        subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End Sub

    Private Function fncList() As XmlElement
        Return objServer.Data.SelectSingleNode("//List[@Title='Issues']")
    End Function

    Private Function fncRow(ByVal strID As String) As XmlElement
        Return fncList().SelectSingleNode("Item[@ows_ID='" & strID & "']")
    End Function

    Private Function fncItem(ByVal strEntryID As String) As Object
        Return ounCurrNameSpace.GetItemFromID(strEntryID, "S1")
    End Function

    ''' <summary>
    ''' The Client sent that many messages to the informer, and showed no other dialog.
    ''' </summary>
    Private Sub subAssertInformed(ByVal intCount As Integer)
        Assert.Equal(intCount, objCloser.Closed.Count)
        Assert.All(objCloser.Closed, Sub(strDialog) Assert.StartsWith("TeamPublisherHelper:", strDialog))
    End Sub

    Private Sub subMainPrivate(ByVal strName As String, ByVal ParamArray aryArgs() As Object)
        GetType(mMain).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, aryArgs)
    End Sub

    <Fact>
    Public Sub Create_PublishesMappedValuesAttachmentsAndTheImageAtItsURL()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        mMain.CreateUpdateItemToSharePoint("S1", "M2")

        subAssertInformed(2)
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("2024-05-02T09:30:00Z", fncRow("1").GetAttribute("ows_Received"))
        Assert.Equal("Normal", fncRow("1").GetAttribute("ows_Priority"))
        Assert.Equal("High", fncRow("2").GetAttribute("ows_Priority"))
        Assert.Equal("<html><head><title></title></head><p>Report</p>" & vbCrLf & "Anna", fncRow("1").GetAttribute("ows_Details"))
        Assert.Contains("<img src=""" & strBaseURL & "/Lists/Issues/Attachments/2/logo.png"">", fncRow("2").GetAttribute("ows_Details"))
        Assert.Equal("notes.txt", fncRow("1").SelectSingleNode("Attachment/@Name").Value)
        Assert.Equal("logo.png", fncRow("2").SelectSingleNode("Attachment/@Name").Value)

        subOpenMailbox()
        Dim objItem As Object = fncItem("M2")
        Assert.Equal("2", GetFieldValueFromItem(objItem, "SharePointItemID", vbString))
        Assert.Equal(strBaseURL, GetFieldValueFromItem(objItem, "SharePointSite", vbString))
        Assert.Equal("Issues", GetFieldValueFromItem(objItem, "SharePointList", vbString))
        Assert.Equal(1, objItem.FlagStatus)
        Assert.StartsWith("<div align=""right"">", objItem.HTMLBody)
        Assert.Contains("/Lists/Issues/DispForm.aspx?ID=2""", objItem.HTMLBody)
    End Sub

    <Fact>
    Public Sub Update_OfAPublishedItemSendsItsChanges()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        Dim objItem As Object = fncItem("M1")
        objItem.Subject = "Report v2"
        objItem.Save()

        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        subAssertInformed(2)
        Assert.Equal("Report v2", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal(1, fncList().SelectNodes("Item").Count)
        Assert.Equal(1, fncRow("1").SelectNodes("Attachment").Count)
    End Sub

    <Fact>
    Public Sub Update_OfAnItemGoneFromTheListPublishesItAnew()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        Assert.True(DeleteItemFromSharePoint("1"))

        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        subAssertInformed(2)
        Assert.Equal("Report", fncRow("2").GetAttribute("ows_Title"))
        Assert.Equal("2", GetFieldValueFromItem(fncItem("M1"), "SharePointItemID", vbString))
        Assert.Contains("DispForm.aspx?ID=2""", fncItem("M1").HTMLBody)
        Assert.DoesNotContain("DispForm.aspx?ID=1""", fncItem("M1").HTMLBody)
    End Sub

    <Fact>
    Public Sub PublishedToAnotherListOfTheSite_IsPublishedAnewToTheSelectedList()
        Dim objItem As Object = fncItem("M1")
        subSetUserDefinedFieldValue(objItem, "SharePointSite", strBaseURL, vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointList", "Tasks", vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointItemID", "7", vbString, True, True)

        Assert.True(mMain.ToSharePoint(objItem))

        subAssertInformed(1)
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("Issues", GetFieldValueFromItem(objItem, "SharePointList", vbString))
        Assert.Equal("1", GetFieldValueFromItem(objItem, "SharePointItemID", vbString))
    End Sub

    <Fact>
    Public Sub FromItem_TellsPublishedHereFromElsewhereAndNever()
        Dim objData As New cData
        Dim objItem As Object = fncItem("M1")

        Assert.Equal("", objData.FromItem(objItem))
        subSetUserDefinedFieldValue(objItem, "SharePointItemID", "7", vbString, True, True)
        subSetUserDefinedFieldValue(objItem, "SharePointSite", "http://other/site", vbString, True, True)
        Assert.Equal("0", objData.FromItem(objItem))
        subSetUserDefinedFieldValue(objItem, "SharePointSite", UCase(strBaseURL), vbString, True, True)
        Assert.Equal("7", objData.FromItem(objItem))
    End Sub

    <Fact>
    Public Sub WholeFolder_WithSkipFlagPublishesOnlyTheUnpublished()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        fncItem("M1").Subject = "Report v2"
        fncItem("M1").Save()

        mMain.PublishWholeFolder(objSelectedConfigureList, 1)

        subAssertInformed(2)
        Assert.Equal("Report", fncRow("1").GetAttribute("ows_Title"))
        Assert.Equal("Logo", fncRow("2").GetAttribute("ows_Title"))
        Assert.Equal(strBaseURL & "/Issues", SelectedKey)
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheItemThenTheOutlookItem()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")

        Assert.True(DeleteItemFromSharePoint("1"))
        subMainPrivate("subDeleteOutlookItem", "M1", "S1")

        Assert.Null(fncRow("1"))
        Dim objDoc As New XmlDocument
        objDoc.Load(strMailbox)
        Assert.Null(objDoc.SelectSingleNode("//item[@id='M1']"))
    End Sub

    <Fact>
    Public Sub Delete_OfAnItemGoneFromTheListClearsTheOutlookTagsAndLink()
        mMain.CreateUpdateItemToSharePoint("S1", "M1")
        fncList().RemoveChild(fncRow("1"))

        Assert.True(DeleteItemFromSharePoint("1"))
        subMainPrivate("subEmptyPublishedTagsFromOutlookItem", "M1", "S1")

        subOpenMailbox()
        Dim objItem As Object = fncItem("M1")
        Assert.Equal("", GetFieldValueFromItem(objItem, "SharePointItemID", vbString))
        Assert.Equal("", GetFieldValueFromItem(objItem, "SharePointSite", vbString))
        Assert.Equal(0, objItem.FlagStatus)
        Assert.Equal("<p>Report</p>", objItem.HTMLBody.Trim())
    End Sub
End Class
