''' <summary>
''' Keeps a set of configured lists keyed by name, loads them from a delimited settings string,
''' writes them back in the same format, and fills a ListView with them. Records are separated by
''' "#SEP#" and fields by "|", in one fixed nine-field order that FromString reads and
''' ToStringValues writes. An entry with a non-empty EntryID is folder-specific and is keyed with
''' mVariables.GetKeyNameFolder; any other entry is keyed with mVariables.GetKeyName. ToListView
''' stores that same key in each row's Tag, so a row can be matched back to its DicList entry.
''' </summary>
Public Class cConfiguredList
    Public EntryID As String
    Public strFolderPath As String
    Public strMessageClass As String
    Public strFormType As String
    Public strMailPostType As String
    Public ListSiteURL As String
    Public ListName As String
    Public ListGUID As String
    Public strFields As String
    Public Mappings As cMappings
    Public blnFolderSpecific As Boolean
End Class

Public Class cConfiguredLists
    ''' <summary>
    ''' Dictionary of configured lists by key
    ''' </summary>
    Public DicList As New Dictionary(Of String, cConfiguredList)
    ''' <summary>
    ''' When True, ToListView shows only entries whose trimmed EntryID equals the trimmed
    ''' mVariables.RootFolderEntryID.
    ''' </summary>
    Public blnFolderOnlyMode As Boolean = False
    ''' <summary>
    ''' Adds all items in List view
    ''' </summary>
    Public Sub ToListView(ByRef lv As System.Windows.Forms.ListView)
        On Error GoTo ErrorHandler

        Dim ItemToAdd As System.Windows.Forms.ListViewItem
        Dim OneConfiguredList As cConfiguredList
        Dim blnAddItem As Boolean = True

        ' The view is cleared before the empty check, so an empty dictionary still leaves an empty
        ' view.
        lv.Items.Clear()

        If DicList.Count = 0 Then Exit Sub

        For Each OneConfiguredList In DicList.Values
            blnAddItem = True
            If (blnFolderOnlyMode) Then
                If (Trim(OneConfiguredList.EntryID) <> Trim(mVariables.RootFolderEntryID)) Then
                    blnAddItem = False
                End If
            End If
            If (blnAddItem) Then
                ItemToAdd = lv.Items.Add(OneConfiguredList.ListName)
                ItemToAdd.SubItems.Add(OneConfiguredList.ListSiteURL)
                If (OneConfiguredList.blnFolderSpecific = False) Then
                    ' The Tag is built the same way as the DicList key in FromString, so a
                    ' selected row's Tag looks up its entry directly.
                    ItemToAdd.Tag = mVariables.GetKeyName(OneConfiguredList.ListSiteURL, OneConfiguredList.ListName)
                Else
                    ItemToAdd.Tag = mVariables.GetKeyNameFolder(OneConfiguredList.EntryID, OneConfiguredList.ListSiteURL, OneConfiguredList.ListName)
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.ToListView")
    End Sub

    ''' <summary>
    ''' Adds to DicList without clearing it, so repeated calls merge entries. A record with fewer
    ''' than nine "|" parts fails on the array index, and the error handler then ends the sub, so
    ''' later records are skipped while earlier ones stay loaded.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
        On Error GoTo ErrorHandler
        Dim OneList As cConfiguredList
        Dim OneConfiguredList As Object
        Dim strKey As String
        For Each OneConfiguredList In Split(StringToParse, "#SEP#")
            Dim arr As Object
            arr = Split(OneConfiguredList, "|")
            OneList = New cConfiguredList
            With OneList
                .blnFolderSpecific = False
                .EntryID = arr(0)
                .strFolderPath = arr(1)
                .strMessageClass = arr(2)
                .strMailPostType = arr(3)
                .strFormType = arr(4)
                .ListSiteURL = arr(5)
                .ListName = arr(6)
                .ListGUID = arr(7)
                .strFields = arr(8)

                ' An empty mail/post type or form type defaults to "0", so a stored empty value
                ' comes back as "0" after a save.
                If (.strMailPostType = "") Then
                    .strMailPostType = "0"
                End If
                If (.strFormType = "") Then
                    .strFormType = "0"
                End If
                ' A non-empty EntryID alone marks the entry folder-specific, which selects the
                ' three-part folder key below.
                If (.EntryID <> "") Then
                    .blnFolderSpecific = True
                End If
                If (.blnFolderSpecific) Then
                    strKey = mVariables.GetKeyNameFolder(.EntryID, .ListSiteURL, .ListName)
                Else
                    strKey = mVariables.GetKeyName(.ListSiteURL, .ListName)
                End If
                .Mappings = New cMappings
                ' Mappings is rebuilt from the field text, and ToStringValues regenerates
                ' strFields from Mappings, so later edits must go through Mappings to be saved.
                .Mappings.FromString(.strFields)
            End With
            ' On a duplicate key the first record wins and later ones are dropped.
            If Not (DicList.ContainsKey(strKey)) Then
                DicList.Add(strKey, OneList)
            End If
        Next
        OneList = Nothing
        Exit Sub
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.SetString")

    End Sub

    ''' <summary>
    ''' Generates a string of the configured lists
    ''' </summary>
    Public Function ToStringValues() As String
        ' Writes fields in the same order FromString reads them, without escaping, so a value
        ' containing "|" or "#SEP#" would split differently when read back.
        Dim tmpConfig As cConfiguredList
        Dim strValue As String = ""
        Dim strCombined As String = ""
        On Error GoTo ErrorHandler
        If (DicList.Count > 0) Then
            For Each tmpConfig In DicList.Values
                If Not (tmpConfig Is Nothing) Then
                    With tmpConfig
                        .strFields = .Mappings.ToStringText
                        strValue = .EntryID & "|"
                        strValue = strValue & .strFolderPath & "|"
                        strValue = strValue & .strMessageClass & "|"
                        strValue = strValue & .strMailPostType & "|"
                        strValue = strValue & .strFormType & "|"
                        strValue = strValue & .ListSiteURL & "|"
                        strValue = strValue & .ListName & "|"
                        strValue = strValue & .ListGUID & "|"
                        strValue = strValue & .strFields
                    End With
                    ' The separator goes only between records, so three entries give two "#SEP#"
                    ' markers and an empty dictionary gives "".
                    If (strCombined <> "") Then
                        strCombined = strCombined & "#SEP#" & strValue
                    Else
                        strCombined = strValue
                    End If
                End If
            Next
        End If
        ToStringValues = strCombined
        tmpConfig = Nothing
        Exit Function
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ConfiguredLists.ToString")
    End Function

End Class
