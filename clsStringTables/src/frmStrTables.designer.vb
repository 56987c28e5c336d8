<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStrTables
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cmbLoad1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtBlowout = New CustomControls.clsxTextBox()
        Me.txtWindPress = New CustomControls.clsxTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.radTime = New System.Windows.Forms.RadioButton()
        Me.radActTens = New System.Windows.Forms.RadioButton()
        Me.radBlow = New System.Windows.Forms.RadioButton()
        Me.radSag = New System.Windows.Forms.RadioButton()
        Me.btnCalc1 = New System.Windows.Forms.Button()
        Me.cmdBr = New System.Windows.Forms.Button()
        Me.txtSave = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtTens = New System.Windows.Forms.TextBox()
        Me.cmbTens = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtStdTemp = New CustomControls.clsxTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtIncTemp = New CustomControls.clsxTextBox()
        Me.txtMAxTemp = New CustomControls.clsxTextBox()
        Me.txtminTemp = New CustomControls.clsxTextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radMES = New System.Windows.Forms.RadioButton()
        Me.radSpanMES = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMES = New CustomControls.clsxTextBox()
        Me.txtLenInc = New CustomControls.clsxTextBox()
        Me.txtMax = New CustomControls.clsxTextBox()
        Me.txtMin = New CustomControls.clsxTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblName1 = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lblName12 = New System.Windows.Forms.Label()
        Me.lblUnits2 = New System.Windows.Forms.Label()
        Me.cmdCalc2 = New System.Windows.Forms.Button()
        Me.cmdBr2 = New System.Windows.Forms.Button()
        Me.txtSave2 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtTens2 = New System.Windows.Forms.TextBox()
        Me.cmbTens2 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtStdTemp2 = New CustomControls.clsxTextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtTempInc2 = New CustomControls.clsxTextBox()
        Me.txtTempMax2 = New CustomControls.clsxTextBox()
        Me.txtTempMin2 = New CustomControls.clsxTextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtCode2 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtMES2 = New CustomControls.clsxTextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SD1 = New System.Windows.Forms.SaveFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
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
        Me.TabControl1.Size = New System.Drawing.Size(1032, 455)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.btnCalc1)
        Me.TabPage1.Controls.Add(Me.cmdBr)
        Me.TabPage1.Controls.Add(Me.txtSave)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lblName1)
        Me.TabPage1.Controls.Add(Me.txtCode)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(1024, 426)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Format 1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(758, 304)
        Me.lblUnits.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(59, 17)
        Me.lblUnits.TabIndex = 13
        Me.lblUnits.Text = "Label15"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmbLoad1)
        Me.GroupBox6.Location = New System.Drawing.Point(761, 206)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(251, 94)
        Me.GroupBox6.TabIndex = 12
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Loading"
        '
        'cmbLoad1
        '
        Me.cmbLoad1.FormattingEnabled = True
        Me.cmbLoad1.Location = New System.Drawing.Point(26, 24)
        Me.cmbLoad1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbLoad1.Name = "cmbLoad1"
        Me.cmbLoad1.Size = New System.Drawing.Size(200, 24)
        Me.cmbLoad1.TabIndex = 8
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtBlowout)
        Me.GroupBox5.Controls.Add(Me.txtWindPress)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Location = New System.Drawing.Point(502, 150)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(251, 118)
        Me.GroupBox5.TabIndex = 11
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Wind loads"
        '
        'txtBlowout
        '
        Me.txtBlowout.Location = New System.Drawing.Point(101, 56)
        Me.txtBlowout.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBlowout.Name = "txtBlowout"
        Me.txtBlowout.Size = New System.Drawing.Size(103, 22)
        Me.txtBlowout.TabIndex = 9
        Me.txtBlowout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtWindPress
        '
        Me.txtWindPress.Location = New System.Drawing.Point(101, 24)
        Me.txtWindPress.Margin = New System.Windows.Forms.Padding(4)
        Me.txtWindPress.Name = "txtWindPress"
        Me.txtWindPress.Size = New System.Drawing.Size(103, 22)
        Me.txtWindPress.TabIndex = 8
        Me.txtWindPress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(28, 60)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 17)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Blowout"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(28, 28)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 17)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Wind"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radTime)
        Me.GroupBox4.Controls.Add(Me.radActTens)
        Me.GroupBox4.Controls.Add(Me.radBlow)
        Me.GroupBox4.Controls.Add(Me.radSag)
        Me.GroupBox4.Location = New System.Drawing.Point(761, 52)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(251, 146)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Calculate"
        '
        'radTime
        '
        Me.radTime.AutoSize = True
        Me.radTime.Location = New System.Drawing.Point(26, 52)
        Me.radTime.Margin = New System.Windows.Forms.Padding(4)
        Me.radTime.Name = "radTime"
        Me.radTime.Size = New System.Drawing.Size(170, 21)
        Me.radTime.TabIndex = 4
        Me.radTime.Text = "Sag (time for 3 waves)"
        Me.radTime.UseVisualStyleBackColor = True
        '
        'radActTens
        '
        Me.radActTens.AutoSize = True
        Me.radActTens.Location = New System.Drawing.Point(26, 110)
        Me.radActTens.Margin = New System.Windows.Forms.Padding(4)
        Me.radActTens.Name = "radActTens"
        Me.radActTens.Size = New System.Drawing.Size(123, 21)
        Me.radActTens.TabIndex = 2
        Me.radActTens.Text = "Actual Tension"
        Me.radActTens.UseVisualStyleBackColor = True
        '
        'radBlow
        '
        Me.radBlow.AutoSize = True
        Me.radBlow.Location = New System.Drawing.Point(26, 81)
        Me.radBlow.Margin = New System.Windows.Forms.Padding(4)
        Me.radBlow.Name = "radBlow"
        Me.radBlow.Size = New System.Drawing.Size(78, 21)
        Me.radBlow.TabIndex = 1
        Me.radBlow.Text = "Blowout"
        Me.radBlow.UseVisualStyleBackColor = True
        '
        'radSag
        '
        Me.radSag.AutoSize = True
        Me.radSag.Checked = True
        Me.radSag.Location = New System.Drawing.Point(26, 24)
        Me.radSag.Margin = New System.Windows.Forms.Padding(4)
        Me.radSag.Name = "radSag"
        Me.radSag.Size = New System.Drawing.Size(121, 21)
        Me.radSag.TabIndex = 0
        Me.radSag.TabStop = True
        Me.radSag.Text = "Sag (distance)"
        Me.radSag.UseVisualStyleBackColor = True
        '
        'btnCalc1
        '
        Me.btnCalc1.Location = New System.Drawing.Point(390, 352)
        Me.btnCalc1.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCalc1.Name = "btnCalc1"
        Me.btnCalc1.Size = New System.Drawing.Size(245, 30)
        Me.btnCalc1.TabIndex = 9
        Me.btnCalc1.Text = "Generate stringing table"
        Me.btnCalc1.UseVisualStyleBackColor = True
        '
        'cmdBr
        '
        Me.cmdBr.Location = New System.Drawing.Point(642, 274)
        Me.cmdBr.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBr.Name = "cmdBr"
        Me.cmdBr.Size = New System.Drawing.Size(110, 28)
        Me.cmdBr.TabIndex = 8
        Me.cmdBr.Text = "Browse"
        Me.cmdBr.UseVisualStyleBackColor = True
        '
        'txtSave
        '
        Me.txtSave.Location = New System.Drawing.Point(72, 275)
        Me.txtSave.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSave.Name = "txtSave"
        Me.txtSave.Size = New System.Drawing.Size(562, 22)
        Me.txtSave.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 279)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 17)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Save to:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtTens)
        Me.GroupBox3.Controls.Add(Me.cmbTens)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Location = New System.Drawing.Point(502, 52)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(251, 90)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tension"
        '
        'txtTens
        '
        Me.txtTens.Location = New System.Drawing.Point(101, 51)
        Me.txtTens.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTens.Name = "txtTens"
        Me.txtTens.Size = New System.Drawing.Size(103, 22)
        Me.txtTens.TabIndex = 8
        Me.txtTens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbTens
        '
        Me.cmbTens.FormattingEnabled = True
        Me.cmbTens.Location = New System.Drawing.Point(101, 19)
        Me.cmbTens.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTens.Name = "cmbTens"
        Me.cmbTens.Size = New System.Drawing.Size(122, 24)
        Me.cmbTens.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(28, 55)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 17)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Tension"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(28, 22)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 17)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Units"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtStdTemp)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtIncTemp)
        Me.GroupBox2.Controls.Add(Me.txtMAxTemp)
        Me.GroupBox2.Controls.Add(Me.txtminTemp)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(256, 52)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(239, 215)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Temperatures"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(28, 120)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 17)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Standard"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtStdTemp
        '
        Me.txtStdTemp.Location = New System.Drawing.Point(101, 116)
        Me.txtStdTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStdTemp.Name = "txtStdTemp"
        Me.txtStdTemp.Size = New System.Drawing.Size(103, 22)
        Me.txtStdTemp.TabIndex = 7
        Me.txtStdTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 88)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(70, 17)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Increment"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(28, 55)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 17)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Maximum"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtIncTemp
        '
        Me.txtIncTemp.Location = New System.Drawing.Point(101, 84)
        Me.txtIncTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIncTemp.Name = "txtIncTemp"
        Me.txtIncTemp.Size = New System.Drawing.Size(103, 22)
        Me.txtIncTemp.TabIndex = 3
        Me.txtIncTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMAxTemp
        '
        Me.txtMAxTemp.Location = New System.Drawing.Point(101, 51)
        Me.txtMAxTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMAxTemp.Name = "txtMAxTemp"
        Me.txtMAxTemp.Size = New System.Drawing.Size(103, 22)
        Me.txtMAxTemp.TabIndex = 2
        Me.txtMAxTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtminTemp
        '
        Me.txtminTemp.Location = New System.Drawing.Point(101, 19)
        Me.txtminTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtminTemp.Name = "txtminTemp"
        Me.txtminTemp.Size = New System.Drawing.Size(103, 22)
        Me.txtminTemp.TabIndex = 1
        Me.txtminTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(28, 22)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Minimum"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radMES)
        Me.GroupBox1.Controls.Add(Me.radSpanMES)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtMES)
        Me.GroupBox1.Controls.Add(Me.txtLenInc)
        Me.GroupBox1.Controls.Add(Me.txtMax)
        Me.GroupBox1.Controls.Add(Me.txtMin)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 52)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(239, 215)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Spans"
        '
        'radMES
        '
        Me.radMES.AutoSize = True
        Me.radMES.Location = New System.Drawing.Point(31, 145)
        Me.radMES.Margin = New System.Windows.Forms.Padding(4)
        Me.radMES.Name = "radMES"
        Me.radMES.Size = New System.Drawing.Size(119, 21)
        Me.radMES.TabIndex = 9
        Me.radMES.Text = "Use given RS:"
        Me.radMES.UseVisualStyleBackColor = True
        '
        'radSpanMES
        '
        Me.radSpanMES.AutoSize = True
        Me.radSpanMES.Checked = True
        Me.radSpanMES.Location = New System.Drawing.Point(31, 116)
        Me.radSpanMES.Margin = New System.Windows.Forms.Padding(4)
        Me.radSpanMES.Name = "radSpanMES"
        Me.radSpanMES.Size = New System.Drawing.Size(133, 21)
        Me.radSpanMES.TabIndex = 8
        Me.radSpanMES.TabStop = True
        Me.radSpanMES.Text = "Use span for RS"
        Me.radSpanMES.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(28, 178)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "RS/MES"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 88)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Increment"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 55)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Maximum"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMES
        '
        Me.txtMES.Location = New System.Drawing.Point(101, 174)
        Me.txtMES.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMES.Name = "txtMES"
        Me.txtMES.Size = New System.Drawing.Size(103, 22)
        Me.txtMES.TabIndex = 4
        Me.txtMES.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLenInc
        '
        Me.txtLenInc.Location = New System.Drawing.Point(101, 84)
        Me.txtLenInc.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLenInc.Name = "txtLenInc"
        Me.txtLenInc.Size = New System.Drawing.Size(103, 22)
        Me.txtLenInc.TabIndex = 3
        Me.txtLenInc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(101, 51)
        Me.txtMax.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(103, 22)
        Me.txtMax.TabIndex = 2
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(101, 19)
        Me.txtMin.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(103, 22)
        Me.txtMin.TabIndex = 1
        Me.txtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 22)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Minimum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(256, 24)
        Me.lblName1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(0, 17)
        Me.lblName1.TabIndex = 2
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(96, 20)
        Me.txtCode.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(152, 22)
        Me.txtCode.TabIndex = 1
        Me.txtCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 24)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Conductor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.lblName12)
        Me.TabPage2.Controls.Add(Me.lblUnits2)
        Me.TabPage2.Controls.Add(Me.cmdCalc2)
        Me.TabPage2.Controls.Add(Me.cmdBr2)
        Me.TabPage2.Controls.Add(Me.txtSave2)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.GroupBox9)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.txtCode2)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(1024, 426)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Format 2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(499, 24)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(183, 17)
        Me.Label25.TabIndex = 20
        Me.Label25.Text = "This is a metric only module"
        '
        'lblName12
        '
        Me.lblName12.AutoSize = True
        Me.lblName12.Location = New System.Drawing.Point(256, 24)
        Me.lblName12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblName12.Name = "lblName12"
        Me.lblName12.Size = New System.Drawing.Size(0, 17)
        Me.lblName12.TabIndex = 19
        Me.lblName12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUnits2
        '
        Me.lblUnits2.AutoSize = True
        Me.lblUnits2.Location = New System.Drawing.Point(758, 304)
        Me.lblUnits2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnits2.Name = "lblUnits2"
        Me.lblUnits2.Size = New System.Drawing.Size(59, 17)
        Me.lblUnits2.TabIndex = 18
        Me.lblUnits2.Text = "Label15"
        '
        'cmdCalc2
        '
        Me.cmdCalc2.Location = New System.Drawing.Point(390, 352)
        Me.cmdCalc2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCalc2.Name = "cmdCalc2"
        Me.cmdCalc2.Size = New System.Drawing.Size(245, 30)
        Me.cmdCalc2.TabIndex = 17
        Me.cmdCalc2.Text = "Generate stringing table"
        Me.cmdCalc2.UseVisualStyleBackColor = True
        '
        'cmdBr2
        '
        Me.cmdBr2.Location = New System.Drawing.Point(642, 274)
        Me.cmdBr2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBr2.Name = "cmdBr2"
        Me.cmdBr2.Size = New System.Drawing.Size(110, 28)
        Me.cmdBr2.TabIndex = 16
        Me.cmdBr2.Text = "Browse"
        Me.cmdBr2.UseVisualStyleBackColor = True
        '
        'txtSave2
        '
        Me.txtSave2.Location = New System.Drawing.Point(72, 275)
        Me.txtSave2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSave2.Name = "txtSave2"
        Me.txtSave2.Size = New System.Drawing.Size(562, 22)
        Me.txtSave2.TabIndex = 15
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(10, 279)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(60, 17)
        Me.Label24.TabIndex = 14
        Me.Label24.Text = "Save to:"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtTens2)
        Me.GroupBox9.Controls.Add(Me.cmbTens2)
        Me.GroupBox9.Controls.Add(Me.Label21)
        Me.GroupBox9.Controls.Add(Me.Label22)
        Me.GroupBox9.Location = New System.Drawing.Point(502, 52)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(251, 90)
        Me.GroupBox9.TabIndex = 8
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Tension"
        '
        'txtTens2
        '
        Me.txtTens2.Location = New System.Drawing.Point(101, 51)
        Me.txtTens2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTens2.Name = "txtTens2"
        Me.txtTens2.Size = New System.Drawing.Size(103, 22)
        Me.txtTens2.TabIndex = 8
        Me.txtTens2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbTens2
        '
        Me.cmbTens2.FormattingEnabled = True
        Me.cmbTens2.Location = New System.Drawing.Point(101, 19)
        Me.cmbTens2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTens2.Name = "cmbTens2"
        Me.cmbTens2.Size = New System.Drawing.Size(122, 24)
        Me.cmbTens2.TabIndex = 7
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(28, 55)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(59, 17)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Tension"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(28, 22)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(40, 17)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Units"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.txtStdTemp2)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.Label17)
        Me.GroupBox8.Controls.Add(Me.txtTempInc2)
        Me.GroupBox8.Controls.Add(Me.txtTempMax2)
        Me.GroupBox8.Controls.Add(Me.txtTempMin2)
        Me.GroupBox8.Controls.Add(Me.Label20)
        Me.GroupBox8.Location = New System.Drawing.Point(256, 52)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(239, 215)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Temperatures"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(28, 120)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(66, 17)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "Standard"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtStdTemp2
        '
        Me.txtStdTemp2.Location = New System.Drawing.Point(101, 116)
        Me.txtStdTemp2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStdTemp2.Name = "txtStdTemp2"
        Me.txtStdTemp2.Size = New System.Drawing.Size(103, 22)
        Me.txtStdTemp2.TabIndex = 7
        Me.txtStdTemp2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(28, 88)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 17)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Increment"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(28, 55)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 17)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Maximum"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTempInc2
        '
        Me.txtTempInc2.Location = New System.Drawing.Point(101, 84)
        Me.txtTempInc2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTempInc2.Name = "txtTempInc2"
        Me.txtTempInc2.Size = New System.Drawing.Size(103, 22)
        Me.txtTempInc2.TabIndex = 3
        Me.txtTempInc2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTempMax2
        '
        Me.txtTempMax2.Location = New System.Drawing.Point(101, 51)
        Me.txtTempMax2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTempMax2.Name = "txtTempMax2"
        Me.txtTempMax2.Size = New System.Drawing.Size(103, 22)
        Me.txtTempMax2.TabIndex = 2
        Me.txtTempMax2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTempMin2
        '
        Me.txtTempMin2.Location = New System.Drawing.Point(101, 19)
        Me.txtTempMin2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTempMin2.Name = "txtTempMin2"
        Me.txtTempMin2.Size = New System.Drawing.Size(103, 22)
        Me.txtTempMin2.TabIndex = 1
        Me.txtTempMin2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(28, 22)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(63, 17)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Minimum"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCode2
        '
        Me.txtCode2.Location = New System.Drawing.Point(96, 20)
        Me.txtCode2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCode2.Name = "txtCode2"
        Me.txtCode2.Size = New System.Drawing.Size(152, 22)
        Me.txtCode2.TabIndex = 6
        Me.txtCode2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(19, 24)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(73, 17)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "Conductor"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtMES2)
        Me.GroupBox7.Controls.Add(Me.Label18)
        Me.GroupBox7.Location = New System.Drawing.Point(10, 52)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(239, 215)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Spans"
        '
        'txtMES2
        '
        Me.txtMES2.Location = New System.Drawing.Point(101, 19)
        Me.txtMES2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMES2.Name = "txtMES2"
        Me.txtMES2.Size = New System.Drawing.Size(103, 22)
        Me.txtMES2.TabIndex = 1
        Me.txtMES2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(28, 22)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(60, 17)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "RS/MES"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmStrTables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1032, 455)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmStrTables"
        Me.ShowInTaskbar = False
        Me.Text = "Stringing Tables"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lblName1 As Label
    Friend WithEvents txtCode As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdBr As Button
    Friend WithEvents txtSave As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtTens As TextBox
    Friend WithEvents cmbTens As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtIncTemp As CustomControls.clsxTextBox
    Friend WithEvents txtMAxTemp As CustomControls.clsxTextBox
    Friend WithEvents txtminTemp As CustomControls.clsxTextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents radMES As RadioButton
    Friend WithEvents radSpanMES As RadioButton
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtMES As CustomControls.clsxTextBox
    Friend WithEvents txtLenInc As CustomControls.clsxTextBox
    Friend WithEvents txtMax As CustomControls.clsxTextBox
    Friend WithEvents txtMin As CustomControls.clsxTextBox
    Friend WithEvents SD1 As SaveFileDialog
    Friend WithEvents btnCalc1 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents radActTens As RadioButton
    Friend WithEvents radBlow As RadioButton
    Friend WithEvents radSag As RadioButton
    Friend WithEvents Label12 As Label
    Friend WithEvents txtStdTemp As CustomControls.clsxTextBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents txtBlowout As CustomControls.clsxTextBox
    Friend WithEvents txtWindPress As CustomControls.clsxTextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents radTime As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents cmbLoad1 As ComboBox
    Friend WithEvents lblUnits As Label
    Friend WithEvents lblUnits2 As Label
    Friend WithEvents cmdCalc2 As Button
    Friend WithEvents cmdBr2 As Button
    Friend WithEvents txtSave2 As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents txtTens2 As TextBox
    Friend WithEvents cmbTens2 As ComboBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents Label15 As Label
    Friend WithEvents txtStdTemp2 As CustomControls.clsxTextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents txtTempInc2 As CustomControls.clsxTextBox
    Friend WithEvents txtTempMax2 As CustomControls.clsxTextBox
    Friend WithEvents txtTempMin2 As CustomControls.clsxTextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txtCode2 As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents txtMES2 As CustomControls.clsxTextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents lblName12 As Label
    Friend WithEvents Label25 As Label
End Class
