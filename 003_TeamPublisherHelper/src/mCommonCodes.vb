' Helpers shared by code that works with Outlook folders and items and with configured SharePoint
' lists. SaveCredential and ReadCredential reduce a site path to its root URL through
' AddHTTPToSite and GetRootSiteURL, encode it with EncodeFolderPath, and use it as a registry
' section under the application key of the current user, so both must derive the same root for a
' round trip to work. The progress dialog is shared state: showProgressDialog creates and shows
' fProgressDialog, and EndProgressDialog closes and clears it. ToTeamTimeSheetDateFormat and
' FromTeamTimeSheetDateFormat are inverse text forms of a date, and EncodeValue and DecodeValue
' escape separators in stored values.
Imports Microsoft.Office.Interop.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Module mCommonCodes
    'Global sub to end sub
    Public Sub subEnd()
    End Sub
    
    ''' <summary>
    ''' Reads the encrypted user name and password saved by SaveCredential for the site's root and
    ''' decrypts them into mSharePoint, so any path on the same server shares one pair of
    ''' credentials.
    ''' </summary>
    Public Sub ReadCredential(ByVal strSiteAndListPath As String)
        Dim strRoot As String = GetRootSiteURL(strSiteAndListPath)

        On Error GoTo L0
        strRoot = EncodeFolderPath(strRoot)
        ' A missing value reads back as the empty default, so fncDecrypt receives an empty string
        ' when nothing has been saved for this root.
        mSharePoint.UserName = mEncrypt.fncDecrypt(Trim(ReadSettingFromRegistry(strRoot, "UName")))
        mSharePoint.Password = mEncrypt.fncDecrypt(Trim(ReadSettingFromRegistry(strRoot, "PWord")))
        Exit Sub
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadCredential")
    End Sub

    ''' <summary>
    ''' Encrypts the current mSharePoint credentials and stores them under the section that
    ''' ReadCredential derives from the same site path.
    ''' </summary>
    Public Sub SaveCredential(ByVal ListSiteURL As String)
        On Error GoTo L0
        Dim strRoot As String = GetRootSiteURL(ListSiteURL)

        strRoot = EncodeFolderPath(strRoot)
        WriteSettingToRegistry(strRoot, "UName", mEncrypt.fncEncrypt(Trim(mSharePoint.UserName)))
        WriteSettingToRegistry(strRoot, "PWord", mEncrypt.fncEncrypt(Trim(mSharePoint.Password)))
        Exit Sub
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "SaveCredential")
    End Sub

    Private Function AddHTTPToSite(ByVal strRawURL As String) As String
        Dim strURL As String

        On Error Resume Next
        strURL = strRawURL
        If Right(strURL, 1) <> "/" Then
            strURL = strURL & "/"
        End If

        ' The whole URL is lowercased, so registry sections built from it do not depend on the
        ' case the user typed.
        strURL = LCase(strURL)
        ' The length is checked after the slash is added, so only an empty URL ("/") gives
        ' Nothing; a short server name such as "a.b" becomes "http://a.b/".
        If Len(strURL) < 2 Then
            Return Nothing
        End If

        If Left(strURL, 7) <> "http://" Then
            If Left(strURL, 8) <> "https://" Then
                strURL = "http://" & strURL
            End If
        End If

        AddHTTPToSite = strURL
        Err.Clear()
    End Function

    Private Function GetRootSiteURL(ByVal strRawSite As String) As String
        'Given a raw URL, clean it up.
        'strSite may come in as:
        'MOSSSERVER/Planning, or MOSSSERVER, or MOSSSERVER/
        'or http://MOSSSERVER/Planning, or http://MOSSSERVER
        'Clean it to http://xxx/ format.

        On Error Resume Next
        Dim strTemp As String
        Dim intSlashPos As Integer
        strTemp = AddHTTPToSite(strRawSite)
        intSlashPos = InStr(9, strTemp, "/")
        If intSlashPos > 0 Then
            strTemp = Left(strTemp, intSlashPos)
        End If
        GetRootSiteURL = strTemp
        Err.Clear()

    End Function

    ''' <summary>
    ''' Backslash is the registry key separator, so replacing it with "*" keeps the whole value as
    ''' one subkey name; forward slashes in URLs are left as they are.
    ''' </summary>
    Function EncodeFolderPath(ByVal strPath As String) As String
        EncodeFolderPath = Replace(strPath, "\", "*")
    End Function

    ''' <summary>
    ''' An empty section writes directly under the application key, and any other section becomes a
    ''' subkey below it.
    ''' </summary>
    Public Sub WriteSettingToRegistry(ByVal strSection As String, ByVal strFieldName As String, ByVal strValue As String)
        On Error Resume Next
        Dim strKey As String

        If strSection = "" Then
            strKey = "Software\PeldeNor\" & APP_CODE
        Else
            strKey = "Software\PeldeNor\" & APP_CODE & "\" & strSection
        End If

        mRegistry.WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strKey, strFieldName, strValue)
        Err.Clear()

        Exit Sub
subGlobalErrorHandler(Err.Description, Err.Number, Erl, "WriteSettingToRegistry")
    End Sub 'WriteSettingToRegistry

    ''' <summary>
    ''' Uses the same key layout as WriteSettingToRegistry.
    ''' </summary>
    Public Function ReadSettingFromRegistry(ByVal strSection As String, ByVal strFieldName As String, Optional ByVal strDefaultVal As String = "") As String
        Dim strRet As String, strKey As String

        If strSection = "" Then
            strKey = "Software\PeldeNor\" & APP_CODE
        Else
            strKey = "Software\PeldeNor\" & APP_CODE & "\" & strSection
        End If
        On Error Resume Next
        strRet = mRegistry.ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strKey, strFieldName, "")

        ' A missing value and an empty stored value both give strDefaultVal, so an empty string
        ' can never be read back as a real setting.
        If strRet = "" Then
            strRet = strDefaultVal
        End If
        ReadSettingFromRegistry = strRet
        Err.Clear()

        Exit Function
subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ReadSettingFromRegistry")

    End Function 'ReadSettingFromRegistry

    ''' <summary>
    ''' Deletes a subkey directly under the application key and returns the result of
    ''' mRegistry.DeleteKey, or False if an error is raised first.
    ''' </summary>
    Public Function DeleteCommonRegistryKey(ByVal strListRegistryKey As String) As Boolean
        Dim strKey As String
        On Error Resume Next
        DeleteCommonRegistryKey = False
        strKey = "Software\PeldeNor\" & APP_CODE & "\" & EncodeFolderPath(strListRegistryKey)
        DeleteCommonRegistryKey = mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKey)
        Err.Clear()
    End Function 'DeleteCommonRegistryKey

    Public Function DeleteRegistryKey(ByVal strListRegistryKey As String) As Boolean
        Dim strKey As String
        On Error Resume Next
        DeleteRegistryKey = False
        ' Unlike DeleteCommonRegistryKey, the key is nested one level deeper, under the encoded
        ' strRootFolderPath subkey.
        strKey = "Software\PeldeNor\" & APP_CODE & "\" & EncodeFolderPath(strRootFolderPath) & "\" & EncodeFolderPath(strListRegistryKey)
        DeleteRegistryKey = mRegistry.DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKey)
        Err.Clear()

    End Function 'DeleteRegistryKey

    ''' <summary>
    ''' Removes one trailing "/" or "\" only: "a//" becomes "a/", and an empty string is returned
    ''' unchanged.
    ''' </summary>
    Public Function fncClearEndSlash(ByVal strPath As String) As String
        On Error Resume Next

        If Right(strPath, 1) = "/" Or Right(strPath, 1) = "\" Then
            fncClearEndSlash = Left(strPath, Len(strPath) - 1)
        Else
            fncClearEndSlash = strPath
        End If
        Err.Clear()

    End Function

    ''' <summary>
    ''' Rnd returns a value in [0, 1), so Int gives Lowerbound up to Upperbound - 1: bounds 1 and 10
    ''' give 1 to 9. Randomize reseeds from the timer on each call.
    ''' </summary>
    Public Function GetRandom(ByVal Lowerbound As Long, ByVal Upperbound As Long)
        Randomize()

        GetRandom = Int((Upperbound - Lowerbound) * Rnd() + Lowerbound)
    End Function

    ''' <summary>
    ''' Setting fProgressDialog to Nothing makes the next showProgressDialog create a new form.
    ''' </summary>
    Public Sub EndProgressDialog()
        On Error Resume Next
        If fProgressDialog IsNot Nothing Then
            fProgressDialog.Close()
            fProgressDialog = Nothing
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Starts the informer program found in the application's own directory, passing strMessage as
    ''' its command-line argument text.
    ''' </summary>
    Public Sub LaunchDPSInformer(ByVal strMessage As String)
        Dim strInformerPath As String
        On Error GoTo L0
        strInformerPath = fncClearEndSlash(My.Application.Info.DirectoryPath) & "\PublisherInformerSP.exe"
        If My.Computer.FileSystem.FileExists(strInformerPath) Then
            System.Diagnostics.Process.Start(strInformerPath, strMessage)
        Else
            MsgBox(strInformerPath & " does not exists")
        End If
        Exit Sub
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "LaunchDPSInformer")
    End Sub

    Public Sub subSendMessage(ByVal intMode As Integer)
        ' The mode number is converted to text, so 2 is passed as the argument "2".
        LaunchDPSInformer(intMode)
    End Sub

    ''' <summary>
    ''' Returns the item's HTML body with inline image links redirected to list attachment URLs,
    ''' followed by the part of the body after its head.
    ''' </summary>
    Public Function GetCaseBodyOptimizedForSharePoint(ByVal objSafeItem As Object, Optional ByVal strID As String = "") As String
        Dim strBody As String, strLink As String, strURL As String, strContentID As String, objAttach As Object
        'I am going to change the links for the embedded images from cid: to a URL link.

        On Error GoTo L0

        strBody = objSafeItem.HTMLBody
        For Each objAttach In objSafeItem.Attachments
            strContentID = ""
            ' The trimmed value of this field is treated as the attachment's content ID, and
            ' attachments without one are left out of the rewrite.
            strContentID = Trim(objAttach.Fields(&H3712001E))
            If strContentID <> "" Then
                If strID = "" Then
                    ' With no item ID, CASE_ID_CID fills the ID segment, e.g.
                    ' "<site>/Lists/<list>/Attachments/" & CASE_ID_CID & "/photo.png", while an ID
                    ' of "12" gives ".../Attachments/12/photo.png".
                    strURL = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & CASE_ID_CID & "/" & objAttach.filename
                Else
                    strURL = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & strID & "/" & objAttach.filename
                End If
                ' Every occurrence of "cid:" plus the content ID is replaced, so an image
                ' referenced twice is redirected in both places.
                strBody = Replace(strBody, "cid:" & strContentID, strURL)
            End If
        Next
        ' The original head is dropped and replaced by an empty one that has a blank title.
        Dim strFilteredBody As String = fncGetFilteredBodyForSP(strBody)
        If strFilteredBody <> "" Then
            strBody = "<html><head><title></title></head>" & strFilteredBody
        End If
        GetCaseBodyOptimizedForSharePoint = strBody

        Exit Function
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseData.GetCaseBodyOptimizedForSharePoint")
    End Function

    ''' <summary>
    ''' Returns the document from just after the first closing head tag, or the whole document if
    ''' there is none.
    ''' </summary>
    Public Function fncGetFilteredBodyForSP(ByVal strHTMLDoc As String) As String
        Dim strSearch As String
        Dim lngIndex As Long

        On Error GoTo L0

        ' The search runs on an uppercased copy so the tag is matched in any case, and the index
        ' is then applied to the original text.
        strSearch = UCase(strHTMLDoc)

        lngIndex = InStr(1, strSearch, "</HEAD>")
        If lngIndex = 0 Then 'HEAD is not closed.
            fncGetFilteredBodyForSP = strHTMLDoc
            Exit Function
        Else
            'HEAD seems to be closed save the body part of html.
            If lngIndex > 0 Then
                ' Adds 7, the length of "</HEAD>": in "<html><head></head><body>x" the tag starts
                ' at 13, so Mid from 20 returns "<body>x".
                lngIndex = lngIndex + 7
            End If
            strSearch = Mid(strHTMLDoc, lngIndex)
            fncGetFilteredBodyForSP = strSearch
        End If
        Exit Function

L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailConversation.fncGetFilteredBodyForSP")
    End Function

    ''' <summary>
    ''' Picks the configured-lists collection in objTeamSettings that matches the folder's default
    ''' item type; mail and post folders share one collection, and any other type returns Nothing.
    ''' </summary>
    Public Function GetCommonSharePointListsFolderType(ByVal oufFolder As Outlook.MAPIFolder) As TeamPublisherHelper.cConfiguredLists
        On Error GoTo L0
        Dim objConfiguredListsTemp As cConfiguredLists = Nothing

        Select Case oufFolder.DefaultItemType
            Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                objConfiguredListsTemp = mVariables.objTeamSettings.objConfiguredListsMail
            Case OlItemType.olAppointmentItem
                objConfiguredListsTemp = mVariables.objTeamSettings.objConfiguredListsAppointment
            Case OlItemType.olTaskItem
                objConfiguredListsTemp = mVariables.objTeamSettings.objConfiguredListsTask
            Case OlItemType.olJournalItem
                objConfiguredListsTemp = mVariables.objTeamSettings.objConfiguredListsJournal
            Case OlItemType.olContactItem
                objConfiguredListsTemp = mVariables.objTeamSettings.objConfiguredListsContact
        End Select
        GetCommonSharePointListsFolderType = objConfiguredListsTemp
        Exit Function
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Outlook.GetCommonSharePointListsFolderType")
    End Function

    ''' <summary>
    ''' Resolves a folder from its entry ID and store ID, and returns Nothing if no namespace is
    ''' available or the IDs cannot be resolved.
    ''' </summary>
    Public Function GetOutlookFolderFromStoreIDEntryID(ByVal StoreID As String, ByVal EntryID As String)
        On Error GoTo L0
        Dim oufFolder As Outlook.MAPIFolder

        ' The namespace is checked again afterwards, so the lookup only runs if subGetRootCurrent
        ' has left ounCurrNameSpace set.
        If ounCurrNameSpace Is Nothing Then
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
        End If

        If Not ounCurrNameSpace Is Nothing Then

            ' If the IDs cannot be resolved, oufFolder stays Nothing and the function returns
            ' Nothing.
            On Error Resume Next
            ' GetFolderFromID takes the entry ID first and the store ID second.
            oufFolder = ounCurrNameSpace.GetFolderFromID(EntryID, StoreID)
            Err.Clear()

            If Not oufFolder Is Nothing Then
                GetOutlookFolderFromStoreIDEntryID = oufFolder
            End If

        End If

        oufFolder = Nothing

        Exit Function
L0:
        Call modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetOutlookItemFromStoreIDEntryID")
    End Function

    ''' <summary>
    ''' Returns a display label for the folder's default item type; any type not listed leaves
    ''' strType as Nothing.
    ''' </summary>
    Public Function GetDefaultFolderTypeName(ByVal oufFolder As Outlook.MAPIFolder) As String
        Dim strType As String

        Select Case oufFolder.DefaultItemType
            Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                strType = "Mail or Post Items"
            Case OlItemType.olAppointmentItem
                strType = "Appointment Items"
            Case OlItemType.olTaskItem
                strType = "Task Items"
            Case OlItemType.olJournalItem
                strType = "Journal Items"
            Case OlItemType.olContactItem
                strType = "Contact Items"
        End Select

        GetDefaultFolderTypeName = strType

    End Function


    ''' <summary>
    ''' The order matters: the settings list is set up first, then its data is read, and only after
    ''' both succeed is it saved to the registry and True returned; otherwise the result stays
    ''' False.
    ''' </summary>
    Public Function SyncTeamSettingsFromSharePointList() As Boolean
        On Error GoTo L0
        
        showProgressDialog()
        If mVariables.objTeamSettings Is Nothing Then
            mVariables.objTeamSettings = New TeamPublisherHelper.cTeamSettings
        End If
        If mVariables.objTeamSettings.SetupSettingsDataList() Then
            If mVariables.objTeamSettings.ReadSettingsData() Then
                mVariables.objTeamSettings.SaveTeamSettingsToRegistry(False)
                SyncTeamSettingsFromSharePointList = True
            End If
        End If
        EndProgressDialog()
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.SyncTeamSettingsFromSharePointList")
        ' The progress dialog is closed on the error path as well as the normal one, so a failure
        ' does not leave it open.
        EndProgressDialog()
    End Function

    ''' <summary>
    ''' Nothing is shown while objMySettings is Nothing or HideProgressBar is nonzero, and an
    ''' existing dialog is reused.
    ''' </summary>
    Public Sub showProgressDialog()
        On Error GoTo L0
        If objMySettings Is Nothing Then
            Exit Sub
        ElseIf objMySettings.HideProgressBar = 0 Then
            If fProgressDialog Is Nothing Then
                fProgressDialog = New frmProgressDialog
            End If
            fProgressDialog.Show()
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "App.showProgressDialog")
    End Sub

    ''' <summary>
    ''' Escapes separators so the value can be stored inside delimited text: "a:b;c,d" becomes
    ''' "a_COLON_b_SCOLON_c_COMMA_d".
    ''' </summary>
    Public Function EncodeValue(ByVal strValue) As String
        On Error GoTo L0
        Dim strTemp As String

        strTemp = strValue
        strTemp = Replace(strTemp, ":", "_COLON_")
        strTemp = Replace(strTemp, ";", "_SCOLON_")
        strTemp = Replace(strTemp, ",", "_COMMA_")
        EncodeValue = strTemp
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.EncodeValue")
    End Function

    ''' <summary>
    ''' Reverses EncodeValue. Text that already held one of the three tokens before encoding also
    ''' decodes to punctuation, so a round trip is exact only without them.
    ''' </summary>
    Public Function DecodeValue(ByVal strValue) As String
        On Error GoTo L0
        Dim strTemp As String

        strTemp = strValue
        strTemp = Replace(strTemp, "_COLON_", ":")
        strTemp = Replace(strTemp, "_SCOLON_", ";")
        strTemp = Replace(strTemp, "_COMMA_", ",")
        DecodeValue = strTemp
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.DecodeValue")
    End Function

    ''' <summary>
    ''' A value that FromTeamTimeSheetDateFormat returns for empty or short input has year 1, so it
    ''' maps back to "" here and an empty date round-trips as empty.
    ''' </summary>
    Public Function SafeDateStringValue(ByVal dtDate As Date) As String
        If Year(dtDate) = 1899 Or Year(dtDate) = 4501 Or Year(dtDate) = 1 Then
            SafeDateStringValue = ""
        Else
            SafeDateStringValue = ToTeamTimeSheetDateFormat(dtDate)
        End If
    End Function

    ''' <summary>
    ''' The parts are not zero-padded, so month 3 and day 5 give "-3-5" rather than "-03-05";
    ''' FromTeamTimeSheetDateFormat reads either form.
    ''' </summary>
    Public Function ToTeamTimeSheetDateFormat(ByVal dtDate As Date) As String
        On Error GoTo L0
        Dim strDate As String

        strDate = Year(dtDate) & "-" & Month(dtDate) & "-" & DateAndTime.Day(dtDate)
        ToTeamTimeSheetDateFormat = strDate
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.ToTeamTimeSheetDateFormat")
    End Function

    Public Function FromTeamTimeSheetDateFormat(ByVal strDate As String) As Date
        On Error GoTo L0
        Dim vntDate
        If Trim(strDate) <> "" Then

            vntDate = Split(strDate, "-")
            ' At least three dash-separated parts are needed, and any parts after the third are
            ' ignored; empty or shorter input leaves the function's default Date.
            If UBound(vntDate) > 1 Then
                FromTeamTimeSheetDateFormat = DateSerial(vntDate(0), vntDate(1), vntDate(2))
            End If
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.FromTeamTimeSheetDateFormat")
    End Function

    ''' <summary>
    ''' Parses the same year-month-day text as FromTeamTimeSheetDateFormat, with the same result for
    ''' empty or short input.
    ''' </summary>
    Public Function GetDateFromString(ByVal strDate As String) As Date
        Return FromTeamTimeSheetDateFormat(strDate)
    End Function
End Module
