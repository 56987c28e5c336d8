''' <summary>
''' A table window: the segment and circuit summaries fill its grid with their own columns and rows.
''' </summary>
Public Class tip_poles
    Inherits Form
    Friend WithEvents DataGridView1 As New DataGridView With {.Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(800, 400)
        Controls.Add(DataGridView1)
    End Sub
End Class
