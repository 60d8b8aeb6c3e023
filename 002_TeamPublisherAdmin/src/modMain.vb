''' <summary>
''' Starts the admin tool and chooses its path from the command-line string; with no arguments it
''' only runs subEnd. Otherwise it reads the user and team settings. A blank SharePoint settings URL
''' or the argument 0 opens the manager settings form through subLoadSection and returns at once,
''' other numeric arguments open their section, "Register" opens the licence dialog, and
''' "MappingMode|path|storeID|entryID" loops through list-choice and mapping dialogs. The dialogs
''' share state through mVariables fields, chiefly SelectedKey, and the progress dialog is closed
''' before each modal form opens.
''' </summary>
Public Module modMain

    Public Const TOOLBARNAME As String = "Team Publisher Admin Process"

    ''' <summary>
    ''' The numeric values are the ones a numeric command-line argument selects: "0" opens the
    ''' SharePoint settings list and "1" opens the other settings.
    ''' </summary>
    Public Enum eAdminSections As Integer
        SharePointSettingsList = 0
        OtherSettings = 1
    End Enum

    ''' <summary>
    ''' subLoadSection writes this before it shows a form, so it names the section whose dialog is
    ''' open.
    ''' </summary>
    Public iAdminSections As TeamPublisherAdmin.modMain.eAdminSections


    <STAThread()>
    Public Sub Main()
        ' Any untrapped error jumps to ErrorHandler, which passes it to subGlobalErrorHandler
        ' tagged "Admin.Main" and ends the method without reaching subEnd.
        On Error GoTo ErrorHandler
        ' Takes the Boolean that ReadSettingsData returns; work goes on only when it is True, and
        ' False drops straight to subEnd.
        Dim bCancel As Boolean
        Dim iSection As Integer

        Dim strCmds As String = ""

        ' Set to True only on the first-run branch, which returns at once.
        Dim FirstTime As Boolean

        bCancel = False

        'Set Application
        TeamPublisherHelper.mVariables.APP_CODE = "TPS"

        System.Windows.Forms.Application.EnableVisualStyles()
        ' Command() gives everything after the program name as one string; an empty string skips
        ' all branches and goes straight to subEnd.
        strCmds = Command()
        If strCmds <> "" Then
            Call TeamPublisherHelper.mOutlookCode.subGetRootCurrent(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)

            'Read the settings


            TeamPublisherHelper.mVariables.objMySettings = New TeamPublisherHelper.cMySettings
            TeamPublisherHelper.mVariables.objTeamSettings = New TeamPublisherHelper.cTeamSettings

            ' Must run before the check below, which reads SharePointSettingsSiteURL from these
            ' settings.
            TeamPublisherHelper.mVariables.objMySettings.ReadSettings()
            Call TeamPublisherHelper.mCommonCodes.showProgressDialog()

            ' Trim makes a URL of only spaces count as unset; this branch returns before subEnd.
            If Trim(TeamPublisherHelper.mVariables.objMySettings.SharePointSettingsSiteURL) = "" Then
                '--This is the first time TP Admin is being run
                FirstTime = True
                Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()
                Call subLoadSection(TeamPublisherAdmin.modMain.eAdminSections.SharePointSettingsList)

                Exit Sub
            End If

            ' Section 0 is handled before the team settings are read, so the manager settings form
            ' opens even when ReadSettingsData would return False.
            If IsNumeric(strCmds) = True Then
                iSection = CInt(strCmds)
                If iSection = TeamPublisherAdmin.modMain.eAdminSections.SharePointSettingsList Then
                    Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()
                    Call subLoadSection(iSection)
                    Exit Sub
                End If
            End If

            bCancel = TeamPublisherHelper.mVariables.objTeamSettings.ReadSettingsData

            If bCancel Then

                ' For example "1" gives OtherSettings and opens frmSettings; "7" matches no case
                ' in subLoadSection, so no form opens.
                If IsNumeric(strCmds) = True Then
                    iSection = CInt(strCmds)
                    TeamPublisherHelper.mVariables.objUISettings = New TeamPublisherHelper.cUISettings
                    If FirstTime And iSection = TeamPublisherAdmin.modMain.eAdminSections.SharePointSettingsList Then
                    Else
                        Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()
                        Call subLoadSection(iSection)
                    End If
                    Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()
                ElseIf InStr(strCmds, "Register") > 0 Then
                    Dim oLicences As New TeamPublisherHelper.fLicense
                    oLicences.ShowDialog()

                Else

                    Dim oList As New TeamPublisherHelper.cConfiguredList

                    If InStr(strCmds, "MappingMode") > 0 Then
                        Dim aArgument() As String
                        ' Elements 1 to 3 of the split are used, so "MappingMode|P|S|E" sets path
                        ' P, store S and entry E; fewer than four parts raises an index error,
                        ' which goes to ErrorHandler.
                        aArgument = Split(strCmds, "|")

                        TeamPublisherHelper.mVariables.strRootFolderPath = aArgument(1)
                        TeamPublisherHelper.mVariables.RootFolderStoreID = aArgument(2)
                        TeamPublisherHelper.mVariables.RootFolderEntryID = aArgument(3)

                        Call TeamPublisherHelper.mOutlookSupportedFields.LoadSupportFields()

                        ' The Boolean it returns is not checked here.
                        TeamPublisherHelper.mVariables.objTeamSettings.ReadSettingsData()


                        ' A non-empty path runs the folder-specific loop; an empty one, as in
                        ' "MappingMode||S|E", runs the common-list loop.
                        If TeamPublisherHelper.mVariables.strRootFolderPath <> "" Then
                            ' Each pass opens the chooser again, and the loop ends only when the
                            ' chooser leaves SelectedKey empty.
                            Do

                                ' Fresh objects each pass keep the previous choice's settings from
                                ' carrying over.
                                oList = New TeamPublisherHelper.cConfiguredList
                                TeamPublisherHelper.mVariables.objSelectedConfigureList = New TeamPublisherHelper.cConfiguredList
                                TeamPublisherHelper.mVariables.fList = New TeamPublisherHelper.fChooseLists

                                ' If the active explorer or its folder cannot be read, the error
                                ' is ignored and strFolder keeps its default before normal
                                ' trapping resumes.
                                On Error Resume Next
                                TeamPublisherHelper.mVariables.fList.strFolder = TeamPublisherHelper.mOutlookCode.oua.ActiveExplorer.CurrentFolder.Name
                                Err.Clear()
                                On Error GoTo ErrorHandler

                                ' The progress dialog is closed so it does not sit over the modal
                                ' chooser.
                                Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()

                                TeamPublisherHelper.mVariables.fList.ShowDialog()


                                'test to see if the user clicked cancel
                                If TeamPublisherHelper.mVariables.SelectedKey <> "" Then

                                    Call TeamPublisherHelper.mCommonCodes.showProgressDialog()

                                    'test to see if the user is adding a new one, if so, choose the list first
                                    If TeamPublisherHelper.mVariables.SelectedKey <> "NEW" Then
                                        ' An existing key loads its saved configuration; for
                                        ' "NEW", oList stays the blank object made at the top of
                                        ' the pass.
                                        oList = TeamPublisherHelper.mVariables.objTeamSettings.GetConfigureListFromKey(TeamPublisherHelper.mVariables.SelectedKey)
                                    End If
                                    ' Marks the configuration as tied to the folder; the
                                    ' common-list branch sets it to False.
                                    oList.blnFolderSpecific = True

                                    TeamPublisherHelper.mVariables.fChooseList = New TeamPublisherHelper.fChooseSharePointList

                                    TeamPublisherHelper.mVariables.fMappingDialog = New TeamPublisherHelper.fMappings
                                    TeamPublisherHelper.mVariables.fMappingDialog.ConfigureListSetting = oList

                                    ' LoadForm runs before both SelectSiteList and ShowDialog, so
                                    ' the form is filled whichever of them follows.
                                    TeamPublisherHelper.mVariables.fMappingDialog.LoadForm()
                                    Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()

                                    If TeamPublisherHelper.mVariables.SelectedKey = "NEW" Then
                                        ' A new configuration starts with choosing a site list; on
                                        ' a False result the mapping form is hidden and its
                                        ' reference is dropped.
                                        If TeamPublisherHelper.mVariables.fMappingDialog.SelectSiteList() = False Then
                                            TeamPublisherHelper.mVariables.fMappingDialog.Visible = False
                                            TeamPublisherHelper.mVariables.fMappingDialog = Nothing
                                        End If
                                    Else
                                        TeamPublisherHelper.mVariables.fMappingDialog.ShowDialog()
                                    End If

                                End If

                                TeamPublisherHelper.mVariables.fList = Nothing

                                'test again to see if the user clicked cancel
                                If TeamPublisherHelper.mVariables.SelectedKey <> "" Then
                                    ' Clearing the key makes the next pass's cancel test depend
                                    ' only on what the chooser sets then.
                                    TeamPublisherHelper.mVariables.SelectedKey = ""
                                Else
                                    Exit Do
                                End If

                            Loop
                        Else
                            'Admin retains its original functionality
                            Do

                                oList = New TeamPublisherHelper.cConfiguredList
                                TeamPublisherHelper.mVariables.objSelectedConfigureList = New TeamPublisherHelper.cConfiguredList
                                TeamPublisherHelper.mVariables.fCommonList = New TeamPublisherHelper.fChooseCommonLists

                                Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()

                                TeamPublisherHelper.mVariables.fCommonList.ShowDialog()

                                'test to see if the user clicked cancel
                                If TeamPublisherHelper.mVariables.SelectedKey <> "" Then

                                    TeamPublisherHelper.mVariables.fChooseList = New TeamPublisherHelper.fChooseSharePointList

                                    Call TeamPublisherHelper.mCommonCodes.showProgressDialog()

                                    'test to see if the user is adding a new one, if so, choose the list first
                                    If TeamPublisherHelper.mVariables.SelectedKey <> "NEW" Then
                                        ' Unlike the folder-specific loop, this one also stores
                                        ' the loaded configuration in objSelectedConfigureList.
                                        oList = TeamPublisherHelper.mVariables.objTeamSettings.GetCommonConfigureListFromKey(TeamPublisherHelper.mVariables.SelectedKey)
                                        TeamPublisherHelper.mVariables.objSelectedConfigureList = oList
                                    End If

                                    oList.blnFolderSpecific = False
                                    TeamPublisherHelper.mVariables.fCommonMappingDialog = New TeamPublisherHelper.fCommonMappings
                                    TeamPublisherHelper.mVariables.fCommonMappingDialog.ConfigureListSetting = oList

                                    TeamPublisherHelper.mVariables.fCommonMappingDialog.LoadForm()
                                    Call TeamPublisherHelper.mCommonCodes.EndProgressDialog()

                                    If TeamPublisherHelper.mVariables.SelectedKey = "NEW" Then
                                        If TeamPublisherHelper.mVariables.fCommonMappingDialog.SelectSiteList() = False Then
                                            TeamPublisherHelper.mVariables.fCommonMappingDialog.Visible = False
                                            TeamPublisherHelper.mVariables.fCommonMappingDialog = Nothing
                                        End If
                                    Else
                                        TeamPublisherHelper.mVariables.fCommonMappingDialog.ShowDialog()
                                    End If

                                End If

                                TeamPublisherHelper.mVariables.fCommonList = Nothing

                                'test again to see if the user clicked cancel
                                If TeamPublisherHelper.mVariables.SelectedKey <> "" Then
                                    TeamPublisherHelper.mVariables.SelectedKey = ""
                                Else
                                    Exit Do
                                End If

                            Loop
                        End If

                    End If
                End If
            End If
        End If

        ' Every path that does not return early reaches this call; the first-run and section-0
        ' paths exit before it.
        Call TeamPublisherHelper.mCommonCodes.subEnd()

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Admin.Main")
    End Sub

    ''' <summary>
    ''' Records the section, then opens its default-instance form modally, so the call returns only
    ''' when the form closes; a value outside the enum matches no case and opens nothing.
    ''' </summary>
    Public Sub subLoadSection(ByVal iLocalAdminSections As TeamPublisherAdmin.modMain.eAdminSections)
        On Error GoTo ErrorHandler

        iAdminSections = iLocalAdminSections

        Select Case iLocalAdminSections
            Case TeamPublisherAdmin.modMain.eAdminSections.SharePointSettingsList
                Call My.Forms.frmManagerSettings.ShowDialog()
            Case TeamPublisherAdmin.modMain.eAdminSections.OtherSettings
                Call My.Forms.frmSettings.ShowDialog()
        End Select

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.subLoadSection")
    End Sub
End Module
