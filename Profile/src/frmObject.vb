''' <summary>
''' The other objects under the line (each an ID, its chainage and its height above ground), drawn on
''' the profile and measured to; the profile is drawn again when the window closes.
''' </summary>
Public Class frmObject
    Inherits Form

    Public Sub New()
        Size = New Size(400, 250)
        Text = "Other objects"
        Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = Dt_profobject})
    End Sub

    Private Sub frmObject_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        TheProfForm.RefreshProfile("")
    End Sub
End Class
