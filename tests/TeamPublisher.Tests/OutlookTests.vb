Imports System.IO
Imports Microsoft.Office.Interop
Imports TeamPublisherHelper

''' <summary>
''' mOutlookCode (and mCommonCodes over it) against the Outlook stand-in, each test on a fresh mailbox
''' file (TPS_OUTLOOK_MAILBOX) with an Inbox mail that has an embedded image, and a Calendar.
''' </summary>
Public Class OutlookTests
    Implements IDisposable

    ''' <summary>
    ''' Mail M2 refers to its image by cid:logo1@x, which matches only the logo.png attachment;
    ''' notes.txt has no cid and is referred to by nothing.
    ''' </summary>
    Private Const MAILBOX As String = "<mailbox user='Test User'><store id='S1' name='Mailbox'>" &
        "<folder id='F1' name='Inbox' default='olFolderInbox'>" &
        "<item id='M2'><Subject>Logo</Subject><HTMLBody>&lt;p&gt;Logo: &lt;img src=""cid:logo1@x""&gt;&lt;/p&gt;</HTMLBody>" &
        "<attachment file='logo.png' cid='logo1@x'/><attachment file='notes.txt'/></item></folder>" &
        "<folder id='F2' name='Calendar' default='olFolderCalendar'/>" &
        "</store></mailbox>"

    ''' <summary>
    ''' A temp folder unique to each instance holds the mailbox file; Dispose deletes the folder
    ''' with everything in it.
    ''' </summary>
    Private strFolder As String = Path.Combine(Path.GetTempPath(), "tps-outlook-" & Guid.NewGuid().ToString("N"))
    Private strMailbox As String = Path.Combine(strFolder, "mailbox.xml")
    Private strOldMailbox As String = Environment.GetEnvironmentVariable("TPS_OUTLOOK_MAILBOX")

    Public Sub New()
        Directory.CreateDirectory(strFolder)
        File.WriteAllText(strMailbox, MAILBOX)
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strMailbox)
        DefaultFolderMode = 0
        oua = Nothing
        ounCurrNameSpace = Nothing
        subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oua = Nothing
        ounCurrNameSpace = Nothing
        DefaultFolderMode = 0
        Environment.SetEnvironmentVariable("TPS_OUTLOOK_MAILBOX", strOldMailbox)
        Directory.Delete(strFolder, True)
    End Sub

    <Fact>
    Public Sub FolderFromPathFindsTheFolder()
        Dim oufFolder As Outlook.MAPIFolder = funcFolderFromPath("\\Mailbox\Calendar", False)

        Assert.Equal("F2", oufFolder.EntryID)
        Assert.Equal("\\Mailbox\Calendar", oufFolder.FolderPath)
    End Sub

    <Fact>
    Public Sub FolderFromPathIsNothingForAnAbsentFolder()
        ' A path whose folders do not exist in the mailbox gives Nothing rather than an error.
        Assert.Null(funcFolderFromPath("\\Mailbox\Archive\2023", False))
    End Sub

    <Fact>
    Public Sub FolderTypeIsTheNamedFolderUntilATypeIsChosen()
        ' F2 is the default Calendar, so the type comes from the folder until DefaultFolderMode is
        ' set to a value other than zero.
        RootFolderStoreID = "S1"
        RootFolderEntryID = "F2"
        Assert.Equal(enDefaultFolderMode.AppointmentFolder, GetOutlookFolderType())

        DefaultFolderMode = enDefaultFolderMode.TaskFolder
        Assert.Equal(enDefaultFolderMode.TaskFolder, GetOutlookFolderType())
    End Sub

    <Fact>
    Public Sub EmbeddedImageIsRewrittenToTheListAttachment()
        objSelectedConfigureList = New cConfiguredList
        objSelectedConfigureList.ListSiteURL = "http://127.0.0.1/sites/team/"
        objSelectedConfigureList.ListName = "Cases"

        ' The cid source becomes site URL, "Lists/", list name, "/Attachments/", item ID "7" and
        ' the file name; the site URL's trailing slash is not doubled.
        Dim strBody As String = GetCaseBodyOptimizedForSharePoint(GetSafeObject(ounCurrNameSpace.GetItemFromID("M2", "S1")), "7")

        Assert.Equal("<html><head><title></title></head><p>Logo: <img src=""http://127.0.0.1/sites/team/Lists/Cases/Attachments/7/logo.png""></p>", strBody)
    End Sub
End Class
