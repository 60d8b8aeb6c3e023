Imports System.Linq
Imports System.Reflection
Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' cSharePointConnection and mSharePoint against the SharePoint stand-in, started for each test on
''' a free port of 127.0.0.1 with an empty root site and the sub-site /sites/team.
''' </summary>
Public Class SharePointTests
    Implements IDisposable

    Private objServer As New SharePointStandIn.cSharePointServer
    ''' <summary>
    ''' Relies on objServer being initialized first. fncStartServer also clears mSharePoint's
    ''' credentials left by other tests.
    ''' </summary>
    Private strBaseURL As String = fncStartServer(objServer)

    Public Sub Dispose() Implements IDisposable.Dispose
        objServer.Stop()
        ' Cancelled is shared module state, reset so the next test does not start cancelled.
        mSharePoint.Cancelled = False
    End Sub

    Private Function fncConnection(ByVal strWeb As String, ByVal strList As String) As cSharePointConnection
        fncConnection = New cSharePointConnection
        ' strWeb is "" for the root site or a path such as "/sites/team".
        fncConnection.ServerPath = strBaseURL & strWeb
        fncConnection.ListName = strList
    End Function

    Private Function fncStoredList(ByVal strList As String) As XmlElement
        ' The "//" search finds lists in sub-sites as well as the root.
        Return objServer.Data.SelectSingleNode("//List[@Title='" & strList & "']")
    End Function

    Private Function fncSettingsList(ByVal objSettings As cTeamSettings) As cSharePointConnection
        fncSettingsList = fncConnection("", "TeamPublisherSettings")
        Assert.True(fncSettingsList.AddList("Settings data"))
        Assert.True(fncSettingsList.AddNewFields(objSettings.GetAddSettingsFieldsXML()))
        Assert.True(fncSettingsList.AddSettingItem())
    End Function

    <Fact>
    Public Sub SettingsItem_IsReadBackUntilDeleted()
        Dim objSettings As New cTeamSettings
        Dim objConnection As cSharePointConnection = fncSettingsList(objSettings)
        ' The value mixes &, <, #SEP#, LF and TAB to show they come back unchanged through
        ' fncAddField and the server.
        Dim strValue As String = "a & <b>#SEP#" & vbLf & vbTab & "c"
        objConnection.UpdateListItems("<Method ID=""1"" Cmd=""Update""><Field Name=""ID"">1</Field>" & fncAddField("strTPS0", strValue) & "</Method>")

        Dim objRows As XmlNode = objConnection.GetListItems(objSettings.GetSettingsDataFieldsXML(), objSettings.GetSettingsDataQueryXML())
        Assert.Equal(strValue, objRows.ChildNodes(1).ChildNodes(1).Attributes("ows_strTPS0").Value)
        ' SettingsItemExists reads through the shared objSettingsDataSharePoint, so that
        ' connection must be set first.
        objSettingsDataSharePoint = objConnection
        Assert.True(objSettings.SettingsItemExists())

        objConnection.UpdateListItems("<Method ID=""1"" Cmd=""Delete""><Field Name=""ID"">1</Field></Method>")
        ' After the delete the same check returns False, so existence is read from the server each
        ' time.
        Assert.False(objSettings.SettingsItemExists())
    End Sub

    <Fact>
    Public Sub RefusedConnection_AsksForCredentialsAndGetsInWithThem()
        objServer.UserName = "bob"
        objServer.Password = "pw"
        Using objCloser As New cDialogCloser
            ' Without credentials the call fails and exactly one dialog titled with the server's
            ' host and port is shown and closed.
            Assert.False(fncConnection("", "Cases").AddList(""))
            Assert.StartsWith("Connect to '127.0.0.1:", Assert.Single(objCloser.Closed))
        End Using

        mSharePoint.UserName = "bob"
        mSharePoint.Password = "pw"
        ' With mSharePoint's credentials set, the same call succeeds.
        Assert.True(fncConnection("", "Cases").AddList(""))
    End Sub

    <Fact>
    Public Sub GetAllSitesAndLists_GiveTheTreeOfTheListPicker()
        Assert.True(fncConnection("/sites/team", "Cases").AddList(""))
        Dim objConnection As cSharePointConnection = fncConnection("", "")

        ' Sites are keyed by URL, the root first and then the sub-site.
        Assert.Equal(New String() {strBaseURL, strBaseURL & "/sites/team"}, objConnection.GetAllSites().Keys)
        Dim dicLists As Dictionary(Of String, cField) = objConnection.GetAllLists(strBaseURL & "/sites/team/")
        ' List keys are lowercase AllItems URLs, even though the list title is "Cases".
        Assert.Equal(fncStoredList("Cases").GetAttribute("ID"), dicLists(strBaseURL & "/sites/team/lists/cases/allitems.aspx").GUID)
    End Sub

    <Fact>
    Public Sub PopulateListValuesToChoiceField_ReplacesTheChoicesOfANewField()
        Dim objConnection As cSharePointConnection = fncConnection("", "Cases")
        Assert.True(objConnection.AddList(""))

        ' The display name "Case Status" is stored with the internal name Case_x0020_Status, which
        ' is the name used below.
        Assert.True(objConnection.AddSingleField("Case Status", "Choice"))
        Using objCloser As New cDialogCloser
            ' Choices are replaced, not appended: exactly the two given values remain, with & and
            ' < stored literally.
            Assert.True(objConnection.PopulateListValuesToChoiceField("Case_x0020_Status", "Case Status", New String() {"Open", "R&D <new>"}))
        End Using
        Dim objChoices As XmlNodeList = fncStoredList("Cases").SelectNodes("Fields/Field[@Name='Case_x0020_Status']/CHOICES/CHOICE")
        Assert.Equal(2, objChoices.Count)
        Assert.Equal("R&D <new>", objChoices(1).InnerText)
    End Sub

    <Fact>
    Public Sub ShortServerName_GetsTheHttpScheme()
        Dim objConnection As cSharePointConnection = fncConnection("", "")
        objConnection.ServerPath = "intra"

        ' SetValidServerURL is private and is called through reflection. The bare name "intra"
        ' gets the http scheme and a trailing slash.
        GetType(cSharePointConnection).GetMethod("SetValidServerURL", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objConnection, Nothing)

        Assert.Equal("http://intra/", objConnection.ServerPath)
    End Sub
End Class

''' <summary>
''' The SharePoint list chooser in settings mode, shown (not modal) over the SharePoint stand-in,
''' under a test application code whose registry key is removed afterwards.
''' </summary>
Public Class ChooseListTests
    Implements IDisposable

    Private objServer As New SharePointStandIn.cSharePointServer
    Private strBaseURL As String = fncStartServer(objServer)
    Private objCloser As New cDialogCloser
    ''' <summary>
    ''' The old code is captured in an initializer, before the constructor replaces APP_CODE.
    ''' </summary>
    Private strOldAppCode As String = APP_CODE
    Private fChoose As New fChooseSharePointList With {.blnSelectSettingsList = True}

    Public Sub New()
        APP_CODE = "TPSTestChoose"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fChoose.Dispose()
        objCloser.Dispose()
        objServer.Stop()
        mSharePoint.Cancelled = False
        ' Deletes the registry key written under the test code, then restores the code.
        mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\TPSTestChoose")
        APP_CODE = strOldAppCode
    End Sub

    Private Function fncControl(ByVal strName As String) As Control
        Return fChoose.Controls.Find(strName, True).Single()
    End Function

    <Fact>
    Public Sub SiteThatCannotBeReached_KeepsItsWarningInView()
        fChoose.SelectedSiteURL = strBaseURL & "/sites/none"

        ' Show is not modal, so cDialogCloser leaves the form open and the label can be checked.
        fChoose.Show()

        Assert.Equal("Invalid site or credential! Please try again!", fncControl("lblWarning").Text)
        Assert.True(fncControl("lblWarning").Visible)
    End Sub
End Class
