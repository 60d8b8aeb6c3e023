<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fChooseLists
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
        Me.optNew = New System.Windows.Forms.RadioButton
        Me.optExisting = New System.Windows.Forms.RadioButton
        Me.lvLists = New System.Windows.Forms.ListView
        Me.List = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Site = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblWarning = New System.Windows.Forms.Label
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(15, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(258, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Which SharePoint List Mapping do you want to load?"
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Location = New System.Drawing.Point(18, 37)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(196, 17)
        Me.optNew.TabIndex = 1
        Me.optNew.Text = "Add New SharePoint List && Mapping"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.Checked = True
        Me.optExisting.Location = New System.Drawing.Point(18, 60)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(331, 17)
        Me.optExisting.TabIndex = 2
        Me.optExisting.TabStop = True
        Me.optExisting.Text = "Existing SharePoint Lists that are already mapped and configured"
        Me.optExisting.UseVisualStyleBackColor = True
        '
        'lvLists
        '
        Me.lvLists.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.List, Me.Site})
        Me.lvLists.FullRowSelect = True
        Me.lvLists.Location = New System.Drawing.Point(36, 83)
        Me.lvLists.MultiSelect = False
        Me.lvLists.Name = "lvLists"
        Me.lvLists.Size = New System.Drawing.Size(483, 191)
        Me.lvLists.TabIndex = 3
        Me.lvLists.UseCompatibleStateImageBehavior = False
        Me.lvLists.View = System.Windows.Forms.View.Details
        '
        'List
        '
        Me.List.Text = "List Name"
        Me.List.Width = 172
        '
        'Site
        '
        Me.Site.Text = "SharePoint Site"
        Me.Site.Width = 297
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(526, 120)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 28)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "E&xit"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(526, 83)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(110, 28)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "Launch Mapping..."
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(33, 277)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(486, 19)
        Me.lblWarning.TabIndex = 6
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(526, 246)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(110, 28)
        Me.cmdDelete.TabIndex = 7
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'fChooseLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 298)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lvLists)
        Me.Controls.Add(Me.optExisting)
        Me.Controls.Add(Me.optNew)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fChooseLists"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure SharePoint Lists for this Folder"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents lvLists As System.Windows.Forms.ListView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Site As System.Windows.Forms.ColumnHeader
    Friend WithEvents List As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
End Class
