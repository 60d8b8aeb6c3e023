Imports TeamPublisherHelper

''' <summary>
''' The trial and the licence key as ReadSettingsData and fLicense meet them. No test holds a key
''' that verifies: only the refusal of keys that do not is tested. The dialog closer keeps a message
''' box as its title and button ("Team Publisher: OK " for the trial's end).
''' </summary>
Public Class LicenseTests
    Implements IDisposable

    ' Base64 of 256 bytes, the size of a signature by the 2048-bit key, that is no signature.
    Private Shared ReadOnly UNSIGNED_KEY As String = Convert.ToBase64String(New Byte(255) {})
    Private objSite As New cSettingsSite

    Public Sub New()
        Assert.True(objTeamSettings.ReadSettingsData())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objSite.Dispose()
    End Sub

    ''' <summary>
    ''' A licence with a key that does not verify, saved as the programs save it: the trial runs 30
    ''' days from its mark all the same.
    ''' </summary>
    <Theory>
    <InlineData(29, True)>
    <InlineData(31, False)>
    Public Sub Trial_RunsThirtyDaysFromItsMark(ByVal intDaysAgo As Integer, ByVal blnRuns As Boolean)
        Dim strXML As String = "<License Mark=""" & Format(Today.AddDays(-intDaysAgo), "yyyyMMdd") & """ String=""TPS-1"" Email=""a@b.example"" Key=""" & UNSIGNED_KEY & """ />"
        objTeamSettings.objGeneralSettings.SetValue("tpsLinfo", mEncrypt.fncEncrypt(strXML))
        Assert.True(objTeamSettings.SaveOtherSettingsToSharePointItem())

        Assert.Equal(blnRuns, objSite.fncReadAgain())

        Assert.Equal(Not blnRuns, objSite.objCloser.Closed.Contains("Team Publisher: OK "))
    End Sub

    <Fact>
    Public Sub UnverifiedKey_IsRefusedByTheRegistrationForm()
        Dim strBefore As String = objSite.fncItem().GetAttribute("ows_strTPS0")
        Dim objForm As New fLicense
        objForm.Show()
        objForm.Controls("txtLicenseString").Text = "TPS-1"
        objForm.Controls("txtLicenseEmail").Text = "a@b.example"
        objForm.Controls("txtLicenseKey").Text = UNSIGNED_KEY

        CType(objForm.Controls("cmdOK"), Button).PerformClick()

        Assert.Contains("Register Team Publisher: OK ", objSite.objCloser.Closed)
        Assert.True(objForm.Visible)
        Assert.Equal(strBefore, objSite.fncItem().GetAttribute("ows_strTPS0"))
        objForm.Close()
    End Sub
End Class
