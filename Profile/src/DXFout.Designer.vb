<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DXFout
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
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFilename = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblRel = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtXscale = New CustomControls.clsxTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtYscale = New CustomControls.clsxTextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File name"
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(13, 53)
        Me.txtFilename.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(539, 22)
        Me.txtFilename.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(172, 15)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(108, 31)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Browse"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblRel
        '
        Me.lblRel.AutoSize = True
        Me.lblRel.Location = New System.Drawing.Point(9, 95)
        Me.lblRel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRel.Name = "lblRel"
        Me.lblRel.Size = New System.Drawing.Size(54, 17)
        Me.lblRel.TabIndex = 3
        Me.lblRel.Text = "Scaling"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(172, 199)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(133, 31)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Create CAD file"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtXscale
        '
        Me.txtXscale.Location = New System.Drawing.Point(131, 114)
        Me.txtXscale.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtXscale.Name = "txtXscale"
        Me.txtXscale.Size = New System.Drawing.Size(148, 22)
        Me.txtXscale.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 118)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "X Scaling"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 150)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Y Scaling"
        '
        'txtYscale
        '
        Me.txtYscale.Location = New System.Drawing.Point(131, 146)
        Me.txtYscale.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtYscale.Name = "txtYscale"
        Me.txtYscale.Size = New System.Drawing.Size(148, 22)
        Me.txtYscale.TabIndex = 8
        '
        'DXFout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 241)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtYscale)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtXscale)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lblRel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtFilename)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DXFout"
        Me.ShowInTaskbar = False
        Me.Text = "Export to CAD"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents txtFilename As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents lblRel As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents txtXscale As CustomControls.clsxTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtYscale As CustomControls.clsxTextBox
End Class
