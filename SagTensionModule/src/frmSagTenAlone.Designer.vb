<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSagTenAlone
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSagTenAlone))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMES = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtVert = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSpan = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtBlow = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtWind2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtWind1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblStdTemp = New System.Windows.Forms.Label()
        Me.txtTempBlow = New System.Windows.Forms.TextBox()
        Me.lblTempBlow = New System.Windows.Forms.Label()
        Me.txtTempWind2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtTempWind1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtActTemp = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtPerCBL = New CustomControls.clsxTextBox()
        Me.txtkN = New CustomControls.clsxTextBox()
        Me.txtTable = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblPerCBL = New System.Windows.Forms.Label()
        Me.lblkN = New System.Windows.Forms.Label()
        Me.btnCalc1 = New System.Windows.Forms.Button()
        Me.lblName1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtSag = New System.Windows.Forms.TextBox()
        Me.lblSag = New System.Windows.Forms.Label()
        Me.btnCalcStr = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ComboW2 = New System.Windows.Forms.ComboBox()
        Me.ComboW1 = New System.Windows.Forms.ComboBox()
        Me.comboNoW = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.dgv1 = New System.Windows.Forms.DataGridView()
        Me.btnSagField = New System.Windows.Forms.Button()
        Me.Logo_name1 = New CustomControls.logo_name()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.dgv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Conductor"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMES)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtVert)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtSpan)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 106)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lengths"
        '
        'txtMES
        '
        Me.txtMES.Location = New System.Drawing.Point(90, 73)
        Me.txtMES.Name = "txtMES"
        Me.txtMES.Size = New System.Drawing.Size(71, 20)
        Me.txtMES.TabIndex = 5
        Me.txtMES.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "MES"
        '
        'txtVert
        '
        Me.txtVert.Location = New System.Drawing.Point(90, 47)
        Me.txtVert.Name = "txtVert"
        Me.txtVert.Size = New System.Drawing.Size(71, 20)
        Me.txtVert.TabIndex = 3
        Me.txtVert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Vertical"
        '
        'txtSpan
        '
        Me.txtSpan.Location = New System.Drawing.Point(90, 21)
        Me.txtSpan.Name = "txtSpan"
        Me.txtSpan.Size = New System.Drawing.Size(71, 20)
        Me.txtSpan.TabIndex = 1
        Me.txtSpan.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Span Length"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtBlow)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtWind2)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtWind1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(403, 53)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(182, 153)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Wind Loads"
        '
        'txtBlow
        '
        Me.txtBlow.Location = New System.Drawing.Point(90, 125)
        Me.txtBlow.Name = "txtBlow"
        Me.txtBlow.Size = New System.Drawing.Size(71, 20)
        Me.txtBlow.TabIndex = 5
        Me.txtBlow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Blowout"
        '
        'txtWind2
        '
        Me.txtWind2.Location = New System.Drawing.Point(90, 99)
        Me.txtWind2.Name = "txtWind2"
        Me.txtWind2.Size = New System.Drawing.Size(71, 20)
        Me.txtWind2.TabIndex = 3
        Me.txtWind2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Wind 2"
        '
        'txtWind1
        '
        Me.txtWind1.Location = New System.Drawing.Point(90, 73)
        Me.txtWind1.Name = "txtWind1"
        Me.txtWind1.Size = New System.Drawing.Size(71, 20)
        Me.txtWind1.TabIndex = 1
        Me.txtWind1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Wind 1"
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(88, 19)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(121, 20)
        Me.txtCode.TabIndex = 3
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblStdTemp)
        Me.GroupBox3.Controls.Add(Me.txtTempBlow)
        Me.GroupBox3.Controls.Add(Me.lblTempBlow)
        Me.GroupBox3.Controls.Add(Me.txtTempWind2)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtTempWind1)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtActTemp)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Location = New System.Drawing.Point(215, 53)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(182, 155)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Temperatures"
        '
        'lblStdTemp
        '
        Me.lblStdTemp.Location = New System.Drawing.Point(90, 24)
        Me.lblStdTemp.Name = "lblStdTemp"
        Me.lblStdTemp.Size = New System.Drawing.Size(71, 12)
        Me.lblStdTemp.TabIndex = 10
        Me.lblStdTemp.Text = "stdtemp"
        Me.lblStdTemp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtTempBlow
        '
        Me.txtTempBlow.Location = New System.Drawing.Point(90, 125)
        Me.txtTempBlow.Name = "txtTempBlow"
        Me.txtTempBlow.Size = New System.Drawing.Size(71, 20)
        Me.txtTempBlow.TabIndex = 9
        Me.txtTempBlow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTempBlow
        '
        Me.lblTempBlow.AutoSize = True
        Me.lblTempBlow.Location = New System.Drawing.Point(16, 128)
        Me.lblTempBlow.Name = "lblTempBlow"
        Me.lblTempBlow.Size = New System.Drawing.Size(45, 13)
        Me.lblTempBlow.TabIndex = 8
        Me.lblTempBlow.Text = "Blowout"
        '
        'txtTempWind2
        '
        Me.txtTempWind2.Location = New System.Drawing.Point(90, 99)
        Me.txtTempWind2.Name = "txtTempWind2"
        Me.txtTempWind2.Size = New System.Drawing.Size(71, 20)
        Me.txtTempWind2.TabIndex = 7
        Me.txtTempWind2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 102)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Wind 2"
        '
        'txtTempWind1
        '
        Me.txtTempWind1.Location = New System.Drawing.Point(90, 73)
        Me.txtTempWind1.Name = "txtTempWind1"
        Me.txtTempWind1.Size = New System.Drawing.Size(71, 20)
        Me.txtTempWind1.TabIndex = 5
        Me.txtTempWind1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Wind 1"
        '
        'txtActTemp
        '
        Me.txtActTemp.Location = New System.Drawing.Point(90, 47)
        Me.txtActTemp.Name = "txtActTemp"
        Me.txtActTemp.Size = New System.Drawing.Size(71, 20)
        Me.txtActTemp.TabIndex = 3
        Me.txtActTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(16, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "No Wind"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(16, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Standard"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtPerCBL)
        Me.GroupBox4.Controls.Add(Me.txtkN)
        Me.GroupBox4.Controls.Add(Me.txtTable)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.lblPerCBL)
        Me.GroupBox4.Controls.Add(Me.lblkN)
        Me.GroupBox4.Location = New System.Drawing.Point(27, 165)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(182, 106)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Stringing Tension"
        '
        'txtPerCBL
        '
        Me.txtPerCBL.Location = New System.Drawing.Point(90, 21)
        Me.txtPerCBL.Name = "txtPerCBL"
        Me.txtPerCBL.Size = New System.Drawing.Size(71, 20)
        Me.txtPerCBL.TabIndex = 7
        Me.txtPerCBL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtkN
        '
        Me.txtkN.Location = New System.Drawing.Point(90, 47)
        Me.txtkN.Name = "txtkN"
        Me.txtkN.Size = New System.Drawing.Size(71, 20)
        Me.txtkN.TabIndex = 6
        Me.txtkN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTable
        '
        Me.txtTable.Location = New System.Drawing.Point(90, 73)
        Me.txtTable.Name = "txtTable"
        Me.txtTable.Size = New System.Drawing.Size(71, 20)
        Me.txtTable.TabIndex = 5
        Me.txtTable.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(16, 76)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Table"
        '
        'lblPerCBL
        '
        Me.lblPerCBL.AutoSize = True
        Me.lblPerCBL.Location = New System.Drawing.Point(16, 24)
        Me.lblPerCBL.Name = "lblPerCBL"
        Me.lblPerCBL.Size = New System.Drawing.Size(35, 13)
        Me.lblPerCBL.TabIndex = 2
        Me.lblPerCBL.Text = "%CBL"
        '
        'lblkN
        '
        Me.lblkN.AutoSize = True
        Me.lblkN.Location = New System.Drawing.Point(16, 50)
        Me.lblkN.Name = "lblkN"
        Me.lblkN.Size = New System.Drawing.Size(45, 13)
        Me.lblkN.TabIndex = 0
        Me.lblkN.Text = "Tension"
        '
        'btnCalc1
        '
        Me.btnCalc1.Location = New System.Drawing.Point(234, 226)
        Me.btnCalc1.Name = "btnCalc1"
        Me.btnCalc1.Size = New System.Drawing.Size(126, 45)
        Me.btnCalc1.TabIndex = 9
        Me.btnCalc1.Text = "Calculate Sag from Stringing Tension"
        Me.btnCalc1.UseVisualStyleBackColor = True
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(215, 22)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(41, 13)
        Me.lblName1.TabIndex = 10
        Me.lblName1.Text = "Name1"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.txtSag)
        Me.GroupBox5.Controls.Add(Me.lblSag)
        Me.GroupBox5.Location = New System.Drawing.Point(846, 53)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(182, 153)
        Me.GroupBox5.TabIndex = 11
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Calculate Tension from Sag"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(17, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(159, 97)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Sag is under no wind, no ice loading conditions for specified Span Length and MES" &
    " at No Wind temperature"
        '
        'txtSag
        '
        Me.txtSag.Location = New System.Drawing.Point(90, 21)
        Me.txtSag.Name = "txtSag"
        Me.txtSag.Size = New System.Drawing.Size(71, 20)
        Me.txtSag.TabIndex = 3
        Me.txtSag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSag
        '
        Me.lblSag.AutoSize = True
        Me.lblSag.Location = New System.Drawing.Point(16, 24)
        Me.lblSag.Name = "lblSag"
        Me.lblSag.Size = New System.Drawing.Size(26, 13)
        Me.lblSag.TabIndex = 2
        Me.lblSag.Text = "Sag"
        '
        'btnCalcStr
        '
        Me.btnCalcStr.Location = New System.Drawing.Point(366, 225)
        Me.btnCalcStr.Name = "btnCalcStr"
        Me.btnCalcStr.Size = New System.Drawing.Size(126, 45)
        Me.btnCalcStr.TabIndex = 12
        Me.btnCalcStr.Text = "Calculate Stringing Tension from Sag"
        Me.btnCalcStr.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ComboW2)
        Me.GroupBox6.Controls.Add(Me.ComboW1)
        Me.GroupBox6.Controls.Add(Me.comboNoW)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Location = New System.Drawing.Point(591, 53)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(249, 153)
        Me.GroupBox6.TabIndex = 13
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Loadings"
        '
        'ComboW2
        '
        Me.ComboW2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboW2.FormattingEnabled = True
        Me.ComboW2.Location = New System.Drawing.Point(90, 100)
        Me.ComboW2.Name = "ComboW2"
        Me.ComboW2.Size = New System.Drawing.Size(138, 21)
        Me.ComboW2.TabIndex = 9
        '
        'ComboW1
        '
        Me.ComboW1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboW1.FormattingEnabled = True
        Me.ComboW1.Location = New System.Drawing.Point(90, 73)
        Me.ComboW1.Name = "ComboW1"
        Me.ComboW1.Size = New System.Drawing.Size(138, 21)
        Me.ComboW1.TabIndex = 8
        '
        'comboNoW
        '
        Me.comboNoW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboNoW.FormattingEnabled = True
        Me.comboNoW.Location = New System.Drawing.Point(90, 46)
        Me.comboNoW.Name = "comboNoW"
        Me.comboNoW.Size = New System.Drawing.Size(138, 21)
        Me.comboNoW.TabIndex = 7
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(16, 50)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "No Wind"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 102)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Wind 2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(16, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Wind 1"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(860, 178)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(0, 13)
        Me.lblUnits.TabIndex = 14
        '
        'dgv1
        '
        Me.dgv1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv1.Location = New System.Drawing.Point(27, 277)
        Me.dgv1.Name = "dgv1"
        Me.dgv1.Size = New System.Drawing.Size(558, 284)
        Me.dgv1.TabIndex = 16
        '
        'btnSagField
        '
        Me.btnSagField.Location = New System.Drawing.Point(846, 212)
        Me.btnSagField.Name = "btnSagField"
        Me.btnSagField.Size = New System.Drawing.Size(182, 23)
        Me.btnSagField.TabIndex = 17
        Me.btnSagField.Text = "Sag from Field Measurements"
        Me.btnSagField.UseVisualStyleBackColor = True
        '
        'Logo_name1
        '
        Me.Logo_name1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Logo_name1.Location = New System.Drawing.Point(964, 495)
        Me.Logo_name1.Name = "Logo_name1"
        Me.Logo_name1.Size = New System.Drawing.Size(86, 69)
        Me.Logo_name1.TabIndex = 18
        '
        'frmSagTenAlone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(1049, 564)
        Me.Controls.Add(Me.Logo_name1)
        Me.Controls.Add(Me.btnSagField)
        Me.Controls.Add(Me.dgv1)
        Me.Controls.Add(Me.lblUnits)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.btnCalcStr)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblName1)
        Me.Controls.Add(Me.btnCalc1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmSagTen"
        Me.ShowInTaskbar = False
        Me.Text = "Sag Tension Temperature Module"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.dgv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtMES As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtVert As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtSpan As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txtBlow As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtWind2 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtWind1 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtCode As TextBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtTempBlow As TextBox
    Friend WithEvents lblTempBlow As Label
    Friend WithEvents txtTempWind2 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtTempWind1 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtActTemp As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents txtTable As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents lblPerCBL As Label
    Friend WithEvents lblkN As Label
    Friend WithEvents btnCalc1 As Button
    Friend WithEvents lblName1 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents txtSag As TextBox
    Friend WithEvents lblSag As Label
    Friend WithEvents btnCalcStr As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents comboNoW As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents ComboW1 As ComboBox
    Friend WithEvents ComboW2 As ComboBox
    Friend WithEvents lblStdTemp As Label
    Friend WithEvents lblUnits As Label
    Friend WithEvents lblResults As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents txtkN As CustomControls.clsxTextBox
    Friend WithEvents txtPerCBL As CustomControls.clsxTextBox
    Friend WithEvents dgv1 As DataGridView
    Friend WithEvents btnSagField As Button
    Friend WithEvents Logo_name1 As CustomControls.logo_name
End Class
