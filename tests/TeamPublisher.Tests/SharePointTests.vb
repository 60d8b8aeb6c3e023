Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' cSharePointConnection and mSharePoint against the SharePoint stand-in, started for each test on
''' a free port of 127.0.0.1 with an empty root site and the sub-site /sites/team.
''' </summary>
Public Class SharePointTests
    Implements IDisposable

    Private objServer As New SharePointStandIn.cSharePointServer
    Private strBaseURL As String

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
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objServer.Stop()
        mSharePoint.Cancelled = False
    End Sub

    Private Function fncConnection(ByVal strWeb As String, ByVal strList As String) As cSharePointConnection
        fncConnection = New cSharePointConnection
        fncConnection.ServerPath = strBaseURL & strWeb
        fncConnection.ListName = strList
    End Function

    Private Function fncStoredList(ByVal strList As String) As XmlElement
        Return objServer.Data.SelectSingleNode("//List[@Title='" & strList & "']")
    End Function

    ''' <summary>
    ''' Creates the list through AddList and selects it for publishing, as a configured list does.
    ''' </summary>
    Private Sub subSelectNewList(ByVal strWeb As String, ByVal strList As String)
        Assert.True(fncConnection(strWeb, strList).AddList(""))
        objSelectedConfigureList = New cConfiguredList
        objSelectedConfigureList.ListSiteURL = strBaseURL & strWeb
        objSelectedConfigureList.ListName = strList
        objSelectedConfigureList.ListGUID = fncStoredList(strList).GetAttribute("ID")
    End Sub

    Private Function fncFields(ByVal strName As String, ByVal strValue As String) As Dictionary(Of String, cNameValuePair)
        fncFields = New Dictionary(Of String, cNameValuePair)
        fncFields.Add(strName, New cNameValuePair With {.FieldName = strName, .FieldValue = strValue})
    End Function

    Private Function fncSettingsList(ByVal objSettings As cTeamSettings) As cSharePointConnection
        fncSettingsList = fncConnection("", "TeamPublisherSettings")
        Assert.True(fncSettingsList.AddList("Settings data"))
        Assert.True(fncSettingsList.AddNewFields(objSettings.GetAddSettingsFieldsXML()))
        Assert.True(fncSettingsList.AddSettingItem())
    End Function

    <Fact>
    Public Sub SettingsList_IsCreatedWithItsColumnsAndItem()
        Dim objSettings As New cTeamSettings
        Assert.False(fncConnection("", "TeamPublisherSettings").SettingsListExists())

        Dim objConnection As cSharePointConnection = fncSettingsList(objSettings)

        Assert.True(objConnection.SettingsListExists())
        Dim objInfo As XmlNode = objConnection.GetListInfo("", "TeamPublisherSettings", False)
        Assert.True(objSettings.FieldExistInSharePointList(objInfo, "strTPS9"))
        Assert.Equal(Today, objSettings.GetListCreationDate(objInfo))
        Assert.Equal(10, fncStoredList("TeamPublisherSettings").SelectNodes("Fields/Field[starts-with(@Name, 'strTPS')]").Count)
        Assert.Equal("TeamPublisherSettingsItem", CType(fncStoredList("TeamPublisherSettings").SelectSingleNode("Item[@ows_ID='1']"), XmlElement).GetAttribute("ows_Title"))
    End Sub

    <Fact>
    Public Sub SettingsItem_IsReadBackUntilDeleted()
        Dim objSettings As New cTeamSettings
        Dim objConnection As cSharePointConnection = fncSettingsList(objSettings)
        Dim strValue As String = "a & <b>#SEP#" & vbLf & vbTab & "c"
        objConnection.UpdateListItems("<Method ID=""1"" Cmd=""Update""><Field Name=""ID"">1</Field>" & fncAddField("strTPS0", strValue) & "</Method>")

        Dim objRows As XmlNode = objConnection.GetListItems(objSettings.GetSettingsDataFieldsXML(), objSettings.GetSettingsDataQueryXML())
        Assert.Equal(strValue, objRows.ChildNodes(1).ChildNodes(1).Attributes("ows_strTPS0").Value)
        objSettingsDataSharePoint = objConnection
        Assert.True(objSettings.SettingsItemExists())

        objConnection.UpdateListItems("<Method ID=""1"" Cmd=""Delete""><Field Name=""ID"">1</Field></Method>")
        Assert.False(objSettings.SettingsItemExists())
    End Sub

    <Fact>
    Public Sub RefusedConnection_AsksForCredentialsAndGetsInWithThem()
        objServer.UserName = "bob"
        objServer.Password = "pw"
        Using objCloser As New cDialogCloser
            Assert.False(fncConnection("", "Cases").AddList(""))
            Assert.StartsWith("Connect to '127.0.0.1:", Assert.Single(objCloser.Closed))
        End Using

        mSharePoint.UserName = "bob"
        mSharePoint.Password = "pw"
        Assert.True(fncConnection("", "Cases").AddList(""))
    End Sub

    <Fact>
    Public Sub PerformSharePointOperation_CreatesUpdatesAndDeletesOneItem()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "tps-note.txt")
        Dim dicAttachments As New Dictionary(Of String, cNameValuePair)
        Dim strMode As String = "New"
        IO.File.WriteAllText(strFile, "note")
        dicAttachments.Add("tps-note.txt", New cNameValuePair With {.FieldName = "tps-note.txt", .FieldValue = strFile})
        subSelectNewList("/sites/team", "Cases")

        Assert.Equal("1", PerformSharePointOperation(strMode, fncFields("Title", "first"), dicAttachments))
        Assert.Equal("bm90ZQ==", fncStoredList("Cases").SelectSingleNode("Item/Attachment[@Name='tps-note.txt']").InnerText)
        Assert.False(IO.File.Exists(strFile))

        strMode = "Update"
        Assert.Equal("1", PerformSharePointOperation(strMode, fncFields("Title", "second"), New Dictionary(Of String, cNameValuePair), "1"))
        Assert.Equal("second", CType(fncStoredList("Cases").SelectSingleNode("Item"), XmlElement).GetAttribute("ows_Title"))

        strMode = "Delete"
        Assert.Equal("-1", PerformSharePointOperation(strMode, Nothing, New Dictionary(Of String, cNameValuePair), "1"))
        Assert.Equal(0, fncStoredList("Cases").SelectNodes("Item").Count)
    End Sub

    <Fact>
    Public Sub PerformSharePointOperation_RetriesUpdateOfMissingItemAsNew()
        Dim strMode As String = "Update"
        subSelectNewList("", "Cases")

        Assert.Equal("1", PerformSharePointOperation(strMode, fncFields("Title", "again"), New Dictionary(Of String, cNameValuePair), "7"))
        Assert.Equal("New", strMode)
        Assert.Equal("again", CType(fncStoredList("Cases").SelectSingleNode("Item[@ows_ID='1']"), XmlElement).GetAttribute("ows_Title"))
    End Sub

    <Fact>
    Public Sub DeleteItemFromSharePoint_TakesMissingItemAsDeleted()
        subSelectNewList("", "Cases")
        Assert.True(DeleteItemFromSharePoint("5"))
    End Sub

    <Fact>
    Public Sub GetAllSitesAndLists_GiveTheTreeOfTheListPicker()
        subSelectNewList("/sites/team", "Cases")
        Dim objConnection As cSharePointConnection = fncConnection("", "")

        Assert.Equal(New String() {strBaseURL, strBaseURL & "/sites/team"}, objConnection.GetAllSites().Keys)
        Dim dicLists As Dictionary(Of String, cField) = objConnection.GetAllLists(strBaseURL & "/sites/team/")
        Assert.Equal(objSelectedConfigureList.ListGUID, dicLists(strBaseURL & "/sites/team/lists/cases/allitems.aspx").GUID)
    End Sub

    <Fact>
    Public Sub PopulateListValuesToChoiceField_ReplacesTheChoicesOfANewField()
        Dim objConnection As cSharePointConnection = fncConnection("", "Cases")
        Assert.True(objConnection.AddList(""))

        Assert.True(objConnection.AddSingleField("Case Status", "Choice"))
        Assert.True(objConnection.PopulateListValuesToChoiceField("Case_x0020_Status", "Case Status", New String() {"Open", "Closed"}))
        Assert.Equal(2, fncStoredList("Cases").SelectNodes("Fields/Field[@Name='Case_x0020_Status']/CHOICES/CHOICE").Count)
    End Sub
End Class
