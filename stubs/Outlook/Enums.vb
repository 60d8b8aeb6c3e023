' Stand-in for Microsoft Outlook's interop assembly (Microsoft.Office.Interop.Outlook): the enums,
' with only the values the project uses and the numbers it relies on.

Public Enum OlDefaultFolders
    olFolderInbox = 6
    olFolderCalendar = 9
    olFolderContacts = 10
    olFolderJournal = 11
    olFolderTasks = 13
End Enum

Public Enum OlItemType
    olMailItem = 0
    olAppointmentItem = 1
    olContactItem = 2
    olTaskItem = 3
    olJournalItem = 4
    olPostItem = 6
End Enum

' The numbers are stored by the mapping grids and decoded by mOutlookSupportedFields.GetDataType.
Public Enum OlUserPropertyType
    olOutlookInternal = 0
    olText = 1
    olNumber = 3
    olDateTime = 5
    olYesNo = 6
End Enum

Public Enum OlSaveAsType
    olMSG = 3
End Enum

Public Enum OlInspectorClose
    olDiscard = 1
End Enum
