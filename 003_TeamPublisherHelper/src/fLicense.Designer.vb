<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLicense
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLicenseString = New System.Windows.Forms.Label
        Me.txtLicenseString = New System.Windows.Forms.TextBox
        Me.lblLicenseEmail = New System.Windows.Forms.Label
        Me.txtLicenseEmail = New System.Windows.Forms.TextBox
        Me.lblLicenseKey = New System.Windows.Forms.Label
        Me.txtLicenseKey = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblLicenseString
        '
        Me.lblLicenseString.AutoSize = True
        Me.lblLicenseString.Location = New System.Drawing.Point(12, 15)
        Me.lblLicenseString.Name = "lblLicenseString"
        Me.lblLicenseString.Size = New System.Drawing.Size(75, 13)
        Me.lblLicenseString.TabIndex = 0
        Me.lblLicenseString.Text = "Licence string:"
        '
        'txtLicenseString
        '
        Me.txtLicenseString.Location = New System.Drawing.Point(105, 12)
        Me.txtLicenseString.Name = "txtLicenseString"
        Me.txtLicenseString.Size = New System.Drawing.Size(360, 20)
        Me.txtLicenseString.TabIndex = 1
        '
        'lblLicenseEmail
        '
        Me.lblLicenseEmail.AutoSize = True
        Me.lblLicenseEmail.Location = New System.Drawing.Point(12, 41)
        Me.lblLicenseEmail.Name = "lblLicenseEmail"
        Me.lblLicenseEmail.Size = New System.Drawing.Size(39, 13)
        Me.lblLicenseEmail.TabIndex = 2
        Me.lblLicenseEmail.Text = "E-mail:"
        '
        'txtLicenseEmail
        '
        Me.txtLicenseEmail.Location = New System.Drawing.Point(105, 38)
        Me.txtLicenseEmail.Name = "txtLicenseEmail"
        Me.txtLicenseEmail.Size = New System.Drawing.Size(360, 20)
        Me.txtLicenseEmail.TabIndex = 3
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.AutoSize = True
        Me.lblLicenseKey.Location = New System.Drawing.Point(12, 67)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Size = New System.Drawing.Size(66, 13)
        Me.lblLicenseKey.TabIndex = 4
        Me.lblLicenseKey.Text = "Licence key:"
        '
        'txtLicenseKey
        '
        Me.txtLicenseKey.Location = New System.Drawing.Point(105, 64)
        Me.txtLicenseKey.Multiline = True
        Me.txtLicenseKey.Name = "txtLicenseKey"
        Me.txtLicenseKey.Size = New System.Drawing.Size(360, 80)
        Me.txtLicenseKey.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(237, 155)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(111, 29)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(354, 155)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(111, 29)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 196)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtLicenseKey)
        Me.Controls.Add(Me.lblLicenseKey)
        Me.Controls.Add(Me.txtLicenseEmail)
        Me.Controls.Add(Me.lblLicenseEmail)
        Me.Controls.Add(Me.txtLicenseString)
        Me.Controls.Add(Me.lblLicenseString)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Register Team Publisher"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLicenseString As System.Windows.Forms.Label
    Friend WithEvents txtLicenseString As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseEmail As System.Windows.Forms.Label
    Friend WithEvents txtLicenseEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseKey As System.Windows.Forms.Label
    Friend WithEvents txtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
