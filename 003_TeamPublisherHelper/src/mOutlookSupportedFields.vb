' Holds a lowercase lookup of Outlook item field names, plus three stateless lookups that describe
' fields: whether a name is a date field, the display name for a numeric type code, and the fixed
' choice values for a field. LoadSupportFields must run before dicSupportFields is read, because
' the dictionary starts empty and only that method fills it. The name-based lookups lower-case
' their input, so callers may pass any casing.
Option Strict Off
Option Explicit On
Public Module mOutlookSupportedFields
	
	
	''' <summary>
	''' LoadSupportFields parses this comma-separated list. The spacing around the commas is
	''' irregular and one name appears twice; the loader absorbs both by trimming each piece and
	''' skipping keys it already has.
	''' </summary>
	Private Const Outlook_Supported_fields As String = "ActualWork , AllDayEvent, AlternateRecipientAllowed, Anniversary, AssistantName, AssistantTelephoneNumber, AutoForwarded, BCC, BillingInformation, Birthday, Business2TelephoneNumber, BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode, BusinessAddressPostOfficeBox, BusinessAddressState, BusinessAddressStreet, BusinessFaxNumber, BusinessHomePage, BusinessTelephoneNumber, BusyStatus,CallbackTelephoneNumber, CardData, CarTelephoneNumber, Categories, cc, CheckSum, Children, Color, Companies, CompanyMainTelephoneNumber, CompanyName, Complete, ComputerNetworkName, ConferenceServerAllowExternal, ConferenceServerPassword, ContactAccount, ContactNames, ConversationIndex, ConversationTopic, CreationTime, CustomerID, DateCompleted, DeferredDeliveryTime, DelegationState, Delegator, DeleteAfterSubmit, Department, DLName, DueDate, Duration, Email1Address, Email1AddressType, Email1DisplayName, Email1EntryID, Email2Address, Email2AddressType, Email2DisplayName, Email2EntryID, Email3Address, Email3AddressType, Email3DisplayName, Email3EntryID, End, EntryID, ExpiryTime, FileAs, FirstName, FlagDueBy, FlagIcon, FlagRequest, FlagStatus, FTPSite, FullName, Gender, GovernmentIDNumber, HasPicture, Height, HidePaperClip, Hobby, Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode, HomeAddressPostOfficeBox, HomeAddressState, HomeAddressStreet, HomeFaxNumber, HomeTelephoneNumber, IMAddress, Importance, Initials, InternetFreeBusyAddress, ISDNNumber, IsOnlineMeeting, IsRecurring, IsRecurring, JobTitle, Journal, Language, LastModificationTime, LastName, Left, Location, MailingAddress, MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox, MailingAddressState, MailingAddressStreet, ManagerName, MeetingStatus, MeetingWorkspaceURL, MessageClass, MiddleName, Mileage, MobileTelephoneNumber, NetMeetingAutoStart, NetMeetingDocPathName, NetMeetingOrganizerAlias, NetMeetingServer, NetMeetingType, NetShowURL, NickName, NoAging, OfficeLocation, OptionalAttendees, Ordinal, OrganizationalIDNumber, Organizer, OriginatorDeliveryReportRequested, OtherAddress, OtherAddressCity, OtherAddressCountry, OtherAddressPostalCode, OtherAddressPostOfficeBox , OtherAddressState, OtherAddressStreet, OtherFaxNumber, OtherTelephoneNumber, Owner, Ownership, PagerNumber, PersonalHomePage, PrimaryTelephoneNumber, Profession, RadioTelephoneNumber, ReadReceiptRequested, ReceivedByEntryID, ReceivedByName, ReceivedOnBehalfOfEntryID, ReceivedOnBehalfOfName, ReceivedTime, RecipientReassignmentProhibited, ReferredBy, ReminderMinutesBeforeStart, ReminderOverrideDefault, ReminderPlaySound, ReminderSet, ReminderSoundFile, ReminderTime, ReplyRecipientNames, ReplyTime, RequiredAttendees, Resources, ResponseRequested, ResponseStatus, Role, SaveSentMessageFolder, SchedulePlusPriority, SelectedMailingAddress, SenderEmailAddress, SenderEmailType, SenderEntryID, SenderName, Sensitivity, Sent, SentOn, SentOnBehalfOfEmailAddress, SentOnBehalfOfEmailType, SentOnBehalfOfEntryID, SentOnBehalfOfName, Size, Spouse, Start, StartDate, Status, StatusOnCompletionRecipients, StatusUpdateRecipients, Subject, Submitted, Suffix, TeamTask, TelexNumber, Title, To, Top, TotalWork, TTYTDDTelephoneNumber, UnRead, User1, User2, User3, User4, VotingResponse, WebPage, Width, YomiCompanyName, YomiFirstName, YomiLastName"
	
	Private Const Outlook_Supported_fields_ORIGINAL As String = "ActualWork , AllDayEvent, AlternateRecipientAllowed, Anniversary, AssistantName, AssistantTelephoneNumber, AutoForwarded, BCC, BillingInformation, Birthday, Business2TelephoneNumber, BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode, BusinessAddressPostOfficeBox, BusinessAddressState, BusinessAddressStreet, BusinessFaxNumber, BusinessHomePage, BusinessTelephoneNumber, BusyStatus,CallbackTelephoneNumber, CardData, CarTelephoneNumber, Categories, cc, CheckSum, Children, Color, Companies, CompanyMainTelephoneNumber, CompanyName, Complete, ComputerNetworkName, ConferenceServerAllowExternal, ConferenceServerPassword, ContactAccount, ContactNames, ConversationIndex, ConversationTopic, CreationTime, CustomerID, DateCompleted, DeferredDeliveryTime, DelegationState, Delegator, DeleteAfterSubmit, Department, DLName, DueDate, Duration, Email1Address, Email1AddressType, Email1DisplayName, Email1EntryID, Email2Address, Email2AddressType, Email2DisplayName, Email2EntryID, Email3Address, Email3AddressType, Email3DisplayName, Email3EntryID, End, EndInEndTimeZone, EndUTC, EntryID, ExpiryTime, FileAs, FirstName, FlagDueBy, FlagIcon, FlagRequest, FlagStatus, FTPSite, FullName, Gender, GlobalAppointmentID, GovernmentIDNumber, HasPicture, Height, HidePaperClip, Hobby, Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode, HomeAddressPostOfficeBox, HomeAddressState, HomeAddressStreet, HomeFaxNumber, HomeTelephoneNumber, IMAddress, Importance, Initials, InternetCodepage, InternetFreeBusyAddress, ISDNNumber, IsOnlineMeeting, IsRecurring, IsRecurring, JobTitle, Journal, Language, LastModificationTime, LastName, Left, Location, MailingAddress, MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox, MailingAddressState, MailingAddressStreet, ManagerName, MeetingStatus, MeetingWorkspaceURL, MessageClass, MiddleName, Mileage, MobileTelephoneNumber, NetMeetingAutoStart, NetMeetingDocPathName, NetMeetingOrganizerAlias, NetMeetingServer, NetMeetingType, NetShowURL, NickName, NoAging, OfficeLocation, OptionalAttendees, Ordinal, OrganizationalIDNumber, Organizer, OriginatorDeliveryReportRequested, OtherAddress, OtherAddressCity, OtherAddressCountry, OtherAddressPostalCode, OtherAddressPostOfficeBox , OtherAddressState, OtherAddressStreet, OtherFaxNumber, OtherTelephoneNumber, OutlookInternalVersion, OutlookVersion, Owner, Ownership, PagerNumber, PersonalHomePage, PrimaryTelephoneNumber, Profession, RadioTelephoneNumber, ReadReceiptRequested, ReceivedByEntryID, ReceivedByName, ReceivedOnBehalfOfEntryID, ReceivedOnBehalfOfName, ReceivedTime, RecipientReassignmentProhibited, ReferredBy, ReminderMinutesBeforeStart, ReminderOverrideDefault, ReminderPlaySound, ReminderSet, ReminderSoundFile, ReminderTime, ReplyRecipientNames, ReplyTime, RequiredAttendees, Resources, ResponseRequested, ResponseStatus, Role, SaveSentMessageFolder, SchedulePlusPriority, SelectedMailingAddress, SenderEmailAddress, SenderEmailType, SenderEntryID, SenderName, Sensitivity, Sent, SentOn, SentOnBehalfOfEmailAddress, SentOnBehalfOfEmailType, SentOnBehalfOfEntryID, SentOnBehalfOfName, Size, Spouse, Start, StartDate, StartInStartTimeZone, StartUTC, Status, StatusOnCompletionRecipients, StatusUpdateRecipients, Subject, Submitted, Suffix, TeamTask, TelexNumber, Title, To, Top, TotalWork, TTYTDDTelephoneNumber, UnRead, User1, User2, User3, User4, VotingResponse, WebPage, Width, YomiCompanyName, YomiFirstName, YomiLastName"
	''' <summary>
	''' Key and value are the same lowercase, trimmed field name, so a lookup must lower-case its
	''' key first. For example, "Subject" is stored as key and value "subject".
	''' </summary>
	Public dicSupportFields As New Dictionary(Of String, String)
	
	''' <summary>
	''' Fills dicSupportFields from the list constant. It lower-cases the whole string, splits it on
	''' commas, trims each piece and adds the piece only if it is absent. The ContainsKey check
	''' stops Dictionary.Add from throwing on the repeated name, and it makes a second call add
	''' nothing.
	''' </summary>
	Public Sub LoadSupportFields()
		' Split's elements arrive through this Object variable, so each one is turned back into a
		' string with CStr before trimming.
		Dim sFields As Object
		
		On Error GoTo ErrorHandler
		
		' "BusyStatus,CallbackTelephoneNumber" has no space after its comma, and "ActualWork , "
		' has a space before it. After Trim the pieces become "busystatus",
		' "callbacktelephonenumber" and "actualwork".
		For Each sFields In Split(LCase(Outlook_Supported_fields), ",")
			If dicSupportFields.ContainsKey(Trim(CStr(sFields))) = False Then
				dicSupportFields.Add(Trim(CStr(sFields)), Trim(CStr(sFields)))
			End If
		Next sFields
		
		
		
		Exit Sub
ErrorHandler: 
		' A runtime error ends the loop and leaves whatever was already added in the dictionary.
		' Err's description and number, with Erl, go to subGlobalErrorHandler under this routine's
		' label.
		Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSupportFields.LoadSupportFields")
	End Sub
	''**
	' Function IsDateFieldOutlook
	'OBJECTIVE:   Tells if an Outlook field is a date field
	'ARGUMENTS :  strField - Name of the field
	'RETURNED VALUE: True or False
	'**
	Public Function IsDateFieldOutlookInternal(ByVal strField As String) As Boolean
		On Error GoTo ErrorHandler
		
		' Matching ignores case because of LCase. A name in no Case list leaves the Boolean result
		' at its default of False, so "Subject" gives False while "START" gives True.
		Select Case LCase(strField)
			Case "deferreddeliverytime", "expirytime"
				IsDateFieldOutlookInternal = True
			' The names here are checked directly and do not need to be in the supported list;
			' "endutc" and "startutc" match here even though LoadSupportFields never loads them.
			Case "end", "start", "endinendtimezone", "endutc", "replytime", "startinstarttimezone", "startutc"
				IsDateFieldOutlookInternal = True
			Case "datecompleted", "startdate", "duedate", "remindertime"
				IsDateFieldOutlookInternal = True
			Case "birthday"
				IsDateFieldOutlookInternal = True
		End Select
		Exit Function
ErrorHandler: 
		' When an error occurs, the result stays False and the error goes to
		' subGlobalErrorHandler.
		Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "modSupportFields.IsDateFieldOutlookInternal")
		
	End Function
	
	''' <summary>
	''' Maps a numeric field type code to its display name. Select Case takes the first matching
	''' Case, so GetDataType(12) gives "Percent". A code that matches no Case leaves the String
	''' result as Nothing, so callers should check for that.
	''' </summary>
	Public Function GetDataType(ByVal intCode As Long) As String
		Select Case intCode
			Case 14
				GetDataType = "Currency"
			Case 5
				GetDataType = "Date/Time"
			Case 7
				GetDataType = "Duration"
			Case 18
				GetDataType = "Formula"
			Case 11
				GetDataType = "Keywords"
			Case 3
				GetDataType = "Numeric"
			Case 0
				GetDataType = "Outlook Internal"
			Case 12
				GetDataType = "Percent"
			Case 1
				GetDataType = "Text"
			Case 6
				GetDataType = "Yes/No"
			Case 19
				GetDataType = "Combination"
			' These two mappings use cOutlookField.TypeConstants members rather than literals. If
			' either value equals a code listed above, the earlier Case wins and this branch is
			' never reached.
			Case cOutlookField.TypeConstants.MultiLineText
				GetDataType = "Note"
			Case cOutlookField.TypeConstants.Choice
				GetDataType = "Choice"
			Case 20
				GetDataType = "Integer"
		End Select
	End Function
	
	''' <summary>
	''' Returns a zero-based String array of the display choices for a fixed set of field names,
	''' matched case-insensitively. For example, "FlagStatus" gives three items with "Complete" at
	''' index 0.
	''' </summary>
	Public Function GetChoiceList(ByVal strOutlookField As String) As Object
		
		Select Case LCase(strOutlookField)
			Case "importance"
				GetChoiceList = Split("Normal|High|Low", "|")
			Case "flagstatus"
				GetChoiceList = Split("Complete|Marked|None", "|")
			Case "flagicon"
				GetChoiceList = Split("Purple|Orange|Green|Yellow|Blue|Red|None", "|")
			Case "sensitivity"
				GetChoiceList = Split("Personal|Private|Confidential|Normal", "|")
			Case "bodyformat"
				GetChoiceList = Split("Plain|HTML|Rich Text|Unspecified", "|")
			Case "busystatus"
				GetChoiceList = Split("Tentative|Busy|Out of Office|Free", "|")
			Case "downloadstate"
				GetChoiceList = Split("Full Item|Header Only", "|")
			Case "status"
				' Each list is split on the pipe character, so a choice that contains a space,
				' such as "Not Started", stays a single item.
				GetChoiceList = Split("In Progress|Completed|Waiting|Deferred|Not Started", "|")
			Case "meetingstatus"
				GetChoiceList = Split("Meeting|Received|Canceled|Non-Meeting", "|")
			Case "netmeetingtype"
				GetChoiceList = Split("Net Show|Exchange Conferencing|Net Meeting", "|")
			Case "gender"
				GetChoiceList = Split("Female|Male|Unspecified", "|")
			Case "selectedmailingaddress"
				GetChoiceList = Split("Home|Business|Other|None", "|")
			Case "delegationstate"
				GetChoiceList = Split("Delegation Unknown|Delegation Accepted|Delegation Declined|Not Delegated", "|")
			Case "ownership"
				GetChoiceList = Split("Delegated Task|Own Task|New Task", "|")
			Case "responsestatus"
				GetChoiceList = Split("Organized|Tentative|Accepted|Declined|Not Responded|None", "|")
			Case "recurrencestate"
				GetChoiceList = Split("Appointment Occurrence|Appointment Master|Appointment Exception|Appointment Not Recurring|None", "|")
			' Any unlisted name shows a modal message with that name instead of raising an error.
			' No value is assigned, so the Object result stays Nothing and callers must check it
			' before indexing.
			Case Else
				MsgBox("strOutlookField:" & strOutlookField)
		End Select
		
	End Function
End Module
