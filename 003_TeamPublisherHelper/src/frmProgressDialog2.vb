''' <summary>
''' Progress of publishing a whole folder. Cancel asks the Client's loop to stop before the next item.
''' </summary>
Public Class frmProgressDialog2

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        mVariables.blnSkipBatchProcessing = True
        cmdCancel.Enabled = False
    End Sub

End Class
