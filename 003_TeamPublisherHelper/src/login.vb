''' <summary>
''' Asks for the SharePoint user name and password. OK leaves them in mSharePoint.UserName and
''' Password with Cancelled False; Cancel, or closing the dialog, leaves Cancelled True.
''' </summary>
Public Class login

    Private Sub login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mSharePoint.Cancelled = True
        txtUserName.Text = mSharePoint.UserName
        chkRemember.Checked = mSharePoint.RememberCredential
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        mSharePoint.UserName = Trim(txtUserName.Text)
        mSharePoint.Password = txtPassword.Text
        mSharePoint.RememberCredential = chkRemember.Checked
        mSharePoint.Cancelled = False
        Me.Close()
    End Sub

End Class
