''' <summary>
''' The profile's tables, one tab each, edited in place (the debug view of the data).
''' </summary>
Public Class frmTables
    Inherits Form

    Public Sub New()
        Size = New Size(900, 500)
        Text = "Tables"
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        ' Names and tables are paired by index.
        Dim strNames() As String = {"seg att pts", "ground", "poles", "constructions"}
        Dim tables() As DataTable = {dt_seg_attpt, dt_ground, dt_profpoles, dt_constr}
        For i As Integer = 0 To tables.Length - 1
            Dim tp As New TabPage(strNames(i))
            tp.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = tables(i).DefaultView})
            tabs.TabPages.Add(tp)
        Next
        Controls.Add(tabs)
    End Sub
End Class
