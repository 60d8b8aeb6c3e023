Imports System.Linq
Imports System.Reflection
Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' Credentials that mCommonCodes keeps per root site in the registry (Mono keeps HKCU in files),
''' under a test application code whose key is removed afterwards.
''' </summary>
Public Class CredentialTests
    Implements IDisposable

    Private strOldAppCode As String = APP_CODE

    Public Sub New()
        APP_CODE = "TPSTest"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\TPSTest")
        APP_CODE = strOldAppCode
        mSharePoint.UserName = ""
        mSharePoint.Password = ""
    End Sub

    <Fact>
    Public Sub SavedCredential_IsReadForTheSitesOfItsRootOnly()
        mSharePoint.UserName = "alice"
        mSharePoint.Password = "s3cret"
        SaveCredential("http://127.0.0.1:8471/sites/team")
        ' Kept under the root site, not as plain text.
        Dim strStored As String = ReadSettingFromRegistry(EncodeFolderPath("http://127.0.0.1:8471/"), "PWord")
        Assert.NotEqual("", strStored)
        Assert.NotEqual("s3cret", strStored)

        mSharePoint.UserName = ""
        mSharePoint.Password = ""
        ReadCredential("http://127.0.0.1:8471/sites/other")
        Assert.Equal("alice", mSharePoint.UserName)
        Assert.Equal("s3cret", mSharePoint.Password)

        ReadCredential("http://127.0.0.2:8471/sites/team")
        Assert.Equal("", mSharePoint.UserName)
        Assert.Equal("", mSharePoint.Password)
    End Sub
End Class

''' <summary>
''' cConfiguredLists read from and written to the settings string, and shown in the choosers' list views.
''' </summary>
Public Class ConfiguredListsTests
    Implements IDisposable

    ' The same list configured for all mail items and for the folder F1, in the fields' saved order.
    Private Const LISTS As String = "||IPM.Note|0|0|http://server/sites/team|Cases|{A1}|Subject;Title:Body;Notes#SEP#" &
        "F1|\\Mailbox\Inbox|IPM.Note|1|2|http://server/sites/team|Cases|{A1}|Subject;Title"

    Private objLists As New cConfiguredLists

    Public Sub New()
        objLists.FromString(LISTS)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RootFolderEntryID = ""
    End Sub

    <Fact>
    Public Sub ToStringValues_GivesBackTheStringRead()
        Assert.Equal(LISTS, objLists.ToStringValues())
    End Sub

    <Fact>
    Public Sub ListViewTags_FindEachListAgain()
        Dim lvLists As New ListView

        objLists.ToListView(lvLists)

        Assert.Equal(2, lvLists.Items.Count)
        For intItem As Integer = 0 To 1
            Assert.Same(objLists.DicList.Values.ElementAt(intItem), objLists.DicList(lvLists.Items(intItem).Tag))
        Next
    End Sub

    <Fact>
    Public Sub FolderOnlyMode_ShowsOnlyTheListsOfTheRootFolder()
        Dim lvLists As New ListView
        RootFolderEntryID = "F1"
        objLists.blnFolderOnlyMode = True

        objLists.ToListView(lvLists)

        Assert.Equal("F1/" & GetKeyName("http://server/sites/team", "Cases"), Assert.Single(lvLists.Items.Cast(Of ListViewItem)).Tag)
    End Sub

    <Fact>
    Public Sub ShortRecord_IsReportedAndTheListsBeforeItStay()
        Dim objRead As New cConfiguredLists

        Using objCloser As New cDialogCloser
            objRead.FromString(LISTS & "#SEP#F2|\\Mailbox\Tasks")
            Assert.Contains("ConfiguredLists.SetString", Assert.Single(objCloser.Closed))
        End Using
        Assert.Equal(2, objRead.DicList.Count)
    End Sub
End Class

''' <summary>
''' The SharePoint fields the folder mapping form offers, as fMappings.LoadSPList reads them from a
''' list of the SharePoint stand-in.
''' </summary>
Public Class SharePointFieldsTests
    Implements IDisposable

    Private objServer As New SharePointStandIn.cSharePointServer
    Private strBaseURL As String = fncStartServer(objServer)

    Public Sub Dispose() Implements IDisposable.Dispose
        objServer.Stop()
    End Sub

    <Fact>
    Public Sub MappingForm_DropsHiddenReadOnlyAndComputedFields()
        Dim objConnection As New cSharePointConnection With {.ServerPath = strBaseURL, .ListName = "Cases"}
        Assert.True(objConnection.AddList(""))
        objServer.Data.SelectSingleNode("//List[@Title='Cases']/Fields").InnerXml &=
            "<Field Type=""Note"" Name=""Notes"" DisplayName=""Case Notes""/><Field Type=""Computed"" Name=""LinkTitle"" DisplayName=""Title Link""/>"
        Dim fMapping As New fMappings

        Assert.True(GetType(fMappings).GetMethod("LoadSPList", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fMapping, {strBaseURL, "Cases", "", True, False}))

        Dim objFields As cSharePointFields = GetType(fMappings).GetField("objListFields", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fMapping)
        Assert.Equal({"Title", "Attachments", "Notes"}, objFields.dicList.Keys)
        Assert.Equal("Notes", objFields.GetSharePointFieldName("Case Notes"))
        Assert.True(objFields.IsNoteField("Notes"))
        fMapping.Dispose()
    End Sub
End Class
