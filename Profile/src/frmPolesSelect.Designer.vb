<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPolesSelect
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkSaveToExcel = New System.Windows.Forms.CheckBox()
        Me.chkIndiv = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(255, 85)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select the poles you want to include in the PDF report showing full tipload repor" &
    "ts. Then click Continue."
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(0, 204)
        Me.CheckedListBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(287, 259)
        Me.CheckedListBox1.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(94, 168)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Continue"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chkSaveToExcel
        '
        Me.chkSaveToExcel.AutoSize = True
        Me.chkSaveToExcel.Location = New System.Drawing.Point(12, 99)
        Me.chkSaveToExcel.Name = "chkSaveToExcel"
        Me.chkSaveToExcel.Size = New System.Drawing.Size(182, 21)
        Me.chkSaveToExcel.TabIndex = 3
        Me.chkSaveToExcel.Text = "Save report as Excel file"
        Me.chkSaveToExcel.UseVisualStyleBackColor = True
        '
        'chkIndiv
        '
        Me.chkIndiv.AutoSize = True
        Me.chkIndiv.Location = New System.Drawing.Point(12, 126)
        Me.chkIndiv.Name = "chkIndiv"
        Me.chkIndiv.Size = New System.Drawing.Size(220, 21)
        Me.chkIndiv.TabIndex = 4
        Me.chkIndiv.Text = "Save individual tipload reports"
        Me.chkIndiv.UseVisualStyleBackColor = True
        '
        'frmPolesSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 463)
        Me.Controls.Add(Me.chkIndiv)
        Me.Controls.Add(Me.chkSaveToExcel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmPolesSelect"
        Me.ShowInTaskbar = False
        Me.Text = "Select poles for Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents Button1 As Button
    Friend WithEvents chkSaveToExcel As CheckBox
    Friend WithEvents chkIndiv As CheckBox
End Class
