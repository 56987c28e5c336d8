<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class constrAtt
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(constrAtt))
        Me.lblPole = New System.Windows.Forms.Label()
        Me.lstAtt = New System.Windows.Forms.ListBox()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblPole
        '
        Me.lblPole.AutoSize = True
        Me.lblPole.Location = New System.Drawing.Point(3, 9)
        Me.lblPole.Name = "lblPole"
        Me.lblPole.Size = New System.Drawing.Size(39, 13)
        Me.lblPole.TabIndex = 0
        Me.lblPole.Text = "Label1"
        '
        'lstAtt
        '
        Me.lstAtt.FormattingEnabled = True
        Me.lstAtt.Location = New System.Drawing.Point(6, 25)
        Me.lstAtt.MultiColumn = True
        Me.lstAtt.Name = "lstAtt"
        Me.lstAtt.Size = New System.Drawing.Size(151, 134)
        Me.lstAtt.TabIndex = 1
        '
        'btnUp
        '
        Me.btnUp.BackgroundImage = CType(resources.GetObject("btnUp.BackgroundImage"), System.Drawing.Image)
        Me.btnUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnUp.Location = New System.Drawing.Point(163, 55)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(33, 21)
        Me.btnUp.TabIndex = 2
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.BackgroundImage = CType(resources.GetObject("btnDown.BackgroundImage"), System.Drawing.Image)
        Me.btnDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnDown.Location = New System.Drawing.Point(163, 82)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(33, 21)
        Me.btnDown.TabIndex = 3
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'constrAtt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.lstAtt)
        Me.Controls.Add(Me.lblPole)
        Me.Name = "constrAtt"
        Me.Size = New System.Drawing.Size(200, 163)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblPole As Label
    Friend WithEvents lstAtt As ListBox
    Friend WithEvents btnUp As Button
    Friend WithEvents btnDown As Button
End Class
