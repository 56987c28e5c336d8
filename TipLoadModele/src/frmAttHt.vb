''' <summary>
''' Asks for a circuit's distance below the pole tip and gives the attachment height, PoleHt
''' less that distance (the profiler/defbelowtip option to start with).
''' </summary>
Public Class frmAttHt
    Inherits Form

    Public PoleHt As Single
    Private ReadOnly txtBelowTip As New TextBox With {.Location = New Point(170, 12), .Width = 80}

    Public Sub New()
        Text = "Attachment height"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(270, 80)
        txtBelowTip.Text = CStr(api.GetPnWOpt("profiler", "defbelowtip", ".15"))
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(175, 45), .DialogResult = DialogResult.OK}
        Controls.AddRange({New Label With {.Text = "Distance below tip", .Location = New Point(10, 15), .AutoSize = True}, txtBelowTip, btnOK})
        AcceptButton = btnOK
    End Sub

    Public ReadOnly Property RetVal As Single
        Get
            Return CSng(Math.Round(PoleHt - Val(txtBelowTip.Text), 3))
        End Get
    End Property
End Class
