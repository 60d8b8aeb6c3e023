' Lets the user pick a configured SharePoint list whose mapping associations will be copied. The
' caller sets FolderPath and FolderName, or oufFolder, calls Load_ConfiguredLists, and then shows
' the form. OK or a double-click stores the chosen item's Tag in SelectedKey and hides the form,
' while Cancel clears SelectedKey.
Imports Microsoft.Office.Interop.Outlook

Public Class fChooseMapping

    ''' <summary>
    ''' When non-empty, this takes priority and oufFolder is ignored.
    ''' </summary>
    Public FolderPath As String = ""
    Public FolderName As String = ""
    ''' <summary>
    ''' Read only when FolderPath is empty; lists then come from the folder's item type.
    ''' </summary>
    Public oufFolder As MAPIFolder = Nothing

    ''' <summary>
    ''' Holds the lists shown in lvLists; it stays Nothing when FolderPath is empty and oufFolder is
    ''' Nothing.
    ''' </summary>
    Private objConfiguredLists As cConfiguredLists

    Public Sub Load_ConfiguredLists()
1:      On Error GoTo ErrHandler

2:      If FolderPath <> "" Then
            ' Folder lists are kept in the team settings (strTPS6); only the picked folder's are offered.
4:          objConfiguredLists = New cConfiguredLists

5:          For Each objPair As KeyValuePair(Of String, cConfiguredList) In objTeamSettings.objConfiguredLists.DicList
6:              If objPair.Value.strFolderPath = FolderPath Then objConfiguredLists.DicList.Add(objPair.Key, objPair.Value)
7:          Next
8:          objConfiguredLists.ToListView(Me.lvLists)
9:          lblCurrentFolder.Text = FolderName
10:     Else
11:         If Not oufFolder Is Nothing Then

12:             objConfiguredLists = GetCommonSharePointListsFolderType(oufFolder)
13:             objConfiguredLists.ToListView(Me.lvLists)
14:             lblFrom.Text = "Outlook Item Type:"
15:             lblCurrentFolder.Text = GetDefaultFolderTypeName(oufFolder)

16:         End If
17:     End If

18:     lblChoose.Text = "Choose a SharePoint list from below from which the mappings association will be copied :"

19:     Exit Sub
' The numeric labels feed Erl(), so the handler reports the step that failed; lvLists may be left
' partly filled.
ErrHandler:
20:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Load_ConfiguredLists")
    End Sub

    Private Sub ChooseMapping()
1:      On Error GoTo ErrHandler

2:      If Not lvLists.SelectedItems Is Nothing Then
3:          If lvLists.SelectedItems.Count > 0 Then
                ' Only the first selected item counts if several are selected.
                SelectedKey = lvLists.SelectedItems.Item(0).Tag
4:              Me.Hide()
5:          Else
6:              lblWarning.Text = "Please select a configured list from the list box to copy the Mapping settings!"
7:          End If
8:      Else
9:          lblWarning.Text = "Please select a configured list from the list box to copy the Mapping settings"
10:     End If

11:     Exit Sub
ErrHandler:
12:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ChooseMapping")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		ChooseMapping()
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        SelectedKey = ""
		' Hiding rather than closing keeps the form instance usable.
		Me.Hide()
	End Sub

	Private Sub lvLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLists.DoubleClick
		ChooseMapping()
	End Sub

    Private Sub fChooseMapping_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
