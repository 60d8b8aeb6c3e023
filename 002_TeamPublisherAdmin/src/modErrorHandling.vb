' Holds version helpers, a shared error handler and a feedback-mail routine. The handler builds a
' text report from the error details, the version and the OS, then shows it in a modal form that
' every call reuses. subOpenEmail opens an Outlook draft of the given text for the user to send.
Imports Microsoft.Office.Interop
Imports TeamPublisherHelper
Module modErrorHandling
    ''' <summary>
    ''' Created with the module and reused, so each report overwrites the previous text in the same
    ''' dialog.
    ''' </summary>
    Private fErrorReport As New TeamPublisherHelper.frmErrorReport
    Public strErrorMessage As String

    Function fileVersionLong() As Long
        fileVersionLong = CLng(Replace(Application.ProductVersion, ".", ""))
    End Function

    Public Function fncAppVersion() As String
        fncAppVersion = Application.ProductVersion
    End Function

    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal lngErrorNumber As Long, ByVal intErrorLine As Integer, ByVal strSubRoutine As String)
        ' Read before On Error and Err.Clear reset the Err object of the error being reported.
        Dim strErrorSource As String = Err.Source

        On Error GoTo LocalError

        Err.Clear()
        ' Reads the default-instance field so that testing it does not create the form; turning
        ' off TopMost keeps that form from covering the report.
        If Not My.Forms.m_frmManagerSettings Is Nothing Then
            frmManagerSettings.TopMost = False
        End If

        ' A local variable, so this routine leaves the module's public strErrorMessage unchanged.
        Dim strErrorMessage As String
        strErrorMessage = "Team Publisher Admin Process: " & fncAppVersion() & vbNewLine
        strErrorMessage = strErrorMessage & "In Outlook version: " & mOutlookCode.OutlookVersion() & vbNewLine
        strErrorMessage = strErrorMessage & "At Line: " & intErrorLine & vbNewLine
        strErrorMessage = strErrorMessage & "In Function: " & strSubRoutine & vbNewLine
        strErrorMessage = strErrorMessage & "Source: " & strErrorSource & vbNewLine
        strErrorMessage = strErrorMessage & "Exception Number: " & lngErrorNumber & vbNewLine
        strErrorMessage = strErrorMessage & "Exception Description: " & strErrorDescription & vbNewLine
        strErrorMessage = strErrorMessage & "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbNewLine
        strErrorMessage = strErrorMessage & "Module Version: " & fncAppVersion() & vbNewLine & vbNewLine

        With fErrorReport
            .lblBuild.Text = "Build " & mOutlookCode.OutlookVersion()
            .lblTitle.Text = "Team Publisher Admin Process"
            .txtReport.Text = strErrorMessage
            .ShowDialog()
        End With

ExitHandler:
        Exit Sub

LocalError:
        ' A failure while reporting is cleared here and not passed back to the caller.
        Err.Clear()
        Resume ExitHandler
    End Sub

    Sub subOpenEmail(ByVal strToSend As String)
        'SEND EMAIL FOR FEEDBACK

        On Error Resume Next
        Call mOutlookCode.subGetOutlook(Outlook.OlDefaultFolders.olFolderInbox)

        'DISPLAY EMAIL TO ERROR EMAIL ADDRESS WITH CONTENT
        Dim oItem
        ' With no Outlook application object, no draft opens and no message appears.
        If mOutlookCode.oua Is Nothing = False Then
            oItem = mOutlookCode.oua.CreateItem(Outlook.OlItemType.olMailItem)
            With oItem
                .To = "errors@support.example"
                .Subject = "Exception: Team Publisher Admin Process " & fncAppVersion()
                .Body = strToSend

                On Error Resume Next
                Err.Clear()
                ' Err was cleared just before, so only a failure in Save or Display shows the
                ' message below; the draft is saved and displayed, not sent.
                .Save()
                .Display()

            End With
            oItem = Nothing

            If Err.Number <> 0 Then
                MsgBox("Failed to send error email using MS Outlook!", vbCritical, "Team Publisher Admin Process")
            End If
        End If
        oItem = Nothing
    End Sub

End Module
