Partial Class frmPoles
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPoles))
        Me.dgPoles = New System.Windows.Forms.DataGridView()
        Me.popup1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImportPolesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportPolesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddPoleTypeFIlterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnResetTip = New System.Windows.Forms.Button()
        Me.chkExternalTipload = New System.Windows.Forms.CheckBox()
        Me.lblUplift = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.Conductors = New System.Windows.Forms.TabPage()
        Me.dgvSegs = New System.Windows.Forms.DataGridView()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.stays = New System.Windows.Forms.TabPage()
        Me.txtStayAngle = New CustomControls.clsxTextBox()
        Me.txtStayHt = New CustomControls.clsxTextBox()
        Me.txtStayDir = New CustomControls.clsxTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkStayed = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Constructions = New System.Windows.Forms.TabPage()
        Me.btnSpacRules = New System.Windows.Forms.Button()
        Me.dgvConstr = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Plant = New System.Windows.Forms.TabPage()
        Me.chkPlant1New = New System.Windows.Forms.CheckBox()
        Me.cmbPlant = New System.Windows.Forms.ComboBox()
        Me.txtPlantHt = New CustomControls.clsxTextBox()
        Me.txtPlantDir = New CustomControls.clsxTextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tabLoads = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dgvCCTLoads = New System.Windows.Forms.DataGridView()
        Me.btnOpenTip = New System.Windows.Forms.Button()
        Me.btnSaveTip = New System.Windows.Forms.Button()
        Me.btnRemPic = New System.Windows.Forms.Button()
        Me.btnBrowse1 = New System.Windows.Forms.Button()
        Me.txtPhoto = New System.Windows.Forms.TextBox()
        Me.picPhoto = New System.Windows.Forms.PictureBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dgSummary = New System.Windows.Forms.DataGridView()
        Me.PolesNav = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbGotoPole = New System.Windows.Forms.ToolStripComboBox()
        Me.btnColour = New System.Windows.Forms.ToolStripButton()
        Me.HtmlPanel1 = New HtmlRenderer.HtmlPanel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        CType(Me.dgPoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popup1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.Conductors.SuspendLayout()
        CType(Me.dgvSegs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.stays.SuspendLayout()
        Me.Constructions.SuspendLayout()
        CType(Me.dgvConstr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Plant.SuspendLayout()
        Me.tabLoads.SuspendLayout()
        CType(Me.dgvCCTLoads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PolesNav, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PolesNav.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgPoles
        '
        Me.dgPoles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPoles.ContextMenuStrip = Me.popup1
        Me.dgPoles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgPoles.Location = New System.Drawing.Point(4, 4)
        Me.dgPoles.Margin = New System.Windows.Forms.Padding(4)
        Me.dgPoles.MultiSelect = False
        Me.dgPoles.Name = "dgPoles"
        Me.dgPoles.RowHeadersWidth = 51
        Me.dgPoles.Size = New System.Drawing.Size(1405, 453)
        Me.dgPoles.TabIndex = 0
        '
        'popup1
        '
        Me.popup1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popup1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportPolesToolStripMenuItem, Me.ExportPolesToolStripMenuItem, Me.ToolStripSeparator1, Me.AddPoleTypeFIlterToolStripMenuItem})
        Me.popup1.Name = "popup1"
        Me.popup1.Size = New System.Drawing.Size(199, 82)
        '
        'ImportPolesToolStripMenuItem
        '
        Me.ImportPolesToolStripMenuItem.Name = "ImportPolesToolStripMenuItem"
        Me.ImportPolesToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.ImportPolesToolStripMenuItem.Text = "Import poles"
        '
        'ExportPolesToolStripMenuItem
        '
        Me.ExportPolesToolStripMenuItem.Name = "ExportPolesToolStripMenuItem"
        Me.ExportPolesToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.ExportPolesToolStripMenuItem.Text = "Export poles"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(195, 6)
        '
        'AddPoleTypeFIlterToolStripMenuItem
        '
        Me.AddPoleTypeFIlterToolStripMenuItem.Name = "AddPoleTypeFIlterToolStripMenuItem"
        Me.AddPoleTypeFIlterToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.AddPoleTypeFIlterToolStripMenuItem.Text = "Add Pole Type Set"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1421, 490)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgPoles)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(1413, 461)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Summary"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnResetTip)
        Me.TabPage2.Controls.Add(Me.chkExternalTipload)
        Me.TabPage2.Controls.Add(Me.lblUplift)
        Me.TabPage2.Controls.Add(Me.TabControl2)
        Me.TabPage2.Controls.Add(Me.btnOpenTip)
        Me.TabPage2.Controls.Add(Me.btnSaveTip)
        Me.TabPage2.Controls.Add(Me.btnRemPic)
        Me.TabPage2.Controls.Add(Me.btnBrowse1)
        Me.TabPage2.Controls.Add(Me.txtPhoto)
        Me.TabPage2.Controls.Add(Me.picPhoto)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.dgSummary)
        Me.TabPage2.Controls.Add(Me.PolesNav)
        Me.TabPage2.Controls.Add(Me.HtmlPanel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(1413, 461)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Details"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnResetTip
        '
        Me.btnResetTip.Location = New System.Drawing.Point(172, 325)
        Me.btnResetTip.Margin = New System.Windows.Forms.Padding(4)
        Me.btnResetTip.Name = "btnResetTip"
        Me.btnResetTip.Size = New System.Drawing.Size(67, 31)
        Me.btnResetTip.TabIndex = 44
        Me.btnResetTip.Text = "Reset"
        Me.btnResetTip.UseVisualStyleBackColor = True
        '
        'chkExternalTipload
        '
        Me.chkExternalTipload.AutoSize = True
        Me.chkExternalTipload.Location = New System.Drawing.Point(13499, 335)
        Me.chkExternalTipload.Margin = New System.Windows.Forms.Padding(4)
        Me.chkExternalTipload.Name = "chkExternalTipload"
        Me.chkExternalTipload.Size = New System.Drawing.Size(100, 21)
        Me.chkExternalTipload.TabIndex = 42
        Me.chkExternalTipload.Text = "CheckBox1"
        Me.chkExternalTipload.UseVisualStyleBackColor = True
        '
        'lblUplift
        '
        Me.lblUplift.AutoSize = True
        Me.lblUplift.Location = New System.Drawing.Point(525, 400)
        Me.lblUplift.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUplift.Name = "lblUplift"
        Me.lblUplift.Size = New System.Drawing.Size(13, 17)
        Me.lblUplift.TabIndex = 41
        Me.lblUplift.Text = "-"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.Conductors)
        Me.TabControl2.Controls.Add(Me.stays)
        Me.TabControl2.Controls.Add(Me.Constructions)
        Me.TabControl2.Controls.Add(Me.Plant)
        Me.TabControl2.Controls.Add(Me.tabLoads)
        Me.TabControl2.Location = New System.Drawing.Point(529, 18)
        Me.TabControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(587, 375)
        Me.TabControl2.TabIndex = 40
        '
        'Conductors
        '
        Me.Conductors.Controls.Add(Me.dgvSegs)
        Me.Conductors.Controls.Add(Me.lblMsg)
        Me.Conductors.Location = New System.Drawing.Point(4, 25)
        Me.Conductors.Margin = New System.Windows.Forms.Padding(4)
        Me.Conductors.Name = "Conductors"
        Me.Conductors.Size = New System.Drawing.Size(579, 346)
        Me.Conductors.TabIndex = 2
        Me.Conductors.Text = "Conductors"
        Me.Conductors.UseVisualStyleBackColor = True
        '
        'dgvSegs
        '
        Me.dgvSegs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSegs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSegs.Location = New System.Drawing.Point(0, 0)
        Me.dgvSegs.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvSegs.Name = "dgvSegs"
        Me.dgvSegs.RowHeadersWidth = 51
        Me.dgvSegs.Size = New System.Drawing.Size(579, 346)
        Me.dgvSegs.TabIndex = 0
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(4, 20)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(51, 17)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.Text = "Label5"
        '
        'stays
        '
        Me.stays.Controls.Add(Me.txtStayAngle)
        Me.stays.Controls.Add(Me.txtStayHt)
        Me.stays.Controls.Add(Me.txtStayDir)
        Me.stays.Controls.Add(Me.Label4)
        Me.stays.Controls.Add(Me.chkStayed)
        Me.stays.Controls.Add(Me.Label2)
        Me.stays.Controls.Add(Me.Label3)
        Me.stays.Location = New System.Drawing.Point(4, 25)
        Me.stays.Margin = New System.Windows.Forms.Padding(4)
        Me.stays.Name = "stays"
        Me.stays.Padding = New System.Windows.Forms.Padding(4)
        Me.stays.Size = New System.Drawing.Size(579, 346)
        Me.stays.TabIndex = 0
        Me.stays.Text = "Stays"
        Me.stays.UseVisualStyleBackColor = True
        '
        'txtStayAngle
        '
        Me.txtStayAngle.Location = New System.Drawing.Point(59, 166)
        Me.txtStayAngle.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStayAngle.Name = "txtStayAngle"
        Me.txtStayAngle.Size = New System.Drawing.Size(145, 22)
        Me.txtStayAngle.TabIndex = 9
        Me.txtStayAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtStayHt
        '
        Me.txtStayHt.Location = New System.Drawing.Point(59, 118)
        Me.txtStayHt.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStayHt.Name = "txtStayHt"
        Me.txtStayHt.Size = New System.Drawing.Size(145, 22)
        Me.txtStayHt.TabIndex = 8
        Me.txtStayHt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtStayDir
        '
        Me.txtStayDir.Location = New System.Drawing.Point(59, 70)
        Me.txtStayDir.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStayDir.Name = "txtStayDir"
        Me.txtStayDir.Size = New System.Drawing.Size(145, 22)
        Me.txtStayDir.TabIndex = 7
        Me.txtStayDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(55, 146)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Angle to ground"
        '
        'chkStayed
        '
        Me.chkStayed.AutoSize = True
        Me.chkStayed.Location = New System.Drawing.Point(59, 26)
        Me.chkStayed.Margin = New System.Windows.Forms.Padding(4)
        Me.chkStayed.Name = "chkStayed"
        Me.chkStayed.Size = New System.Drawing.Size(118, 21)
        Me.chkStayed.TabIndex = 0
        Me.chkStayed.Text = "Pole is stayed"
        Me.chkStayed.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(55, 49)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Direction"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(55, 98)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Attachment Ht"
        '
        'Constructions
        '
        Me.Constructions.Controls.Add(Me.btnSpacRules)
        Me.Constructions.Controls.Add(Me.dgvConstr)
        Me.Constructions.Controls.Add(Me.Label1)
        Me.Constructions.Location = New System.Drawing.Point(4, 25)
        Me.Constructions.Margin = New System.Windows.Forms.Padding(4)
        Me.Constructions.Name = "Constructions"
        Me.Constructions.Padding = New System.Windows.Forms.Padding(4)
        Me.Constructions.Size = New System.Drawing.Size(579, 346)
        Me.Constructions.TabIndex = 1
        Me.Constructions.Text = "Constructions"
        Me.Constructions.UseVisualStyleBackColor = True
        '
        'btnSpacRules
        '
        Me.btnSpacRules.Location = New System.Drawing.Point(225, 12)
        Me.btnSpacRules.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSpacRules.Name = "btnSpacRules"
        Me.btnSpacRules.Size = New System.Drawing.Size(155, 28)
        Me.btnSpacRules.TabIndex = 2
        Me.btnSpacRules.Text = "Apply spacing rules"
        Me.btnSpacRules.UseVisualStyleBackColor = True
        '
        'dgvConstr
        '
        Me.dgvConstr.AllowUserToResizeRows = False
        Me.dgvConstr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConstr.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgvConstr.Location = New System.Drawing.Point(4, 55)
        Me.dgvConstr.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvConstr.Name = "dgvConstr"
        Me.dgvConstr.RowHeadersWidth = 28
        Me.dgvConstr.Size = New System.Drawing.Size(571, 287)
        Me.dgvConstr.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(194, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Add Constructions to the pole"
        '
        'Plant
        '
        Me.Plant.Controls.Add(Me.chkPlant1New)
        Me.Plant.Controls.Add(Me.cmbPlant)
        Me.Plant.Controls.Add(Me.txtPlantHt)
        Me.Plant.Controls.Add(Me.txtPlantDir)
        Me.Plant.Controls.Add(Me.Label6)
        Me.Plant.Controls.Add(Me.Label7)
        Me.Plant.Location = New System.Drawing.Point(4, 25)
        Me.Plant.Margin = New System.Windows.Forms.Padding(4)
        Me.Plant.Name = "Plant"
        Me.Plant.Size = New System.Drawing.Size(579, 346)
        Me.Plant.TabIndex = 3
        Me.Plant.Text = "Plant"
        Me.Plant.UseVisualStyleBackColor = True
        '
        'chkPlant1New
        '
        Me.chkPlant1New.AutoSize = True
        Me.chkPlant1New.Location = New System.Drawing.Point(276, 23)
        Me.chkPlant1New.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPlant1New.Name = "chkPlant1New"
        Me.chkPlant1New.Size = New System.Drawing.Size(57, 21)
        Me.chkPlant1New.TabIndex = 18
        Me.chkPlant1New.Text = "New"
        Me.chkPlant1New.UseVisualStyleBackColor = True
        '
        'cmbPlant
        '
        Me.cmbPlant.FormattingEnabled = True
        Me.cmbPlant.Location = New System.Drawing.Point(59, 21)
        Me.cmbPlant.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPlant.Name = "cmbPlant"
        Me.cmbPlant.Size = New System.Drawing.Size(208, 24)
        Me.cmbPlant.TabIndex = 17
        '
        'txtPlantHt
        '
        Me.txtPlantHt.Location = New System.Drawing.Point(59, 119)
        Me.txtPlantHt.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPlantHt.Name = "txtPlantHt"
        Me.txtPlantHt.Size = New System.Drawing.Size(145, 22)
        Me.txtPlantHt.TabIndex = 15
        Me.txtPlantHt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPlantDir
        '
        Me.txtPlantDir.Location = New System.Drawing.Point(59, 71)
        Me.txtPlantDir.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPlantDir.Name = "txtPlantDir"
        Me.txtPlantDir.Size = New System.Drawing.Size(145, 22)
        Me.txtPlantDir.TabIndex = 14
        Me.txtPlantDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(55, 50)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Direction"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(55, 100)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 17)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Attachment Ht"
        '
        'tabLoads
        '
        Me.tabLoads.Controls.Add(Me.Label5)
        Me.tabLoads.Controls.Add(Me.dgvCCTLoads)
        Me.tabLoads.Location = New System.Drawing.Point(4, 25)
        Me.tabLoads.Name = "tabLoads"
        Me.tabLoads.Size = New System.Drawing.Size(579, 346)
        Me.tabLoads.TabIndex = 4
        Me.tabLoads.Text = "Loads"
        Me.tabLoads.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(573, 30)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Vertical Loads at Uplift Temperature"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgvCCTLoads
        '
        Me.dgvCCTLoads.AllowUserToAddRows = False
        Me.dgvCCTLoads.AllowUserToDeleteRows = False
        Me.dgvCCTLoads.AllowUserToResizeRows = False
        Me.dgvCCTLoads.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCCTLoads.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgvCCTLoads.Location = New System.Drawing.Point(0, 33)
        Me.dgvCCTLoads.Name = "dgvCCTLoads"
        Me.dgvCCTLoads.ReadOnly = True
        Me.dgvCCTLoads.RowHeadersWidth = 51
        Me.dgvCCTLoads.RowTemplate.Height = 24
        Me.dgvCCTLoads.Size = New System.Drawing.Size(579, 313)
        Me.dgvCCTLoads.TabIndex = 3
        '
        'btnOpenTip
        '
        Me.btnOpenTip.Location = New System.Drawing.Point(11, 325)
        Me.btnOpenTip.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOpenTip.Name = "btnOpenTip"
        Me.btnOpenTip.Size = New System.Drawing.Size(153, 31)
        Me.btnOpenTip.TabIndex = 38
        Me.btnOpenTip.Text = "Open pole in tipload"
        Me.btnOpenTip.UseVisualStyleBackColor = True
        '
        'btnSaveTip
        '
        Me.btnSaveTip.Location = New System.Drawing.Point(11, 363)
        Me.btnSaveTip.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSaveTip.Name = "btnSaveTip"
        Me.btnSaveTip.Size = New System.Drawing.Size(228, 31)
        Me.btnSaveTip.TabIndex = 37
        Me.btnSaveTip.Text = "Save tipload data"
        Me.btnSaveTip.UseVisualStyleBackColor = True
        '
        'btnRemPic
        '
        Me.btnRemPic.Location = New System.Drawing.Point(11, 287)
        Me.btnRemPic.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRemPic.Name = "btnRemPic"
        Me.btnRemPic.Size = New System.Drawing.Size(228, 31)
        Me.btnRemPic.TabIndex = 35
        Me.btnRemPic.Text = "Clear picture"
        Me.btnRemPic.UseVisualStyleBackColor = True
        '
        'btnBrowse1
        '
        Me.btnBrowse1.Location = New System.Drawing.Point(11, 249)
        Me.btnBrowse1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBrowse1.Name = "btnBrowse1"
        Me.btnBrowse1.Size = New System.Drawing.Size(228, 31)
        Me.btnBrowse1.TabIndex = 33
        Me.btnBrowse1.Text = "Browse for picture"
        Me.btnBrowse1.UseVisualStyleBackColor = True
        '
        'txtPhoto
        '
        Me.txtPhoto.Location = New System.Drawing.Point(11, 217)
        Me.txtPhoto.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPhoto.Name = "txtPhoto"
        Me.txtPhoto.ReadOnly = True
        Me.txtPhoto.Size = New System.Drawing.Size(227, 22)
        Me.txtPhoto.TabIndex = 32
        '
        'picPhoto
        '
        Me.picPhoto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPhoto.Location = New System.Drawing.Point(11, 18)
        Me.picPhoto.Margin = New System.Windows.Forms.Padding(4)
        Me.picPhoto.Name = "picPhoto"
        Me.picPhoto.Size = New System.Drawing.Size(227, 190)
        Me.picPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPhoto.TabIndex = 31
        Me.picPhoto.TabStop = False
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(267, 234)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(37, 160)
        Me.Label19.TabIndex = 30
        Me.Label19.Text = "270"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(484, 234)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(37, 160)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "90"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(309, 396)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(173, 20)
        Me.Label17.TabIndex = 28
        Me.Label17.Text = "180"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(309, 208)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(173, 22)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "0"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(309, 234)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(173, 160)
        Me.Panel1.TabIndex = 26
        '
        'dgSummary
        '
        Me.dgSummary.AllowUserToAddRows = False
        Me.dgSummary.AllowUserToDeleteRows = False
        Me.dgSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgSummary.Dock = System.Windows.Forms.DockStyle.Right
        Me.dgSummary.Location = New System.Drawing.Point(1126, 4)
        Me.dgSummary.Margin = New System.Windows.Forms.Padding(4)
        Me.dgSummary.Name = "dgSummary"
        Me.dgSummary.RowHeadersWidth = 51
        Me.dgSummary.Size = New System.Drawing.Size(283, 425)
        Me.dgSummary.TabIndex = 9
        '
        'PolesNav
        '
        Me.PolesNav.AddNewItem = Nothing
        Me.PolesNav.CountItem = Me.BindingNavigatorCountItem
        Me.PolesNav.DeleteItem = Nothing
        Me.PolesNav.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PolesNav.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.PolesNav.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.ToolStripLabel1, Me.cmbGotoPole, Me.btnColour})
        Me.PolesNav.Location = New System.Drawing.Point(4, 429)
        Me.PolesNav.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.PolesNav.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.PolesNav.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.PolesNav.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.PolesNav.Name = "PolesNav"
        Me.PolesNav.PositionItem = Me.BindingNavigatorPositionItem
        Me.PolesNav.Size = New System.Drawing.Size(1405, 28)
        Me.PolesNav.TabIndex = 0
        Me.PolesNav.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(45, 25)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number of items"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(29, 25)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(29, 25)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 28)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(65, 27)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.ToolTipText = "Current position"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 28)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(29, 25)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(29, 25)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(85, 25)
        Me.ToolStripLabel1.Text = "Go to Pole: "
        '
        'cmbGotoPole
        '
        Me.cmbGotoPole.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmbGotoPole.Name = "cmbGotoPole"
        Me.cmbGotoPole.Size = New System.Drawing.Size(160, 28)
        '
        'btnColour
        '
        Me.btnColour.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnColour.Image = CType(resources.GetObject("btnColour.Image"), System.Drawing.Image)
        Me.btnColour.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnColour.Name = "btnColour"
        Me.btnColour.Size = New System.Drawing.Size(29, 25)
        Me.btnColour.Text = "Colour"
        '
        'HtmlPanel1
        '
        Me.HtmlPanel1.AutoScroll = True
        Me.HtmlPanel1.AvoidGeometryAntialias = False
        Me.HtmlPanel1.AvoidImagesLateLoading = False
        Me.HtmlPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.HtmlPanel1.BaseStylesheet = Nothing
        Me.HtmlPanel1.Location = New System.Drawing.Point(271, 18)
        Me.HtmlPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.HtmlPanel1.Name = "HtmlPanel1"
        Me.HtmlPanel1.Size = New System.Drawing.Size(235, 190)
        Me.HtmlPanel1.TabIndex = 43
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmPoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1421, 490)
        Me.Controls.Add(Me.TabControl1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPoles"
        Me.ShowInTaskbar = False
        Me.Text = "Poles"
        CType(Me.dgPoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popup1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.Conductors.ResumeLayout(False)
        Me.Conductors.PerformLayout()
        CType(Me.dgvSegs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.stays.ResumeLayout(False)
        Me.stays.PerformLayout()
        Me.Constructions.ResumeLayout(False)
        Me.Constructions.PerformLayout()
        CType(Me.dgvConstr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Plant.ResumeLayout(False)
        Me.Plant.PerformLayout()
        Me.tabLoads.ResumeLayout(False)
        CType(Me.dgvCCTLoads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PolesNav, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PolesNav.ResumeLayout(False)
        Me.PolesNav.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
