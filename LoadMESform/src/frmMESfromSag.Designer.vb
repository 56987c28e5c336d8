<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMESfromSag
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvSpans = New System.Windows.Forms.DataGridView()
        Me.colSpan = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblMES = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.dgvSpans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Span lengths of the section"
        '
        'dgvSpans
        '
        Me.dgvSpans.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSpan})
        Me.dgvSpans.Location = New System.Drawing.Point(12, 28)
        Me.dgvSpans.Name = "dgvSpans"
        Me.dgvSpans.Size = New System.Drawing.Size(180, 260)
        Me.dgvSpans.TabIndex = 0
        '
        'colSpan
        '
        Me.colSpan.HeaderText = "Span length"
        Me.colSpan.Name = "colSpan"
        Me.colSpan.Width = 120
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(12, 296)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Text = "Total length: 0"
        '
        'lblMES
        '
        Me.lblMES.AutoSize = True
        Me.lblMES.Location = New System.Drawing.Point(12, 316)
        Me.lblMES.Name = "lblMES"
        Me.lblMES.Text = "MES: 0"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(117, 310)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmMESfromSag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(204, 345)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvSpans)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.lblMES)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMESfromSag"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MES"
        CType(Me.dgvSpans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvSpans As System.Windows.Forms.DataGridView
    Friend WithEvents colSpan As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblMES As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
