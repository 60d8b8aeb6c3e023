' Runs as a command-line helper, launched from Outlook, that publishes Outlook items to a
' SharePoint list, updates them or withdraws them, as directed by a pipe-delimited argument
' string. Main loads the shared settings, checks the team session, picks the configured list named
' by SelectedKey, and then dispatches to CreateUpdateItemToSharePoint, PublishWholeFolder or the
' delete path. ToSharePoint chooses between creating and updating through cData.
' SaveResponseFlagToOutlookItem or UpdateResponseFlagToOutlookItem then stamps the item with
' SharePointSite, SharePointList and SharePointItemID fields, and GetCaseOutlookEmbedURL adds a
' link to its body. All of these share module-level state from the helper library, chiefly
' objClientSettings, objSelectedConfigureList, ounCurrNameSpace and the root folder IDs, so Main
' must set that state before any publishing method runs.
Imports Microsoft.Office.Interop

Imports TeamPublisherHelper
Imports TeamPublisherHelper.mVariables
Imports TeamPublisherHelper.mOutlookCode
Imports TeamPublisherHelper.mCommonCodes
Imports TeamPublisherHelper.mSharePoint

Module mMain

  ''' <summary>
  ''' Entry point. Parses the command line, decides between the settings dialog, a settings sync, or
  ''' a publish/delete action, and reports results through subSendMessage codes. Errors jump to
  ''' subError, which hands off to the global handler and skips the Leave cleanup.
  ''' </summary>
  Public Sub Main()
    On Error GoTo subError

    Dim strCmds As String = ""
    Dim aryCmds As Object
    Dim strBodyRow As String = ""
    Dim strBody As String = ""
    Dim aryBody As Object

    Dim objActionMode As enActionMode
    Dim intConfiguredList As Integer = 0
    Dim strResponseSharePointID As String = ""
    Dim intSkipProcessedItem As Integer = 0
    Dim blnValidSession As Boolean = False

    APP_CODE = "TPS"

    Application.EnableVisualStyles()
    Application.DoEvents()

    ' Command() returns the raw argument text. An empty string means the process was started
    ' directly rather than by the calling add-in, so it stops after the message box.
    strCmds = Command()

    If strCmds = "" Then
      MsgBox("This application is designed to be executed from Outlook!", vbCritical, "Publisher Process Helper")
      Exit Sub
    End If

    ' Asterisks in the argument string become spaces before splitting, so values containing spaces
    ' can be passed as one command-line token.
    strCmds = Trim(Replace(strCmds, "*", " "))


    ' Prepares the shared Outlook session state. The helpers below call subGetRootCurrent again
    ' whenever ounCurrNameSpace is still Nothing.
    subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)

    LoadSupportFields()

    'Load Team Settings, as master settings...
    objMySettings = New cMySettings
    objMySettings.ReadSettings()

    ' A blank SharePoint settings site URL, or a "TeamDataSource" marker anywhere in the
    ' arguments, opens the manager settings dialog instead of doing any publishing.
    If Trim(objMySettings.SharePointSettingsSiteURL) = "" Or InStr(strCmds, "TeamDataSource") > 0 Then
      objUISettings = New cUISettings
      frmManagerSettings.ShowDialog()
    Else
      objTeamSettings = New cTeamSettings
      objTeamSettings.blnClientMode = True
      ' In client mode, ReadSettingsData reports whether the team session is valid. That flag
      ' controls every remaining branch and is also persisted through
      ' WriteTrailEndTokenToRegistry.
      blnValidSession = objTeamSettings.ReadSettingsData()
      WriteTrailEndTokenToRegistry(blnValidSession)

      If blnValidSession = True Then
        If InStr(strCmds, "SyncMode") > 0 Then
          SyncTeamSettingsFromSharePointList()
          ' After a sync the caller is told with code 1.
          subSendMessage(1)
        Else
          ' Field layout: 0 action mode, 1 root folder path, 2 store ID, 3 entry ID, 4 body, 5
          ' selected list key, 6 common-list flag, 7 SharePoint ID for delete, 8 skip-processed
          ' flag. The body holds CRLF-separated entry IDs for create/update, and a single entry ID
          ' for delete.
          aryCmds = Split(strCmds, "|")
          objActionMode = aryCmds(0)
          strRootFolderPath = aryCmds(1)
          RootFolderStoreID = aryCmds(2)
          RootFolderEntryID = aryCmds(3)
          strBody = aryCmds(4)
          aryBody = Split(strBody, vbCrLf)
          SelectedKey = aryCmds(5)
          intConfiguredList = aryCmds(6)
          ' Fields 7 and 8 are optional. If the array is too short the indexing error is ignored
          ' and the defaults "" and 0 remain.
          On Error Resume Next
          strResponseSharePointID = aryCmds(7)
          intSkipProcessedItem = aryCmds(8)
          Err.Clear()
          On Error GoTo subError

          objClientSettings = New cGlobalSettings
          objClientSettings.ReadGeneralSettings()

          objSelectedConfigureList = New cConfiguredList

          ' A nonzero field 6 looks the key up among the common configured lists, otherwise among
          ' the client's own lists. Either lookup can return Nothing, which is handled next.
          If intConfiguredList <> 0 Then
            objSelectedConfigureList = objClientSettings.GetCommonConfigureListFromKey(SelectedKey)
          Else
            objSelectedConfigureList = objClientSettings.GetConfigureListFromKey(SelectedKey)
          End If

          If objSelectedConfigureList Is Nothing Then
            MsgBox("Unexpected Error! Please sync the Team Settings and try again!", vbCritical, "Publisher Process Helper")
            ' Jumping to Leave still runs EndProgressDialog and subEnd, even though the progress
            ' dialog has not been shown yet.
            GoTo Leave
          End If

          showProgressDialog()

          objSharePoint = New cSharePointConnection

          funcStartRedemption()

          strUserName = funcMailboxName()

          If objActionMode = enActionMode.efActionCreate Or objActionMode = enActionMode.efActionUpdate Then

            ' Each non-empty body line is one entry ID, and every item is published or updated
            ' independently in the root store. Blank lines from a trailing CRLF are skipped.
            For Each strBodyRow In aryBody
              If Not strBodyRow = "" Then
                CreateUpdateItemToSharePoint(RootFolderStoreID, strBodyRow)
              End If
            Next

          ElseIf objActionMode = enActionMode.efActionDelete Then

            ' Nothing happens without a SharePoint ID. The Outlook side is changed only after
            ' DeleteItemFromSharePoint reports success.
            If Not strResponseSharePointID = "" Then
              If DeleteItemFromSharePoint(strResponseSharePointID) Then

                ' The intDeleteOutlookItem setting chooses between removing the Outlook item
                ' entirely and only stripping its published fields and embedded link.
                If objClientSettings.intDeleteOutlookItem <> 0 Then
                  subDeleteOutlookItem(strBody, RootFolderStoreID)
                Else
                  subEmptyPublishedTagsFromOutlookItem(strBody, RootFolderStoreID)
                End If

                ' The code is the digits "3000" followed by the ID, for example ID 57 gives
                ' CLng("300057") = 300057. A non-numeric ID makes CLng raise, which goes to the
                ' error handler.
                Dim lngNeedRefresh As Long = CLng("3000" & strResponseSharePointID)
                subSendMessage(lngNeedRefresh)
              End If
            End If

          ElseIf objActionMode = enActionMode.efActionPublishWholeFolder Then
            PublishWholeFolder(objSelectedConfigureList, intSkipProcessedItem)

            ' After a batch publish the list's AllItems view can be opened. Any failure to start
            ' the browser is ignored.
            If objClientSettings.OpenPublishedItemInWebBrowser <> 0 Then
              'Open SharePoint URL
              Dim strListURL As String = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/AllItems.aspx"
              On Error Resume Next
              System.Diagnostics.Process.Start(strListURL)
              Err.Clear()
            End If

          End If
        End If
      Else
        ' An invalid session is reported with the fixed code 999999 and nothing is published.
        Dim clngTeamSettingsExpire As Long = CLng("999999")
        subSendMessage(clngTeamSettingsExpire)
      End If
    End If

Leave:
    EndProgressDialog()

    subEnd()

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.Main")
  End Sub

  ''' <summary>
  ''' CInt on a Boolean gives -1 for True and 0 for False, so the registry value intSessionToken
  ''' holds -1 or 0.
  ''' </summary>
  Public Sub WriteTrailEndTokenToRegistry(ByVal blnValidSession As Boolean)
    WriteSettingToRegistry("", "intSessionToken", CInt(blnValidSession))
  End Sub

  ''' <summary>
  ''' Publishes every item in the root folder to the given list, with a progress dialog. A nonzero
  ''' intSkipProcessedItem makes ToSharePoint skip items that already carry a SharePoint ID.
  ''' </summary>
  Public Sub PublishWholeFolder(ByVal objConfigureList As cConfiguredList, Optional ByVal intSkipProcessedItem As Integer = 0)

    On Error GoTo subError

    Dim ouiItem As Object
    Dim ounFolder As Outlook.MAPIFolder
    Dim objProgressDlg As frmProgressDialog2
    Dim lngPbCounter As Long = 0
    Dim lngPbItems As Long

    'Check For Folder Specified
    SelectedKey = objConfigureList.ListSiteURL & "/" & objConfigureList.ListName

    On Error Resume Next
    ' The folder is located by entry/store ID first. If that fails, it falls back to the path from
    ' the command line, or, when that is blank, to the configured list's own folder path. Lookup
    ' errors are swallowed so the fallback can run.
    ounFolder = ounCurrNameSpace.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
    Err.Clear()
    If ounFolder Is Nothing Then
      If strRootFolderPath = "" Then
        strRootFolderPath = objConfigureList.strFolderPath
      End If
      If Not strRootFolderPath = "" Then
        On Error Resume Next
        ounFolder = funcFolderFromPath(strRootFolderPath, False)
        Err.Clear()
      End If
    End If
    On Error GoTo subError

    ' A missing or empty folder ends the method quietly without showing the dialog.
    If Not ounFolder Is Nothing Then
      lngPbItems = ounFolder.Items.Count

      If lngPbItems > 0 Then
        objProgressDlg = New frmProgressDialog2
        objProgressDlg.pb.Maximum = lngPbItems
        objProgressDlg.pb.Minimum = 0
        objProgressDlg.Show()

        For Each ouiItem In ounFolder.Items
          ' blnSkipBatchProcessing is shared state checked before each item, so setting it while
          ' the loop runs stops the batch after the current item.
          If blnSkipBatchProcessing = True Then Exit For
          ' DoEvents lets the progress dialog repaint and respond between items while the loop
          ' runs on the UI thread.
          Application.DoEvents()

          lngPbCounter = lngPbCounter + 1
          objProgressDlg.pb.Value = lngPbCounter
          objProgressDlg.lblProgress.Text = "Checking for un-processed item " & lngPbCounter & " of " & lngPbItems

          ' ToSharePoint returns True whenever it does not skip, so the label changes to
          ' "Publishing" for every item that was not skipped because it was already processed.
          If ToSharePoint(ouiItem, , intSkipProcessedItem) = True Then
            objProgressDlg.lblProgress.Text = "Publishing item " & lngPbCounter & " of " & lngPbItems
          End If
        Next

        On Error Resume Next
        objProgressDlg.Close()
        objProgressDlg = Nothing
        Err.Clear()

      End If
    End If

    ounFolder = Nothing

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.PublishWholeFolder")
  End Sub

  ''' <summary>
  ''' Reverses publishing on one Outlook item without deleting it. It strips the embedded link from
  ''' the body, blanks the three SharePoint fields and, for mail items, rewrites the flag text.
  ''' </summary>
  Private Sub subEmptyPublishedTagsFromOutlookItem(ByVal EntryID As String, ByVal StoreID As String)
    On Error GoTo subError

    Dim ouiItem As Object
    Dim strMessageClass As String = ""


    If ounCurrNameSpace Is Nothing Then
      subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End If

    If Not ounCurrNameSpace Is Nothing Then

      On Error Resume Next
      ouiItem = ounCurrNameSpace.GetItemFromID(EntryID, StoreID)
      Err.Clear()

      If Not ouiItem Is Nothing Then

        On Error Resume Next
        ' The message class is read first and written back before saving, so the field edits leave
        ' it as it was read. A read failure leaves it blank and the restore is skipped.
        strMessageClass = ouiItem.messageclass
        Err.Clear()

        On Error GoTo subError

        ' Must run before the fields are blanked, because EmptySharePointURLFromOutlookItem
        ' rebuilds the published URL from those same fields to find it in the body.
        EmptySharePointURLFromOutlookItem(ouiItem)

        subSetUserDefinedFieldValue(ouiItem, "SharePointSite", "", vbString, True, True)
        subSetUserDefinedFieldValue(ouiItem, "SharePointList", "", vbString, True, True)
        subSetUserDefinedFieldValue(ouiItem, "SharePointItemID", "", vbString, True, True)

        If TypeOf ouiItem Is Outlook.MailItem Then
          ouiItem.FlagRequest = "Deleted from SharePoint at '" & FormatDateTime(Now) & "'"
          ouiItem.FlagStatus = 0
        End If

        If Not strMessageClass = "" Then
          ouiItem.messageclass = strMessageClass
        End If

        On Error Resume Next
        ' A failed save is ignored, so the caller cannot tell whether the item was changed.
        ouiItem.Save()

      End If
      ouiItem = Nothing
    End If

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.subEmptyPublishedTagsFromOutlookItem")
  End Sub

  ''' <summary>
  ''' Closes the item, discarding any open inspector edits, and then deletes it. Because the
  ''' variable is typed MailItem, an item of another kind fails the assignment under Resume Next and
  ''' is left untouched.
  ''' </summary>
  Private Sub subDeleteOutlookItem(ByVal EntryID As String, ByVal StoreID As String)
    On Error GoTo subError

    Dim ouiItem As Outlook.MailItem


    If ounCurrNameSpace Is Nothing Then
      subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End If

    If Not ounCurrNameSpace Is Nothing Then

      On Error Resume Next
      ouiItem = ounCurrNameSpace.GetItemFromID(EntryID, StoreID)
      Err.Clear()

      If Not ouiItem Is Nothing Then
        On Error Resume Next
        CType(ouiItem, Outlook._MailItem).Close(Outlook.OlInspectorClose.olDiscard)
        ouiItem.Delete()
        Err.Clear()
      End If
      ouiItem = Nothing
    End If

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.subDeleteOutlookItem")
  End Sub

  ''' <summary>
  ''' Looks up one item by entry and store ID and publishes it through ToSharePoint. The item's
  ''' browser is opened afterwards when OpenPublishedItemInWebBrowser is nonzero. No result value is
  ''' assigned, so callers get the default False.
  ''' </summary>
  Public Function CreateUpdateItemToSharePoint(ByVal StoreID As String, ByVal EntryID As String) As Boolean
    On Error GoTo subError

    Dim ouiItem As Object

    If ounCurrNameSpace Is Nothing Then
      subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
    End If

    If Not ounCurrNameSpace Is Nothing Then

      On Error Resume Next
      ouiItem = ounCurrNameSpace.GetItemFromID(EntryID, StoreID)
      Err.Clear()

      Dim blnOpenBrowser As Boolean = False

      ' The integer setting converts to Boolean, so any nonzero value means True.
      blnOpenBrowser = objClientSettings.OpenPublishedItemInWebBrowser

      If Not ouiItem Is Nothing Then
        ToSharePoint(ouiItem, blnOpenBrowser)
      End If
    End If
    ouiItem = Nothing

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CreateUpdateItemToSharePoint")
  End Function

  ''' <summary>
  ''' True only when the item already has a SharePointItemID and its stored site and list equal the
  ''' selected configured list, ignoring case. For example, a stored "Cases" on the same site
  ''' matches a configured "CASES".
  ''' </summary>
  Function IsToUpdatePublishedItemConformsToAppliedConfiguredList(ByVal objItem As Object, ByVal objConfiguredList As cConfiguredList) As Boolean
    On Error GoTo subError

    Dim strSharePointItemID As String
    Dim strSharePointSiteURL As String
    Dim strSharePointListName As String

    On Error GoTo subError

    strSharePointItemID = GetFieldValueFromItem(objItem, "SharePointItemID", vbString)
    strSharePointSiteURL = GetFieldValueFromItem(objItem, "SharePointSite", vbString)
    strSharePointListName = GetFieldValueFromItem(objItem, "SharePointList", vbString)

    If Not strSharePointItemID = "" Then
      If (LCase(objConfiguredList.ListSiteURL) = LCase(strSharePointSiteURL)) And _
         (LCase(objConfiguredList.ListName) = LCase(strSharePointListName)) Then
        IsToUpdatePublishedItemConformsToAppliedConfiguredList = True
      End If
    End If

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.IsToUpdatePublishedItemConfirmsToAppliedConfiguredList")
  End Function

  ''' <summary>
  ''' Creates or updates the SharePoint entry for one item and then records the result on the item.
  ''' Returns False only when a batch asks to skip an already-published item, or when an error
  ''' reaches the handler; every other path returns True, including a Nothing item.
  ''' </summary>
  Function ToSharePoint(ByVal ouiItem As Object, Optional ByVal blnOpenInBrowser As Boolean = False, Optional ByVal intSkipProcessedItem As Integer = 0) As Boolean
    On Error GoTo subError

    Dim blnCreateHTML As Boolean = False
    Dim objClientData As cData
    Dim strID As String = ""
    Dim strNewID As String
    Dim blnUpdateItem As Boolean
    Dim lngNeedRefresh As Long

    blnUpdateItem = False

    If Not ouiItem Is Nothing Then
      If TypeOf ouiItem Is Outlook.MailItem Or _
       TypeOf ouiItem Is Outlook.PostItem Then

        ' Mail and post items are sent with HTML content, while other item types, such as
        ' appointments, are not.
        blnCreateHTML = True

      End If

      objClientData = New cData
      strID = objClientData.FromItem(ouiItem)

      'strID will return 0 when the Case this registed for SP but it is not the applied Team.
      'Which need to show in normal publishing in case there are more than one team which might react for the published item but not the selected team for this special publishing
      If (strID <> "") And (strID <> "0") Then
        ' Batch mode with skip set leaves already-published items alone and signals the caller's
        ' progress label not to say "Publishing".
        If intSkipProcessedItem <> 0 Then
          'For Batch processing and skip item which is already published before if this value is 1
          ToSharePoint = False
          Exit Function
        Else
          If Not IsToUpdatePublishedItemConformsToAppliedConfiguredList(ouiItem, objSelectedConfigureList) Then
            'For normal publishing, the item which was publised will appear in each applied team
            'for this kind of publishing, if any item which is published to this team before but it is not published to the selected team
            'from this special publishing, then it should be shown in this special publishing too.
            strID = ""
          Else

            blnUpdateItem = False
            ' An update that returns a different non-empty ID is treated like a new publish, so
            ' the full stamping in SaveResponseFlagToOutlookItem runs. The same ID, or "", keeps
            ' the old ID and takes the lighter UpdateResponseFlagToOutlookItem path.
            strNewID = objClientData.ToSharePoint("Update", strID, blnCreateHTML)
            If strNewID <> "" And Not strNewID = strID Then
              strID = strNewID
              blnUpdateItem = True
            End If
            GoTo Response
          End If
        End If
      End If

      ' Reached for unpublished items ("" or "0") and for items published to another list. A
      ' non-empty returned ID marks the result as new.
      strNewID = objClientData.ToSharePoint("New", strID, blnCreateHTML)
      If strNewID <> "" Then
        blnUpdateItem = True
      End If

Response:
      On Error GoTo subError
      ' When the item had no usable ID, the freshly returned one is used. If that is also "",
      ' nothing is recorded on the item.
      If strID = "0" Or strID = "" Then strID = strNewID

      If Not strID = "" Then
        If blnUpdateItem = True Then
          If SaveResponseFlagToOutlookItem(ouiItem, strID, blnOpenInBrowser) = True Then
            ' New or re-created items report "1000" plus the ID, and in-place updates report
            ' "2000" plus the ID. For example, ID 57 gives 100057 or 200057.
            lngNeedRefresh = CLng("1000" & strID)
            subSendMessage(lngNeedRefresh)
          End If
        Else
          If UpdateResponseFlagToOutlookItem(ouiItem, strID) = True Then
            lngNeedRefresh = CLng("2000" & strID)
            subSendMessage(lngNeedRefresh)
          End If
        End If
      End If

    End If
    ToSharePoint = True

    objClientData = Nothing

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ToSharePoint")
  End Function

  ''' <summary>
  ''' Stamps a newly published item. The previous URL and its "#ID" display text are captured before
  ''' the fields are overwritten, so GetCaseOutlookEmbedURL can replace the old link in the body
  ''' rather than add a second one.
  ''' </summary>
  Private Function SaveResponseFlagToOutlookItem(ByRef objCaseItem As Object, ByVal strID As String, Optional ByVal blnOpenInBrowser As Boolean = False) As Boolean
    On Error GoTo subError

    Dim strExistingPublishedURL As String
    Dim strFlagRequest As String
    Dim strPublishedIDDisplay As String
    Dim strSharePointSiteURL As String
    Dim strSharePointItemID As String
    Dim strMessageClass As String
    Dim objNewItem As Object
    Dim blnReturn As Boolean = True

    strExistingPublishedURL = ""
    strPublishedIDDisplay = ""
    strSharePointSiteURL = GetFieldValueFromItem(objCaseItem, "SharePointSite", vbString)
    If Not strSharePointSiteURL = "" Then
      strExistingPublishedURL = GetPublishedURLFromOutlookItem(objCaseItem)

      strSharePointItemID = GetFieldValueFromItem(objCaseItem, "SharePointItemID", vbString)

      If Not strSharePointItemID = "" Then
        strPublishedIDDisplay = GetEmbeddedURL_ID(strSharePointItemID)
      End If
    End If

    strMessageClass = objCaseItem.MessageClass

    strFlagRequest = "Published Time: " & Format(Now, objClientSettings.strDateTimeFormat)

    ' The three user fields now point at the selected list and the new ID. Later calls such as
    ' GetPublishedURLFromOutlookItem and EmptySharePointURLFromOutlookItem rebuild the URL from
    ' them.
    subSetUserDefinedFieldValue(objCaseItem, "SharePointSite", objSelectedConfigureList.ListSiteURL, vbString, True, True)
    subSetUserDefinedFieldValue(objCaseItem, "SharePointList", objSelectedConfigureList.ListName, vbString, True, True)
    subSetUserDefinedFieldValue(objCaseItem, "SharePointItemID", strID, vbString, True, True)

    GetCaseOutlookEmbedURL(strID, objCaseItem, strExistingPublishedURL, strPublishedIDDisplay, blnOpenInBrowser)

    If TypeOf objCaseItem Is Outlook.MailItem Then
      objCaseItem.FlagRequest = strFlagRequest
      objCaseItem.FlagStatus = 1
    End If

    ' Attachments are stripped only when both settings are nonzero: retention in SharePoint and
    ' removal from Outlook.
    If Not objClientSettings.intRetainAttachmentsInSharePoint = 0 And Not objClientSettings.intRemoveAttachmentsFromOutlook = 0 Then
      'Remove attachments, as these have been copied up to SharePoint at this point...

      objNewItem = GetSafeObject(objCaseItem)
      If Not objNewItem Is Nothing Then
        RemoveAllAttachmentsFromOutlookItem(objNewItem)
      End If
      objNewItem = Nothing
    End If

    ' From here errors are collected rather than raised. An error still present after Save makes
    ' the function return False, so the caller sends no refresh code.
    On Error Resume Next
    If Not strMessageClass = "" Then
      objCaseItem.MessageClass = strMessageClass
    End If
    objCaseItem.Save()

    If Not Err.Number = 0 Then
      blnReturn = False
    End If

    Err.Clear()

    SaveResponseFlagToOutlookItem = blnReturn

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SaveResponseFlagToOutlookItem")
  End Function

  ''' <summary>
  ''' Deletes every attachment whose field value, read and trimmed, is empty, and keeps the others.
  ''' A Nothing item or unreadable Attachments collection exits without error.
  ''' </summary>
  Public Sub RemoveAllAttachmentsFromOutlookItem(ByRef ouiSource As Object)
    'Remove all attachments that have no content ID
    On Error GoTo subError

    Dim ouiAttach As Object
    Dim objAttachments As Object
    Dim strContentID As String = ""
    Dim intIndex As Integer

    If ouiSource Is Nothing Then
      Exit Sub
    End If

    On Error Resume Next
    objAttachments = ouiSource.Attachments
    If Err.Number <> 0 Then
      Err.Clear()
      Exit Sub
    End If

    On Error GoTo subError

    If objAttachments.Count > 0 Then

      ' From the last attachment back, so a delete does not shift the ones still to be read.
      For intIndex = objAttachments.Count To 1 Step -1
        ouiAttach = objAttachments.Item(intIndex)

        strContentID = ""

        strContentID = Trim(ouiAttach.Fields(&H3712001E))

        If strContentID = "" Then
          ouiAttach.Delete()
        End If
      Next
    End If

    ouiAttach = Nothing
    objAttachments = Nothing

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "RemoveAllAttachmentsFromOutlookItem")
  End Sub

  ''' <summary>
  ''' Re-stamps an item after an in-place update, but only when the URL built from its stored fields
  ''' differs from the one for the selected list and ID. When they match it returns True without
  ''' saving.
  ''' </summary>
  Private Function UpdateResponseFlagToOutlookItem(ByRef objCaseItem As Object, ByVal strID As String) As Boolean
    On Error GoTo subError

    Dim strSharePointSiteURL As String
    Dim strSharePointListName As String
    Dim strSharePointItemID As String
    Dim strNewSharePointURL As String
    Dim strFlagRequest As String
    Dim strSharePointURL As String
    Dim blnReturn As Boolean = True

    strFlagRequest = "Published Time: " & Format(Now, objClientSettings.strDateTimeFormat)

    ' Both URLs use the same pattern: site with trailing slash removed, "/Lists/", list name,
    ' "/DispForm.aspx?ID=", ID. For example, site S/ with list Cases and ID 57 gives
    ' S/Lists/Cases/DispForm.aspx?ID=57.
    strNewSharePointURL = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/DispForm.aspx?ID=" & strID

    strSharePointSiteURL = GetFieldValueFromItem(objCaseItem, "SharePointSite", vbString)
    strSharePointListName = GetFieldValueFromItem(objCaseItem, "SharePointList", vbString)
    strSharePointItemID = GetFieldValueFromItem(objCaseItem, "SharePointItemID", vbString)

    strSharePointURL = fncClearEndSlash(strSharePointSiteURL) & "/Lists/" & strSharePointListName & "/DispForm.aspx?ID=" & strSharePointItemID

    If Not strSharePointURL = strNewSharePointURL Then

      GetCaseOutlookEmbedURL(strID, objCaseItem, strSharePointURL)

      ' The fields are rewritten only when the selected list has a site URL, but the flag is still
      ' updated and the item saved when it is blank.
      If Not objSelectedConfigureList.ListSiteURL = "" Then
        subSetUserDefinedFieldValue(objCaseItem, "SharePointSite", objSelectedConfigureList.ListSiteURL, vbString, True, True)
        subSetUserDefinedFieldValue(objCaseItem, "SharePointList", objSelectedConfigureList.ListName, vbString, True, True)
        subSetUserDefinedFieldValue(objCaseItem, "SharePointItemID", strID, vbString, True, True)
      End If

      If TypeOf objCaseItem Is Outlook.MailItem Then
        objCaseItem.FlagRequest = strFlagRequest
        objCaseItem.FlagStatus = 1
      End If

      On Error Resume Next
      objCaseItem.Save()
      If Not Err.Number = 0 Then
        blnReturn = False
      End If
      Err.Clear()

    End If

    UpdateResponseFlagToOutlookItem = blnReturn

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "UpdateResponseFlagToOutlookItem")
  End Function

  ''' <summary>
  ''' Puts the published URL for CaseID on the selected list into the item's body and optionally
  ''' opens it. It does nothing when the selected site or list name is blank, or when
  ''' intEmbedSharePointURLToOutlook is 0 (the browser still opens in that case).
  ''' </summary>
  Public Sub GetCaseOutlookEmbedURL(ByVal CaseID As String, ByRef objOutlookItem As Object, Optional ByVal strExistingItemSiteURL As String = "", Optional ByVal strExistingPublishedIDDisplay As String = "", Optional ByVal blnOpenInBrowser As Boolean = False)
    On Error GoTo subError

    Dim blnNeedInsert As Boolean
    Dim strBodyText As String
    Dim strPublishedURL As String
    Dim strMessageClass As String
    Dim strEmbedURL As String = ""
    Dim strSharePointSiteURL As String
    Dim strSharePointListName As String

    blnNeedInsert = False

    strSharePointSiteURL = objSelectedConfigureList.ListSiteURL
    strSharePointListName = objSelectedConfigureList.ListName

    strPublishedURL = fncClearEndSlash(strSharePointSiteURL) & "/Lists/" & strSharePointListName & "/DispForm.aspx?ID=" & CaseID
    If Not strSharePointSiteURL = "" And Not strSharePointListName = "" Then
      If blnOpenInBrowser = True Then
        On Error Resume Next
        System.Diagnostics.Process.Start(strPublishedURL)
        Err.Clear()
      End If

      On Error GoTo subError

      'List Last PublishedURL some where in the message?

      If Not objClientSettings.intEmbedSharePointURLToOutlook = 0 Then
        strMessageClass = UCase(objOutlookItem.MessageClass)
        ' The message class is upper-cased and matched as a substring, so IPM.Note and IPM.Post
        ' subclasses also get the HTML treatment. Every other class is handled as plain text.
        If InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0 Then
          strBodyText = GetSafeBodyFromOutlookItem(objOutlookItem, False)

          If Not strExistingItemSiteURL = "" Then
            ' If the old URL is already in the HTML body, it is swapped in place for the new one,
            ' along with its "SharePoint URL #id" text. Otherwise a fresh link block is inserted
            ' at the top.
            If Not InStr(strBodyText, strExistingItemSiteURL) > 0 Then
              blnNeedInsert = True
            Else
              strBodyText = Replace(strBodyText, strExistingItemSiteURL, strPublishedURL)

              If Not strExistingPublishedIDDisplay = "" Then
                strBodyText = Replace(strBodyText, strExistingPublishedIDDisplay, GetEmbeddedURL_ID(CaseID))

              End If

              objOutlookItem.htmlbody = strBodyText

            End If

          Else
            blnNeedInsert = True
          End If

          If blnNeedInsert = True Then
            strEmbedURL = GetEmbeddedURLFormatValue(strPublishedURL, CaseID, True)
            ' An empty link block leaves the body untouched.
            If strEmbedURL = "" Then Exit Sub

            With objOutlookItem
              If Not strExistingItemSiteURL = "" Then
                ' The longest variants are removed first, so the old URL disappears together with
                ' the blank lines that followed it.
                strBodyText = Replace(strBodyText, strExistingItemSiteURL & vbCrLf & vbCrLf, "")
                strBodyText = Replace(strBodyText, strExistingItemSiteURL & vbCrLf, "")
                strBodyText = Replace(strBodyText, strExistingItemSiteURL, "")
              End If
              .HTMLBody = strEmbedURL & vbCrLf & strBodyText
            End With
          End If
        Else
          ' The plain-text path always rewrites the body: it strips any old URL and then prefixes
          ' "SharePoint URL: " plus the new URL and a blank line.
          strBodyText = GetSafeBodyFromOutlookItem(objOutlookItem, True)

          If Not strExistingItemSiteURL = "" Then
            strBodyText = Replace(strBodyText, strExistingItemSiteURL & vbCrLf & vbCrLf, "")
            strBodyText = Replace(strBodyText, strExistingItemSiteURL & vbCrLf, "")
            strBodyText = Replace(strBodyText, strExistingItemSiteURL, "")
          End If

          strEmbedURL = GetEmbeddedURLFormatValue(strPublishedURL, CaseID, False)

          objOutlookItem.Body = strEmbedURL & vbCrLf & vbCrLf & strBodyText
        End If
      End If
    End If

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailManager.GetCaseOutlookEmbedURL")
  End Sub

  ''' <summary>
  ''' Removes the link that publishing put in the body. It rebuilds the exact link text from the
  ''' stored fields and deletes it, then deletes any bare URL left over. It does nothing unless all
  ''' three fields are non-empty.
  ''' </summary>
  Public Sub EmptySharePointURLFromOutlookItem(ByRef objOutlookItem As Object)

    On Error GoTo subError

    Dim strBodyText As String
    Dim strPublishedURL As String
    Dim strMessageClass As String
    Dim strEmbedURL As String
    Dim strSharePointSiteURL As String
    Dim strSharePointListName As String
    Dim strSharePointItemID As String

    strSharePointSiteURL = GetFieldValueFromItem(objOutlookItem, "SharePointSite", vbString)
    strSharePointListName = GetFieldValueFromItem(objOutlookItem, "SharePointList", vbString)
    strSharePointItemID = GetFieldValueFromItem(objOutlookItem, "SharePointItemID", vbString)

    strPublishedURL = fncClearEndSlash(strSharePointSiteURL) & "/Lists/" & strSharePointListName & "/DispForm.aspx?ID=" & strSharePointItemID
    If Not strSharePointSiteURL = "" And Not strSharePointListName = "" And Not strSharePointItemID = "" Then

      strMessageClass = UCase(objOutlookItem.MessageClass)
      If InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0 Then
        ' The HTML block must be built with the same inputs GetCaseOutlookEmbedURL used, because
        ' Replace only removes an exact match. If the body markup was altered since, only the bare
        ' URL is removed.
        strEmbedURL = GetEmbeddedURLFormatValue(strPublishedURL, strSharePointItemID, True)
        strBodyText = GetSafeBodyFromOutlookItem(objOutlookItem, False)

        strBodyText = Replace(strBodyText, strEmbedURL, "")
        strBodyText = Replace(strBodyText, strPublishedURL, "")

        objOutlookItem.htmlbody = strBodyText
      Else
        strEmbedURL = GetEmbeddedURLFormatValue(strPublishedURL, strSharePointItemID, False)
        strBodyText = GetSafeBodyFromOutlookItem(objOutlookItem, True)

        strBodyText = Replace(strBodyText, strEmbedURL, "")
        ' The longest variants come first, so the blank lines left after the URL are removed along
        ' with it.
        strBodyText = Replace(strBodyText, strPublishedURL & vbCrLf & vbCrLf, "")
        strBodyText = Replace(strBodyText, strPublishedURL & vbCrLf, "")
        strBodyText = Replace(strBodyText, strPublishedURL, "")

        objOutlookItem.Body = strBodyText
      End If
    End If

    Exit Sub
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailManager.EmptySharePointURLFromOutlookItem")
  End Sub

  ''' <summary>
  ''' Produces the link block added to item bodies: an HTML right-aligned table linking with the
  ''' text "SharePoint URL #id", or the plain line "SharePoint URL: " followed by the URL.
  ''' EmptySharePointURLFromOutlookItem depends on this output being reproducible.
  ''' </summary>
  Public Function GetEmbeddedURLFormatValue(ByVal strPublishedURL As String, ByVal strID As String, ByVal blnHTML As Boolean) As String
    On Error GoTo subError

    Dim strEmbedURL As String

    If blnHTML Then

      Dim strLink As String = "&nbsp;&nbsp;&nbsp;<a href=""" & strPublishedURL & """><b><font size=""1"" face=""Tahoma"">SharePoint URL #" & strID & "</font></b></a>"

      strEmbedURL = "<div align=""right""><table border=""0"" width=""100%"" cellspacing=""1"" cellpadding=""0""><tr><td align=""right"">" & strLink & "</td></tr></table></div>"
    Else
      strEmbedURL = "SharePoint URL: " & strPublishedURL
    End If

    GetEmbeddedURLFormatValue = strEmbedURL

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.GetEmbeddedURLFormatValue")
  End Function

  ''' <summary>
  ''' Rebuilds the published URL from the item's three stored fields. It returns "" when there is no
  ''' item ID; a blank site or list still yields a partial URL.
  ''' </summary>
  Public Function GetPublishedURLFromOutlookItem(ByVal ObjItem As Object) As String
    On Error GoTo subError

    Dim strPublishedURL As String = ""
    Dim strItemID As String
    Dim strSharePointSiteURL As String
    Dim strSharePointListName As String

    strItemID = GetFieldValueFromItem(ObjItem, "SharePointItemID", vbString)
    strSharePointSiteURL = GetFieldValueFromItem(ObjItem, "SharePointSite", vbString)
    strSharePointListName = GetFieldValueFromItem(ObjItem, "SharePointList", vbString)

    If Not strItemID = "" Then
      strPublishedURL = fncClearEndSlash(strSharePointSiteURL) & "/Lists/" & strSharePointListName & "/DispForm.aspx?ID=" & strItemID
    End If

    GetPublishedURLFromOutlookItem = strPublishedURL

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.GetConfiguredKeyFromPublishedItem")
  End Function


  ''' <summary>
  ''' Returns the same "SharePoint URL #id" text that appears inside the HTML link, for example
  ''' "SharePoint URL #57", so it can be located and replaced. An empty ID gives "".
  ''' </summary>
  Public Function GetEmbeddedURL_ID(ByVal strID As String) As String
    On Error GoTo subError

    Dim strReturn As String = ""

    If Not strID = "" Then
      strReturn = "SharePoint URL #" & strID
    End If

    GetEmbeddedURL_ID = strReturn

    Exit Function
subError:
    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.GetEmbeddedURL_ID")
  End Function

End Module
