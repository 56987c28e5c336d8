<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpanDetails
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
        Me.CLB1 = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDontshow = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CLB1
        '
        Me.CLB1.CheckOnClick = True
        Me.CLB1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CLB1.FormattingEnabled = True
        Me.CLB1.Location = New System.Drawing.Point(0, 109)
        Me.CLB1.Name = "CLB1"
        Me.CLB1.Size = New System.Drawing.Size(183, 214)
        Me.CLB1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 45)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select items to display in the report then click Continue"
        '
        'chkDontshow
        '
        Me.chkDontshow.AutoSize = True
        Me.chkDontshow.Location = New System.Drawing.Point(12, 86)
        Me.chkDontshow.Name = "chkDontshow"
        Me.chkDontshow.Size = New System.Drawing.Size(144, 17)
        Me.chkDontshow.TabIndex = 2
        Me.chkDontshow.Text = "Don't show me this again"
        Me.chkDontshow.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(51, 57)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Continue"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmSpanDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(183, 323)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.chkDontshow)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CLB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSpanDetails"
        Me.ShowInTaskbar = False
        Me.Text = "Span Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CLB1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkDontshow As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
