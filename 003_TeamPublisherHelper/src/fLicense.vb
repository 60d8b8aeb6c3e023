''' <summary>
''' Registers a licence (Admin "Register"): the licence string, e-mail and key go through cLicense
''' into the licence XML of the settings site, but only when the key verifies.
''' </summary>
Public Class fLicense

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim objNewLicense As New cLicense
        On Error GoTo L0

        objNewLicense.LicenseString = Trim(txtLicenseString.Text)
        objNewLicense.LicenseEmail = Trim(txtLicenseEmail.Text)
        objNewLicense.LicenseKey = Trim(txtLicenseKey.Text)
        If mLicense.fncVerifyLicense(objNewLicense) Then
            mLicense.objLicense = objNewLicense
            mLicense.strLicenseXML = mLicense.subMarkItem(True)
            Me.Close()
        Else
            MsgBox("The licence key does not match the licence string and e-mail.", vbExclamation, "Register Team Publisher")
        End If
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fLicense.cmdOK_Click")
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
