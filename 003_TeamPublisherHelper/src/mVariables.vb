''' <summary>
''' State shared by the Helper, the Client and the Admin: the settings objects, the folder and list
''' that the Outlook add-in named, the open dialogs, and the keys under which lists are stored.
''' </summary>
Public Module mVariables

    Public APP_CODE As String
    ' Registry section of the per-user settings; "" is the application key itself.
    Public DefaultRegistryKey As String = ""

    Public objMySettings As cMySettings
    Public objTeamSettings As cTeamSettings
    Public objUISettings As cUISettings
    Public objClientSettings As cGlobalSettings
    Public objSelectedConfigureList As cConfiguredList
    Public objSharePoint As cSharePointConnection
    Public objSettingsDataSharePoint As cSharePointConnection
    Public CommonConfiguredLists As cConfiguredLists

    ' The folder passed on the command line.
    Public strRootFolderPath As String = ""
    Public RootFolderStoreID As String = ""
    Public RootFolderEntryID As String = ""
    ' "NEW", a list key, or "" when a chooser is cancelled.
    Public SelectedKey As String = ""
    Public strUserName As String = ""
    Public blnSkipBatchProcessing As Boolean = False
    Public blnDisconnectedNetworkMessageDisplayed As Boolean = False
    ' The item type chosen in fChooseCommonLists; 0 until a type is chosen there.
    Public DefaultFolderMode As enDefaultFolderMode

    Public fList As fChooseLists
    Public fChooseList As fChooseSharePointList
    Public fMappingDialog As fMappings
    Public fCommonList As fChooseCommonLists
    Public fCommonMappingDialog As fCommonMappings
    Public fProgressDialog As frmProgressDialog

    ' The first field of the Client's command line.
    Public Enum enActionMode
        efActionCreate = 1
        efActionUpdate = 2
        efActionDelete = 3
        efActionPublishWholeFolder = 4
    End Enum

    Public Enum enDefaultFolderMode
        MailFolder = 1
        AppointmentFolder = 2
        TaskFolder = 3
        JournalFolder = 4
        ContactFolder = 5
    End Enum

    ' Messages for PublisherInformerSP.exe.
    Public Enum enRefreshType
        RefreshAddInState = 0
    End Enum

    ' The values of cConfiguredList.strFormType.
    Public Enum FormType
        FirstItemInFolder = 0
        DefaultForm = 1
        CustomForm = 2
    End Enum

    ''' <summary>
    ''' True when the machine has a network connection, so an access denied means wrong
    ''' credentials rather than an unreachable site.
    ''' </summary>
    Public ReadOnly Property IsOutsideNetworkAvailable() As Boolean
        Get
            Return My.Computer.Network.IsAvailable
        End Get
    End Property

    ''' <summary>
    ''' "True" for a nonzero value, else "False", as the mapping grids show them.
    ''' </summary>
    Public Function GetBoolean(ByVal intValue As Integer) As String
        If intValue <> 0 Then
            GetBoolean = "True"
        Else
            GetBoolean = "False"
        End If
    End Function

    ''' <summary>
    ''' Key of a common (per item type) configured list.
    ''' </summary>
    Public Function GetKeyName(ByVal ListSiteURL As String, ByVal ListName As String) As String
        GetKeyName = ListSiteURL & "/" & ListName
    End Function

    ''' <summary>
    ''' Key of a configured list of one Outlook folder: the folder's EntryID in front of the list key.
    ''' </summary>
    Public Function GetKeyNameFolder(ByVal EntryID As String, ByVal ListSiteURL As String, ByVal ListName As String) As String
        GetKeyNameFolder = EntryID & "/" & GetKeyName(ListSiteURL, ListName)
    End Function

End Module
