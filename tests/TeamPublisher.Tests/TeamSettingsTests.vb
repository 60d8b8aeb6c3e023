Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' The team settings jobs through cTeamSettings and mCommonCodes as the programs call them, against
''' the SharePoint stand-in's site /sites/team, under a test application code whose registry key is
''' removed afterwards. Shared by the licence tests.
''' </summary>
Public Class cSettingsSite
    Implements IDisposable

    Public Const APP As String = "TPSTestSet"
    Public objServer As New SharePointStandIn.cSharePointServer
    Public strSiteURL As String = fncStartServer(objServer) & "/sites/team"
    Public objCloser As New cDialogCloser
    Private strOldAppCode As String = APP_CODE

    Public Sub New()
        APP_CODE = APP
        mLicense.strLicenseXML = ""
        objMySettings = New cMySettings With {.SharePointSettingsSiteURL = strSiteURL, .HideProgressBar = 1}
        objTeamSettings = New cTeamSettings
    End Sub

    ''' <summary>
    ''' No job may end in the error report.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objCloser.Dispose()
        objServer.Stop()
        Assert.DoesNotContain(objCloser.Closed, Function(s) s.StartsWith("Error Report"))
        mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, "Software\PeldeNor\" & APP)
        APP_CODE = strOldAppCode
        objTeamSettings = Nothing
        objMySettings = Nothing
    End Sub

    Public Function fncItem() As XmlElement
        Return objServer.Data.SelectSingleNode("//List[@Title='TeamPublisherSettings']/Item")
    End Function

    ''' <summary>
    ''' The licence XML saved in the settings item (tpsLinfo of strTPS0).
    ''' </summary>
    Public Function fncStoredLicense() As String
        Dim objGeneral As New cGeneralSettings
        objGeneral.FromString(fncItem().GetAttribute("ows_strTPS0"))
        Return mEncrypt.fncDecrypt(objGeneral.GetValue("tpsLinfo"))
    End Function

    ''' <summary>
    ''' Reads the settings item anew, as the next start of a program does.
    ''' </summary>
    Public Function fncReadAgain() As Boolean
        objTeamSettings = New cTeamSettings
        Return objTeamSettings.ReadSettingsData()
    End Function
End Class

Public Class TeamSettingsTests
    Implements IDisposable

    Private objSite As New cSettingsSite

    Public Sub Dispose() Implements IDisposable.Dispose
        objSite.Dispose()
    End Sub

    <Fact>
    Public Sub Setup_CreatesListFieldsAndItem_AndReadMarksTheTrialOnce()
        Assert.True(objTeamSettings.SetupSettingsDataList())
        Assert.Equal(Today, objTeamSettings.dtSettingsListCreatedDate)

        Dim objList As XmlElement = objSite.objServer.Data.SelectSingleNode("//Web[@Path='/sites/team']/List[@Title='TeamPublisherSettings']")
        Assert.Equal(10, objList.SelectNodes("Fields/Field[@Type='Note' and starts-with(@Name, 'strTPS')]").Count)
        Assert.Equal("TeamPublisherSettingsItem", objSite.fncItem().GetAttribute("ows_Title"))
        Assert.True(objSite.fncReadAgain())
        Assert.Equal(-1, objTeamSettings.intRetainAttachmentsInSharePoint)
        Dim strMarked As String = objSite.fncItem().GetAttribute("ows_strTPS0")
        Assert.Equal("<License Mark=""" & Format(Today, "yyyyMMdd") & """ />", objSite.fncStoredLicense())

        Assert.True(objSite.fncReadAgain())
        Assert.Equal(strMarked, objSite.fncItem().GetAttribute("ows_strTPS0"))

        ' At the next start the item deleted from the list is added again with the initial values.
        objSite.fncItem().ParentNode.RemoveChild(objSite.fncItem())
        objTeamSettings = New cTeamSettings
        Assert.True(objTeamSettings.SetupSettingsDataList())
        Assert.Equal("TeamPublisherSettingsItem", objSite.fncItem().GetAttribute("ows_Title"))
        Assert.Equal(-1, objTeamSettings.intRetainAttachmentsInSharePoint)
    End Sub

    ''' <summary>
    ''' The Admin's Save of a site where the settings list cannot be made keeps the stored site, so
    ''' the next Save tries the new one again.
    ''' </summary>
    <Fact>
    Public Sub AdminSave_OfASiteWithoutTheListKeepsTheStoredSite()
        Dim ucSettings As New TeamPublisherAdmin.ucSettingsData
        GetType(TeamPublisherAdmin.ucSettingsData).GetField("SettingsURL", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(ucSettings, objSite.strSiteURL & "/none")

        Assert.False(ucSettings.SaveGlobalSettings())
        Assert.False(ucSettings.SaveGlobalSettings())
        Assert.Equal(objSite.strSiteURL, objMySettings.SharePointSettingsSiteURL)
        ucSettings.Dispose()
    End Sub

    <Fact>
    Public Sub Sync_WritesOptionsAndConfiguredListsToTheRegistry()
        Dim strMail As String = "||IPM.Note|0|0|" & objSite.strSiteURL & "|Tasks|{11111111-2222-3333-4444-555555555555}|Subject;Title"
        Assert.True(objTeamSettings.ReadSettingsData())
        objSite.fncItem().SetAttribute("ows_strTPS1", strMail)
        objSite.fncItem().SetAttribute("ows_strTPS0", Replace(objSite.fncItem().GetAttribute("ows_strTPS0"), "intDeleteOutlookItem;0", "intDeleteOutlookItem;1"))
        objTeamSettings = Nothing

        Assert.True(SyncTeamSettingsFromSharePointList())

        Assert.Equal(strMail, ReadSettingFromRegistry("", "ConfiguredListsMail"))
        Dim objClient As New cGlobalSettings
        objClient.ReadGeneralSettings()
        Assert.Equal(1, objClient.intDeleteOutlookItem)
        Assert.Equal("Tasks", objClient.objConfiguredListsMail.DicList(GetKeyName(objSite.strSiteURL, "Tasks")).ListName)
    End Sub

    <Fact>
    Public Sub OtherSettings_AreSavedToStrTPS0AndTheRegistryAndReadBack()
        Assert.True(objTeamSettings.ReadSettingsData())
        Dim strLicense As String = objSite.fncStoredLicense()
        objTeamSettings.intDeleteOutlookItem = CInt(True)

        Assert.True(objTeamSettings.SaveOtherSettingsToSharePointItem())

        Assert.Equal("-1", ReadSettingFromRegistry("", "intDeleteOutlookItem"))
        Assert.True(objSite.fncReadAgain())
        Assert.Equal(-1, objTeamSettings.intDeleteOutlookItem)
        Assert.Equal(strLicense, objSite.fncStoredLicense())
    End Sub
End Class
