''' <summary>
''' Ruling span (MES) of a section: the user lists its span lengths and the form shows their total
''' and the MES, √(ΣL³/ΣL). The caller shows it modally and reads MES after it closes.
''' </summary>
Public Class frmMESfromSag
    ''' <summary>
    ''' MES of the spans entered so far; 0 until a span is entered.
    ''' </summary>
    Public Property MES As Single

    Private Sub dgvSpans_Changed(sender As Object, e As EventArgs) Handles dgvSpans.CellValueChanged, dgvSpans.RowsRemoved
        CalculateMES()
    End Sub

    Private Sub CalculateMES()
        Try
            ' Cells that are not numbers are left out.
            Dim spans As New List(Of Single)
            Dim s As Single
            For Each row As DataGridViewRow In dgvSpans.Rows
                If Not row.IsNewRow AndAlso Single.TryParse(CStr(row.Cells(0).Value), s) Then spans.Add(s)
            Next
            lblTotal.Text = "Total length: " & spans.Sum.ToString
            MES = If(spans.Count > 0, clspnwmodel.CalcMES_(spans.ToArray), 0)
            lblMES.Text = "MES: " & MES.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
End Class
