' Wraps the SharePoint SOAP web services for lists, webs and user groups against one site held in
' ServerPath. Each Connect method normalizes ServerPath and loads saved credentials when the
' shared UserName is empty. It then repeats a probe call; on error 5 it shows the login dialog and
' retries with whatever UserName and Password the dialog leaves, and after a success it saves the
' credentials when RememberCredential is set. The list and field methods target the list by
' ListGUID, falling back to ListName when the GUID is empty, and several of them set objSOAPLists
' to Nothing first so the connection is rebuilt against the current ServerPath. Failures that
' escape the local checks go to subGlobalErrorHandler with a method tag.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Xml


''' <summary>
''' Holds one site connection per instance; callers set ServerPath, and ListGUID or ListName, before
''' calling the list methods.
''' </summary>
Public Class cSharePointConnection
    ''' <summary>
    ''' Created by ConnectLists and Nothing until then; a Nothing value is what makes GetListInfo,
    ''' GetListItems, AddSettingItem and UpdateListItems connect on demand. The schema update
    ''' methods and AddSingleField use it without that check, so they need an earlier connect.
    ''' </summary>
    Public objSOAPLists As ListService.Lists
    ''' <summary>
    ''' Created by ConnectWebs; GetAllSites sets it back to Nothing to force a fresh ConnectWebs,
    ''' and with it a new login prompt, when the credentials are refused.
    ''' </summary>
    Public objSOAPWebs As WebsService.Webs
    ''' <summary>
    ''' Only ConnectUser creates and uses this proxy.
    ''' </summary>
    Public objSOAPUserGroup As UsersService.UserGroup
    ''' <summary>
    ''' Base site URL; SetValidServerURL rewrites it in place, and each endpoint URL is built by
    ''' appending "_vti_bin/..." directly, so the trailing slash it guarantees is required.
    ''' GetAllLists overwrites it with the site it is asked about.
    ''' </summary>
    Public ServerPath As String
    Public ListName As String
    ''' <summary>
    ''' When non-empty this identifies the list for the list operations and ListName is used only
    ''' when it is empty; SettingsListExists and AddList use ListName alone.
    ''' </summary>
    Public ListGUID As String
    ''' <summary>
    ''' Copied from the active proxy's UserAgent at the end of ConnectLists and ConnectWebs.
    ''' </summary>
    Private strUserAgent As String

    Private Sub SetValidServerURL()
        'Rule to check for valid server url
        'It shouls end with "/" character
        'It should start with http:// character
        'Check if web url end with "/" character
        If Right(ServerPath, 1) <> "/" Then
            ServerPath = ServerPath & "/"
        End If
        'convert Url to lowercase characters
        ServerPath = LCase(ServerPath)

        'Check for illegal propotocol
        If Len(ServerPath) < 2 Then
            'If the url is only the "/" added above, return
            Exit Sub
        End If

        If Not (Left(ServerPath, 7) = "http://" Or Left(ServerPath, 8) = "https://") Then
            ServerPath = "http://" & ServerPath
        End If
    End Sub
    ''' <summary>
    ''' Returns the ID attribute of the site user whose e-mail matches strUserEmailAddress, found
    ''' through GetUserCollectionFromSite and GetSharePointUserLogin. It returns "" when the network
    ''' is judged unavailable, when the user cancels the login dialog or when no user matches. With
    ''' blnWSDL True, "?WSDL" is appended to the endpoint URL.
    ''' </summary>
    Public Function ConnectUser(ByVal strUserEmailAddress As String, Optional ByVal blnWSDL As Boolean = True) As String
        On Error GoTo ErrorHandler
        Dim strURL As String

        SetValidServerURL()
        Dim objXMLResponse As XmlNode
        objSOAPUserGroup = New UsersService.UserGroup
        strURL = ""
        If blnWSDL Then
            strURL = ServerPath & "_vti_bin/usergroup.asmx?WSDL"
        Else
            strURL = ServerPath & "_vti_bin/usergroup.asmx"
        End If
        objSOAPUserGroup.Url = strURL

        ' Read Credential if Password & UserName is not provided
        If UserName = "" Then
            ' Stored credentials for this site are read only when the shared UserName is empty; an
            ' already set UserName is reused as is.
            Call ReadCredential(ServerPath)
        End If

        If UserName <> "" Then
            objSOAPUserGroup.Credentials = New System.Net.NetworkCredential(UserName, Password)
        End If

        ' Repeats the probe until it succeeds, the user cancels, the dialog returns with no user
        ' name, or an error other than 5 occurs; each rejected attempt shows the login dialog
        ' again, so a wrong password simply re-prompts.
        Do While True
            ' Resume Next makes a failed SOAP call show up in Err.Number instead of jumping to
            ' ErrorHandler, which is what lets the branches below inspect it.
            On Error Resume Next
            objXMLResponse = objSOAPUserGroup.GetUserCollectionFromSite

            If Err.Number = 5 Then 'WebClientException is generated in Access Denied Exceptions
                ' C H E C K   ITS AN   A C C E S S   D E N I E D   E X C E P T I O N
                If IsOutsideNetworkAvailable = False Then
                    If blnDisconnectedNetworkMessageDisplayed = False Then
                        blnDisconnectedNetworkMessageDisplayed = True
                        Call MsgBox("It seems either the system is disconnected from the network or the site '" & LCase(ServerPath) & "' is unavailable!" & vbCrLf & vbCrLf & "Review your network connectivity and try back again later.", MsgBoxStyle.Critical, "Team TimeSheet")
                    End If
                    ConnectUser = ""
                    Exit Function
                Else
                    Err.Clear()
                End If

                ' The handler is restored so failures while building or showing the login form are
                ' reported rather than skipped.
                On Error GoTo ErrorHandler
                Dim objSharePointLogin As New login
                objSharePointLogin.Text = "Connect to '" & TrimServerDisplayName(ServerPath) & "'."
                objSharePointLogin.lblConnectingTo.Text = "Connecting to " & TrimServerDisplayName(ServerPath)
                ' A non-empty UserName here means those credentials were just refused, so the
                ' warning is shown; on a first prompt with no stored name the warning is blank.
                If UserName <> "" Then
                    objSharePointLogin.lblwarning.Text = "Invalid Username or Password"
                Else
                    objSharePointLogin.lblwarning.Text = ""
                End If
                objSharePointLogin.ShowDialog()
                'Check if Canncel button is clicked, if not process again for connecting
                If Not Cancelled Then
                    ' After the dialog, the shared Cancelled and UserName values decide the next
                    ' step: new credentials are applied and the loop retries, while an empty user
                    ' name leaves the loop with the result unassigned.
                    If UserName <> "" Then
                        objSOAPUserGroup.Credentials = New System.Net.NetworkCredential(UserName, Password)
                    Else
                        Exit Do
                    End If
                Else
                    'User has clicked the cancel button, so return with empty string
                    ConnectUser = ""
                    Exit Do
                End If
                ' C H E C K   ITS AN   A C C E S S   D E N I E D   E X C E P T I O N
            ElseIf Err.Number = 0 Then
                ' Success path: the user collection is searched by e-mail, and credentials are
                ' saved only now, after the server accepted them.
                ConnectUser = GetSharePointUserLogin(objXMLResponse, strUserEmailAddress)
                If RememberCredential = True Then
                    Call SaveCredential(ServerPath)
                End If
                Exit Do
            Else
                'Exit do for general errors
                Exit Do
            End If
        Loop
        ' Any other error number ends the loop without a result and this Clear discards it, so the
        ' caller gets no login ID rather than a handler report.
        Err.Clear()

        Exit Function
ErrorHandler:
        ' The URL is added to the error text so a bad ServerPath shows in the report.
        Call subGlobalErrorHandler(Err.Description & vbCrLf & vbCrLf & "strURL=" & strURL, Err.Number, Erl(), "SharePointObject.ConnectUser")
    End Function

    Public Function GetSharePointUserLogin(ByVal objResponse As XmlNode, ByVal strUserEmailAddress As String) As String
        On Error GoTo ErrorHandler

        Dim strLoginID As String
        Dim objListItems As XmlNode
        Dim objXMLAttrib As XmlAttribute
        Dim objUserNode As XmlNode

        Dim blnFound As Boolean
        strLoginID = ""
        blnFound = False
        If objResponse.HasChildNodes Then
            ' gets in the XMLDocument of the Response by the GetUserCollectionFromSite() function
            For Each objUserNode In objResponse.FirstChild.ChildNodes
                ' The inner loop stops at the matching attribute; blnFound is not reset per user,
                ' and once it is True the outer loop exits on the same pass.
                For Each objXMLAttrib In objUserNode.Attributes()
                    If objXMLAttrib.Name = "Email" And LCase(objXMLAttrib.Value) = LCase(strUserEmailAddress) Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    ' The ID attribute is read by name; a matching user without one raises an
                    ' error that goes to ErrorHandler.
                    strLoginID = objUserNode.Attributes.Item("ID").Value
                    Exit For
                End If
            Next objUserNode
        End If

        GetSharePointUserLogin = strLoginID
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetSharePointUserLogin")
    End Function
    ''' <summary>
    ''' Creates the Lists proxy for ServerPath and probes it with GetListCollection, prompting for
    ''' credentials on error 5 as ConnectUser does. It returns False when ServerPath is empty, when
    ''' setting the URL fails, when the network is judged unavailable or when the user cancels;
    ''' every other exit, including an unrelated probe error or a dialog closed with no user name,
    ''' returns True.
    ''' </summary>
    Public Function ConnectLists(Optional ByVal blnWSDL As Boolean = True) As Boolean
        On Error GoTo ErrorHandler
        Dim strURL As String

        If ServerPath = "" Then
            Exit Function
        End If

        SetValidServerURL()
        If ServerPath = "" Then
            Exit Function
        End If
        objSOAPLists = New ListService.Lists
        Dim objXMLResponse As XmlNode
        strURL = ""
        If blnWSDL Then
            strURL = ServerPath & "_vti_bin/lists.asmx?WSDL"
        Else
            strURL = ServerPath & "_vti_bin/lists.asmx"
        End If
        On Error Resume Next
            ' Setting Url runs under Resume Next, so a rejected URL makes the method return False
            ' quietly instead of reporting.
            objSOAPLists.Url = strURL
        If Err.Number <> 0 Then
            Err.Clear()
            Exit Function
        End If
        On Error GoTo ErrorHandler

        ' Read Credential if Password & UserName is not provided
        If UserName = "" Then
            Call ReadCredential(ServerPath)
        End If

        'Set Credential
        ConnectLists = True
        If UserName <> "" Then
            objSOAPLists.Credentials = New System.Net.NetworkCredential(UserName, Password)
        End If

        Do While True
            On Error Resume Next
            objXMLResponse = objSOAPLists.GetListCollection()
            If Err.Number = 5 Then 'WebClientException is generated in Access Denied Exceptions

                ' Same connectivity rule as ConnectUser: the warning is shown once and False is
                ' returned without prompting.
                If IsOutsideNetworkAvailable = False Then
                    If blnDisconnectedNetworkMessageDisplayed = False Then
                        blnDisconnectedNetworkMessageDisplayed = True
                        Call MsgBox("It seems either the system is disconnected from the network or the site '" & LCase(ServerPath) & "' is unavailable!" & vbCrLf & vbCrLf & "Review your network connectivity and try back again later.", MsgBoxStyle.Critical, "Team TimeSheet")
                    End If
                    ConnectLists = False
                    Exit Function
                End If
                Dim objSharePointLogin As New login
                objSharePointLogin.Text = "Connect to '" & TrimServerDisplayName(ServerPath) & "'."
                objSharePointLogin.lblConnectingTo.Text = "Connecting to " & TrimServerDisplayName(ServerPath)
                If UserName <> "" Then
                    objSharePointLogin.lblwarning.Text = "Invalid Username or Password"
                Else
                    objSharePointLogin.lblwarning.Text = ""
                End If
                objSharePointLogin.ShowDialog()
                'Check if Canncel button is clicked, if not process again for connecting
                If Not Cancelled Then
                    If UserName <> "" Then
                        objSOAPLists.Credentials = New System.Net.NetworkCredential(UserName, Password)
                    Else
                        Exit Do
                    End If
                Else
                    'User has clicked the cancel button, so return False
                    ConnectLists = False
                    Exit Do
                End If
            ElseIf Err.Number = 0 Then
                If RememberCredential = True Then
                    ' Credentials are persisted only after GetListCollection succeeded with them.
                    Call SaveCredential(ServerPath)
                End If
                Exit Do
            Else
                Exit Do
            End If
        Loop

        Err.Clear()
        ' Runs whenever the loop ends, whatever the outcome, since objSOAPLists was created above.
        strUserAgent = objSOAPLists.UserAgent
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description & vbCrLf & vbCrLf & "strURL=" & strURL, Err.Number, Erl(), "SharePointObject.ConnectLists")
    End Function

    Private Function TrimServerDisplayName(ByVal strURL As String) As String
        Dim strServerURL As String
        strServerURL = LCase(strURL)
        strServerURL = Replace(strServerURL, "http://", "")
        strServerURL = Replace(strServerURL, "https://", "")
        TrimServerDisplayName = fncClearEndSlash(strServerURL)
    End Function
    ''' <summary>
    ''' Creates the Webs proxy and probes it with GetWebCollection, prompting on error 5; unlike the
    ''' other Connect methods it defaults to the endpoint without "?WSDL". It returns False when the
    ''' URL cannot be set, the network is judged unavailable or the user cancels, while success, an
    ''' unrelated error and a dialog closed with no user name all return True.
    ''' </summary>
    Public Function ConnectWebs(Optional ByVal blnWSDL As Boolean = False) As Boolean
        Dim blnConnected As Boolean = True
        Dim objXMLResponse As XmlNode
        On Error GoTo ErrorHandler
        SetValidServerURL()
        objSOAPWebs = New WebsService.Webs

        On Error Resume Next
        If blnWSDL Then
            objSOAPWebs.Url = ServerPath & "_vti_bin/Webs.asmx?WSDL"
        Else
            objSOAPWebs.Url = ServerPath & "_vti_bin/Webs.asmx"
        End If
        If Err.Number <> 0 Then
            Err.Clear()
            ConnectWebs = False
            Exit Function
        End If

        On Error GoTo ErrorHandler

        ConnectWebs = True

        ' Read Credential if Password & UserName is not provided
        If UserName = "" Then
            Call ReadCredential(ServerPath)
        End If

        If UserName <> "" Then
            objSOAPWebs.Credentials = New System.Net.NetworkCredential(UserName, Password)
        End If

        Do While True
            On Error Resume Next
            objXMLResponse = objSOAPWebs.GetWebCollection

            ' The shared permission flag is cleared on every attempt so the dialog text reflects
            ' only the latest failure.
            blnNotEnoughCredential = False
            If Err.Number = 5 Then 'WebClientException is generated in Access Denied Exceptions
                If IsOutsideNetworkAvailable = False Then
                    If blnDisconnectedNetworkMessageDisplayed = False Then
                        blnDisconnectedNetworkMessageDisplayed = True
                        Call MsgBox("It seems either the system is disconnected from the network or the site '" & LCase(ServerPath) & "' is unavailable!" & vbCrLf & vbCrLf & "Review your network connectivity and try back again later.", MsgBoxStyle.Critical, "Team TimeSheet")
                    End If
                    ConnectWebs = False
                    Exit Function
                Else
                    ' Access denied on the web collection is then checked against GetWeb for the
                    ' site itself; if that call succeeds, the credentials were accepted but lack
                    ' permission, so blnNotEnoughCredential is set and the dialog shows the
                    ' permission message instead of a bad-password warning.
                    Err.Clear()
                    
                    On Error Resume Next
                    objXMLResponse = objSOAPWebs.GetWeb(fncClearEndSlash(ServerPath))

                    If Err.Number = 0 Then
                        blnNotEnoughCredential = True
                    End If
                    Err.Clear()
                End If

                Dim objSharePointLogin As New login
                objSharePointLogin.Text = "Connect to '" & TrimServerDisplayName(ServerPath) & "'."
                objSharePointLogin.lblConnectingTo.Text = "Connecting to " & TrimServerDisplayName(ServerPath)
                ' Warning text: the permission message whenever the flag is set, otherwise
                ' "Invalid Username or Password" if a name was tried, or nothing on a first prompt
                ' without a name.
                If UserName <> "" Then
                    If blnNotEnoughCredential = True Then
                        objSharePointLogin.lblwarning.Text = "Not enough permission level!" & vbCrLf & "You need at least 'Contribute' permission level over the SharePoint site."
                    Else
                        objSharePointLogin.lblwarning.Text = "Invalid Username or Password"
                    End If
                Else
                    If blnNotEnoughCredential = True Then
                        objSharePointLogin.lblwarning.Text = "Not enough permission level!" & vbCrLf & "You need at least 'Contribute' permission level over the SharePoint site."
                    Else
                        objSharePointLogin.lblwarning.Text = ""
                    End If
                End If
                objSharePointLogin.ShowDialog()
                'Check if Canncel button is clicked, if not process again for connecting
                If Not Cancelled Then
                    If UserName <> "" Then
                        objSOAPWebs.Credentials = New System.Net.NetworkCredential(UserName, Password)
                    Else
                        Exit Do
                    End If
                Else
                    'User has clicked the cancel button, so return False
                    blnConnected = False
                    Exit Do
                End If
            ElseIf Err.Number = 0 Then
                blnConnected = True
                If RememberCredential = True Then
                    Call SaveCredential(ServerPath)
                End If
                Exit Do
            Else
                'Exit do for general errors
                Exit Do
            End If
        Loop

        Err.Clear()
        strUserAgent = objSOAPWebs.UserAgent
        ConnectWebs = blnConnected

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.ConnectWebs")
    End Function
    ''' <summary>
    ''' Returns the sites visible from ServerPath, keyed by URL after fncClearEndSlash, or Nothing
    ''' when ConnectWebs fails or the user cancels. It first asks for all subwebs; if that is denied
    ''' it falls back to GetWebCollection and also adds ServerPath itself as "Root Site". If both
    ''' are denied, it blanks and saves the credentials and drops the proxy, so the next pass calls
    ''' ConnectWebs and prompts again.
    ''' </summary>
    Public Function GetAllSites() As Dictionary(Of String, cField)
        On Error GoTo ErrorHandler
        Dim oDict As New Dictionary(Of String, cField)
        Dim RootNode As XmlNode
        Dim SiteNode As XmlNode
        Dim objTempXML As XmlNode
        Dim objSharePointSite As cField
        Dim blnProcess As Boolean

        blnProcess = True

        Do While True
            'Check if the SOAP Object is nothing, then add the connect function
            If objSOAPWebs Is Nothing Then
                ' blnProcess is only updated when a new connection is made; an existing proxy is
                ' reused with the value from the previous pass.
                blnProcess = ConnectWebs()
            End If

            'Set SharepointObject webs to nothing
            If Not blnProcess Then
                'Error on siteconnecting
                objSOAPWebs = Nothing
                GetAllSites = Nothing
                Exit Function
            End If

            If Not objSOAPWebs Is Nothing Then
                On Error Resume Next
                objTempXML = objSOAPWebs.GetAllSubWebCollection
                ' Error 5 is treated as access denied; any other outcome, success or a different
                ' error, leaves the loop with whatever objTempXML holds.
                If Err.Number = 5 Then
                    Err.Clear()
                    On Error Resume Next
                    objTempXML = objSOAPWebs.GetWebCollection()
                    If Err.Number = 5 Then
                        Err.Clear()
                        ' Cancelled is the shared flag left by the last login dialog; when it is
                        ' set the method gives up with Nothing.
                        If Cancelled Then
                            GetAllSites = Nothing
                            Exit Function
                        Else
                            blnNotEnoughCredential = True
                            ' Clearing UserName and Password means the next ConnectWebs reaches
                            ' its login dialog with no user name set, and SaveCredential is called
                            ' with these empty values.
                            UserName = ""
                            Password = ""
                            If ServerPath <> "" Then
                                Call SaveCredential(ServerPath)
                            End If
                            'Reset Credentials for Web Object
                            objSOAPWebs = Nothing
                            Err.Clear()
                        End If
                    Else
                        ' When only GetWebCollection works, the configured site is added first as
                        ' "Root Site", keyed the same way as the entries added below.
                        objSharePointSite = New cField
                        objSharePointSite.sName = "Root Site"
                        objSharePointSite.sURL = fncClearEndSlash(ServerPath)
                        oDict.Add(objSharePointSite.sURL, objSharePointSite)
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Else
                GetAllSites = oDict
                Exit Function
            End If
        Loop

        On Error GoTo ErrorHandler
        blnNotEnoughCredential = False
        If Not objTempXML Is Nothing Then
            If objTempXML.HasChildNodes Then
                ' Each site element is read by attribute position: the first attribute is taken as
                ' the name and the second as the URL. Repeated URLs are skipped, so a "Root Site"
                ' entry stays in place of the same site returned in the collection.
                For Each SiteNode In objTempXML.ChildNodes
                    objSharePointSite = New cField
                    objSharePointSite.sName = SiteNode.Attributes(0).Value
                    objSharePointSite.sURL = fncClearEndSlash(SiteNode.Attributes(1).Value)
                    If oDict.ContainsKey(objSharePointSite.sURL) = False Then
                        oDict.Add(objSharePointSite.sURL, objSharePointSite)
                    End If
                Next
            End If
        End If
        objTempXML = Nothing
        GetAllSites = oDict


        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetAllSites")
    End Function

    ''' <summary>
    ''' Points the object at strSiteURL and lists its lists, skipping those whose BaseType attribute
    ''' is "1". Keys and sURL values are the lowercased site path after fncClearEndSlash followed by
    ''' GetListViewURLRelative of the list's DefaultViewUrl; a repeated key makes Dictionary.Add
    ''' throw into ErrorHandler. Returns Nothing if ConnectLists fails.
    ''' </summary>
    Public Function GetAllLists(ByVal strSiteURL As String) As Dictionary(Of String, cField)

        On Error GoTo ErrorHandler
        Dim oDict As New Dictionary(Of String, cField)
        Dim objXMLLists As XmlNode
        Dim objXMLList As XmlNode
        Dim objSharePointList As cField
        Dim blnProcess As Boolean
        Dim blnGoodList As Boolean
        blnProcess = True

        ' The proxy is dropped so ConnectLists always runs against the new ServerPath; the test
        ' two lines below therefore always holds.
        objSOAPLists = Nothing
        ' This changes the shared ServerPath for every later call on this object, and ConnectLists
        ' then normalizes it in place.
        ServerPath = strSiteURL
        If objSOAPLists Is Nothing Then blnProcess = ConnectLists(blnWSDL:=False)
        'Set SharepointObject webs to nothing
        If Not blnProcess Then
            'Error on siteconnecting
            GetAllLists = Nothing
            Exit Function
        End If
        If Not objSOAPLists Is Nothing Then
            ' No Resume Next around this call, so a failure here goes to ErrorHandler.
            objXMLLists = objSOAPLists.GetListCollection()
            If Not objXMLLists Is Nothing Then
                For Each objXMLList In objXMLLists.ChildNodes
                    blnGoodList = True
                    If objXMLList.Attributes.GetNamedItem("BaseType").Value = "1" Then blnGoodList = False
                    If blnGoodList Then
                        objSharePointList = New cField
                        objSharePointList.sName = objXMLList.Attributes.GetNamedItem("Title").Value
                        objSharePointList.GUID = objXMLList.Attributes.GetNamedItem("ID").Value
                        objSharePointList.sURL = fncClearEndSlash(LCase(ServerPath)) & GetListViewURLRelative(objXMLList.Attributes.GetNamedItem("DefaultViewUrl").Value)
                        oDict.Add(objSharePointList.sURL, objSharePointList)
                    End If
                Next

            End If
        End If
        GetAllLists = oDict
        objXMLLists = Nothing
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetAllLists")
    End Function
    ''' <summary>
    ''' Returns the GetList response for one list, or Nothing on connection failure or when GetList
    ''' fails, since that call runs under Resume Next. The parameters ListGUID and ListName shadow
    ''' the fields of the same names, so the list is chosen from the arguments, not the object's
    ''' fields. An existing proxy is reused, so it targets whatever site it was last connected to.
    ''' </summary>
    Public Function GetListInfo(ByVal ListGUID As String, Optional ByVal ListName As String = "", Optional ByVal blnWSDL As Boolean = True) As XmlNode
        On Error GoTo ErrorHandler

        Dim strGUIDName As String
        Dim objXMLList As XmlNode
        Dim blnProcess As Boolean
        blnProcess = True

        If ListGUID <> "" Then
            strGUIDName = ListGUID
        Else
            strGUIDName = ListName
        End If
        If objSOAPLists Is Nothing Then blnProcess = ConnectLists(blnWSDL)
        'Set SharepointObject webs to nothing
        If Not blnProcess Then
            'Error on siteconnecting
            GetListInfo = Nothing
            Exit Function
        End If

        If Not objSOAPLists Is Nothing Then
            On Error Resume Next
            objXMLList = objSOAPLists.GetList(strGUIDName)
            On Error GoTo ErrorHandler
            If Not objXMLList Is Nothing Then
                GetListInfo = objXMLList
            End If
        End If

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetListInfo")
    End Function
    ''' <summary>
    ''' Maps each field of the list to its XML node, keyed by the field's Name attribute, reading
    ''' the children of the first child of the GetListInfo response. Fields without a Name attribute
    ''' are left out, and a repeated Name makes Dictionary.Add throw into ErrorHandler. An empty
    ''' dictionary is returned when GetListInfo gives Nothing; only the GUID is passed on, so
    ''' ListName plays no part.
    ''' </summary>
    Public Function GetListFields(ByVal ListGUID As String, Optional ByVal blnWSDL As Boolean = True) As Dictionary(Of String, XmlNode)
        On Error GoTo ErrorHandler
        Dim oDict As New Dictionary(Of String, XmlNode)
        Dim objXMLListInfo As XmlNode
        Dim objXMLListField As XmlNode
        Dim objXMLAttrib As XmlAttribute
        objXMLListInfo = GetListInfo(ListGUID, blnWSDL:=blnWSDL)
        On Error GoTo ErrorHandler
        If Not objXMLListInfo Is Nothing Then
            For Each objXMLListField In objXMLListInfo.ChildNodes.Item(0).ChildNodes
                For Each objXMLAttrib In objXMLListField.Attributes
                    If objXMLAttrib.Name = "Name" Then
                        oDict.Add(objXMLAttrib.Value, objXMLListField)
                        Exit For
                    End If
                Next
            Next
        End If
        GetListFields = oDict
        objXMLListInfo = Nothing
        objXMLListField = Nothing
        objXMLAttrib = Nothing
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetListFields")
    End Function
    ''' <summary>
    ''' Runs a Lists.GetListItems query on the list in ListGUID or ListName. strViewFields and
    ''' strQueryXML are inner XML fragments, for example "&lt;FieldRef Name='Title'/&gt;" for the
    ''' view fields and a "&lt;Where&gt;...&lt;/Where&gt;" block for the query; malformed XML fails
    ''' on assignment to InnerXml and goes to ErrorHandler. Returns Nothing when no connection can
    ''' be made.
    ''' </summary>
    Public Function GetListItems(ByVal strViewFields As String, ByVal strQueryXML As String) As XmlNode
        'Return data in XMLFormat from sharepoint list
        Dim blnProcess As Boolean
        Dim objRS As XmlNode
        Dim objQuery As XmlElement
        Dim objViewFields As XmlElement
        Dim objQueryOptions As XmlElement
        Dim xmlDoc As XmlDocument

        On Error GoTo ErrorHandler
        blnProcess = True
        objRS = Nothing

        xmlDoc = New XmlDocument
        objQuery = xmlDoc.CreateElement("Query")
        objViewFields = xmlDoc.CreateElement("ViewFields")
        objQueryOptions = xmlDoc.CreateElement("QueryOptions")
        ' The fragments are parsed before connecting, so bad XML is reported even when the site is
        ' unreachable.
        objViewFields.InnerXml = strViewFields
        objQuery.InnerXml = strQueryXML
        objQueryOptions.InnerXml = ""
        If objSOAPLists Is Nothing Then
            blnProcess = ConnectLists()
        End If
        'Reference wasn't added
        If Not blnProcess Then
            GetListItems = Nothing
            Exit Function
        End If

        If Not objSOAPLists Is Nothing Then
            Dim strGUIDName As String
            'Check the ListGUID and the ListName

            If ListGUID <> "" Then
                strGUIDName = ListGUID
            Else
                strGUIDName = ListName
            End If

            ' Empty view name and web ID, a row limit of 100000 and empty QueryOptions are sent
            ' with the caller's query and view fields.
            objRS = objSOAPLists.GetListItems(strGUIDName, "", objQuery, objViewFields, "100000", objQueryOptions, "")
        End If
        GetListItems = objRS
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.GetListItems")
    End Function
    ''' <summary>
    ''' Sends an updateFields change for one field, built by GetUpdateFieldsXML, to the current
    ''' list. It needs objSOAPLists to exist already; with no proxy the call fails into
    ''' ErrorHandler. It returns True only when the first child of the response's second child holds
    ''' the error code "0x00000000", and stays False otherwise.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchema(ByVal strChoiceField As String, ByVal strChoiceDisplayName As String, ByVal strDataType As String) As Boolean
        ' this function will update the schema of the sharepoint list for case populated field

        On Error GoTo ErrorHandler
        Dim xmlDoc As XmlDocument
        Dim objFields As XmlElement
        Dim xmlNewFields As XmlNode
        xmlDoc = New XmlDocument
        objFields = xmlDoc.CreateElement("Fields")
        objFields.InnerXml = GetUpdateFieldsXML(strChoiceField, strChoiceDisplayName, strDataType)
        Dim objResponse As XmlNode
        Dim strListID As String

        If ListGUID <> "" Then
            strListID = ListGUID
        Else
            strListID = ListName
        End If
        ' The fields go in the fourth argument, the updateFields position, and the error code is
        ' read from child index 1 below, while the methods that pass new fields in the third
        ' argument read index 0.
        objResponse = objSOAPLists.UpdateList(strListID, Nothing, Nothing, objFields, Nothing, "")
        Dim errcode As String
        On Error GoTo ErrorHandler

        'If error occurs, we will be unable to differentiate whether create list is successfully or not!
        If Not objResponse Is Nothing Then
            errcode = objResponse.ChildNodes(1).ChildNodes(0).InnerText
            If errcode = "0x00000000" Then

                UpdateSharePointCaseFieldSchema = True
            End If
        End If
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.UpdateSharePointCaseFieldSchema")
    End Function
    ''' <summary>
    ''' Chooses the field XML builder by data type: "Note" uses NoteFieldRTF and "LookupMulti" uses
    ''' LookUpFieldMultipleValues. Any other type shows a message box and returns an empty string,
    ''' which then yields an empty Fields element.
    ''' </summary>
    Public Function GetUpdateFieldsXML(ByVal strChoiceField As String, ByVal strChoiceDisplayName As String, ByVal strDataType As String) As String
        'Create a field XML of Installed version
        Dim strBaseXML As String
        strBaseXML = ""

        'Update SharePointCaseField for the revised SharePoint
        Select Case strDataType
            Case "Note"
                'Add a field for the revised SharePoint to establish rich text editor if the original storage is written as text data type
                strBaseXML = NoteFieldRTF(strChoiceField, strChoiceDisplayName)
            Case "LookupMulti"
                'Add new xml for allowing multiple values in Hyperlink field
                strBaseXML = LookUpFieldMultipleValues(strChoiceField, strChoiceDisplayName)
            Case Else
                MsgBox("SSS")
        End Select

        GetUpdateFieldsXML = strBaseXML
    End Function
    ''' <summary>
    ''' Same UpdateList call as UpdateSharePointCaseFieldSchema, but the updateFields XML comes from
    ''' ChoicesValuesSP with the values in VarList; success is again read from the second child of
    ''' the response.
    ''' </summary>
    Public Function PopulateListValuesToChoiceField(ByVal strChoiceField As String, ByVal strChoiceDisplayName As String, ByVal VarList As Object) As Boolean
        ' this function will update the schema of the sharepoint list to populate the "case populated list"

        On Error GoTo ErrorHandler
        Dim xmlDoc As XmlDocument
        Dim objFields As XmlElement
        Dim xmlNewFields As XmlNode
        xmlDoc = New XmlDocument
        objFields = xmlDoc.CreateElement("Fields")
        objFields.InnerXml = ChoicesValuesSP(strChoiceField, strChoiceDisplayName, VarList)
        Dim objResponse As XmlNode
        Dim strListID As String

        If ListGUID <> "" Then
            strListID = ListGUID
        Else
            strListID = ListName
        End If
        objResponse = objSOAPLists.UpdateList(strListID, Nothing, Nothing, objFields, Nothing, "")
        Dim errcode As String
        On Error GoTo ErrorHandler

        'If error occurs, we will be unable to differentiate whether create list is successfully or not!
        If Not objResponse Is Nothing Then
            errcode = objResponse.ChildNodes(1).ChildNodes(0).InnerText
            If errcode = "0x00000000" Then
                PopulateListValuesToChoiceField = True
            End If
        End If
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.PopulateListValuesToChoiceField")
    End Function
    ''' <summary>
    ''' Adds one field through UpdateList's newFields argument, with XML from NewFieldSP. Like the
    ''' schema updates it uses objSOAPLists without connecting. Success is the error code
    ''' "0x00000000" in the first child of the response, and errors report under the tag
    ''' "UpdateList".
    ''' </summary>
    Public Function AddSingleField(ByVal strFieldName As String, ByVal strDataType As String) As Boolean
        ' this function will update SharePoint list with new fields
        On Error GoTo ErrorHandler
        Dim xmlDoc As XmlDocument
        Dim objFields As XmlElement

        xmlDoc = New XmlDocument
        objFields = xmlDoc.CreateElement("Fields")
        objFields.InnerXml = NewFieldSP(strFieldName, strDataType, 1, False, False)
        Dim objResponse As XmlNode
        Dim strListID As String

        If ListGUID <> "" Then
            strListID = ListGUID
        Else
            strListID = ListName
        End If
        objResponse = objSOAPLists.UpdateList(strListID, Nothing, objFields, Nothing, Nothing, "")
        Dim errcode As String
        On Error GoTo ErrorHandler

        'If error occurs, we will be unable to differentiate whether create list is successfully or not!
        If Not objResponse Is Nothing Then
            errcode = objResponse.ChildNodes(0).ChildNodes(0).InnerText
            If errcode = "0x00000000" Then
                AddSingleField = True
            End If
        End If
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.UpdateList")
    End Function
    ''' <summary>
    ''' Adds the fields in strFieldsXML, the inner XML of a Fields element, as newFields. Unlike
    ''' AddSingleField it rebuilds the connection first and returns False if ConnectLists fails; it
    ''' shares the "UpdateList" tag in error reports.
    ''' </summary>
    Public Function AddNewFields(ByVal strFieldsXML As String) As Boolean
        ' this function will update SharePoint list with new fields
        On Error GoTo ErrorHandler
        Dim blnProcess As Boolean
        blnProcess = True
        objSOAPLists = Nothing
        If objSOAPLists Is Nothing Then blnProcess = ConnectLists(blnWSDL:=False)
        'Set SharepointObject webs to nothing
        If Not blnProcess Then
            'Error on siteconnecting
            AddNewFields = False
            Exit Function
        End If

        Dim xmlDoc As XmlDocument
        Dim objFields As XmlElement

        xmlDoc = New XmlDocument
        objFields = xmlDoc.CreateElement("Fields")
        objFields.InnerXml = strFieldsXML

        Dim objResponse As XmlNode
        Dim strListID As String

        If ListGUID <> "" Then
            strListID = ListGUID
        Else
            strListID = ListName
        End If

        objResponse = objSOAPLists.UpdateList(strListID, Nothing, objFields, Nothing, Nothing, "")
        Dim errcode As String
        On Error GoTo ErrorHandler

        'If error occurs, we will be unable to differentiate whether create list is successfully or not!
        If Not objResponse Is Nothing Then
            errcode = objResponse.ChildNodes(0).ChildNodes(0).InnerText
            If errcode = "0x00000000" Then
                AddNewFields = True
            End If
        End If
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.UpdateList")
    End Function

    ''' <summary>
    ''' Creates the settings item titled "TeamPublisherSettingsItem" in the current list through a
    ''' one-method Batch. It returns True only when the response carries a non-empty ows_ID for the
    ''' new row; a failed connection returns False.
    ''' </summary>
    Public Function AddSettingItem() As Boolean
        'This function will add setting item to SharePoint List
        On Error GoTo ErrorHandler
        On Error GoTo ErrorHandler
        Dim blnConnectList As Boolean
        Dim objXmlDoc As XmlDocument = New XmlDocument
        Dim objXMLAttrib As XmlAttribute
        Dim objXMLElement As XmlElement

        Dim strNewItemID As String
        Dim strCommand As String
        strNewItemID = ""
        ' Asterisks stand for double quotes so the command fits in a VB string; Replace swaps them
        ' before sending, giving <Method ID="1" Cmd="New"> with an ID field value of 1 and the
        ' title.
        strCommand = "<Method ID=*1* Cmd=*New*><Field Name=*ID*>1</Field><Field Name=*Title*>TeamPublisherSettingsItem</Field></Method>"

        blnConnectList = True
        If objSOAPLists Is Nothing Then blnConnectList = ConnectLists()
        If Not blnConnectList Then
            AddSettingItem = False
            Exit Function
        End If

        If Not objSOAPLists Is Nothing Then
            objXMLElement = objXmlDoc.CreateElement("Batch")
            objXMLElement.SetAttribute("OnError", "Return")
            objXMLElement.InnerXml = Replace(strCommand, "*", Chr(34))

            Dim strGUIDName As String
            'Check the ListGUID and the ListName

            If ListGUID <> "" Then
                strGUIDName = ListGUID
            Else
                strGUIDName = ListName
            End If

            Dim objXMLResponse As XmlNode
            objXMLResponse = objSOAPLists.UpdateListItems(strGUIDName, objXMLElement)
            If Not objXMLResponse Is Nothing Then
                ' The new row's attributes are read from the third child node of the response's
                ' first child, matching ows_ID by name; if that node is missing the error goes to
                ' ErrorHandler.
                For Each objXMLAttrib In objXMLResponse.FirstChild.ChildNodes(2).Attributes
                    If objXMLAttrib.Name = "ows_ID" Then
                        strNewItemID = objXMLAttrib.Value
                        Exit For
                    End If
                Next
            End If
        End If

        If strNewItemID <> "" Then
            AddSettingItem = True
        End If

        objXMLElement = Nothing
        objXmlDoc = Nothing

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.AddSettingItem")
    End Function
    ''' <summary>
    ''' Reports whether the site in ServerPath has a list whose Title equals the ListName field,
    ''' ignoring case; lists with BaseType "1" are not considered. The proxy is rebuilt first and a
    ''' failed connection returns False. The scan does not stop at a match, which leaves the result
    ''' unchanged.
    ''' </summary>
    Public Function SettingsListExists() As Boolean

        'This function will check if settings list exists in SharePoint page
        On Error GoTo ErrorHandler
        Dim objXMLLists As XmlNode
        Dim objXMLList As XmlNode
        Dim bSettingListExists As Boolean
        Dim blnProcess As Boolean
        Dim blnGoodList As Boolean
        bSettingListExists = False
        blnProcess = True
        objSOAPLists = Nothing
        If objSOAPLists Is Nothing Then blnProcess = ConnectLists(blnWSDL:=False)
        'Set SharepointObject webs to nothing
        If Not blnProcess Then
            'Error on siteconnecting
            SettingsListExists = False
            Exit Function
        End If
        If Not objSOAPLists Is Nothing Then
            objXMLLists = objSOAPLists.GetListCollection()
            If Not objXMLLists Is Nothing Then
                For Each objXMLList In objXMLLists.ChildNodes
                    blnGoodList = True
                    If objXMLList.Attributes.GetNamedItem("BaseType").Value = "1" Then blnGoodList = False
                    If blnGoodList Then
                        If UCase(objXMLList.Attributes.GetNamedItem("Title").Value) = UCase(ListName) Then
                            bSettingListExists = True
                        End If
                    End If
                Next
            End If
        End If
        SettingsListExists = bSettingListExists
        objXMLLists = Nothing
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.SettingsListExists")
    End Function

    ''' <summary>
    ''' Creates a list titled by the ListName field with strListDescription, passing template ID
    ''' "100" to AddList. The proxy is rebuilt first; True means only that the server returned a
    ''' response node.
    ''' </summary>
    Public Function AddList(ByVal strListDescription As String) As Boolean
        ' this function will add the list to sharepoint
        On Error GoTo ErrorHandler
        Dim blnProcess As Boolean
        blnProcess = True
        objSOAPLists = Nothing

        If objSOAPLists Is Nothing Then blnProcess = ConnectLists(blnWSDL:=False)

        'Set SharepointObject webs to nothing
        If Not blnProcess Then
            'Error on siteconnecting
            AddList = False
            Exit Function
        End If

        If Not objSOAPLists Is Nothing Then
            Dim objResponse As XmlNode
            objResponse = objSOAPLists.AddList(ListName, strListDescription, "100")
            If Not objResponse Is Nothing Then
                AddList = True
            End If
        End If

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.AddList")
    End Function
    ''' <summary>
    ''' Wraps the caller's batch, the inner XML of a Batch element such as one or more Method nodes,
    ''' in a Batch with OnError="Return" and sends it to the list in ListGUID or ListName. The raw
    ''' response is returned for the caller to inspect, and Nothing means no connection could be
    ''' made. An existing proxy is reused, so it targets the site it was last connected to.
    ''' </summary>
    Public Function UpdateListItems(ByVal strBatchXML As String) As XmlNode
        'Method to add new items in SharePoint list
        'strBatchXML contains batch XML
        On Error GoTo ErrorHandler
        Dim blnConnectList As Boolean
        Dim objXmlDoc As XmlDocument
        Dim objXMLElement As XmlElement
        Dim objXMLResponse As XmlNode
        objXmlDoc = New XmlDocument
        blnConnectList = True
        If objSOAPLists Is Nothing Then blnConnectList = ConnectLists(blnWSDL:=True)
        If Not blnConnectList Then
            UpdateListItems = Nothing
            Exit Function
        End If

        If Not objSOAPLists Is Nothing Then
            objXMLElement = objXmlDoc.CreateElement("Batch")
            objXMLElement.SetAttribute("OnError", "Return")
            objXMLElement.InnerXml = strBatchXML

            Dim strGUIDName As String
            'Check the ListGUID and the ListName

            If ListGUID <> "" Then
                strGUIDName = ListGUID
            Else
                strGUIDName = ListName
            End If

            objXMLResponse = objSOAPLists.UpdateListItems(strGUIDName, objXMLElement)
            UpdateListItems = objXMLResponse
        End If

        objXMLElement = Nothing
        objXmlDoc = Nothing

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SharePointObject.UpdateListItems")
    End Function
End Class
