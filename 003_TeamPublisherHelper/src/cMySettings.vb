' Saves and reads the SharePoint settings-site URL and credentials in the registry. The user name
' and password are trimmed and passed through fncEncrypt when written and through fncDecrypt when
' read. The URL is stored as entered. HideProgressBar is read here, but SaveSettings does not
' write it.
Imports TeamPublisherHelper.mCommonCodes
Imports TeamPublisherHelper.mEncrypt

Public Class cMySettings

    Public SharePointSettingsSiteURL As String
    ' SharePoint Credentials
    Public UName As String
    Public PWord As String
    Public HideProgressBar As Integer

    Sub SaveSettings()
        On Error GoTo L0

        ' The value is trimmed before encryption, so surrounding spaces are not stored.
        WriteSettingToRegistry(DefaultRegistryKey, "UName", fncEncrypt(Trim(UName)))
        WriteSettingToRegistry(DefaultRegistryKey, "PWord", fncEncrypt(Trim(PWord)))
        WriteSettingToRegistry(DefaultRegistryKey, "SharePointSettingsSiteURL", SharePointSettingsSiteURL)

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MySettings.SaveSettings")

    End Sub
    Sub ReadSettings()
        On Error GoTo L0
        UName = fncDecrypt(Trim(ReadSettingFromRegistry(DefaultRegistryKey, "UName")))
        PWord = fncDecrypt(Trim(ReadSettingFromRegistry(DefaultRegistryKey, "PWord")))
        HideProgressBar = ReadSettingFromRegistry(DefaultRegistryKey, "intHideProgressBar", 0)
        SharePointSettingsSiteURL = ReadSettingFromRegistry(DefaultRegistryKey, "SharePointSettingsSiteURL")
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MySettings.ReadSettings")
    End Sub
End Class
