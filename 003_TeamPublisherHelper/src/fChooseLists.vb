''' <summary>
''' Lets the user choose which SharePoint list mapping to work with for a folder, start a new one,
''' or delete an existing one. On load it fills the list view from
''' objTeamSettings.objConfiguredLists. If entries exist, it selects the existing option; otherwise
''' it forces the new option. OK or a double-click sets the shared SelectedKey to "NEW" or to the
''' selected item's Tag, and Cancel sets it to an empty string. Each of these hides the form rather
''' than closing it, so SelectedKey remains as the result.
''' </summary>
Public Class fChooseLists

    ''' <summary>
    ''' Set this before the form loads, because Load reads it once to build both captions.
    ''' </summary>
    Public strFolder As String = ""

    ''' <summary>
    ''' With no configured lists, the existing option is disabled, so OpenSelectedMapping can only
    ''' take the NEW branch.
    ''' </summary>
    Private Sub fChooseLists_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
1:      On Error GoTo L0

2:      objTeamSettings.objConfiguredLists.ToListView(lvLists)

3:      If lvLists.Items.Count > 0 Then
4:          optExisting.Checked = True
5:          cmdDelete.Enabled = True
6:
        Else
7:          cmdDelete.Enabled = False
8:          optNew.Checked = True
9:          optExisting.Enabled = False
10:
        End If

11:     Me.Text = "Configure SharePoint Lists for '" & strFolder & "' folder"
12:     optExisting.Text = "Existing SharePoint Lists that are already mapped and configured for '" & strFolder & "' folder"

13:     Exit Sub
L0:
14:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fChooseLists_Load")
    End Sub


    Private Sub optExisting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optExisting.CheckedChanged

        lvLists.Enabled = True
        lblWarning.Text = ""
        ' The warning is shown but emptied here; OpenSelectedMapping fills it only when nothing is
        ' selected.
        lblWarning.Visible = True

    End Sub

    Private Sub optNew_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNew.CheckedChanged

        lvLists.Enabled = False

        lblWarning.Visible = False

    End Sub

    ''' <summary>
    ''' If the existing option is checked with no selection, the form stays open and shows the
    ''' warning instead of setting a key.
    ''' </summary>
    Private Sub OpenSelectedMapping()
1:      On Error GoTo L0

2:      If optNew.Checked Then
            SelectedKey = "NEW"
3:          Me.Hide()
4:
        ElseIf optExisting.Checked Then

5:          If Not lvLists.SelectedItems Is Nothing Then

6:              If lvLists.SelectedItems.Count > 0 Then
                    ' Only the first selected item's Tag is used as the mapping key.
                    SelectedKey = lvLists.SelectedItems(0).Tag
7:                  Me.Hide()
8:
                Else
9:                  lblWarning.Text = "Please select a configured list from the list box to continue with Mapping Fields!"
10:
                End If
11:
            Else
12:             lblWarning.Text = "Please select a configured list from the list box to continue with Mapping Fields!"
13:
            End If
14:
        End If
15:     Exit Sub
L0:
16:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ChooseLists.OpenSelectedMapping")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        OpenSelectedMapping()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' An empty key separates cancel from "NEW" and from a real mapping key.
        SelectedKey = ""
        Me.Hide()

    End Sub

    ''' <summary>
    ''' The row is removed from the view only after RemoveFolderConfiguredListFromSharePoint returns
    ''' True, and errors while removing the row are ignored.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
1:      On Error GoTo L0
2:
3:      If Not lvLists.SelectedItems Is Nothing Then
4:          If lvLists.SelectedItems.Count > 0 Then

5:              Dim strKey As String = lvLists.SelectedItems(0).Tag
6:              Dim intReply As MsgBoxResult = MsgBox("Are you sure you want to remove the Mapping settings done for this folder with the SharePoint list '" & lvLists.SelectedItems(0).SubItems(0).Text & "'?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle))
7:              If intReply = MsgBoxResult.Yes Then
8:                  If objTeamSettings.RemoveFolderConfiguredListFromSharePoint(strKey) = True Then
9:                      On Error Resume Next
10:                     lvLists.SelectedItems(0).Remove()
11:                     Err.Clear()

12:                     cmdDelete.Enabled = False
13:
                    End If
14:
                End If
15:
            End If
16:
        End If
17:     Exit Sub
L0:
18:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cmdDelete_Click")

    End Sub

    Private Sub lvLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLists.DoubleClick
        OpenSelectedMapping()
    End Sub

    Private Sub lvLists_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvLists.ItemSelectionChanged
        ' This event also fires on deselection, so the button can be enabled with nothing
        ' selected; cmdDelete_Click then does nothing.
        cmdDelete.Enabled = True
    End Sub
End Class
