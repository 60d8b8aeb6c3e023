''' <summary>
''' Dialog where the user picks one of five item types, sees the configured lists stored in
''' objTeamSettings for that type, and then starts a new mapping, opens an existing one, or deletes
''' one. The combo box index, 0 to 4, drives every Select Case in the form. It maps to the five
''' configured-list collections, the five enDefaultFolderMode values and the storage names strTPS1
''' to strTPS5. The result goes out through SelectedKey, CommonConfiguredLists and
''' DefaultFolderMode, after which the form hides rather than closes.
''' </summary>
Public Class fChooseCommonLists

    Private Sub fChooseCommonLists_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        cbTypes.Items.Add("Mail")
        cbTypes.Items.Add("Appointment")
        cbTypes.Items.Add("Task")
        cbTypes.Items.Add("Journal")
        cbTypes.Items.Add("Contact")

        ' Setting SelectedIndex below raises cbTypes_SelectedIndexChanged, which fills lvLists, so
        ' the item count checked afterwards is already the count for the preselected type. If the
        ' folder mode matches none of the five, no index is set and the list view keeps what it
        ' held.
        Dim intFolderMode As enDefaultFolderMode = GetOutlookFolderType()
        If intFolderMode = enDefaultFolderMode.MailFolder Then
            cbTypes.SelectedIndex = 0

        ElseIf intFolderMode = enDefaultFolderMode.AppointmentFolder Then
            cbTypes.SelectedIndex = 1

        ElseIf intFolderMode = enDefaultFolderMode.TaskFolder Then
            cbTypes.SelectedIndex = 2

        ElseIf intFolderMode = enDefaultFolderMode.JournalFolder Then
            cbTypes.SelectedIndex = 3

        ElseIf intFolderMode = enDefaultFolderMode.ContactFolder Then
            cbTypes.SelectedIndex = 4
        End If

        ' This runs only at load; a later type change enables optExisting when that type has lists.
        If lvLists.Items.Count > 0 Then
            optExisting.Checked = True
            cmdDelete.Enabled = True
        Else
            cmdDelete.Enabled = False
            optNew.Checked = True
            ' With no lists for the starting type only a new mapping can be chosen until a type
            ' with lists is picked.
            optExisting.Enabled = False

        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists_Load")
    End Sub


    Private Sub cbTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTypes.SelectedIndexChanged
        On Error GoTo L0
        ' The case numbers follow the order of Items.Add in the Load handler, so a sixth type
        ' needs a matching case here and in the other three Select Case blocks.
        Select Case cbTypes.SelectedIndex
            Case 0
                objTeamSettings.objConfiguredListsMail.ToListView(lvLists)
            Case 1
                objTeamSettings.objConfiguredListsAppointment.ToListView(lvLists)
            Case 2
                objTeamSettings.objConfiguredListsTask.ToListView(lvLists)
            Case 3
                objTeamSettings.objConfiguredListsJournal.ToListView(lvLists)
            Case 4
                objTeamSettings.objConfiguredListsContact.ToListView(lvLists)
        End Select
        ' Recomputed on every type change, so a type with no configured lists cannot be opened as
        ' existing; the radio text names the chosen type.
        optExisting.Enabled = (lvLists.Items.Count > 0)
        optExisting.Text = "Existing SharePoint Lists that are already mapped and configured for '" & cbTypes.Text & "' type"
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.cbTypes_SelectedIndexChanged")
    End Sub

    Private Sub optExisting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optExisting.CheckedChanged
        ' The warning label is emptied and shown so messages from OpenSelectedMapping become
        ' visible; optNew hides it again.
        lvLists.Enabled = True
        lblWarning.Text = ""
        lblWarning.Visible = True
    End Sub


    Private Sub optNew_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNew.CheckedChanged
        lvLists.Enabled = False
        lblWarning.Visible = False
    End Sub


    ''' <summary>
    ''' Records the choice and hides the form, leaving the instance alive with SelectedKey,
    ''' CommonConfiguredLists and DefaultFolderMode set. "NEW" marks a new mapping, while an
    ''' existing mapping uses the Tag of the selected item, the same key DeleteCommonMapping looks
    ''' up in DicList.
    ''' </summary>
    Private Sub OpenSelectedMapping()
        On Error GoTo L0
        If optNew.Checked Then
            SelectedKey = "NEW"
            CommonConfiguredLists = getSelectedCommonMapping()
            DefaultFolderMode = getDefaultFolderType()
            Me.Hide()
        ElseIf optExisting.Checked Then
            If Not lvLists.SelectedItems Is Nothing Then
                If lvLists.SelectedItems.Count > 0 Then
                    SelectedKey = lvLists.SelectedItems(0).Tag
                    CommonConfiguredLists = getSelectedCommonMapping()
                    DefaultFolderMode = getDefaultFolderType()
                    Me.Hide()
                Else
                    ' Without a selection the form stays open, so the user can pick an item and
                    ' press OK again.
                    lblWarning.Text = "Please select a configured list from the list box to continue with Mapping Fields!"
                End If
            Else
                lblWarning.Text = "Please select a configured list from the list box to continue with Mapping Fields!"
            End If
        End If

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.OpenSelectedMapping")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        OpenSelectedMapping()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' An empty key marks cancellation, kept distinct from "NEW" and from the keys of real
        ' lists.
        SelectedKey = ""
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Removes the key from the current type's dictionary, then saves the whole remaining
    ''' collection under that type's storage name; for example, index 4 writes the Contact
    ''' collection to "strTPS5". Returns False when the key is absent (nothing is saved) or when an
    ''' error reaches the handler, since the result is never set there.
    ''' </summary>
    Private Function DeleteCommonMapping(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim blnRemoved As Boolean = False

        Select Case cbTypes.SelectedIndex
            Case 0
                If objTeamSettings.objConfiguredListsMail.DicList.ContainsKey(strKey) Then
                    objTeamSettings.objConfiguredListsMail.DicList.Remove(strKey)
                    objTeamSettings.SaveConfiguredList("strTPS1", objTeamSettings.objConfiguredListsMail.ToStringValues())
                    blnRemoved = True
                End If
            Case 1
                If objTeamSettings.objConfiguredListsAppointment.DicList.ContainsKey(strKey) Then
                    objTeamSettings.objConfiguredListsAppointment.DicList.Remove(strKey)
                    objTeamSettings.SaveConfiguredList("strTPS2", objTeamSettings.objConfiguredListsAppointment.ToStringValues())
                    blnRemoved = True
                End If
            Case 2
                If objTeamSettings.objConfiguredListsTask.DicList.ContainsKey(strKey) Then
                    objTeamSettings.objConfiguredListsTask.DicList.Remove(strKey)
                    objTeamSettings.SaveConfiguredList("strTPS3", objTeamSettings.objConfiguredListsTask.ToStringValues())
                    blnRemoved = True
                End If
            Case 3
                If objTeamSettings.objConfiguredListsJournal.DicList.ContainsKey(strKey) Then
                    objTeamSettings.objConfiguredListsJournal.DicList.Remove(strKey)
                    objTeamSettings.SaveConfiguredList("strTPS4", objTeamSettings.objConfiguredListsJournal.ToStringValues())
                    blnRemoved = True
                End If
            Case 4
                If objTeamSettings.objConfiguredListsContact.DicList.ContainsKey(strKey) Then
                    objTeamSettings.objConfiguredListsContact.DicList.Remove(strKey)
                    objTeamSettings.SaveConfiguredList("strTPS5", objTeamSettings.objConfiguredListsContact.ToStringValues())
                    blnRemoved = True
                End If
        End Select

        DeleteCommonMapping = blnRemoved
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.DeleteCommonMapping")
    End Function


    ''' <summary>
    ''' When no type is selected (index -1) no case matches, and the function returns the enum's
    ''' zero value.
    ''' </summary>
    Private Function getDefaultFolderType() As enDefaultFolderMode
        On Error GoTo L0
        Select Case cbTypes.SelectedIndex
            Case 0
                getDefaultFolderType = enDefaultFolderMode.MailFolder
            Case 1
                getDefaultFolderType = enDefaultFolderMode.AppointmentFolder
            Case 2
                getDefaultFolderType = enDefaultFolderMode.TaskFolder
            Case 3
                getDefaultFolderType = enDefaultFolderMode.JournalFolder
            Case 4
                getDefaultFolderType = enDefaultFolderMode.ContactFolder
        End Select
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.getDefaultFolderType")
    End Function

    ''' <summary>
    ''' Returns Nothing when no type is selected, since no case assigns a result.
    ''' </summary>
    Private Function getSelectedCommonMapping() As cConfiguredLists
        On Error GoTo L0
        Select Case cbTypes.SelectedIndex
            Case 0
                getSelectedCommonMapping = objTeamSettings.objConfiguredListsMail
            Case 1
                getSelectedCommonMapping = objTeamSettings.objConfiguredListsAppointment
            Case 2
                getSelectedCommonMapping = objTeamSettings.objConfiguredListsTask
            Case 3
                getSelectedCommonMapping = objTeamSettings.objConfiguredListsJournal
            Case 4
                getSelectedCommonMapping = objTeamSettings.objConfiguredListsContact
        End Select
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.getSelectedCommonMapping")
    End Function


    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        On Error GoTo L0

        ' The stored settings are changed first, and the list item is removed only after
        ' DeleteCommonMapping reports True, so the view never drops an entry that is still saved.
        If Not lvLists.SelectedItems Is Nothing Then
            If lvLists.SelectedItems.Count > 0 Then
                Dim strKey As String = lvLists.SelectedItems(0).Tag
                If MsgBox("Are you sure you want to permanently remove the Mapping settings '" & lvLists.SelectedItems(0).SubItems(0).Text & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    If DeleteCommonMapping(strKey) Then
                        ' From here to the end of the handler, errors are skipped instead of going
                        ' to the global handler.
                        On Error Resume Next
                        lvLists.SelectedItems(0).Remove()
                        Err.Clear()
                        ' Stays off until lvLists_ItemSelectionChanged fires for a new selection.
                        cmdDelete.Enabled = False
                        ' Sent only after a successful removal, so the rest of the add-in sees the
                        ' changed settings.
                        subSendMessage(enRefreshType.RefreshAddInState)
                    End If
                End If
            End If
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fChooseCommonLists.cmdDelete_Click")
    End Sub

    Private Sub lvLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLists.DoubleClick
        ' A double-click follows the same path as OK, including the warning when nothing is
        ' selected.
        OpenSelectedMapping()
    End Sub

    Private Sub lvLists_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvLists.ItemSelectionChanged
        ' This fires on deselection too, so the button can be on with nothing selected; the count
        ' check in cmdDelete_Click covers that case.
        cmdDelete.Enabled = True
    End Sub
End Class
