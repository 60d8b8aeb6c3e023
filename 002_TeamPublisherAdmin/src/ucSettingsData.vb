''' <summary>
''' A settings panel for choosing the SharePoint site that holds the TeamPublisherSettings list,
''' showing it as a full list address, testing the connection, exporting the address to a file and
''' saving it. The chosen site is kept in SettingsURL. GetSettings fills it from objMySettings when
''' the panel loads and at each browse, and the browse dialog's selection replaces it. The test and
''' export buttons read that same value. SaveGlobalSettings writes it back only when it is non-empty
''' and differs from the stored address, and it keeps the new address only if the list can be set
''' up.
''' </summary>
Public Class ucSettingsData
    Dim SettingsURL As String

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        On Error GoTo VBRig_ErrorHandler
        ' Reloading first throws away any earlier unsaved pick, so the dialog always opens at the
        ' stored site.
        GetSettings()
        ' TopMost is turned off so the modal dialog is not kept behind the parent form, and it is
        ' turned back on after cleanup.
        Me.ParentForm.TopMost = False

        Dim frmChooseSharePointList As New TeamPublisherHelper.fChooseSharePointList

        frmChooseSharePointList.blnSelectSettingsList = True
        frmChooseSharePointList.blnManagerMode = True
        frmChooseSharePointList.SelectedListName = "TeamPublisherSettings"
        frmChooseSharePointList.SelectedSiteURL = SettingsURL
        frmChooseSharePointList.ShowDialog()
        Dim strSelectedSiteURL As String = ""
        ' From here on, errors are ignored, so the dialog is still closed and TopMost restored
        ' even if reading the selection fails.
        On Error Resume Next
        If Not frmChooseSharePointList Is Nothing Then
            strSelectedSiteURL = TeamPublisherHelper.mCommonCodes.fncClearEndSlash(frmChooseSharePointList.SelectedSiteURL)
            ' An empty selection leaves SettingsURL, the text box and the buttons as they were.
            If strSelectedSiteURL <> "" Then
                SettingsURL = strSelectedSiteURL
                DisplayFriendlySettingsURL()

                lblWarning.Text = "Now click 'Save' to continue." & vbNewLine & _
                "(Note: If the list 'TeamPublisherSettings' does not exist in the specified site, a new one will be created automatically)"
                ' Test and export become usable once a site has been picked here.
                cmdTest.Enabled = True
                cmdExportURLToFile.Enabled = True
            End If
        End If

        On Error Resume Next
        frmChooseSharePointList.Close()
        frmChooseSharePointList.Dispose()
        frmChooseSharePointList = Nothing
        Err.Clear()
        Me.ParentForm.TopMost = True

        Exit Sub
VBRig_ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cmdBrowse.Click")
    End Sub
    Public Sub DisplayFriendlySettingsURL()
        ' A blank or whitespace-only address leaves the text box unchanged rather than showing a
        ' bare "/Lists/TeamPublisherSettings".
        If Trim(SettingsURL) <> "" Then
            txtSharePointListSource.Text = TeamPublisherHelper.mCommonCodes.fncClearEndSlash(SettingsURL) & "/Lists/" & "TeamPublisherSettings"
        End If
    End Sub
    Public Sub GetSettings()
        On Error GoTo VBRig_ErrorHandler

        ' Any address picked but not yet saved is overwritten here.
        SettingsURL = TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL
        DisplayFriendlySettingsURL()

        Exit Sub
VBRig_ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SettingsData.GetSettings")
    End Sub
    Public Function SaveGlobalSettings() As Boolean
        On Error GoTo VBRig_ErrorHandler
        Dim strStoredSettingsURL As String = TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL
        If Trim(UCase(SettingsURL)) <> Trim(UCase(TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL)) And SettingsURL <> "" Then
            TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL = SettingsURL
            ' The team settings object is created on first use so SetupSettingsDataList has
            ' something to run on.
            If TeamPublisherHelper.mVariables.objTeamSettings Is Nothing Then
                TeamPublisherHelper.mVariables.objTeamSettings = New TeamPublisherHelper.cTeamSettings
            End If
            ' The new address is already in objMySettings at this point, but it is only persisted
            ' and synced if the list could be set up or reached; otherwise the stored one is put back.
            If TeamPublisherHelper.mVariables.objTeamSettings.SetupSettingsDataList = True Then
                TeamPublisherHelper.mVariables.objMySettings.SaveSettings()
                TeamPublisherHelper.mCommonCodes.SyncTeamSettingsFromSharePointList()
                SaveGlobalSettings = True
            Else
                lblWarning.Text = "There is a problem in creating/accessing the Settings Data from the Team Publisher list under '" & SettingsURL & "'"
                TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL = strStoredSettingsURL
                SaveGlobalSettings = False
            End If
        Else
            SaveGlobalSettings = True
        End If

        Exit Function
VBRig_ErrorHandler:
        ' An error leaves the return value at its default False unless it was already set to True.
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointMapping.SaveSettings")
        Exit Function
    End Function
    Private Sub ucSettingsData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetSettings()
    End Sub

    Private Sub cmdExportURLToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportURLToFile.Click

        ' The filter limits the dialog to the .settingURL extension.
        SaveFileDialog1.Filter = "Settings URL files (*.settingURL)|*.settingURL"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim strSettingsFile As String = SaveFileDialog1.FileName
            If strSettingsFile <> "" Then
                On Error Resume Next
                ' Deleting first and then writing with append set to False leaves the file holding
                ' only the current address.
                If My.Computer.FileSystem.FileExists(strSettingsFile) = True Then
                    My.Computer.FileSystem.DeleteFile(strSettingsFile)
                End If
                ' Writes the file only if the earlier delete raised no error; a failed delete or
                ' write is reported.
                If Err.Number = 0 Then
                    My.Computer.FileSystem.WriteAllText(strSettingsFile, SettingsURL, False)
                End If
                If Err.Number <> 0 Then
                    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SettingsData.cmdExportURLToFile_Click")
                End If
            End If
        End If
    End Sub

    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        On Error GoTo VBRig_ErrorHandler
        ' Each test replaces the shared objSettingsDataSharePoint with a new connection aimed at
        ' the current SettingsURL and the TeamPublisherSettings list.
        TeamPublisherHelper.mVariables.objSettingsDataSharePoint = New TeamPublisherHelper.cSharePointConnection
        TeamPublisherHelper.mVariables.objSettingsDataSharePoint.ServerPath = SettingsURL
        TeamPublisherHelper.mVariables.objSettingsDataSharePoint.ListName = "TeamPublisherSettings"
        If TeamPublisherHelper.mVariables.objSettingsDataSharePoint.SettingsListExists = True Then
            lblWarning.Text = "Connection to Team Settings list succeeded under '" & SettingsURL & "'"
        Else
            ' An empty text box means no site has been stored or picked, so the user is asked for
            ' one instead of being warned that saving will create a list.
            If txtSharePointListSource.Text <> "" Then
                lblWarning.Text = "Connection to Team Settings list under '" & SettingsURL & "' failed!" & vbNewLine & "If you click 'Save', it would create a new Team Settings list!"
            Else
                lblWarning.Text = "Please specify a SharePoint site where the Team Settings list is located, or to be created!"
            End If
        End If
        Exit Sub
VBRig_ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SharePointMapping.cmdTest_Click")
    End Sub
End Class
