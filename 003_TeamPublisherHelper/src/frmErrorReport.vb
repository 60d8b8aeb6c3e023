''' <summary>
''' Shows an error report. The error handler fills lblTitle, lblBuild and txtReport; Close ends the
''' dialog.
''' </summary>
Public Class frmErrorReport

End Class
