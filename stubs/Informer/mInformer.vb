' Stand-in for PublisherInformerSP.exe, the Outlook add-in side that mCommonCodes.LaunchDPSInformer
' starts with a message code (1, 0, 999999, 1000<ID>, 2000<ID>, 3000<ID>) as its one argument.
' Each code is appended as one line to the file named by TPS_INFORMER_LOG (default: informer.log
' beside this exe).

Module mInformer

  Public Sub Main(ByVal aryArgs() As String)
    Dim strLog As String = Environment.GetEnvironmentVariable("TPS_INFORMER_LOG")

    If strLog = "" Then
      strLog = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "informer.log")
    End If

    IO.File.AppendAllText(strLog, String.Join(" ", aryArgs) & vbLf)
  End Sub

End Module
