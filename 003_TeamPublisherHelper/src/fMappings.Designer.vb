<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMappings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMappings))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.lblWarning = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.tsCopyMappingFrom = New System.Windows.Forms.ToolStrip
        Me.menuMapping = New System.Windows.Forms.ToolStripSplitButton
        Me.cmdCopyFromCommon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdCopyFromFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmdCopyListAndMappingFromCommon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdCopyListAndMappingFromFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.Label4 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.panelCustom = New System.Windows.Forms.Panel
        Me.cmdRetrieve = New System.Windows.Forms.Button
        Me.txtMessageClass = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboClass = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblCustomFormEg = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.PanelDefault = New System.Windows.Forms.Panel
        Me.panelPostMail = New System.Windows.Forms.Panel
        Me.cmdLoadDefault = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.cboPostMail = New System.Windows.Forms.ComboBox
        Me.lblDefaultClass = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.optCustomForm = New System.Windows.Forms.RadioButton
        Me.optDefaultForm = New System.Windows.Forms.RadioButton
        Me.optRetrieveFirstItem = New System.Windows.Forms.RadioButton
        Me.lblFormCaption = New System.Windows.Forms.Label
        Me.txtCurrentFolder = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdClearApp = New System.Windows.Forms.Button
        Me.cmdSharePointListURL = New System.Windows.Forms.Button
        Me.txtSharePointListURL = New System.Windows.Forms.TextBox
        Me.lblSelectList = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.FPS = New AxFPUSpreadADO.AxfpSpread
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tsCopyMappingFrom.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelCustom.SuspendLayout()
        Me.PanelDefault.SuspendLayout()
        Me.panelPostMail.SuspendLayout()
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(-3, 181)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(382, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Map fields between this items of this folder to SharePoint list fields"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(7, 4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(112, 28)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "&Save Mapping"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(125, 4)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(112, 28)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "&Cancel"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(246, 4)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(529, 60)
        Me.lblWarning.TabIndex = 4
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.MistyRose
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(637, 181)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(34, 13)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FPS, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 612)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblWarning)
        Me.Panel1.Controls.Add(Me.cmdExit)
        Me.Panel1.Controls.Add(Me.cmdSave)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 545)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(778, 64)
        Me.Panel1.TabIndex = 8
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tsCopyMappingFrom)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.panelCustom)
        Me.Panel2.Controls.Add(Me.PanelDefault)
        Me.Panel2.Controls.Add(Me.optCustomForm)
        Me.Panel2.Controls.Add(Me.optDefaultForm)
        Me.Panel2.Controls.Add(Me.optRetrieveFirstItem)
        Me.Panel2.Controls.Add(Me.lblFormCaption)
        Me.Panel2.Controls.Add(Me.txtCurrentFolder)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.cmdClearApp)
        Me.Panel2.Controls.Add(Me.cmdSharePointListURL)
        Me.Panel2.Controls.Add(Me.txtSharePointListURL)
        Me.Panel2.Controls.Add(Me.lblSelectList)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(775, 194)
        Me.Panel2.TabIndex = 9
        '
        'tsCopyMappingFrom
        '
        Me.tsCopyMappingFrom.Dock = System.Windows.Forms.DockStyle.None
        Me.tsCopyMappingFrom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCopyMappingFrom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuMapping})
        Me.tsCopyMappingFrom.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tsCopyMappingFrom.Location = New System.Drawing.Point(607, 147)
        Me.tsCopyMappingFrom.Name = "tsCopyMappingFrom"
        Me.tsCopyMappingFrom.Size = New System.Drawing.Size(64, 22)
        Me.tsCopyMappingFrom.TabIndex = 33
        Me.tsCopyMappingFrom.Text = "ToolStrip1"
        Me.tsCopyMappingFrom.Visible = True
        '
        'menuMapping
        '
        Me.menuMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menuMapping.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdCopyFromCommon, Me.cmdCopyFromFolder, Me.ToolStripSeparator1, Me.cmdCopyListAndMappingFromCommon, Me.cmdCopyListAndMappingFromFolder})
        Me.menuMapping.Image = CType(resources.GetObject("menuMapping.Image"), System.Drawing.Image)
        Me.menuMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuMapping.Name = "menuMapping"
        Me.menuMapping.Size = New System.Drawing.Size(63, 19)
        Me.menuMapping.Text = "Copy ..."
        '
        'cmdCopyFromCommon
        '
        Me.cmdCopyFromCommon.Name = "cmdCopyFromCommon"
        Me.cmdCopyFromCommon.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyFromCommon.Text = "Mappings Only from Common Pool"
        '
        'cmdCopyFromFolder
        '
        Me.cmdCopyFromFolder.Name = "cmdCopyFromFolder"
        Me.cmdCopyFromFolder.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyFromFolder.Text = "Mappings Only from Folder Pool"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(338, 6)
        '
        'cmdCopyListAndMappingFromCommon
        '
        Me.cmdCopyListAndMappingFromCommon.Name = "cmdCopyListAndMappingFromCommon"
        Me.cmdCopyListAndMappingFromCommon.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyListAndMappingFromCommon.Text = "SharePoint List and Mappings from Common Pool"
        '
        'cmdCopyListAndMappingFromFolder
        '
        Me.cmdCopyListAndMappingFromFolder.Name = "cmdCopyListAndMappingFromFolder"
        Me.cmdCopyListAndMappingFromFolder.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyListAndMappingFromFolder.Text = "SharePoint List and Mappings from Folder Pool"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(494, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Pre Defined Field"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Beige
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(454, 181)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(34, 13)
        Me.PictureBox2.TabIndex = 31
        Me.PictureBox2.TabStop = False
        '
        'panelCustom
        '
        Me.panelCustom.Controls.Add(Me.cmdRetrieve)
        Me.panelCustom.Controls.Add(Me.txtMessageClass)
        Me.panelCustom.Controls.Add(Me.Label12)
        Me.panelCustom.Controls.Add(Me.Label11)
        Me.panelCustom.Controls.Add(Me.cboClass)
        Me.panelCustom.Controls.Add(Me.Label10)
        Me.panelCustom.Controls.Add(Me.lblCustomFormEg)
        Me.panelCustom.Controls.Add(Me.Label8)
        Me.panelCustom.Location = New System.Drawing.Point(288, 53)
        Me.panelCustom.Name = "panelCustom"
        Me.panelCustom.Size = New System.Drawing.Size(452, 65)
        Me.panelCustom.TabIndex = 29
        '
        'cmdRetrieve
        '
        Me.cmdRetrieve.Location = New System.Drawing.Point(368, 42)
        Me.cmdRetrieve.Name = "cmdRetrieve"
        Me.cmdRetrieve.Size = New System.Drawing.Size(48, 20)
        Me.cmdRetrieve.TabIndex = 31
        Me.cmdRetrieve.Text = "Load"
        Me.cmdRetrieve.UseVisualStyleBackColor = True
        '
        'txtMessageClass
        '
        Me.txtMessageClass.Location = New System.Drawing.Point(210, 43)
        Me.txtMessageClass.Name = "txtMessageClass"
        Me.txtMessageClass.Size = New System.Drawing.Size(157, 21)
        Me.txtMessageClass.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(199, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(10, 13)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(206, 26)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(97, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Custom form name"
        '
        'cboClass
        '
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.FormattingEnabled = True
        Me.cboClass.Location = New System.Drawing.Point(0, 42)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.Size = New System.Drawing.Size(193, 21)
        Me.cboClass.TabIndex = 27
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Available Class"
        '
        'lblCustomFormEg
        '
        Me.lblCustomFormEg.AutoSize = True
        Me.lblCustomFormEg.ForeColor = System.Drawing.Color.Red
        Me.lblCustomFormEg.Location = New System.Drawing.Point(244, 5)
        Me.lblCustomFormEg.Name = "lblCustomFormEg"
        Me.lblCustomFormEg.Size = New System.Drawing.Size(149, 13)
        Me.lblCustomFormEg.TabIndex = 25
        Me.lblCustomFormEg.Text = "Eg. IPM.Note.MyCustomForm"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(-3, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(236, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Specify the message class for your custom form"
        '
        'PanelDefault
        '
        Me.PanelDefault.Controls.Add(Me.panelPostMail)
        Me.PanelDefault.Controls.Add(Me.lblDefaultClass)
        Me.PanelDefault.Controls.Add(Me.Label5)
        Me.PanelDefault.Location = New System.Drawing.Point(288, 72)
        Me.PanelDefault.Name = "PanelDefault"
        Me.PanelDefault.Size = New System.Drawing.Size(393, 46)
        Me.PanelDefault.TabIndex = 28
        '
        'panelPostMail
        '
        Me.panelPostMail.Controls.Add(Me.cmdLoadDefault)
        Me.panelPostMail.Controls.Add(Me.Label7)
        Me.panelPostMail.Controls.Add(Me.cboPostMail)
        Me.panelPostMail.Location = New System.Drawing.Point(9, 16)
        Me.panelPostMail.Name = "panelPostMail"
        Me.panelPostMail.Size = New System.Drawing.Size(374, 23)
        Me.panelPostMail.TabIndex = 28
        '
        'cmdLoadDefault
        '
        Me.cmdLoadDefault.Location = New System.Drawing.Point(313, 0)
        Me.cmdLoadDefault.Name = "cmdLoadDefault"
        Me.cmdLoadDefault.Size = New System.Drawing.Size(48, 23)
        Me.cmdLoadDefault.TabIndex = 27
        Me.cmdLoadDefault.Text = "Load"
        Me.cmdLoadDefault.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Select a mail or post item:"
        '
        'cboPostMail
        '
        Me.cboPostMail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPostMail.FormattingEnabled = True
        Me.cboPostMail.Location = New System.Drawing.Point(139, 1)
        Me.cboPostMail.Name = "cboPostMail"
        Me.cboPostMail.Size = New System.Drawing.Size(168, 21)
        Me.cboPostMail.TabIndex = 26
        '
        'lblDefaultClass
        '
        Me.lblDefaultClass.AutoSize = True
        Me.lblDefaultClass.ForeColor = System.Drawing.Color.Red
        Me.lblDefaultClass.Location = New System.Drawing.Point(72, 0)
        Me.lblDefaultClass.Name = "lblDefaultClass"
        Me.lblDefaultClass.Size = New System.Drawing.Size(52, 13)
        Me.lblDefaultClass.TabIndex = 24
        Me.lblDefaultClass.Text = "IPM.Note"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Form Class:"
        '
        'optCustomForm
        '
        Me.optCustomForm.AutoSize = True
        Me.optCustomForm.Location = New System.Drawing.Point(125, 101)
        Me.optCustomForm.Name = "optCustomForm"
        Me.optCustomForm.Size = New System.Drawing.Size(88, 17)
        Me.optCustomForm.TabIndex = 27
        Me.optCustomForm.TabStop = True
        Me.optCustomForm.Text = "Custom Form"
        Me.optCustomForm.UseVisualStyleBackColor = True
        '
        'optDefaultForm
        '
        Me.optDefaultForm.AutoSize = True
        Me.optDefaultForm.Location = New System.Drawing.Point(125, 75)
        Me.optDefaultForm.Name = "optDefaultForm"
        Me.optDefaultForm.Size = New System.Drawing.Size(85, 17)
        Me.optDefaultForm.TabIndex = 26
        Me.optDefaultForm.TabStop = True
        Me.optDefaultForm.Text = "Default form"
        Me.optDefaultForm.UseVisualStyleBackColor = True
        '
        'optRetrieveFirstItem
        '
        Me.optRetrieveFirstItem.AutoSize = True
        Me.optRetrieveFirstItem.Location = New System.Drawing.Point(125, 52)
        Me.optRetrieveFirstItem.Name = "optRetrieveFirstItem"
        Me.optRetrieveFirstItem.Size = New System.Drawing.Size(155, 17)
        Me.optRetrieveFirstItem.TabIndex = 25
        Me.optRetrieveFirstItem.TabStop = True
        Me.optRetrieveFirstItem.Text = "Retrieve from the first item"
        Me.optRetrieveFirstItem.UseVisualStyleBackColor = True
        '
        'lblFormCaption
        '
        Me.lblFormCaption.AutoSize = True
        Me.lblFormCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormCaption.Location = New System.Drawing.Point(3, 36)
        Me.lblFormCaption.Name = "lblFormCaption"
        Me.lblFormCaption.Size = New System.Drawing.Size(189, 13)
        Me.lblFormCaption.TabIndex = 24
        Me.lblFormCaption.Text = "Which Form do you want to use?"
        '
        'txtCurrentFolder
        '
        Me.txtCurrentFolder.BackColor = System.Drawing.Color.SeaShell
        Me.txtCurrentFolder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrentFolder.Location = New System.Drawing.Point(125, 9)
        Me.txtCurrentFolder.Name = "txtCurrentFolder"
        Me.txtCurrentFolder.ReadOnly = True
        Me.txtCurrentFolder.Size = New System.Drawing.Size(644, 21)
        Me.txtCurrentFolder.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "For Outlook Folder:"
        '
        'cmdClearApp
        '
        Me.cmdClearApp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearApp.Location = New System.Drawing.Point(548, 147)
        Me.cmdClearApp.Name = "cmdClearApp"
        Me.cmdClearApp.Size = New System.Drawing.Size(56, 27)
        Me.cmdClearApp.TabIndex = 21
        Me.cmdClearApp.Text = "Clear"
        Me.cmdClearApp.UseVisualStyleBackColor = True
        '
        'cmdSharePointListURL
        '
        Me.cmdSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSharePointListURL.Location = New System.Drawing.Point(436, 147)
        Me.cmdSharePointListURL.Name = "cmdSharePointListURL"
        Me.cmdSharePointListURL.Size = New System.Drawing.Size(106, 27)
        Me.cmdSharePointListURL.TabIndex = 20
        Me.cmdSharePointListURL.Text = "Specify URL..."
        Me.cmdSharePointListURL.UseVisualStyleBackColor = True
        '
        'txtSharePointListURL
        '
        Me.txtSharePointListURL.BackColor = System.Drawing.Color.SeaShell
        Me.txtSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSharePointListURL.Location = New System.Drawing.Point(0, 151)
        Me.txtSharePointListURL.Name = "txtSharePointListURL"
        Me.txtSharePointListURL.ReadOnly = True
        Me.txtSharePointListURL.Size = New System.Drawing.Size(430, 21)
        Me.txtSharePointListURL.TabIndex = 19
        '
        'lblSelectList
        '
        Me.lblSelectList.AutoSize = True
        Me.lblSelectList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectList.Location = New System.Drawing.Point(-3, 135)
        Me.lblSelectList.Name = "lblSelectList"
        Me.lblSelectList.Size = New System.Drawing.Size(389, 13)
        Me.lblSelectList.TabIndex = 18
        Me.lblSelectList.Text = "SharePoint list to which items from this folder would be published to"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(675, 181)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "User Defined Field"
        '
        'FPS
        '
        Me.FPS.DataSource = Nothing
        Me.FPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FPS.Location = New System.Drawing.Point(3, 203)
        Me.FPS.Name = "FPS"
        Me.FPS.OcxState = CType(resources.GetObject("FPS.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FPS.Size = New System.Drawing.Size(778, 336)
        Me.FPS.TabIndex = 10
        '
        'fMappings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 612)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "fMappings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fields Mapping - Outlook to SharePoint"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tsCopyMappingFrom.ResumeLayout(False)
        Me.tsCopyMappingFrom.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelCustom.ResumeLayout(False)
        Me.panelCustom.PerformLayout()
        Me.PanelDefault.ResumeLayout(False)
        Me.PanelDefault.PerformLayout()
        Me.panelPostMail.ResumeLayout(False)
        Me.panelPostMail.PerformLayout()
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtSharePointListURL As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectList As System.Windows.Forms.Label
    Friend WithEvents cmdSharePointListURL As System.Windows.Forms.Button
    Friend WithEvents FPS As AxFPUSpreadADO.AxfpSpread
    Friend WithEvents cmdClearApp As System.Windows.Forms.Button
    Friend WithEvents optCustomForm As System.Windows.Forms.RadioButton
    Friend WithEvents optDefaultForm As System.Windows.Forms.RadioButton
    Friend WithEvents optRetrieveFirstItem As System.Windows.Forms.RadioButton
    Friend WithEvents lblFormCaption As System.Windows.Forms.Label
    Friend WithEvents txtCurrentFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PanelDefault As System.Windows.Forms.Panel
    Friend WithEvents cmdLoadDefault As System.Windows.Forms.Button
    Friend WithEvents cboPostMail As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblDefaultClass As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents panelCustom As System.Windows.Forms.Panel
    Friend WithEvents lblCustomFormEg As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtMessageClass As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboClass As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmdRetrieve As System.Windows.Forms.Button
    Friend WithEvents panelPostMail As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents tsCopyMappingFrom As System.Windows.Forms.ToolStrip
    Friend WithEvents menuMapping As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents cmdCopyFromCommon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdCopyFromFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdCopyListAndMappingFromCommon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdCopyListAndMappingFromFolder As System.Windows.Forms.ToolStripMenuItem
End Class
