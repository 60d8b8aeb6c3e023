''' <summary>
''' The error handler of the Helper and the Client: shows the error in frmErrorReport until the user
''' closes it.
''' </summary>
Public Module modErrorHandling

    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal lngErrorNumber As Long, ByVal intErrorLine As Integer, ByVal strSubRoutine As String)
        Dim strErrorMessage As String
        Dim fErrorReport As frmErrorReport

        ' Any error while building or showing the report jumps to LocalError, which clears it and
        ' leaves, so the handler never raises an error into its caller.
        On Error GoTo LocalError

        ' Each report line is one field: title and version, the line and routine where the error
        ' happened, its number and description, then the OS.
        strErrorMessage = My.Application.Info.Title & ": " & Application.ProductVersion & vbNewLine
        strErrorMessage = strErrorMessage & "At Line: " & intErrorLine & vbNewLine
        strErrorMessage = strErrorMessage & "In Function: " & strSubRoutine & vbNewLine
        strErrorMessage = strErrorMessage & "Exception Number: " & lngErrorNumber & vbNewLine
        strErrorMessage = strErrorMessage & "Exception Description: " & strErrorDescription & vbNewLine
        strErrorMessage = strErrorMessage & "OS: " & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbNewLine

        fErrorReport = New frmErrorReport
        With fErrorReport
            .lblBuild.Text = "Build " & Application.ProductVersion
            .lblTitle.Text = My.Application.Info.Title
            .txtReport.Text = strErrorMessage
            ' ShowDialog blocks the caller until the user closes the report.
            .ShowDialog()
            .Dispose()
        End With

ExitHandler:
        ' Exit Sub keeps the normal path from falling through into LocalError.
        Exit Sub

LocalError:
        Err.Clear()
        Resume ExitHandler
    End Sub

End Module
