' Loads the add-in's general settings from the registry and answers which configured list applies
' to a key. ReadGeneralSettings is the entry point: it rebuilds the five per-item-type lists and
' one folder-level list from serialized strings, fills the date/time formats, then reads the
' integer option flags. The lookup functions read the lists it built, so they assume
' ReadGeneralSettings has already run. The per-item-type lookup picks its list from the current
' Outlook folder type, while the folder-level lookup always uses objConfiguredLists.
Imports TeamPublisherHelper.mCommonCodes

Public Class cGlobalSettings
    ''' <summary>
    ''' The option flags are integer switches read from the registry; each starts at 0 and keeps
    ''' that value until ReadGeneralSettings reads a stored value.
    ''' </summary>
    Public intAllowUpdateToExistingSharePointItem As Integer = 0
    Public intRetainAttachmentsInSharePoint As Integer = 0
    Public intRemoveAttachmentsFromOutlook As Integer = 0
    Public intUploadOutlookItemAsMSG As Integer = 0
    Public intRetainImagesInSharePoint As Integer = 0
    Public intEmbedSharePointURLToOutlook As Integer = 0
    Public intDeleteSharePointItemWhenOutlookItemIsDeleted As Integer = 0
    Public intDeleteOutlookItem As Integer = 0
    Public intAutoSyncSettingsAtOutlookStartup As Integer = 0
    Public OpenPublishedItemInWebBrowser As Integer
    Public HideProgressBar As Integer
    ''' <summary>
    ''' Registry key passed to every read in ReadGeneralSettings, so it must be set before that
    ''' method is called.
    ''' </summary>
    Public DefaultRegistryKey As String

    Public strDateFormat As String
    Public strTimeFormat As String
    Public strDateTimeFormat As String

    Public objConfiguredListsMail As cConfiguredLists
    Public objConfiguredListsAppointment As cConfiguredLists
    Public objConfiguredListsTask As cConfiguredLists
    Public objConfiguredListsJournal As cConfiguredLists
    Public objConfiguredListsContact As cConfiguredLists
    Public objConfiguredLists As cConfiguredLists

    ''' <summary>
    ''' Builds the format strings from the current culture's short patterns; for example, en-US
    ''' gives "M/d/yyyy" and "h:mm tt", so strDateTimeFormat becomes "M/d/yyyy h:mm tt".
    ''' </summary>
    Sub GetDateTimeFormat()
        On Error GoTo L0
        strDateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        ' A culture with an empty pattern falls back to a fixed US-style pattern, so the combined
        ' format never has an empty part.
        If strDateFormat = "" Then strDateFormat = "M/d/yyyy"
        strTimeFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        If strTimeFormat = "" Then strTimeFormat = "h:mm:ss tt"
        strDateTimeFormat = strDateFormat & " " & strTimeFormat
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Global.GetDateTimeFormat")
    End Sub
    Sub ReadGeneralSettings()
        ' Each list object is created before the registry is read, so a missing or empty setting
        ' leaves an empty list rather than Nothing, and the lookups below can query it.
        objConfiguredListsMail = New cConfiguredLists
        Dim ConfiguredListsMail As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredListsMail")
        If ConfiguredListsMail <> "" Then
            objConfiguredListsMail.FromString(ConfiguredListsMail)
        End If

        objConfiguredListsAppointment = New cConfiguredLists
        Dim ConfiguredListsAppointment As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredListsAppointment")
        If ConfiguredListsAppointment <> "" Then
            objConfiguredListsAppointment.FromString(ConfiguredListsAppointment)
        End If

        objConfiguredListsTask = New cConfiguredLists
        Dim ConfiguredListsTask As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredListsTask")
        If ConfiguredListsTask <> "" Then
            objConfiguredListsTask.FromString(ConfiguredListsTask)
        End If

        objConfiguredListsJournal = New cConfiguredLists
        Dim ConfiguredListsJournal As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredListsJournal")
        If ConfiguredListsJournal <> "" Then
            objConfiguredListsJournal.FromString(ConfiguredListsJournal)
        End If

        objConfiguredListsContact = New cConfiguredLists
        Dim ConfiguredListsContact As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredListsContact")
        If ConfiguredListsContact <> "" Then
            objConfiguredListsContact.FromString(ConfiguredListsContact)
        End If

        Dim ConfiguredLists As String = ReadSettingFromRegistry(DefaultRegistryKey, "ConfiguredLists")
        objConfiguredLists = New cConfiguredLists
        ' The folder-level list has blnFolderOnlyMode set before any parsing, and keeps it even
        ' when nothing is stored.
        objConfiguredLists.blnFolderOnlyMode = True
        If ConfiguredLists <> "" Then
            objConfiguredLists.FromString(ConfiguredLists)
        End If

        GetDateTimeFormat()

        ' From here a failing registry read or conversion is skipped and the flag keeps its
        ' previous value, so one bad entry does not stop the remaining reads.
        On Error Resume Next
        intAllowUpdateToExistingSharePointItem = ReadSettingFromRegistry(DefaultRegistryKey, "intAllowUpdateToExistingSharePointItem", 0)
        intRetainAttachmentsInSharePoint = ReadSettingFromRegistry(DefaultRegistryKey, "intRetainAttachmentsInSharePoint", 0)
        intRemoveAttachmentsFromOutlook = ReadSettingFromRegistry(DefaultRegistryKey, "intRemoveAttachmentsFromOutlook", 0)
        intUploadOutlookItemAsMSG = ReadSettingFromRegistry(DefaultRegistryKey, "intUploadOutlookItemAsMSG", 0)
        intRetainImagesInSharePoint = ReadSettingFromRegistry(DefaultRegistryKey, "intRetainImagesInSharePoint", 0)
        intEmbedSharePointURLToOutlook = ReadSettingFromRegistry(DefaultRegistryKey, "intEmbedSharePointURLToOutlook", 0)
        intDeleteSharePointItemWhenOutlookItemIsDeleted = ReadSettingFromRegistry(DefaultRegistryKey, "intDeleteSharePointItemWhenOutlookItemIsDeleted", 0)
        intDeleteOutlookItem = ReadSettingFromRegistry(DefaultRegistryKey, "intDeleteOutlookItem", 0)
        intAutoSyncSettingsAtOutlookStartup = ReadSettingFromRegistry(DefaultRegistryKey, "intAutoSyncSettingsAtOutlookStartup", 0)

        OpenPublishedItemInWebBrowser = ReadSettingFromRegistry(DefaultRegistryKey, "OpenPublishedItemInWebBrowser", 0)
        ' The registry value name carries the "int" prefix even though the field does not.
        HideProgressBar = ReadSettingFromRegistry(DefaultRegistryKey, "intHideProgressBar", 0)
        Exit Sub
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ReadGeneralSettings")
    End Sub
    ''' <summary>
    ''' Returns Nothing when the key is absent; objLists must already exist, which
    ''' ReadGeneralSettings ensures.
    ''' </summary>
    Private Function GetConfigureObjectFromDictionary(ByVal strKey As String, ByVal objLists As cConfiguredLists) As cConfiguredList
        Dim objList As cConfiguredList = Nothing
        If objLists.DicList.ContainsKey(strKey) Then
            objList = objLists.DicList.Item(strKey)
        End If
        Return objList
    End Function
    ''' <summary>
    ''' Chooses the list by the current Outlook folder type; for example, in a task folder the key
    ''' is looked up only in objConfiguredListsTask. Any folder type not handled here, or an error,
    ''' yields Nothing.
    ''' </summary>
    Public Function GetCommonConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        On Error GoTo L0
        Dim objList As cConfiguredList = Nothing
        Select Case GetOutlookFolderType()
            Case enDefaultFolderMode.MailFolder
                objList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsMail)
            Case enDefaultFolderMode.AppointmentFolder
                objList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsAppointment)
            Case enDefaultFolderMode.TaskFolder
                objList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsTask)
            Case enDefaultFolderMode.JournalFolder
                objList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsJournal)
            Case enDefaultFolderMode.ContactFolder
                objList = GetConfigureObjectFromDictionary(strKey, objConfiguredListsContact)
        End Select
        Return objList
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ClientSettings.GetCommonConfigureListFromKey")
    End Function

    ''' <summary>
    ''' Ignores the folder type and always looks the key up in the folder-level list.
    ''' </summary>
    Public Function GetConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        On Error GoTo L0
        Return GetConfigureObjectFromDictionary(strKey, objConfiguredLists)
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "TeamSettings.GetCommonConfigureListFromKey")
    End Function

End Class
