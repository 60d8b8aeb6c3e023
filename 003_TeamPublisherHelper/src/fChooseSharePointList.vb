Public Class fChooseSharePointList

    Public SelectedListName As String
    Public SelectedSiteURL As String
    Private strListName As String = ""
    Public SelectedListGUID As String 'Display the List's GUID
    Public blnSelectSettingsList As Boolean = False
    Public blnManagerMode As Boolean = False
    Public blnLoadSavedListSettings As Boolean = True
    ' True while a tick of tmrRetrieve runs the retrieval, whose DoEvents lets further ticks in.
    Private blnRetrieving As Boolean = False

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        SelectedListName = ""
        SelectedSiteURL = ""
        Me.Hide()
    End Sub

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirm.Click
        SelectList()
    End Sub

    Private Sub cmdRetrieveLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetrieveLists.Click
        ShowAllSharePointLists()
    End Sub

    Private Function GetParentSiteURL(ByVal strSubSiteUrL As String) As String
        'We want to get the parent site URL of the sub-site provided

        On Error GoTo PROC_ERR

        Dim longPos As Long
        Dim strTemp As String = fncClearEndSlash(strSubSiteUrL)

        If Len(strTemp) > 7 Then
            longPos = InStrRev(strTemp, "/")
            strTemp = Strings.Left(strTemp, longPos)
        End If

        GetParentSiteURL = fncClearEndSlash(strTemp)

PROC_EXIT:
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.GetParentSiteURL")
        GoTo PROC_EXIT

    End Function

    Private Function IsDirectSharePointListPath(ByVal objSharePointList As cSharePointConnection, ByVal strListName As String) As Boolean

        On Error GoTo PROC_ERR

        Dim xmlListNode As System.Xml.XmlNode = objSharePointList.GetListInfo("", strListName, False)

        IsDirectSharePointListPath = False

        If (Not xmlListNode Is Nothing) Then
            Dim strGUID As String = GetListGUID(xmlListNode)
            ' A list node with a non-empty GUID makes the URL count as a direct list link. The
            ' three Selected fields are then set so SelectList can close the dialog.
            If strGUID <> "" Then
                SelectedListGUID = strGUID
                SelectedListName = strListName
                SelectedSiteURL = objSharePointList.ServerPath
                IsDirectSharePointListPath = True
            End If
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.IsDirectSharePointListPath")
        GoTo PROC_EXIT
    End Function

    Private Sub RetrieveSharePointList(Optional ByVal blnStartUp As Boolean = False)

        On Error GoTo PROC_ERR

        objSharePoint = New cSharePointConnection
        Dim blnAddList As Boolean
        Dim i As Integer

        Dim objWebNamesAndURLs As Dictionary(Of String, cField) = Nothing 'Save address of all webs from the current url
        Dim objListNameGUIDs As Dictionary(Of String, cField) = Nothing 'Used to hold all of the lists returned from the selected web
        Dim objWeb As cField
        Dim objList As cField
        Dim objListNode As TreeNode
        Dim objNode As TreeNode = Nothing

        Dim strSiteURL As String = ""
        Dim strSavedListName As String = ""

        lblWarning.Visible = False

        'clear all treenodes
        tvSites.Nodes.Clear()

        If Trim(cboSiteURL.Text) = "" Then Exit Sub

        strSavedListName = strListName
        strListName = ""

        'Get the site URL
        strSiteURL = GetSiteURLAndListName(Trim(cboSiteURL.Text), strListName)

        objSharePoint.ServerPath = strSiteURL
        lblWarning.Text = "Please wait... connecting to site!"
        lblWarning.Visible = True

        ' blnStartUp skips the direct-link shortcut, so only the tree is built.
        If Not blnStartUp Then
            ' Check to see if we passed in a direct link to a SharePoint list,
            ' and if we did so, simply select it and return immediately.
            If objSharePoint.ServerPath <> "" Then
                If strListName <> "" Then
                    If (IsDirectSharePointListPath(objSharePoint, strListName)) Then
                        SelectList()
                        ' The direct link filled the Selected fields, so SelectList hides the
                        ' dialog and no tree is built.
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Puts the saved list name back, so the preselection in the list loop matches the name
        ' from the saved settings, not one parsed from the typed URL.
        strListName = strSavedListName

        If objSharePoint.ServerPath <> "" Then
            ' The box now shows only the site part, so a pasted list link turns into its site URL.
            ' This is the value saved to the recent list and compared during preselection.
            cboSiteURL.Text = strSiteURL
            If objSharePoint.ConnectWebs(False) Then
                ' Without sub-sites the tree gets one web: the typed site itself, keyed by its URL
                ' without the end slash.
                If chkShowSubsites.Checked = False Then
                    Dim tempField As cField
                    tempField = New cField
                    tempField.sName = fncClearEndSlash(strSiteURL)
                    tempField.sURL = fncClearEndSlash(strSiteURL)
                    objWebNamesAndURLs = New Dictionary(Of String, cField)()
                    objWebNamesAndURLs.Add(tempField.sURL, tempField)

                Else
                    'Populate the site's collection head, sub-webs and also sites underneath the named web
                    objWebNamesAndURLs = objSharePoint.GetAllSites
                End If

                'Check if SharePoint sites have been found. If so, find all public lists and navigate through the tree of sites.
                If (Not objWebNamesAndURLs Is Nothing) Then

                    If objWebNamesAndURLs.Count > 0 Then
                        'Save this URL if it is not saved yet
                        If saveURLsToRegistry(Trim(cboSiteURL.Text)) = True Then
                            cboSiteURL.Items.Add(LCase(Trim(cboSiteURL.Text)))
                        End If
                        ' Tell the user we are retrieving the sites and lists
                        lblWarning.Text = "Please wait... retrieving sites and lists"
                        lblWarning.Visible = True

                        For Each objWeb In objWebNamesAndURLs.Values
                            ' Lets queued events, including clicks and timer ticks, run between
                            ' the slow SharePoint calls.
                            Application.DoEvents()
                            i = i + 1

                            On Error GoTo PROC_ERR

                            Dim nodeList() As TreeNode
                            Dim parentNode As TreeNode
                            Dim strParentSiteURL As String

                            lblWarning.Text = "Please wait... retrieving site '" & objWeb.sName & "'"

                            ' The parent is found only if a node keyed with this URL was added
                            ' earlier. A sub-site whose parent is not in the tree yet becomes a
                            ' root node, so the tree shape depends on parents coming before
                            ' children in the dictionary.
                            strParentSiteURL = GetParentSiteURL(objWeb.sURL)

                            'Check if the parent node exists.  If so, then append the new search results to the parent site/sub-site.
                            nodeList = tvSites.Nodes.Find(strParentSiteURL, True)

                            ' Add treenode

                            'Find the parent site
                            If nodeList.Length > 0 Then
                                parentNode = nodeList(0)
                                ' The key is the web URL so later Find calls can locate this node
                                ' as a parent. The text shows the name and the lowercased URL.
                                objNode = parentNode.Nodes.Add(objWeb.sURL, objWeb.sName & " (" & LCase(objWeb.sURL) & ")", "site")
                                objNode.Tag = objWeb.sURL
                            Else
                                ' Add the web to the node tree with the URL being passed as datafield...
                                objNode = tvSites.Nodes.Add(objWeb.sURL, objWeb.sName & " (" & LCase(objWeb.sURL) & ")", "site")
                                objNode.Tag = objWeb.sURL
                            End If

                            objNode.ImageKey = "site"

                            ' Retrieve lists for the web in question
                            objListNameGUIDs = objSharePoint.GetAllLists(fncClearEndSlash(objWeb.sURL) & "/")

                            If (Not objListNameGUIDs Is Nothing) Then
                                If objListNameGUIDs.Count > 0 Then

                                    For Each objList In objListNameGUIDs.Values
                                        Application.DoEvents()
                                        ' Calculate whether we should add this node
                                        blnAddList = True

                                        ' In settings mode only the list named
                                        ' TeamPublisherSettings is shown; otherwise that list is
                                        ' hidden. Names are compared without case.
                                        If blnSelectSettingsList = True Then
                                            If LCase("TeamPublisherSettings") <> LCase(objList.sName) Then blnAddList = False
                                        Else
                                            If LCase("TeamPublisherSettings") = LCase(objList.sName) Then blnAddList = False
                                        End If

                                        If blnAddList = True Then
                                            ' Add the node properly with the specified TEXT and specified URL for the list
                                            objListNode = objNode.Nodes.Add(objList.sURL, objList.sName, "list")
                                            ' NodeClick tells list nodes from site nodes only by a
                                            ' Tag starting with "{", so list GUIDs must keep their
                                            ' braced form and site Tags must hold URLs.
                                            objListNode.Tag = objList.GUID
                                            objListNode.ImageKey = "list"

                                            strSiteURL = GetSiteURLAndListName(objList.sURL)

                                            If LCase(fncClearEndSlash(Trim(cboSiteURL.Text))) = LCase(fncClearEndSlash(strSiteURL)) Then
                                                If LCase(objList.sName) = LCase(strListName) Then
                                                    tvSites.SelectedNode = objListNode
                                                    ' Setting SelectedNode raises AfterSelect, not
                                                    ' NodeMouseClick, so NodeClick is called here to
                                                    ' fill the Selected fields for the preselected list.
                                                    NodeClick(objListNode)
                                                End If
                                            End If
                                        End If
                                    Next

                                End If
                            End If

                            objNode = Nothing
                        Next
                    End If
                End If

                lblWarning.Text = ""
            Else
                lblWarning.Text = "Invalid site or credential! Please try again!"
                lblWarning.Visible = True

            End If
        Else
            lblWarning.Text = "Please enter a valid SharePoint website!"
        End If

        tvSites.ExpandAll()

        If (Not objWebNamesAndURLs Is Nothing) Then
            objWebNamesAndURLs.Clear()
        End If
        objWebNamesAndURLs = Nothing

        ' A warning set above stays in view; the wait messages were cleared on success.
        lblWarning.Visible = (lblWarning.Text <> "")

        If (Not objListNameGUIDs Is Nothing) Then
            objListNameGUIDs.Clear()
        End If
        objListNameGUIDs = Nothing

        objWeb = Nothing
        objList = Nothing

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Turns off the retrieval timer so a failed retrieval is not run again.
        tmrRetrieve.Enabled = False
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.RetreiveSharePointList")
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Confirm and Cancel only hide the form, so the caller can still read the Selected fields. A
    ''' real close clears them.
    ''' </summary>
    Private Sub fChooseSharePointList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SelectedListName = ""
        SelectedSiteURL = ""
    End Sub

    Private Sub fChooseSharePointList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' load the size of this dialog
        ' set height and width

        On Error GoTo PROC_ERR

        ' Settings are created on first use and read each time the dialog loads.
        If objUISettings Is Nothing Then objUISettings = New cUISettings
        objUISettings.ReadSPListDialogUIValues()
        Me.Width = objUISettings.SPListDialog_Width
        Me.Height = objUISettings.SPListDialog_Height

        'Different scenarios for when this form should be "popped-open".
        If blnSelectSettingsList = False Then  'Standard use
            If blnLoadSavedListSettings Then
                '  And it usually loads the saved SharePoint URL (unless someone selects a different one from the dropdown)
                cboSiteURL.Text = objSelectedConfigureList.ListSiteURL
                ' and List Name from our actual office document
                strListName = objSelectedConfigureList.ListName ' Set the proper listname
                SelectedListGUID = objSelectedConfigureList.ListGUID
                If Trim(cboSiteURL.Text) = "" Then
                    cboSiteURL.Text = objSelectedConfigureList.ListSiteURL
                End If
            End If
        Else  'Selecting the settings list
            ' In settings mode the caller passes the site URL and list name in through the
            ' Selected fields. They are cleared so nothing counts as chosen until the user picks
            ' or the list is preselected.
            cboSiteURL.Text = SelectedSiteURL
            strListName = SelectedListName
            SelectedListGUID = ""
            SelectedSiteURL = ""
            SelectedListName = ""
        End If
        ' Load out our URLs
        LoadURLsFromRegistry()
        ' Runs synchronously during Load, so the tree is filled before the dialog first appears.
        If Trim(cboSiteURL.Text) <> "" Then
            RetrieveSharePointList(False)
        Else
            RetrieveSharePointList(True)
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "TTS_M.Form_Load")
        GoTo PROC_EXIT

    End Sub
    Private Sub NodeClick(ByVal objNode As TreeNode)

        On Error Resume Next

        Dim strParentSiteURL As String = ""

        ' Site nodes carry a URL in Tag, list nodes a GUID starting with "{". A Tag of Nothing
        ' counts as a site.
        If (Strings.Left(objNode.Tag, 1) <> "{") Then
            ' In manager mode a site click picks that site's settings list by name. The GUID stays
            ' blank, and SelectList accepts that because it checks only the name and URL.
            If blnManagerMode = True Then
                SelectedSiteURL = objNode.Tag
                SelectedListName = "TeamPublisherSettings"
                SelectedListGUID = "" 'GUID not relevant if it's this list
            Else
                ' Outside manager mode a site is not a choice, so Confirm will show the warning.
                SelectedListName = ""
                SelectedSiteURL = ""
                SelectedListGUID = ""
            End If
            objNode.SelectedImageKey = "site"
        Else

            SelectedListName = objNode.Text
            strParentSiteURL = objNode.Parent.Tag
            ' A blank parent Tag keeps the previous site URL.
            If strParentSiteURL <> "" Then SelectedSiteURL = strParentSiteURL
            SelectedListGUID = objNode.Tag
            objNode.SelectedImageKey = "selected"

        End If
        Err.Clear()
    End Sub

    Private Sub tvSites_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSites.DoubleClick
        SelectList()
    End Sub

    Private Sub tvSites_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvSites.NodeMouseClick

        On Error Resume Next

        NodeClick(e.Node)
        Err.Clear()
    End Sub

    Function GetSiteURLAndListName(ByVal strRawURL As String, Optional ByRef strListName As String = "") As String
        'This function accepts a URL as input, then extracts the SharePoint site.  It can also extract the SharePoint list if set up properly.
        '
        '   http://server/sites/site  returns http://server/sites/site
        '   http://server/sites/site/lists/list/page.ext  returns http://server/sites/site/ and the list name in strListName
        '   http://server/sites/site/forms/default.aspx returns http://server/sites/site/
        '   http://server/sites/site/default.aspx returns http://server/sites/site/

        On Error GoTo PROC_ERR

        Dim intPosL As Integer
        Dim intPosF As Integer
        Dim intPosP As Integer
        Dim intPosS As Integer
        Dim intPos As Integer
        Dim strTemp As String

        intPosL = InStr(LCase(strRawURL), "/lists/")
        If intPosL > 0 Then
            strTemp = Strings.Left(strRawURL, intPosL)  'Grab the raw URL minus list details
            intPos = InStr(intPosL + 7, strRawURL, "/")
            ' A URL ending in the list name, such as ".../lists/Tasks", has no closing slash. One
            ' is appended so the Mid length comes out positive.
            If intPos = 0 Then
                strRawURL = strRawURL & "/"
                intPos = InStr(intPosL + 7, strRawURL, "/")
            End If
            'Research for the next slash
            strListName = Mid(strRawURL, intPosL + 7, intPos - (intPosL + 7))
            ' Only "%20" is decoded; other escapes stay in the name.
            strListName = Replace(strListName, "%20", " ")
            GetSiteURLAndListName = strTemp

            Exit Function
        End If

        intPosP = InStr(LCase(strRawURL), "/_layouts/") 'Try to grab up a page too in case this is a web part page
        If intPosP > 0 Then
            strTemp = Strings.Left(strRawURL, intPosP)  'Got the actual URL user wants
            GetSiteURLAndListName = strTemp
            Exit Function

        End If

        intPosF = InStr(LCase(strRawURL), "/forms/") 'Try to grab up a page too in case this is a web part page
        If intPosF > 0 Then
            strTemp = Strings.Left(strRawURL, intPosF - 1)
            intPos = InStrRev(strTemp, "/")

            strTemp = Strings.Left(strRawURL, intPos)  'Got the actual URL user wants
            GetSiteURLAndListName = strTemp
            Exit Function

        End If

        ' For a page such as ".../site/default.aspx", everything after the last slash is cut and
        ' the trailing slash is kept.
        intPosS = InStrRev(LCase(strRawURL), ".aspx")

        If intPosS > 0 Then

            intPosS = InStrRev(LCase(strRawURL), "/")
            If intPosS > 0 Then
                strTemp = Strings.Left(strRawURL, intPosS)
                GetSiteURLAndListName = strTemp
                Exit Function
            End If

        End If

        ' A URL matching none of the patterns is returned unchanged, with or without its trailing
        ' slash.
        GetSiteURLAndListName = strRawURL
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "modSharePoint.GetSiteURLAndListName")

    End Function
    Private Sub fChooseSharePointList_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        On Error Resume Next
        ' The minimum size is enforced only after a user resize, not when Load applies the saved
        ' size.
        If Me.Width < 530 Then
            Me.Width = 530
        End If

        If Me.Height < 500 Then
            Me.Height = 500
        End If
        Err.Clear()
    End Sub

    Private Sub tmrRetrieve_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRetrieve.Tick

        On Error GoTo PROC_ERR


        ' A request made while a retrieval runs keeps the timer going, so it runs once that one
        ' has ended.
        If blnRetrieving Then Exit Sub

        ' The tick stops the timer first so each request runs the retrieval once. Enabling an
        ' already running timer does not queue another tick.
        tmrRetrieve.Stop()
        tmrRetrieve.Enabled = False

        blnRetrieving = True
        RetrieveSharePointList()

        lblWait.Visible = False
        pb.Visible = False


PROC_EXIT:
        blnRetrieving = False
        Exit Sub


PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "modSharePoint.tmrRetrieve_Tick")
        GoTo PROC_EXIT

    End Sub
    Private Sub LoadURLsFromRegistry()

        On Error GoTo PROC_ERR

        Dim strURLsList As String
        Dim arr As Object
        Dim arrValue As Object

        ' A failed registry read leaves the string empty and the recent list blank.
        On Error Resume Next
        strURLsList = ReadSettingFromRegistry("", "URLsList", "")
        Err.Clear()
        On Error GoTo PROC_ERR

        If strURLsList <> "" Then
            ' Entries are separated by vbNewLine. Blank entries are skipped and items are
            ' lowercased.
            arr = Split(strURLsList, vbNewLine)
            For Each arrValue In arr
                If CStr(arrValue) <> "" Then
                    cboSiteURL.Items.Add(LCase(CStr(arrValue)))
                End If
            Next
        End If

PROC_EXIT:
        Exit Sub


PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LoadURLsFromRegistry")
        GoTo PROC_EXIT

    End Sub
    Private Function saveURLsToRegistry(ByVal strURL As String) As Boolean

        On Error GoTo PROC_ERR

        Dim blnCanAppend As Boolean
        Dim strURLsList As String
        Dim arr As Object
        Dim arrValue As Object

        On Error Resume Next
        strURLsList = ReadSettingFromRegistry("", "URLsList", "")
        Err.Clear()
        On Error GoTo PROC_ERR

        blnCanAppend = True

        arr = Split(strURLsList, vbNewLine)
        If strURLsList <> "" Then
            For Each arrValue In arr
                If arrValue <> "" Then
                    If (LCase(arrValue) = LCase(strURL) Or LCase(arrValue) = LCase(strURL) & "/" Or LCase(arrValue) & "/" = LCase(strURL)) Then
                        blnCanAppend = False
                        Exit For
                    End If
                End If
            Next
        End If

        If blnCanAppend = True Then
            Dim i As Integer

            ' True means the URL was new, even if the registry write below fails. A known URL
            ' returns False.
            saveURLsToRegistry = True


            i = 0
            strURLsList = ""

            For Each arrValue In arr
                If arrValue <> "" Then
                    'Drop the oldest entries once the list is full
                    If i < 19 Then
                        If strURLsList = "" Then
                            strURLsList = LCase(arrValue)
                        Else
                            strURLsList = strURLsList & vbNewLine & LCase(arrValue)
                        End If
                        i = i + 1
                    End If
                End If
            Next

            If strURLsList = "" Then
                strURLsList = LCase(strURL)
            Else
                strURLsList = LCase(strURL) & vbNewLine & strURLsList
            End If

            On Error Resume Next
            ' Write failures are ignored.
            WriteSettingToRegistry("", "URLsList", strURLsList)
            Err.Clear()
            On Error GoTo PROC_ERR

        End If

PROC_EXIT:
        Exit Function


PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.saveURLsToRegistry")
        GoTo PROC_EXIT

    End Function
    Private Sub cboSiteURL_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSiteURL.KeyUp
        If e.KeyCode = Keys.Enter Then
            ShowAllSharePointLists()
        End If
    End Sub


    Private Sub cboSiteURL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSiteURL.SelectedIndexChanged
        ShowAllSharePointLists()
    End Sub

    ' Shows the progress bar and starts the timer that retrieves the sites and lists
    Private Sub ShowAllSharePointLists()
        On Error GoTo PROC_ERR

        On Error Resume Next
        ' Clears the previous choice. The reload sets it again only if the saved list is found or
        ' a direct link is given.
        SelectedListName = ""
        SelectedSiteURL = ""

        pb.Visible = True  ' Show the horizontal progres...
        lblWait.Visible = True

        ' Retrieval starts on the next tick, about a second later, so the progress bar and wait
        ' label are painted before the blocking calls.
        tmrRetrieve.Enabled = True

        Err.Clear()

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowAllSharePointLists")
        GoTo PROC_EXIT
    End Sub
    Private Sub SelectList()

        On Error GoTo PROC_ERR

        ' Both a list name and a site URL are needed; the GUID is not checked.
        If SelectedListName <> "" And SelectedSiteURL <> "" Then
            On Error Resume Next
            If objUISettings IsNot Nothing Then
                ' The dialog size is saved only on a successful choice, not on Cancel.
                objUISettings.SPListDialog_Width = Me.Width
                objUISettings.SPListDialog_Height = Me.Height
                objUISettings.SaveSPListDialogUIValues()
                Err.Clear()
            End If
            ' Hide, not Close, keeps the Selected fields readable; closing would clear them in
            ' FormClosed.
            Me.Hide()
        Else
            lblWarning.Text = "Please select a SharePoint list to continue!"
            lblWarning.Visible = True
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:

        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SelectList")
        GoTo PROC_EXIT
    End Sub

    Private Sub tvSites_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSites.AfterSelect

    End Sub
End Class
