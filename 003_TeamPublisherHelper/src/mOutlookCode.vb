Imports Microsoft.Office.Interop

''' <summary>
''' The link to Outlook: the application and its MAPI namespace, the folder the add-in named, the
''' Redemption safe items that read bodies and attachments, and the user-defined fields that record
''' where an item was published.
''' </summary>
Public Module mOutlookCode

    Public oua As Outlook.Application
    Public ounCurrNameSpace As Outlook.NameSpace
    ' The Redemption item reused to read bodies.
    Private objSafeMailItem As Object

    ''' <summary>
    ''' Attaches to a running Outlook, or starts one. The default folder the callers name plays no
    ''' part in attaching.
    ''' </summary>
    Public Sub subGetOutlook(ByVal olFolder As Outlook.OlDefaultFolders)
        On Error Resume Next
        If oua Is Nothing Then
            oua = GetObject(, "Outlook.Application")
        End If
        Err.Clear()

        On Error GoTo L0
        If oua Is Nothing Then
            oua = CreateObject("Outlook.Application")
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.subGetOutlook")
    End Sub

    ''' <summary>
    ''' Sets oua and its MAPI namespace ounCurrNameSpace; both stay Nothing without Outlook.
    ''' </summary>
    Public Sub subGetRootCurrent(ByVal olFolder As Outlook.OlDefaultFolders)
        On Error GoTo L0
        subGetOutlook(olFolder)
        If Not oua Is Nothing Then
            ounCurrNameSpace = oua.GetNamespace("MAPI")
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.subGetRootCurrent")
    End Sub

    ''' <summary>
    ''' For the error report; "" without Outlook, as it runs inside the error handler.
    ''' </summary>
    Public Function OutlookVersion() As String
        On Error Resume Next
        OutlookVersion = ""
        OutlookVersion = oua.Version
        Err.Clear()
    End Function

    ''' <summary>
    ''' The item type to work with: the one chosen in fChooseCommonLists (DefaultFolderMode) once
    ''' chosen, otherwise that of the folder the add-in named (RootFolderEntryID/RootFolderStoreID).
    ''' 0 when neither is known.
    ''' </summary>
    Public Function GetOutlookFolderType() As enDefaultFolderMode
        On Error GoTo L0
        Dim oufFolder As Outlook.MAPIFolder

        If DefaultFolderMode <> 0 Then
            GetOutlookFolderType = DefaultFolderMode
            Exit Function
        End If

        oufFolder = GetOutlookFolderFromStoreIDEntryID(RootFolderStoreID, RootFolderEntryID)
        If Not oufFolder Is Nothing Then
            Select Case oufFolder.DefaultItemType
                Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                    GetOutlookFolderType = enDefaultFolderMode.MailFolder
                Case Outlook.OlItemType.olAppointmentItem
                    GetOutlookFolderType = enDefaultFolderMode.AppointmentFolder
                Case Outlook.OlItemType.olTaskItem
                    GetOutlookFolderType = enDefaultFolderMode.TaskFolder
                Case Outlook.OlItemType.olJournalItem
                    GetOutlookFolderType = enDefaultFolderMode.JournalFolder
                Case Outlook.OlItemType.olContactItem
                    GetOutlookFolderType = enDefaultFolderMode.ContactFolder
            End Select
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetOutlookFolderType")
    End Function

    ''' <summary>
    ''' The folder of a FolderPath such as "\\Mailbox\Inbox\Cases", or Nothing when there is none.
    ''' blnFlag is False at every caller and changes nothing.
    ''' </summary>
    Public Function funcFolderFromPath(ByVal strFolderPath As String, ByVal blnFlag As Boolean) As Outlook.MAPIFolder
        On Error GoTo L0
        Dim oufFolder As Outlook.MAPIFolder = Nothing
        Dim aryFolders() As String
        Dim intIndex As Integer

        If ounCurrNameSpace Is Nothing Then
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
        End If

        ' The store's root folder first, then one subfolder per name; a missing name leaves Nothing.
        aryFolders = Split(Mid(strFolderPath, 3), "\")
        On Error Resume Next
        oufFolder = ounCurrNameSpace.Folders(aryFolders(0))
        For intIndex = 1 To UBound(aryFolders)
            If oufFolder Is Nothing Then Exit For
            Dim oufParent As Outlook.MAPIFolder = oufFolder
            oufFolder = Nothing
            oufFolder = oufParent.Folders(aryFolders(intIndex))
        Next
        Err.Clear()

        funcFolderFromPath = oufFolder
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.funcFolderFromPath")
    End Function

    ''' <summary>
    ''' Outlook's folder picker; Nothing on Cancel. The owner form is hidden by the caller.
    ''' </summary>
    Public Function funcPickOutlookFolder(ByVal frmOwner As Form) As Outlook.MAPIFolder
        On Error GoTo L0
        If ounCurrNameSpace Is Nothing Then
            subGetRootCurrent(Outlook.OlDefaultFolders.olFolderCalendar)
        End If

        funcPickOutlookFolder = ounCurrNameSpace.PickFolder()
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.funcPickOutlookFolder")
    End Function

    ''' <summary>
    ''' Creates the Redemption item that reads bodies; True when Redemption is there.
    ''' </summary>
    Public Function funcStartRedemption() As Boolean
        On Error GoTo L0
        objSafeMailItem = CreateObject("Redemption.SafeMailItem")
        funcStartRedemption = True
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.funcStartRedemption")
    End Function

    ''' <summary>
    ''' The name of the user whose mailbox is open.
    ''' </summary>
    Public Function funcMailboxName() As String
        On Error GoTo L0
        funcMailboxName = ounCurrNameSpace.CurrentUser.Name
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.funcMailboxName")
    End Function

    ''' <summary>
    ''' A Redemption safe item over the Outlook item, or Nothing when none can be made; changes made
    ''' through it (deleted attachments) are the item's.
    ''' </summary>
    Public Function GetSafeObject(ByVal objItem As Object) As Object
        Dim objSafe As Object = Nothing

        On Error Resume Next
        If Not objItem Is Nothing Then
            objSafe = CreateObject("Redemption.SafeMailItem")
            objSafe.Item = objItem
        End If
        If Err.Number <> 0 Then
            objSafe = Nothing
        End If
        Err.Clear()

        GetSafeObject = objSafe
    End Function

    ''' <summary>
    ''' The item's body read through Redemption: the plain text when blnPlain, else the HTML.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItem(ByVal objItem As Object, ByVal blnPlain As Boolean) As String
        On Error GoTo L0
        If objSafeMailItem Is Nothing Then
            funcStartRedemption()
        End If

        objSafeMailItem.Item = objItem
        If blnPlain Then
            GetSafeBodyFromOutlookItem = objSafeMailItem.Body
        Else
            GetSafeBodyFromOutlookItem = objSafeMailItem.HTMLBody
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetSafeBodyFromOutlookItem")
    End Function

    ''' <summary>
    ''' Writes a user-defined field of the item (saved with the item's next Save). A missing field is
    ''' added when blnCreate; blnAddToFolder also lists it among the folder's fields. The callers
    ''' pass vbString, so the field is a text field.
    ''' </summary>
    Public Sub subSetUserDefinedFieldValue(ByVal objItem As Object, ByVal strFieldName As String, ByVal strValue As String, ByVal intType As Integer, ByVal blnAddToFolder As Boolean, ByVal blnCreate As Boolean)
        On Error GoTo L0
        Dim objProperty As Object

        objProperty = objItem.UserProperties.Find(strFieldName)
        If objProperty Is Nothing And blnCreate Then
            objProperty = objItem.UserProperties.Add(strFieldName, Outlook.OlUserPropertyType.olText, blnAddToFolder)
        End If
        If Not objProperty Is Nothing Then
            objProperty.Value = strValue
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.subSetUserDefinedFieldValue")
    End Sub

    ''' <summary>
    ''' A user-defined field of the item as text; "" when the item has no such field.
    ''' </summary>
    Public Function GetFieldValueFromItem(ByVal objItem As Object, ByVal strFieldName As String, ByVal intType As Integer) As String
        On Error GoTo L0
        Dim objProperty As Object

        GetFieldValueFromItem = ""
        objProperty = objItem.UserProperties.Find(strFieldName)
        If Not objProperty Is Nothing Then
            GetFieldValueFromItem = CStr(objProperty.Value)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mOutlookCode.GetFieldValueFromItem")
    End Function

End Module
