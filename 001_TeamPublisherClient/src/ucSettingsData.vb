' User control for choosing, testing and saving the SharePoint site that holds the
' TeamPublisherSettings list. The site URL lives in the SettingsURL field. It is loaded from
' objMySettings on Load and again at the start of Browse, then replaced by the browse dialog or an
' imported file, and shown in txtSharePointListSource with the list path added. Test and
' SaveGlobalSettings each put a new cSharePointConnection in objSettingsDataSharePoint and check
' that the list exists. Only SaveGlobalSettings writes the URL back to the settings and then syncs
' team settings.
Imports TeamPublisherHelper
Imports TeamPublisherHelper.mCommonCodes
Public Class ucSettingsData

    ''' <summary>
    ''' Site URL being edited; it can differ from the stored setting until SaveGlobalSettings
    ''' succeeds.
    ''' </summary>
    Dim SettingsURL As String
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        On Error GoTo errHandler

        ' Reloads the stored URL first, so the dialog opens at the saved site and any unsaved
        ' imported URL is dropped.
        GetSettings()

        ' Taken off top so the modal dialog can appear above the parent form; restored before
        ' leaving.
        Me.ParentForm.TopMost = False

        Dim frmChooseSharePointList As New TeamPublisherHelper.fChooseSharePointList
        frmChooseSharePointList.blnSelectSettingsList = True
        frmChooseSharePointList.SelectedListName = "TeamPublisherSettings"
        frmChooseSharePointList.SelectedSiteURL = SettingsURL
        frmChooseSharePointList.ShowDialog()

        Dim strChosenSharePointSiteURL As String = ""
        ' From here on, errors are skipped instead of going to errHandler, so cleanup and
        ' restoring TopMost still run.
        On Error Resume Next
        If Not frmChooseSharePointList Is Nothing Then
            strChosenSharePointSiteURL = fncClearEndSlash(frmChooseSharePointList.SelectedSiteURL)
            ' An empty choice leaves the URL, the warning and the buttons unchanged.
            If strChosenSharePointSiteURL <> "" Then
                SettingsURL = strChosenSharePointSiteURL
                DisplayFriendlySettingsURL()
                lblWarning.Text = "Now click 'Save' to continue..."
                cmdTest.Enabled = True
                cmdImportURLFromFile.Enabled = True
            End If
        End If

        On Error Resume Next
        frmChooseSharePointList.Close()
        frmChooseSharePointList.Dispose()
        frmChooseSharePointList = Nothing
        Err.Clear()

        Me.ParentForm.TopMost = True
        Exit Sub
errHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cmdBrowse.Click")
    End Sub
    Public Sub DisplayFriendlySettingsURL()
        If Trim(SettingsURL) <> "" Then txtSharePointListSource.Text = fncClearEndSlash(SettingsURL) + "/Lists/TeamPublisherSettings"
    End Sub

    Public Sub GetSettings()
        On Error GoTo errHandler
        SettingsURL = objMySettings.SharePointSettingsSiteURL
        DisplayFriendlySettingsURL()
        Exit Sub
errHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SettingsData.GetSettings")
    End Sub

    Public Function SaveGlobalSettings() As Boolean
        On Error GoTo errHandler

        objSettingsDataSharePoint = New TeamPublisherHelper.cSharePointConnection
        objSettingsDataSharePoint.ServerPath = fncClearEndSlash(SettingsURL)
        objSettingsDataSharePoint.ListName = "TeamPublisherSettings"

        ' The URL is stored, and the team settings synced, only after the list is found there.
        If objSettingsDataSharePoint.SettingsListExists() Then
            objMySettings.SharePointSettingsSiteURL = fncClearEndSlash(SettingsURL)
            objMySettings.SaveSettings()
            SyncTeamSettingsFromSharePointList()
            SaveGlobalSettings = True
        Else
            lblWarning.Text = "There is no Team Settings list present under '" + fncClearEndSlash(SettingsURL) + "'"
            SaveGlobalSettings = False
        End If

        Exit Function
' On error the handler runs and the function returns its default value, False.
errHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointMapping.SaveSettings")
    End Function

    Private Sub ucSettingsData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetSettings()
    End Sub

    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        On Error GoTo errHandler
        objSettingsDataSharePoint = New TeamPublisherHelper.cSharePointConnection
        ' Unlike SaveGlobalSettings, the URL is used here without its trailing slash removed.
        objSettingsDataSharePoint.ServerPath = SettingsURL
        objSettingsDataSharePoint.ListName = "TeamPublisherSettings"
        If objSettingsDataSharePoint.SettingsListExists() Then
            lblWarning.Text = "Connection to Team Settings list succeeded under '" + SettingsURL + "'"
        Else
            ' An empty box means no URL has been loaded or chosen yet.
            If txtSharePointListSource.Text <> "" Then
                lblWarning.Text = "Connection to Team Settings list under '" + SettingsURL + "' failed!" + vbCrLf + "If you click 'Save', it would create a new Team Settings list!"
            Else
                lblWarning.Text = "Please specify a SharePoint site where the Team Settings list is located!"
            End If
        End If
        Exit Sub
errHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointMapping.cmdTest_Click")
    End Sub

    Private Sub cmdImportURLFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportURLFromFile.Click
        OpenFileDialog1.Filter = "Settings URL files (*.settingURL)|*.settingURL"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim strFilePath As String = OpenFileDialog1.FileName
            If strFilePath <> "" Then
                If My.Computer.FileSystem.FileExists(strFilePath) Then
                    ' The file text, less the line break it may end with, is not checked until Test
                    ' or Save.
                    SettingsURL = My.Computer.FileSystem.ReadAllText(strFilePath).Trim()
                    DisplayFriendlySettingsURL()
                End If
            End If
        End If
    End Sub
End Class
