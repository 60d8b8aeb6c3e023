<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkUploadAttachments = New System.Windows.Forms.CheckBox
        Me.chkRemoveAttachmentsFromOutlookItem = New System.Windows.Forms.CheckBox
        Me.chkUploadEmails = New System.Windows.Forms.CheckBox
        Me.chkRetainEmbeddedImages = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkUpdateExistingSharePointItem = New System.Windows.Forms.CheckBox
        Me.chkAutoSyncSettingsAtStartup = New System.Windows.Forms.CheckBox
        Me.chkDeleteSharePointCase = New System.Windows.Forms.CheckBox
        Me.chkDeleteOutlookItem = New System.Windows.Forms.CheckBox
        Me.chkEmbedCaseURL = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Attachments"
        '
        'chkUploadAttachments
        '
        Me.chkUploadAttachments.AutoSize = True
        Me.chkUploadAttachments.Location = New System.Drawing.Point(34, 39)
        Me.chkUploadAttachments.Name = "chkUploadAttachments"
        Me.chkUploadAttachments.Size = New System.Drawing.Size(207, 17)
        Me.chkUploadAttachments.TabIndex = 1
        Me.chkUploadAttachments.Text = "Retain attachments in SharePoint Item"
        Me.chkUploadAttachments.UseVisualStyleBackColor = True
        '
        'chkRemoveAttachmentsFromOutlookItem
        '
        Me.chkRemoveAttachmentsFromOutlookItem.AutoSize = True
        Me.chkRemoveAttachmentsFromOutlookItem.Location = New System.Drawing.Point(57, 62)
        Me.chkRemoveAttachmentsFromOutlookItem.Name = "chkRemoveAttachmentsFromOutlookItem"
        Me.chkRemoveAttachmentsFromOutlookItem.Size = New System.Drawing.Size(264, 17)
        Me.chkRemoveAttachmentsFromOutlookItem.TabIndex = 2
        Me.chkRemoveAttachmentsFromOutlookItem.Text = "Remove attachments from processed Outlook item"
        Me.chkRemoveAttachmentsFromOutlookItem.UseVisualStyleBackColor = True
        '
        'chkUploadEmails
        '
        Me.chkUploadEmails.AutoSize = True
        Me.chkUploadEmails.Location = New System.Drawing.Point(33, 85)
        Me.chkUploadEmails.Name = "chkUploadEmails"
        Me.chkUploadEmails.Size = New System.Drawing.Size(235, 17)
        Me.chkUploadEmails.TabIndex = 3
        Me.chkUploadEmails.Text = "Upload Outlook item as MSG file attachment"
        Me.chkUploadEmails.UseVisualStyleBackColor = True
        '
        'chkRetainEmbeddedImages
        '
        Me.chkRetainEmbeddedImages.AutoSize = True
        Me.chkRetainEmbeddedImages.Location = New System.Drawing.Point(33, 108)
        Me.chkRetainEmbeddedImages.Name = "chkRetainEmbeddedImages"
        Me.chkRetainEmbeddedImages.Size = New System.Drawing.Size(234, 17)
        Me.chkRetainEmbeddedImages.TabIndex = 4
        Me.chkRetainEmbeddedImages.Text = "Retain embedded images in SharePoint item"
        Me.chkRetainEmbeddedImages.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Other Automations"
        '
        'chkUpdateExistingSharePointItem
        '
        Me.chkUpdateExistingSharePointItem.AutoSize = True
        Me.chkUpdateExistingSharePointItem.Location = New System.Drawing.Point(34, 188)
        Me.chkUpdateExistingSharePointItem.Name = "chkUpdateExistingSharePointItem"
        Me.chkUpdateExistingSharePointItem.Size = New System.Drawing.Size(264, 17)
        Me.chkUpdateExistingSharePointItem.TabIndex = 6
        Me.chkUpdateExistingSharePointItem.Text = "Allow update to existing/published SharePoint item"
        Me.chkUpdateExistingSharePointItem.UseVisualStyleBackColor = True
        '
        'chkAutoSyncSettingsAtStartup
        '
        Me.chkAutoSyncSettingsAtStartup.AutoSize = True
        Me.chkAutoSyncSettingsAtStartup.Location = New System.Drawing.Point(34, 165)
        Me.chkAutoSyncSettingsAtStartup.Name = "chkAutoSyncSettingsAtStartup"
        Me.chkAutoSyncSettingsAtStartup.Size = New System.Drawing.Size(477, 17)
        Me.chkAutoSyncSettingsAtStartup.TabIndex = 5
        Me.chkAutoSyncSettingsAtStartup.Text = "Automatically sync Configured SharePoint mappings and other team settings at Outl" & _
            "ook Start Up"
        Me.chkAutoSyncSettingsAtStartup.UseVisualStyleBackColor = True
        '
        'chkDeleteSharePointCase
        '
        Me.chkDeleteSharePointCase.AutoSize = True
        Me.chkDeleteSharePointCase.Location = New System.Drawing.Point(34, 233)
        Me.chkDeleteSharePointCase.Name = "chkDeleteSharePointCase"
        Me.chkDeleteSharePointCase.Size = New System.Drawing.Size(300, 17)
        Me.chkDeleteSharePointCase.TabIndex = 8
        Me.chkDeleteSharePointCase.Text = "Allow removal of published SharePoint list item via Outlook"
        Me.chkDeleteSharePointCase.UseVisualStyleBackColor = True
        '
        'chkDeleteOutlookItem
        '
        Me.chkDeleteOutlookItem.AutoSize = True
        Me.chkDeleteOutlookItem.Location = New System.Drawing.Point(57, 256)
        Me.chkDeleteOutlookItem.Name = "chkDeleteOutlookItem"
        Me.chkDeleteOutlookItem.Size = New System.Drawing.Size(409, 17)
        Me.chkDeleteOutlookItem.TabIndex = 9
        Me.chkDeleteOutlookItem.Text = "Delete the Outlook item after successful removal of the published SharePoint item" & _
            ""
        Me.chkDeleteOutlookItem.UseVisualStyleBackColor = True
        '
        'chkEmbedCaseURL
        '
        Me.chkEmbedCaseURL.AutoSize = True
        Me.chkEmbedCaseURL.Location = New System.Drawing.Point(34, 211)
        Me.chkEmbedCaseURL.Name = "chkEmbedCaseURL"
        Me.chkEmbedCaseURL.Size = New System.Drawing.Size(384, 17)
        Me.chkEmbedCaseURL.TabIndex = 7
        Me.chkEmbedCaseURL.Text = "Embed shortcut to the SharePoint item URL into the processed Outlook item"
        Me.chkEmbedCaseURL.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(414, 305)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(111, 29)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(297, 305)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(111, 29)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(539, 356)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkEmbedCaseURL)
        Me.Controls.Add(Me.chkDeleteOutlookItem)
        Me.Controls.Add(Me.chkDeleteSharePointCase)
        Me.Controls.Add(Me.chkAutoSyncSettingsAtStartup)
        Me.Controls.Add(Me.chkUpdateExistingSharePointItem)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkRetainEmbeddedImages)
        Me.Controls.Add(Me.chkUploadEmails)
        Me.Controls.Add(Me.chkRemoveAttachmentsFromOutlookItem)
        Me.Controls.Add(Me.chkUploadAttachments)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SharePoint Publishing Settings"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkUploadAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveAttachmentsFromOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkUploadEmails As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainEmbeddedImages As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkUpdateExistingSharePointItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSyncSettingsAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteSharePointCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmbedCaseURL As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
