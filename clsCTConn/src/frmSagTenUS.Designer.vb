<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSagTenUS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkIsMetric = New System.Windows.Forms.CheckBox()
        Me.lblGrids = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvResults = New System.Windows.Forms.DataGridView()
        Me.dgvResults2 = New System.Windows.Forms.DataGridView()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblGoverning = New System.Windows.Forms.Label()
        Me.btnCondsearch = New System.Windows.Forms.Button()
        Me.lblCondProp = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkTW = New System.Windows.Forms.CheckBox()
        Me.btntoSeg = New System.Windows.Forms.Button()
        Me.lblLimiting = New System.Windows.Forms.Label()
        Me.lblLoad = New System.Windows.Forms.Label()
        Me.chkShowPdf = New System.Windows.Forms.CheckBox()
        Me.txtCreepTemp = New System.Windows.Forms.TextBox()
        Me.chkCreep = New System.Windows.Forms.CheckBox()
        Me.InclinedFtTxtBox = New System.Windows.Forms.TextBox()
        Me.SPanFtTxtBox = New System.Windows.Forms.TextBox()
        Me.btnCalc = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.concantenated_Conductor_NameComboBox = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtIceDens = New CustomControls.clsxTextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbLoadNames = New System.Windows.Forms.ComboBox()
        Me.dgTemps = New System.Windows.Forms.DataGridView()
        Me.btnSaveLoadings = New System.Windows.Forms.Button()
        Me.btnLoadLoadings = New System.Windows.Forms.Button()
        Me.dgLoadings = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.radFinal = New System.Windows.Forms.RadioButton()
        Me.lblCond = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblRS = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtInc = New CustomControls.clsxTextBox()
        Me.txtMax = New CustomControls.clsxTextBox()
        Me.txtMin = New CustomControls.clsxTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.radInit = New System.Windows.Forms.RadioButton()
        Me.lblName1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnGenerateStringingTable = New System.Windows.Forms.Button()
        Me.cmdBr = New System.Windows.Forms.Button()
        Me.txtSave = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dgvStrTemps = New System.Windows.Forms.DataGridView()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.radTime = New System.Windows.Forms.RadioButton()
        Me.radSag = New System.Windows.Forms.RadioButton()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.radsag10_4 = New System.Windows.Forms.RadioButton()
        Me.radsag10_2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.radkAll = New System.Windows.Forms.RadioButton()
        Me.radkMess = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.radAfter = New System.Windows.Forms.RadioButton()
        Me.radBefore = New System.Windows.Forms.RadioButton()
        Me.txtWtExtras = New CustomControls.clsxTextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDiamExtra = New CustomControls.clsxTextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtNumExtras = New CustomControls.clsxTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkMessenger = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dgvProps = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtProjname = New System.Windows.Forms.ToolStripTextBox()
        Me.SD1 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvResults2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgTemps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgLoadings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgvStrTemps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.dgvProps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 31)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1316, 543)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkIsMetric)
        Me.TabPage1.Controls.Add(Me.lblGrids)
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Controls.Add(Me.txtDesc)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.lblGoverning)
        Me.TabPage1.Controls.Add(Me.btnCondsearch)
        Me.TabPage1.Controls.Add(Me.lblCondProp)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.btntoSeg)
        Me.TabPage1.Controls.Add(Me.lblLimiting)
        Me.TabPage1.Controls.Add(Me.lblLoad)
        Me.TabPage1.Controls.Add(Me.chkShowPdf)
        Me.TabPage1.Controls.Add(Me.txtCreepTemp)
        Me.TabPage1.Controls.Add(Me.chkCreep)
        Me.TabPage1.Controls.Add(Me.InclinedFtTxtBox)
        Me.TabPage1.Controls.Add(Me.SPanFtTxtBox)
        Me.TabPage1.Controls.Add(Me.btnCalc)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cmbType)
        Me.TabPage1.Controls.Add(Me.concantenated_Conductor_NameComboBox)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(1308, 514)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Summary"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkIsMetric
        '
        Me.chkIsMetric.AutoSize = True
        Me.chkIsMetric.Location = New System.Drawing.Point(227, 311)
        Me.chkIsMetric.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkIsMetric.Name = "chkIsMetric"
        Me.chkIsMetric.Size = New System.Drawing.Size(141, 21)
        Me.chkIsMetric.TabIndex = 68
        Me.chkIsMetric.Text = "Interface is Metric"
        Me.chkIsMetric.UseVisualStyleBackColor = True
        Me.chkIsMetric.Visible = False
        '
        'lblGrids
        '
        Me.lblGrids.Location = New System.Drawing.Point(300, 321)
        Me.lblGrids.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGrids.Name = "lblGrids"
        Me.lblGrids.Size = New System.Drawing.Size(189, 188)
        Me.lblGrids.TabIndex = 67
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(497, 46)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvResults)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvResults2)
        Me.SplitContainer1.Size = New System.Drawing.Size(800, 463)
        Me.SplitContainer1.SplitterDistance = 343
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 66
        '
        'dgvResults
        '
        Me.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResults.Location = New System.Drawing.Point(0, 0)
        Me.dgvResults.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvResults.Name = "dgvResults"
        Me.dgvResults.RowHeadersWidth = 51
        Me.dgvResults.Size = New System.Drawing.Size(800, 343)
        Me.dgvResults.TabIndex = 55
        '
        'dgvResults2
        '
        Me.dgvResults2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResults2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResults2.Location = New System.Drawing.Point(0, 0)
        Me.dgvResults2.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvResults2.Name = "dgvResults2"
        Me.dgvResults2.RowHeadersWidth = 51
        Me.dgvResults2.Size = New System.Drawing.Size(800, 115)
        Me.dgvResults2.TabIndex = 65
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(145, 145)
        Me.txtDesc.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(331, 22)
        Me.txtDesc.TabIndex = 64
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 149)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(79, 17)
        Me.Label17.TabIndex = 63
        Me.Label17.Text = "Description"
        '
        'lblGoverning
        '
        Me.lblGoverning.AutoSize = True
        Me.lblGoverning.Location = New System.Drawing.Point(849, 20)
        Me.lblGoverning.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGoverning.Name = "lblGoverning"
        Me.lblGoverning.Size = New System.Drawing.Size(38, 17)
        Me.lblGoverning.TabIndex = 62
        Me.lblGoverning.Text = "xxxxx"
        '
        'btnCondsearch
        '
        Me.btnCondsearch.Location = New System.Drawing.Point(144, 7)
        Me.btnCondsearch.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCondsearch.Name = "btnCondsearch"
        Me.btnCondsearch.Size = New System.Drawing.Size(289, 27)
        Me.btnCondsearch.TabIndex = 61
        Me.btnCondsearch.Text = "Conductor Search"
        Me.btnCondsearch.UseVisualStyleBackColor = True
        '
        'lblCondProp
        '
        Me.lblCondProp.AutoSize = True
        Me.lblCondProp.Location = New System.Drawing.Point(281, 180)
        Me.lblCondProp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCondProp.Name = "lblCondProp"
        Me.lblCondProp.Size = New System.Drawing.Size(77, 17)
        Me.lblCondProp.TabIndex = 60
        Me.lblCondProp.Text = "Conductor:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkTW)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 438)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(279, 60)
        Me.GroupBox3.TabIndex = 59
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Conductor Variants"
        '
        'chkTW
        '
        Me.chkTW.AutoSize = True
        Me.chkTW.Enabled = False
        Me.chkTW.Location = New System.Drawing.Point(8, 23)
        Me.chkTW.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTW.Name = "chkTW"
        Me.chkTW.Size = New System.Drawing.Size(111, 21)
        Me.chkTW.TabIndex = 0
        Me.chkTW.Text = "Twinned pair"
        Me.chkTW.UseVisualStyleBackColor = True
        '
        'btntoSeg
        '
        Me.btntoSeg.Location = New System.Drawing.Point(141, 380)
        Me.btntoSeg.Margin = New System.Windows.Forms.Padding(4)
        Me.btntoSeg.Name = "btntoSeg"
        Me.btntoSeg.Size = New System.Drawing.Size(148, 50)
        Me.btntoSeg.TabIndex = 58
        Me.btntoSeg.Text = "Return to Segment Window"
        Me.btntoSeg.UseVisualStyleBackColor = True
        Me.btntoSeg.Visible = False
        '
        'lblLimiting
        '
        Me.lblLimiting.AutoSize = True
        Me.lblLimiting.Location = New System.Drawing.Point(493, 20)
        Me.lblLimiting.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLimiting.Name = "lblLimiting"
        Me.lblLimiting.Size = New System.Drawing.Size(38, 17)
        Me.lblLimiting.TabIndex = 57
        Me.lblLimiting.Text = "xxxxx"
        '
        'lblLoad
        '
        Me.lblLoad.AutoSize = True
        Me.lblLoad.Location = New System.Drawing.Point(7, 277)
        Me.lblLoad.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLoad.Name = "lblLoad"
        Me.lblLoad.Size = New System.Drawing.Size(120, 17)
        Me.lblLoad.TabIndex = 56
        Me.lblLoad.Text = "Load case in use:"
        '
        'chkShowPdf
        '
        Me.chkShowPdf.AutoSize = True
        Me.chkShowPdf.Location = New System.Drawing.Point(11, 311)
        Me.chkShowPdf.Margin = New System.Windows.Forms.Padding(4)
        Me.chkShowPdf.Name = "chkShowPdf"
        Me.chkShowPdf.Size = New System.Drawing.Size(153, 21)
        Me.chkShowPdf.TabIndex = 53
        Me.chkShowPdf.Text = "Show result as PDF"
        Me.chkShowPdf.UseVisualStyleBackColor = True
        '
        'txtCreepTemp
        '
        Me.txtCreepTemp.Location = New System.Drawing.Point(145, 242)
        Me.txtCreepTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCreepTemp.Name = "txtCreepTemp"
        Me.txtCreepTemp.Size = New System.Drawing.Size(103, 22)
        Me.txtCreepTemp.TabIndex = 51
        '
        'chkCreep
        '
        Me.chkCreep.AutoSize = True
        Me.chkCreep.Checked = True
        Me.chkCreep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreep.Location = New System.Drawing.Point(15, 242)
        Me.chkCreep.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCreep.Name = "chkCreep"
        Me.chkCreep.Size = New System.Drawing.Size(95, 21)
        Me.chkCreep.TabIndex = 50
        Me.chkCreep.Text = "Use creep"
        Me.chkCreep.UseVisualStyleBackColor = True
        '
        'InclinedFtTxtBox
        '
        Me.InclinedFtTxtBox.Location = New System.Drawing.Point(145, 208)
        Me.InclinedFtTxtBox.Margin = New System.Windows.Forms.Padding(4)
        Me.InclinedFtTxtBox.Name = "InclinedFtTxtBox"
        Me.InclinedFtTxtBox.Size = New System.Drawing.Size(103, 22)
        Me.InclinedFtTxtBox.TabIndex = 46
        '
        'SPanFtTxtBox
        '
        Me.SPanFtTxtBox.Location = New System.Drawing.Point(145, 178)
        Me.SPanFtTxtBox.Margin = New System.Windows.Forms.Padding(4)
        Me.SPanFtTxtBox.Name = "SPanFtTxtBox"
        Me.SPanFtTxtBox.Size = New System.Drawing.Size(103, 22)
        Me.SPanFtTxtBox.TabIndex = 45
        '
        'btnCalc
        '
        Me.btnCalc.Location = New System.Drawing.Point(141, 340)
        Me.btnCalc.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCalc.Name = "btnCalc"
        Me.btnCalc.Size = New System.Drawing.Size(148, 33)
        Me.btnCalc.TabIndex = 43
        Me.btnCalc.Text = "Calculate"
        Me.btnCalc.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 212)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 17)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Inclination (ft)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 180)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 17)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Ruling span (ft)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 82)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 17)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Conductor"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 17)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Material"
        '
        'cmbType
        '
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(11, 46)
        Me.cmbType.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(465, 24)
        Me.cmbType.TabIndex = 38
        '
        'concantenated_Conductor_NameComboBox
        '
        Me.concantenated_Conductor_NameComboBox.FormattingEnabled = True
        Me.concantenated_Conductor_NameComboBox.Location = New System.Drawing.Point(11, 108)
        Me.concantenated_Conductor_NameComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.concantenated_Conductor_NameComboBox.Name = "concantenated_Conductor_NameComboBox"
        Me.concantenated_Conductor_NameComboBox.Size = New System.Drawing.Size(465, 24)
        Me.concantenated_Conductor_NameComboBox.TabIndex = 37
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtIceDens)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.cmbLoadNames)
        Me.TabPage2.Controls.Add(Me.dgTemps)
        Me.TabPage2.Controls.Add(Me.btnSaveLoadings)
        Me.TabPage2.Controls.Add(Me.btnLoadLoadings)
        Me.TabPage2.Controls.Add(Me.dgLoadings)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(1308, 514)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Load case"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtIceDens
        '
        Me.txtIceDens.Location = New System.Drawing.Point(811, 139)
        Me.txtIceDens.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIceDens.Name = "txtIceDens"
        Me.txtIceDens.Size = New System.Drawing.Size(107, 22)
        Me.txtIceDens.TabIndex = 63
        Me.txtIceDens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(669, 143)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 17)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "Ice Density"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 10)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(119, 17)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "Select Load Case"
        '
        'cmbLoadNames
        '
        Me.cmbLoadNames.FormattingEnabled = True
        Me.cmbLoadNames.Location = New System.Drawing.Point(15, 36)
        Me.cmbLoadNames.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLoadNames.Name = "cmbLoadNames"
        Me.cmbLoadNames.Size = New System.Drawing.Size(357, 24)
        Me.cmbLoadNames.TabIndex = 37
        '
        'dgTemps
        '
        Me.dgTemps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTemps.Location = New System.Drawing.Point(15, 268)
        Me.dgTemps.Margin = New System.Windows.Forms.Padding(4)
        Me.dgTemps.Name = "dgTemps"
        Me.dgTemps.ReadOnly = True
        Me.dgTemps.RowHeadersWidth = 51
        Me.dgTemps.Size = New System.Drawing.Size(643, 192)
        Me.dgTemps.TabIndex = 36
        '
        'btnSaveLoadings
        '
        Me.btnSaveLoadings.Location = New System.Drawing.Point(664, 27)
        Me.btnSaveLoadings.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSaveLoadings.Name = "btnSaveLoadings"
        Me.btnSaveLoadings.Size = New System.Drawing.Size(207, 39)
        Me.btnSaveLoadings.TabIndex = 34
        Me.btnSaveLoadings.Text = "Save loadings"
        Me.btnSaveLoadings.UseVisualStyleBackColor = True
        '
        'btnLoadLoadings
        '
        Me.btnLoadLoadings.Location = New System.Drawing.Point(664, 74)
        Me.btnLoadLoadings.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLoadLoadings.Name = "btnLoadLoadings"
        Me.btnLoadLoadings.Size = New System.Drawing.Size(207, 39)
        Me.btnLoadLoadings.TabIndex = 33
        Me.btnLoadLoadings.Text = "Browse to loading file"
        Me.btnLoadLoadings.UseVisualStyleBackColor = True
        '
        'dgLoadings
        '
        Me.dgLoadings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLoadings.Location = New System.Drawing.Point(15, 69)
        Me.dgLoadings.Margin = New System.Windows.Forms.Padding(4)
        Me.dgLoadings.Name = "dgLoadings"
        Me.dgLoadings.ReadOnly = True
        Me.dgLoadings.RowHeadersWidth = 51
        Me.dgLoadings.Size = New System.Drawing.Size(643, 192)
        Me.dgLoadings.TabIndex = 32
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.radFinal)
        Me.TabPage3.Controls.Add(Me.lblCond)
        Me.TabPage3.Controls.Add(Me.lblUnits)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.radInit)
        Me.TabPage3.Controls.Add(Me.lblName1)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.btnGenerateStringingTable)
        Me.TabPage3.Controls.Add(Me.cmdBr)
        Me.TabPage3.Controls.Add(Me.txtSave)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1308, 514)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Stringing Table"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'radFinal
        '
        Me.radFinal.AutoSize = True
        Me.radFinal.Location = New System.Drawing.Point(984, 187)
        Me.radFinal.Margin = New System.Windows.Forms.Padding(4)
        Me.radFinal.Name = "radFinal"
        Me.radFinal.Size = New System.Drawing.Size(93, 21)
        Me.radFinal.TabIndex = 41
        Me.radFinal.Text = "Show final"
        Me.radFinal.UseVisualStyleBackColor = True
        '
        'lblCond
        '
        Me.lblCond.AutoSize = True
        Me.lblCond.Location = New System.Drawing.Point(107, 16)
        Me.lblCond.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCond.Name = "lblCond"
        Me.lblCond.Size = New System.Drawing.Size(41, 17)
        Me.lblCond.TabIndex = 39
        Me.lblCond.Text = "Cond"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(524, 399)
        Me.lblUnits.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(51, 17)
        Me.lblUnits.TabIndex = 38
        Me.lblUnits.Text = "Label7"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblRS)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtInc)
        Me.GroupBox1.Controls.Add(Me.txtMax)
        Me.GroupBox1.Controls.Add(Me.txtMin)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 44)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(255, 306)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Spans"
        '
        'lblRS
        '
        Me.lblRS.AutoSize = True
        Me.lblRS.Location = New System.Drawing.Point(108, 175)
        Me.lblRS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRS.Name = "lblRS"
        Me.lblRS.Size = New System.Drawing.Size(27, 17)
        Me.lblRS.TabIndex = 8
        Me.lblRS.Text = "RS"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 175)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "RS"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 86)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 17)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Increment"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 54)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 17)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Maximum"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtInc
        '
        Me.txtInc.Location = New System.Drawing.Point(108, 82)
        Me.txtInc.Margin = New System.Windows.Forms.Padding(4)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(109, 22)
        Me.txtInc.TabIndex = 3
        Me.txtInc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(108, 50)
        Me.txtMax.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(109, 22)
        Me.txtMax.TabIndex = 2
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(108, 18)
        Me.txtMin.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(109, 22)
        Me.txtMin.TabIndex = 1
        Me.txtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(27, 22)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 17)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Minimum"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'radInit
        '
        Me.radInit.AutoSize = True
        Me.radInit.Checked = True
        Me.radInit.Location = New System.Drawing.Point(984, 159)
        Me.radInit.Margin = New System.Windows.Forms.Padding(4)
        Me.radInit.Name = "radInit"
        Me.radInit.Size = New System.Drawing.Size(99, 21)
        Me.radInit.TabIndex = 40
        Me.radInit.TabStop = True
        Me.radInit.Text = "Show initial"
        Me.radInit.UseVisualStyleBackColor = True
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(277, 16)
        Me.lblName1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(0, 17)
        Me.lblName1.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(24, 16)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 17)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Conductor"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnGenerateStringingTable
        '
        Me.btnGenerateStringingTable.Location = New System.Drawing.Point(79, 391)
        Me.btnGenerateStringingTable.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGenerateStringingTable.Name = "btnGenerateStringingTable"
        Me.btnGenerateStringingTable.Size = New System.Drawing.Size(261, 30)
        Me.btnGenerateStringingTable.TabIndex = 36
        Me.btnGenerateStringingTable.Text = "Generate stringing table"
        Me.btnGenerateStringingTable.UseVisualStyleBackColor = True
        '
        'cmdBr
        '
        Me.cmdBr.Location = New System.Drawing.Point(687, 358)
        Me.cmdBr.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBr.Name = "cmdBr"
        Me.cmdBr.Size = New System.Drawing.Size(117, 27)
        Me.cmdBr.TabIndex = 35
        Me.cmdBr.Text = "Browse"
        Me.cmdBr.UseVisualStyleBackColor = True
        '
        'txtSave
        '
        Me.txtSave.Location = New System.Drawing.Point(79, 359)
        Me.txtSave.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSave.Name = "txtSave"
        Me.txtSave.Size = New System.Drawing.Size(599, 22)
        Me.txtSave.TabIndex = 34
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 363)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 17)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Save to:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dgvStrTemps)
        Me.GroupBox2.Location = New System.Drawing.Point(277, 44)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(691, 306)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Temperatures"
        '
        'dgvStrTemps
        '
        Me.dgvStrTemps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStrTemps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStrTemps.Location = New System.Drawing.Point(4, 19)
        Me.dgvStrTemps.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvStrTemps.Name = "dgvStrTemps"
        Me.dgvStrTemps.RowHeadersWidth = 51
        Me.dgvStrTemps.Size = New System.Drawing.Size(683, 283)
        Me.dgvStrTemps.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radTime)
        Me.GroupBox4.Controls.Add(Me.radSag)
        Me.GroupBox4.Location = New System.Drawing.Point(976, 44)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(212, 107)
        Me.GroupBox4.TabIndex = 37
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Calculate"
        '
        'radTime
        '
        Me.radTime.AutoSize = True
        Me.radTime.Location = New System.Drawing.Point(8, 52)
        Me.radTime.Margin = New System.Windows.Forms.Padding(4)
        Me.radTime.Name = "radTime"
        Me.radTime.Size = New System.Drawing.Size(170, 21)
        Me.radTime.TabIndex = 4
        Me.radTime.Text = "Sag (time for 3 waves)"
        Me.radTime.UseVisualStyleBackColor = True
        '
        'radSag
        '
        Me.radSag.AutoSize = True
        Me.radSag.Checked = True
        Me.radSag.Location = New System.Drawing.Point(8, 23)
        Me.radSag.Margin = New System.Windows.Forms.Padding(4)
        Me.radSag.Name = "radSag"
        Me.radSag.Size = New System.Drawing.Size(121, 21)
        Me.radSag.TabIndex = 0
        Me.radSag.TabStop = True
        Me.radSag.Text = "Sag (distance)"
        Me.radSag.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Controls.Add(Me.txtWtExtras)
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Controls.Add(Me.txtDiamExtra)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Controls.Add(Me.txtNumExtras)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.chkMessenger)
        Me.TabPage4.Controls.Add(Me.Label12)
        Me.TabPage4.Controls.Add(Me.dgvProps)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Size = New System.Drawing.Size(1308, 514)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Conductor Options"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.radsag10_4)
        Me.GroupBox7.Controls.Add(Me.radsag10_2)
        Me.GroupBox7.Enabled = False
        Me.GroupBox7.Location = New System.Drawing.Point(529, 273)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(208, 84)
        Me.GroupBox7.TabIndex = 68
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "sag10® compatibility"
        '
        'radsag10_4
        '
        Me.radsag10_4.AutoSize = True
        Me.radsag10_4.Location = New System.Drawing.Point(8, 52)
        Me.radsag10_4.Margin = New System.Windows.Forms.Padding(4)
        Me.radsag10_4.Name = "radsag10_4"
        Me.radsag10_4.Size = New System.Drawing.Size(89, 21)
        Me.radsag10_4.TabIndex = 1
        Me.radsag10_4.Text = "Version 4"
        Me.radsag10_4.UseVisualStyleBackColor = True
        '
        'radsag10_2
        '
        Me.radsag10_2.AutoSize = True
        Me.radsag10_2.Location = New System.Drawing.Point(8, 23)
        Me.radsag10_2.Margin = New System.Windows.Forms.Padding(4)
        Me.radsag10_2.Name = "radsag10_2"
        Me.radsag10_2.Size = New System.Drawing.Size(89, 21)
        Me.radsag10_2.TabIndex = 0
        Me.radsag10_2.Text = "Version 2"
        Me.radsag10_2.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.radkAll)
        Me.GroupBox6.Controls.Add(Me.radkMess)
        Me.GroupBox6.Enabled = False
        Me.GroupBox6.Location = New System.Drawing.Point(745, 182)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(208, 84)
        Me.GroupBox6.TabIndex = 67
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "k applied to"
        '
        'radkAll
        '
        Me.radkAll.AutoSize = True
        Me.radkAll.Location = New System.Drawing.Point(8, 52)
        Me.radkAll.Margin = New System.Windows.Forms.Padding(4)
        Me.radkAll.Name = "radkAll"
        Me.radkAll.Size = New System.Drawing.Size(79, 21)
        Me.radkAll.TabIndex = 1
        Me.radkAll.Text = "all wires"
        Me.radkAll.UseVisualStyleBackColor = True
        '
        'radkMess
        '
        Me.radkMess.AutoSize = True
        Me.radkMess.Location = New System.Drawing.Point(8, 23)
        Me.radkMess.Margin = New System.Windows.Forms.Padding(4)
        Me.radkMess.Name = "radkMess"
        Me.radkMess.Size = New System.Drawing.Size(129, 21)
        Me.radkMess.TabIndex = 0
        Me.radkMess.Text = "messenger only"
        Me.radkMess.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.radAfter)
        Me.GroupBox5.Controls.Add(Me.radBefore)
        Me.GroupBox5.Enabled = False
        Me.GroupBox5.Location = New System.Drawing.Point(529, 182)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(208, 84)
        Me.GroupBox5.TabIndex = 66
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Limits apply"
        '
        'radAfter
        '
        Me.radAfter.AutoSize = True
        Me.radAfter.Location = New System.Drawing.Point(8, 52)
        Me.radAfter.Margin = New System.Windows.Forms.Padding(4)
        Me.radAfter.Name = "radAfter"
        Me.radAfter.Size = New System.Drawing.Size(129, 21)
        Me.radAfter.TabIndex = 1
        Me.radAfter.Text = "after installation"
        Me.radAfter.UseVisualStyleBackColor = True
        '
        'radBefore
        '
        Me.radBefore.AutoSize = True
        Me.radBefore.Location = New System.Drawing.Point(8, 23)
        Me.radBefore.Margin = New System.Windows.Forms.Padding(4)
        Me.radBefore.Name = "radBefore"
        Me.radBefore.Size = New System.Drawing.Size(141, 21)
        Me.radBefore.TabIndex = 0
        Me.radBefore.Text = "before installation"
        Me.radBefore.UseVisualStyleBackColor = True
        '
        'txtWtExtras
        '
        Me.txtWtExtras.Enabled = False
        Me.txtWtExtras.Location = New System.Drawing.Point(691, 129)
        Me.txtWtExtras.Margin = New System.Windows.Forms.Padding(4)
        Me.txtWtExtras.Name = "txtWtExtras"
        Me.txtWtExtras.Size = New System.Drawing.Size(107, 22)
        Me.txtWtExtras.TabIndex = 65
        Me.txtWtExtras.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(525, 133)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(141, 17)
        Me.Label15.TabIndex = 64
        Me.Label15.Text = "Weight of each cable"
        '
        'txtDiamExtra
        '
        Me.txtDiamExtra.Enabled = False
        Me.txtDiamExtra.Location = New System.Drawing.Point(691, 97)
        Me.txtDiamExtra.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiamExtra.Name = "txtDiamExtra"
        Me.txtDiamExtra.Size = New System.Drawing.Size(107, 22)
        Me.txtDiamExtra.TabIndex = 63
        Me.txtDiamExtra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(525, 101)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(129, 17)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "Diam of each cable"
        '
        'txtNumExtras
        '
        Me.txtNumExtras.Enabled = False
        Me.txtNumExtras.Location = New System.Drawing.Point(691, 65)
        Me.txtNumExtras.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNumExtras.Name = "txtNumExtras"
        Me.txtNumExtras.Size = New System.Drawing.Size(107, 22)
        Me.txtNumExtras.TabIndex = 61
        Me.txtNumExtras.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(525, 69)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(119, 17)
        Me.Label13.TabIndex = 60
        Me.Label13.Text = "Number of cables"
        '
        'chkMessenger
        '
        Me.chkMessenger.AutoSize = True
        Me.chkMessenger.Enabled = False
        Me.chkMessenger.Location = New System.Drawing.Point(529, 37)
        Me.chkMessenger.Margin = New System.Windows.Forms.Padding(4)
        Me.chkMessenger.Name = "chkMessenger"
        Me.chkMessenger.Size = New System.Drawing.Size(177, 21)
        Me.chkMessenger.TabIndex = 59
        Me.chkMessenger.Text = "Use wire as messenger"
        Me.chkMessenger.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(77, 11)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(288, 17)
        Me.Label12.TabIndex = 58
        Me.Label12.Text = "Conductor Properties (converted to imperial)"
        '
        'dgvProps
        '
        Me.dgvProps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvProps.Location = New System.Drawing.Point(81, 37)
        Me.dgvProps.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvProps.Name = "dgvProps"
        Me.dgvProps.ReadOnly = True
        Me.dgvProps.RowHeadersWidth = 51
        Me.dgvProps.Size = New System.Drawing.Size(364, 434)
        Me.dgvProps.TabIndex = 57
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ProjectNameToolStripMenuItem, Me.txtProjname})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1316, 31)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(46, 27)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(128, 26)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(128, 26)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'ProjectNameToolStripMenuItem
        '
        Me.ProjectNameToolStripMenuItem.Name = "ProjectNameToolStripMenuItem"
        Me.ProjectNameToolStripMenuItem.Size = New System.Drawing.Size(113, 27)
        Me.ProjectNameToolStripMenuItem.Text = "Project name:"
        '
        'txtProjname
        '
        Me.txtProjname.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtProjname.Name = "txtProjname"
        Me.txtProjname.Size = New System.Drawing.Size(399, 27)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmSagTenUS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1316, 574)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmSagTenUS"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sag Tension Calculator - Graphical Sag method"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvResults2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgTemps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgLoadings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.dgvStrTemps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.dgvProps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgTemps As System.Windows.Forms.DataGridView
    Friend WithEvents btnSaveLoadings As System.Windows.Forms.Button
    Friend WithEvents btnLoadLoadings As System.Windows.Forms.Button
    Friend WithEvents dgLoadings As System.Windows.Forms.DataGridView
    Friend WithEvents chkShowPdf As System.Windows.Forms.CheckBox
    Friend WithEvents txtCreepTemp As System.Windows.Forms.TextBox
    Friend WithEvents chkCreep As System.Windows.Forms.CheckBox
    Friend WithEvents InclinedFtTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents SPanFtTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents btnCalc As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents concantenated_Conductor_NameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents radFinal As System.Windows.Forms.RadioButton
    Friend WithEvents lblCond As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRS As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtInc As CustomControls.clsxTextBox
    Friend WithEvents txtMax As CustomControls.clsxTextBox
    Friend WithEvents txtMin As CustomControls.clsxTextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents radInit As System.Windows.Forms.RadioButton
    Friend WithEvents lblName1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnGenerateStringingTable As System.Windows.Forms.Button
    Friend WithEvents cmdBr As System.Windows.Forms.Button
    Friend WithEvents txtSave As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvStrTemps As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents radTime As System.Windows.Forms.RadioButton
    Friend WithEvents radSag As System.Windows.Forms.RadioButton
    Friend WithEvents SD1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dgvResults As System.Windows.Forms.DataGridView
    Friend WithEvents lblLoad As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbLoadNames As System.Windows.Forms.ComboBox
    Friend WithEvents lblLimiting As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents dgvProps As System.Windows.Forms.DataGridView
    Friend WithEvents btntoSeg As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkTW As System.Windows.Forms.CheckBox
    Friend WithEvents lblCondProp As System.Windows.Forms.Label
    Friend WithEvents btnCondsearch As System.Windows.Forms.Button
    Friend WithEvents txtWtExtras As CustomControls.clsxTextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtDiamExtra As CustomControls.clsxTextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtNumExtras As CustomControls.clsxTextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkMessenger As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblGoverning As System.Windows.Forms.Label
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents radAfter As RadioButton
    Friend WithEvents radBefore As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents radkAll As RadioButton
    Friend WithEvents radkMess As RadioButton
    Friend WithEvents txtIceDens As CustomControls.clsxTextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents radsag10_4 As RadioButton
    Friend WithEvents radsag10_2 As RadioButton
    Friend WithEvents txtDesc As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents dgvResults2 As DataGridView
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents lblGrids As Label
    Friend WithEvents ProjectNameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents txtProjname As ToolStripTextBox
    Friend WithEvents chkIsMetric As CheckBox
End Class
