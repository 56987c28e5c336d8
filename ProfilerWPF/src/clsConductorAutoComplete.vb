Imports PnWModel
''' <summary>The conductor codes of the database, for the conductor box's completion list.</summary>
Public Class clsConductorAutoComplete
    Public ReadOnly Property DV As DataView
    Public Sub New(api As clspnwmodel)
        Dim dt As New DataTable
        dt.Columns.Add("code")
        For Each cond As Structures.CondParameters In clspnwmodel.CondDB
            dt.Rows.Add(cond.Code)
        Next
        DV = New DataView(dt, "", "code", DataViewRowState.CurrentRows)
    End Sub
End Class
