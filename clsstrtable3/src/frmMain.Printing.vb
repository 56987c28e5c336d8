''' <summary>
''' The report of the table shown: a PDF with the project, conductor, ruling span, load table and
''' limit, then the grid's rows.
''' </summary>
Partial Class frmMain
  Private Sub PrintOut()
    ' The report reads all its text from this form's controls through Source.
    Dim rep As New TableReport With {.Source = Me}
    rep.Printout("Stringing Tables")
  End Sub

  Private Class TableReport
    Inherits PnWModel.PrintObject
    Friend Source As frmMain

    Protected Overrides Sub AddContent(ByRef aSection As Section)
      InsertHeadingAndFooter(aSection, "Stringing Tables")
      With Source
        For Each sLine As String In {"Project name: " & .txtName.Text, "Conductor: " & .cmbConds.Text, "Ruling span: " & .txtRS.Text,
                                     "Load table: " & .cmbLoads.Text, .lblLimit.Text, " "}
          aSection.AddParagraph(sLine)
        Next
        Dim tabl As Tables.Table = aSection.AddTable()
        tabl.Borders.Width = 0.5
        For Each col As DataGridViewColumn In .dgv1.Columns
          ' Each grid column gets one fixed 1.9 cm column, so the table widens with the grid.
          tabl.AddColumn(Unit.FromCentimeter(1.9))
        Next
        ' The first table row holds the grid's column headers.
        AddaRow(tabl, .dgv1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray)
        For Each row As DataGridViewRow In .dgv1.Rows
          ' FormattedValue prints each cell as the grid shows it, including any "*" marker.
          AddaRow(tabl, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)).ToArray)
        Next
      End With
    End Sub
  End Class
End Class
