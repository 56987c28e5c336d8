<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStaysModule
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStaysModule))
        Me.txtDir2 = New System.Windows.Forms.TextBox()
        Me.txtG2 = New System.Windows.Forms.TextBox()
        Me.txtA2 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtDir1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPoleHt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtG1 = New System.Windows.Forms.TextBox()
        Me.txtA1 = New System.Windows.Forms.TextBox()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.txtTip = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblVert = New System.Windows.Forms.Label()
        Me.lblR2 = New System.Windows.Forms.Label()
        Me.lblR1 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtFlex1 = New CustomControls.clsxTextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btmCopy = New System.Windows.Forms.Button()
        Me.lblVer0 = New System.Windows.Forms.Label()
        Me.lblLoad0 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnRep0 = New System.Windows.Forms.Button()
        Me.btnClear0 = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtDir0 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtPl0 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtStDir0 = New System.Windows.Forms.TextBox()
        Me.txtSt0 = New System.Windows.Forms.TextBox()
        Me.txtTipDir0 = New System.Windows.Forms.TextBox()
        Me.txtTipLd0 = New System.Windows.Forms.TextBox()
        Me.btnCalc0 = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txtDiam = New CustomControls.clsxTextBox()
        Me.txtX = New CustomControls.clsxTextBox()
        Me.txtHc = New CustomControls.clsxTextBox()
        Me.txtAngleSS = New CustomControls.clsxTextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtD = New CustomControls.clsxTextBox()
        Me.txtHtSS = New CustomControls.clsxTextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SidewalkResultLabel = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtIDss = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.btmReportSidewalk = New System.Windows.Forms.Button()
        Me.btnClearSidewalk = New System.Windows.Forms.Button()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.SidewalkTiploadTextBox = New System.Windows.Forms.TextBox()
        Me.btnSidewalk = New System.Windows.Forms.Button()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkStayonly = New System.Windows.Forms.CheckBox()
        Me.ResultHtmlLabel = New HtmlRenderer.HtmlLabel()
        Me.comboGrade = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblStayCap = New System.Windows.Forms.Label()
        Me.lblData = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDir2
        '
        Me.txtDir2.Location = New System.Drawing.Point(257, 319)
        Me.txtDir2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDir2.Name = "txtDir2"
        Me.txtDir2.Size = New System.Drawing.Size(69, 22)
        Me.txtDir2.TabIndex = 9
        Me.txtDir2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtG2
        '
        Me.txtG2.Location = New System.Drawing.Point(257, 287)
        Me.txtG2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtG2.Name = "txtG2"
        Me.txtG2.Size = New System.Drawing.Size(69, 22)
        Me.txtG2.TabIndex = 8
        Me.txtG2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtA2
        '
        Me.txtA2.Location = New System.Drawing.Point(257, 255)
        Me.txtA2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtA2.Name = "txtA2"
        Me.txtA2.Size = New System.Drawing.Size(69, 22)
        Me.txtA2.TabIndex = 7
        Me.txtA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(68, 322)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 17)
        Me.Label16.TabIndex = 98
        Me.Label16.Text = "Direction"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDir1
        '
        Me.txtDir1.Location = New System.Drawing.Point(141, 319)
        Me.txtDir1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDir1.Name = "txtDir1"
        Me.txtDir1.Size = New System.Drawing.Size(69, 22)
        Me.txtDir1.TabIndex = 6
        Me.txtDir1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(51, 165)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(81, 17)
        Me.Label14.TabIndex = 94
        Me.Label14.Text = "Pole Height"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPoleHt
        '
        Me.txtPoleHt.Location = New System.Drawing.Point(141, 161)
        Me.txtPoleHt.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPoleHt.Name = "txtPoleHt"
        Me.txtPoleHt.Size = New System.Drawing.Size(69, 22)
        Me.txtPoleHt.TabIndex = 3
        Me.txtPoleHt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(141, 235)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 16)
        Me.Label7.TabIndex = 85
        Me.Label7.Text = "Stay 1"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(257, 235)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 16)
        Me.Label6.TabIndex = 84
        Me.Label6.Text = "Stay 2"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtG1
        '
        Me.txtG1.Location = New System.Drawing.Point(141, 287)
        Me.txtG1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtG1.Name = "txtG1"
        Me.txtG1.Size = New System.Drawing.Size(69, 22)
        Me.txtG1.TabIndex = 5
        Me.txtG1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtA1
        '
        Me.txtA1.Location = New System.Drawing.Point(141, 255)
        Me.txtA1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtA1.Name = "txtA1"
        Me.txtA1.Size = New System.Drawing.Size(69, 22)
        Me.txtA1.TabIndex = 4
        Me.txtA1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDir
        '
        Me.txtDir.Location = New System.Drawing.Point(141, 129)
        Me.txtDir.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDir.Name = "txtDir"
        Me.txtDir.Size = New System.Drawing.Size(69, 22)
        Me.txtDir.TabIndex = 2
        Me.txtDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTip
        '
        Me.txtTip.Location = New System.Drawing.Point(141, 97)
        Me.txtTip.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTip.Name = "txtTip"
        Me.txtTip.Size = New System.Drawing.Size(69, 22)
        Me.txtTip.TabIndex = 1
        Me.txtTip.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(119, 418)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 32)
        Me.Button1.TabIndex = 82
        Me.Button1.Text = "Calculate"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 289)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 17)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "Angle to ground"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 261)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 17)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Attachment height"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(68, 133)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 17)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Direction"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 101)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 17)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Tipload kN"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(48, 354)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(85, 17)
        Me.Label17.TabIndex = 103
        Me.Label17.Text = "Load in stay"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(379, 311)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 48)
        Me.Label5.TabIndex = 105
        Me.Label5.Text = "Vertical load on pole due to stays"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(248, 418)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 32)
        Me.Button2.TabIndex = 107
        Me.Button2.Text = "Clear"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(383, 418)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 32)
        Me.Button3.TabIndex = 108
        Me.Button3.Text = "Report"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(141, 43)
        Me.txtID.Margin = New System.Windows.Forms.Padding(4)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(357, 22)
        Me.txtID.TabIndex = 109
        Me.txtID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(73, 47)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 17)
        Me.Label8.TabIndex = 110
        Me.Label8.Text = "Pole ID"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblVert)
        Me.Panel1.Controls.Add(Me.lblR2)
        Me.Panel1.Controls.Add(Me.lblR1)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.txtID)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.txtDir2)
        Me.Panel1.Controls.Add(Me.txtG2)
        Me.Panel1.Controls.Add(Me.txtA2)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.txtDir1)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.txtPoleHt)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.txtG1)
        Me.Panel1.Controls.Add(Me.txtA1)
        Me.Panel1.Controls.Add(Me.txtDir)
        Me.Panel1.Controls.Add(Me.txtTip)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(8, 7)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(562, 460)
        Me.Panel1.TabIndex = 111
        '
        'lblVert
        '
        Me.lblVert.BackColor = System.Drawing.Color.Yellow
        Me.lblVert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVert.Location = New System.Drawing.Point(407, 351)
        Me.lblVert.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVert.Name = "lblVert"
        Me.lblVert.Size = New System.Drawing.Size(70, 24)
        Me.lblVert.TabIndex = 115
        Me.lblVert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblR2
        '
        Me.lblR2.BackColor = System.Drawing.Color.Yellow
        Me.lblR2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblR2.Location = New System.Drawing.Point(257, 351)
        Me.lblR2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblR2.Name = "lblR2"
        Me.lblR2.Size = New System.Drawing.Size(70, 24)
        Me.lblR2.TabIndex = 113
        Me.lblR2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblR1
        '
        Me.lblR1.BackColor = System.Drawing.Color.Yellow
        Me.lblR1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblR1.Location = New System.Drawing.Point(141, 351)
        Me.lblR1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblR1.Name = "lblR1"
        Me.lblR1.Size = New System.Drawing.Size(70, 24)
        Me.lblR1.TabIndex = 112
        Me.lblR1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(-1, 12)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(563, 16)
        Me.Label12.TabIndex = 111
        Me.Label12.Text = "Calculate the load in the stays"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 15)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(588, 510)
        Me.TabControl1.TabIndex = 113
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(580, 481)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "One stay"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.txtFlex1)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.btmCopy)
        Me.Panel3.Controls.Add(Me.lblVer0)
        Me.Panel3.Controls.Add(Me.lblLoad0)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.Label22)
        Me.Panel3.Controls.Add(Me.btnRep0)
        Me.Panel3.Controls.Add(Me.btnClear0)
        Me.Panel3.Controls.Add(Me.Label23)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.Label25)
        Me.Panel3.Controls.Add(Me.txtDir0)
        Me.Panel3.Controls.Add(Me.Label26)
        Me.Panel3.Controls.Add(Me.txtPl0)
        Me.Panel3.Controls.Add(Me.Label28)
        Me.Panel3.Controls.Add(Me.txtStDir0)
        Me.Panel3.Controls.Add(Me.txtSt0)
        Me.Panel3.Controls.Add(Me.txtTipDir0)
        Me.Panel3.Controls.Add(Me.txtTipLd0)
        Me.Panel3.Controls.Add(Me.btnCalc0)
        Me.Panel3.Controls.Add(Me.Label30)
        Me.Panel3.Controls.Add(Me.Label31)
        Me.Panel3.Controls.Add(Me.Label32)
        Me.Panel3.Controls.Add(Me.Label33)
        Me.Panel3.Location = New System.Drawing.Point(8, 7)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(562, 460)
        Me.Panel3.TabIndex = 112
        '
        'txtFlex1
        '
        Me.txtFlex1.Location = New System.Drawing.Point(139, 197)
        Me.txtFlex1.Name = "txtFlex1"
        Me.txtFlex1.Size = New System.Drawing.Size(71, 22)
        Me.txtFlex1.TabIndex = 113
        Me.txtFlex1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(64, 197)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(68, 17)
        Me.Label18.TabIndex = 118
        Me.Label18.Text = "Flex point"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btmCopy
        '
        Me.btmCopy.Location = New System.Drawing.Point(297, 418)
        Me.btmCopy.Margin = New System.Windows.Forms.Padding(4)
        Me.btmCopy.Name = "btmCopy"
        Me.btmCopy.Size = New System.Drawing.Size(80, 32)
        Me.btmCopy.TabIndex = 116
        Me.btmCopy.Text = "Copy"
        Me.btmCopy.UseVisualStyleBackColor = True
        '
        'lblVer0
        '
        Me.lblVer0.BackColor = System.Drawing.Color.Yellow
        Me.lblVer0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVer0.Location = New System.Drawing.Point(407, 351)
        Me.lblVer0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVer0.Name = "lblVer0"
        Me.lblVer0.Size = New System.Drawing.Size(70, 24)
        Me.lblVer0.TabIndex = 115
        Me.lblVer0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLoad0
        '
        Me.lblLoad0.BackColor = System.Drawing.Color.Yellow
        Me.lblLoad0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLoad0.Location = New System.Drawing.Point(141, 351)
        Me.lblLoad0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLoad0.Name = "lblLoad0"
        Me.lblLoad0.Size = New System.Drawing.Size(70, 24)
        Me.lblLoad0.TabIndex = 112
        Me.lblLoad0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(-1, 12)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(563, 16)
        Me.Label21.TabIndex = 111
        Me.Label21.Text = "Calculate the load in the stay"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(141, 43)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(357, 22)
        Me.TextBox1.TabIndex = 109
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(73, 47)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 17)
        Me.Label22.TabIndex = 110
        Me.Label22.Text = "Pole ID"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnRep0
        '
        Me.btnRep0.Location = New System.Drawing.Point(420, 418)
        Me.btnRep0.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRep0.Name = "btnRep0"
        Me.btnRep0.Size = New System.Drawing.Size(80, 32)
        Me.btnRep0.TabIndex = 108
        Me.btnRep0.Text = "Report"
        Me.btnRep0.UseVisualStyleBackColor = True
        '
        'btnClear0
        '
        Me.btnClear0.Location = New System.Drawing.Point(179, 418)
        Me.btnClear0.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClear0.Name = "btnClear0"
        Me.btnClear0.Size = New System.Drawing.Size(80, 32)
        Me.btnClear0.TabIndex = 107
        Me.btnClear0.Text = "Clear"
        Me.btnClear0.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(379, 311)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(129, 48)
        Me.Label23.TabIndex = 105
        Me.Label23.Text = "Vertical load on pole due to stay"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(48, 354)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(85, 17)
        Me.Label24.TabIndex = 103
        Me.Label24.Text = "Load in stay"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(68, 322)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(64, 17)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "Direction"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDir0
        '
        Me.txtDir0.Location = New System.Drawing.Point(141, 319)
        Me.txtDir0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDir0.Name = "txtDir0"
        Me.txtDir0.Size = New System.Drawing.Size(69, 22)
        Me.txtDir0.TabIndex = 6
        Me.txtDir0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(51, 165)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(81, 17)
        Me.Label26.TabIndex = 94
        Me.Label26.Text = "Pole Height"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPl0
        '
        Me.txtPl0.Location = New System.Drawing.Point(141, 161)
        Me.txtPl0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPl0.Name = "txtPl0"
        Me.txtPl0.Size = New System.Drawing.Size(69, 22)
        Me.txtPl0.TabIndex = 3
        Me.txtPl0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(141, 235)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(71, 16)
        Me.Label28.TabIndex = 85
        Me.Label28.Text = "Stay"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtStDir0
        '
        Me.txtStDir0.Location = New System.Drawing.Point(141, 287)
        Me.txtStDir0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStDir0.Name = "txtStDir0"
        Me.txtStDir0.Size = New System.Drawing.Size(69, 22)
        Me.txtStDir0.TabIndex = 5
        Me.txtStDir0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSt0
        '
        Me.txtSt0.Location = New System.Drawing.Point(141, 255)
        Me.txtSt0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSt0.Name = "txtSt0"
        Me.txtSt0.Size = New System.Drawing.Size(69, 22)
        Me.txtSt0.TabIndex = 4
        Me.txtSt0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTipDir0
        '
        Me.txtTipDir0.Location = New System.Drawing.Point(141, 129)
        Me.txtTipDir0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTipDir0.Name = "txtTipDir0"
        Me.txtTipDir0.Size = New System.Drawing.Size(69, 22)
        Me.txtTipDir0.TabIndex = 2
        Me.txtTipDir0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTipLd0
        '
        Me.txtTipLd0.Location = New System.Drawing.Point(141, 97)
        Me.txtTipLd0.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTipLd0.Name = "txtTipLd0"
        Me.txtTipLd0.Size = New System.Drawing.Size(69, 22)
        Me.txtTipLd0.TabIndex = 1
        Me.txtTipLd0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCalc0
        '
        Me.btnCalc0.Location = New System.Drawing.Point(59, 418)
        Me.btnCalc0.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCalc0.Name = "btnCalc0"
        Me.btnCalc0.Size = New System.Drawing.Size(80, 32)
        Me.btnCalc0.TabIndex = 82
        Me.btnCalc0.Text = "Calculate"
        Me.btnCalc0.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(24, 289)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(109, 17)
        Me.Label30.TabIndex = 69
        Me.Label30.Text = "Angle to ground"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(9, 261)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(122, 17)
        Me.Label31.TabIndex = 68
        Me.Label31.Text = "Attachment height"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(68, 133)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(64, 17)
        Me.Label32.TabIndex = 66
        Me.Label32.Text = "Direction"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(55, 101)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(76, 17)
        Me.Label33.TabIndex = 64
        Me.Label33.Text = "Tipload kN"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(580, 481)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Two stays"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(580, 481)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Sidewalk Stay"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.txtDiam)
        Me.Panel4.Controls.Add(Me.txtX)
        Me.Panel4.Controls.Add(Me.txtHc)
        Me.Panel4.Controls.Add(Me.txtAngleSS)
        Me.Panel4.Controls.Add(Me.Label11)
        Me.Panel4.Controls.Add(Me.txtD)
        Me.Panel4.Controls.Add(Me.txtHtSS)
        Me.Panel4.Controls.Add(Me.Label20)
        Me.Panel4.Controls.Add(Me.Label19)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Controls.Add(Me.SidewalkResultLabel)
        Me.Panel4.Controls.Add(Me.Label29)
        Me.Panel4.Controls.Add(Me.txtIDss)
        Me.Panel4.Controls.Add(Me.Label34)
        Me.Panel4.Controls.Add(Me.btmReportSidewalk)
        Me.Panel4.Controls.Add(Me.btnClearSidewalk)
        Me.Panel4.Controls.Add(Me.Label36)
        Me.Panel4.Controls.Add(Me.Label38)
        Me.Panel4.Controls.Add(Me.SidewalkTiploadTextBox)
        Me.Panel4.Controls.Add(Me.btnSidewalk)
        Me.Panel4.Controls.Add(Me.Label42)
        Me.Panel4.Controls.Add(Me.Label43)
        Me.Panel4.Controls.Add(Me.Label44)
        Me.Panel4.Location = New System.Drawing.Point(8, 7)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(562, 460)
        Me.Panel4.TabIndex = 112
        '
        'txtDiam
        '
        Me.txtDiam.Location = New System.Drawing.Point(141, 290)
        Me.txtDiam.Name = "txtDiam"
        Me.txtDiam.Size = New System.Drawing.Size(69, 22)
        Me.txtDiam.TabIndex = 127
        Me.txtDiam.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(141, 258)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(69, 22)
        Me.txtX.TabIndex = 125
        Me.txtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHc
        '
        Me.txtHc.Location = New System.Drawing.Point(141, 226)
        Me.txtHc.Name = "txtHc"
        Me.txtHc.Size = New System.Drawing.Size(69, 22)
        Me.txtHc.TabIndex = 124
        Me.txtHc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtAngleSS
        '
        Me.txtAngleSS.Location = New System.Drawing.Point(141, 194)
        Me.txtAngleSS.Name = "txtAngleSS"
        Me.txtAngleSS.Size = New System.Drawing.Size(69, 22)
        Me.txtAngleSS.TabIndex = 123
        Me.txtAngleSS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(25, 293)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(108, 17)
        Me.Label11.TabIndex = 122
        Me.Label11.Text = "Pole Diam (mm)"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtD
        '
        Me.txtD.Location = New System.Drawing.Point(141, 162)
        Me.txtD.Name = "txtD"
        Me.txtD.Size = New System.Drawing.Size(69, 22)
        Me.txtD.TabIndex = 122
        Me.txtD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHtSS
        '
        Me.txtHtSS.Location = New System.Drawing.Point(141, 130)
        Me.txtHtSS.Name = "txtHtSS"
        Me.txtHtSS.Size = New System.Drawing.Size(69, 22)
        Me.txtHtSS.TabIndex = 121
        Me.txtHtSS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(25, 261)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(14, 17)
        Me.Label20.TabIndex = 120
        Me.Label20.Text = "x"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(25, 229)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(23, 17)
        Me.Label19.TabIndex = 118
        Me.Label19.Text = "hc"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.sidewalk_stay6
        Me.PictureBox1.Location = New System.Drawing.Point(237, 75)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(298, 296)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 116
        Me.PictureBox1.TabStop = False
        '
        'SidewalkResultLabel
        '
        Me.SidewalkResultLabel.BackColor = System.Drawing.Color.Yellow
        Me.SidewalkResultLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SidewalkResultLabel.Location = New System.Drawing.Point(141, 351)
        Me.SidewalkResultLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SidewalkResultLabel.Name = "SidewalkResultLabel"
        Me.SidewalkResultLabel.Size = New System.Drawing.Size(70, 24)
        Me.SidewalkResultLabel.TabIndex = 112
        Me.SidewalkResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(-1, 12)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(563, 16)
        Me.Label29.TabIndex = 111
        Me.Label29.Text = "Calculate the tension in the stay"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtIDss
        '
        Me.txtIDss.Location = New System.Drawing.Point(141, 43)
        Me.txtIDss.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIDss.Name = "txtIDss"
        Me.txtIDss.Size = New System.Drawing.Size(357, 22)
        Me.txtIDss.TabIndex = 109
        Me.txtIDss.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(73, 47)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(53, 17)
        Me.Label34.TabIndex = 110
        Me.Label34.Text = "Pole ID"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btmReportSidewalk
        '
        Me.btmReportSidewalk.Location = New System.Drawing.Point(383, 418)
        Me.btmReportSidewalk.Margin = New System.Windows.Forms.Padding(4)
        Me.btmReportSidewalk.Name = "btmReportSidewalk"
        Me.btmReportSidewalk.Size = New System.Drawing.Size(80, 32)
        Me.btmReportSidewalk.TabIndex = 108
        Me.btmReportSidewalk.Text = "Report"
        Me.btmReportSidewalk.UseVisualStyleBackColor = True
        '
        'btnClearSidewalk
        '
        Me.btnClearSidewalk.Location = New System.Drawing.Point(248, 418)
        Me.btnClearSidewalk.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClearSidewalk.Name = "btnClearSidewalk"
        Me.btnClearSidewalk.Size = New System.Drawing.Size(80, 32)
        Me.btnClearSidewalk.TabIndex = 107
        Me.btnClearSidewalk.Text = "Clear"
        Me.btnClearSidewalk.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(27, 354)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(91, 17)
        Me.Label36.TabIndex = 103
        Me.Label36.Text = "Stay Tension"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(25, 165)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(18, 17)
        Me.Label38.TabIndex = 94
        Me.Label38.Text = "D"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SidewalkTiploadTextBox
        '
        Me.SidewalkTiploadTextBox.Location = New System.Drawing.Point(141, 97)
        Me.SidewalkTiploadTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.SidewalkTiploadTextBox.Name = "SidewalkTiploadTextBox"
        Me.SidewalkTiploadTextBox.Size = New System.Drawing.Size(69, 22)
        Me.SidewalkTiploadTextBox.TabIndex = 1
        Me.SidewalkTiploadTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSidewalk
        '
        Me.btnSidewalk.Location = New System.Drawing.Point(119, 418)
        Me.btnSidewalk.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSidewalk.Name = "btnSidewalk"
        Me.btnSidewalk.Size = New System.Drawing.Size(80, 32)
        Me.btnSidewalk.TabIndex = 82
        Me.btnSidewalk.Text = "Calculate"
        Me.btnSidewalk.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(25, 197)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(19, 17)
        Me.Label42.TabIndex = 68
        Me.Label42.Text = "Ø"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(25, 133)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(94, 17)
        Me.Label43.TabIndex = 66
        Me.Label43.Text = "Pole height hₜ"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(27, 101)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(76, 17)
        Me.Label44.TabIndex = 64
        Me.Label44.Text = "Tipload kN"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Size = New System.Drawing.Size(580, 481)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "About"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(59, 23)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(423, 389)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Label13"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.chkStayonly)
        Me.Panel2.Controls.Add(Me.ResultHtmlLabel)
        Me.Panel2.Controls.Add(Me.comboGrade)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.lblStayCap)
        Me.Panel2.Controls.Add(Me.lblData)
        Me.Panel2.Controls.Add(Me.txtCode)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Enabled = False
        Me.Panel2.Location = New System.Drawing.Point(632, 49)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(374, 459)
        Me.Panel2.TabIndex = 115
        '
        'chkStayonly
        '
        Me.chkStayonly.AutoSize = True
        Me.chkStayonly.Checked = True
        Me.chkStayonly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStayonly.Location = New System.Drawing.Point(140, 122)
        Me.chkStayonly.Margin = New System.Windows.Forms.Padding(4)
        Me.chkStayonly.Name = "chkStayonly"
        Me.chkStayonly.Size = New System.Drawing.Size(161, 21)
        Me.chkStayonly.TabIndex = 126
        Me.chkStayonly.Text = "Only show stay wires"
        Me.chkStayonly.UseVisualStyleBackColor = True
        '
        'ResultHtmlLabel
        '
        Me.ResultHtmlLabel.AutoSize = False
        Me.ResultHtmlLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultHtmlLabel.BaseStylesheet = Nothing
        Me.ResultHtmlLabel.Location = New System.Drawing.Point(65, 350)
        Me.ResultHtmlLabel.Margin = New System.Windows.Forms.Padding(4)
        Me.ResultHtmlLabel.Name = "ResultHtmlLabel"
        Me.ResultHtmlLabel.Size = New System.Drawing.Size(272, 75)
        Me.ResultHtmlLabel.TabIndex = 125
        '
        'comboGrade
        '
        Me.comboGrade.Enabled = False
        Me.comboGrade.FormattingEnabled = True
        Me.comboGrade.Location = New System.Drawing.Point(140, 25)
        Me.comboGrade.Margin = New System.Windows.Forms.Padding(4)
        Me.comboGrade.Name = "comboGrade"
        Me.comboGrade.Size = New System.Drawing.Size(196, 24)
        Me.comboGrade.TabIndex = 121
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(27, 28)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 17)
        Me.Label9.TabIndex = 120
        Me.Label9.Text = "Pole Group"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStayCap
        '
        Me.lblStayCap.Location = New System.Drawing.Point(340, 351)
        Me.lblStayCap.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStayCap.Name = "lblStayCap"
        Me.lblStayCap.Size = New System.Drawing.Size(276, 74)
        Me.lblStayCap.TabIndex = 119
        Me.lblStayCap.Text = "fyj"
        Me.lblStayCap.Visible = False
        '
        'lblData
        '
        Me.lblData.Location = New System.Drawing.Point(61, 223)
        Me.lblData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(276, 74)
        Me.lblData.TabIndex = 118
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(140, 90)
        Me.txtCode.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(196, 22)
        Me.txtCode.TabIndex = 114
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(27, 95)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(102, 17)
        Me.Label10.TabIndex = 113
        Me.Label10.Text = "Stay wire Code"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmStaysModule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 539)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStaysModule"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stay load calculator"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDir2 As System.Windows.Forms.TextBox
    Friend WithEvents txtG2 As System.Windows.Forms.TextBox
    Friend WithEvents txtA2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtDir1 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPoleHt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtG1 As System.Windows.Forms.TextBox
    Friend WithEvents txtA1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDir As System.Windows.Forms.TextBox
    Friend WithEvents txtTip As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblR2 As System.Windows.Forms.Label
    Friend WithEvents lblR1 As System.Windows.Forms.Label
    Friend WithEvents lblVert As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblVer0 As System.Windows.Forms.Label
    Friend WithEvents lblLoad0 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnRep0 As System.Windows.Forms.Button
    Friend WithEvents btnClear0 As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtDir0 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtPl0 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtStDir0 As System.Windows.Forms.TextBox
    Friend WithEvents txtSt0 As System.Windows.Forms.TextBox
    Friend WithEvents txtTipDir0 As System.Windows.Forms.TextBox
    Friend WithEvents txtTipLd0 As System.Windows.Forms.TextBox
    Friend WithEvents btnCalc0 As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblStayCap As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents comboGrade As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btmCopy As System.Windows.Forms.Button
    Friend WithEvents ResultHtmlLabel As HtmlRenderer.HtmlLabel
    Friend WithEvents chkStayonly As CheckBox
    Friend WithEvents Label18 As Label
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents Panel4 As Panel
    Friend WithEvents SidewalkResultLabel As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents txtIDss As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents btmReportSidewalk As Button
    Friend WithEvents btnClearSidewalk As Button
    Friend WithEvents Label36 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents SidewalkTiploadTextBox As TextBox
    Friend WithEvents btnSidewalk As Button
    Friend WithEvents Label42 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Logo_name1 As CustomControls.logo_name
    Friend WithEvents txtHtSS As CustomControls.clsxTextBox
    Friend WithEvents txtD As CustomControls.clsxTextBox
    Friend WithEvents txtAngleSS As CustomControls.clsxTextBox
    Friend WithEvents txtHc As CustomControls.clsxTextBox
    Friend WithEvents txtX As CustomControls.clsxTextBox
    Friend WithEvents txtFlex1 As CustomControls.clsxTextBox
    Friend WithEvents txtDiam As CustomControls.clsxTextBox
End Class
