''' <summary>
''' A worksheet built in memory and written when the ExcelFile it was added to is saved. Rows are
''' numbered from 0 and each row starts in the first column.
''' </summary>
Public Class WBSheet
    Private ReadOnly mName As String
    Private ReadOnly mRows As New SortedDictionary(Of Integer, ExcelCell())

    ''' <summary>
    ''' Set by ExcelFile.AddSheet: whether AddDataTable writes the column names as a first row.
    ''' </summary>
    Friend WithHeaders As Boolean = True

    ''' <summary>
    ''' Fill colour of header cells, used when the file is saved. Color.Empty leaves them unfilled.
    ''' </summary>
    Public Property HeaderBackColour As System.Drawing.Color = System.Drawing.Color.Empty

    Public Sub New(ByVal name As String)
        mName = name
    End Sub

    ''' <summary>
    ''' Puts values into row rowIndex from the first column on, replacing anything added to that
    ''' row before. Header cells are bold and take HeaderBackColour.
    ''' </summary>
    Public Sub AddRow(ByVal rowIndex As Integer, ByVal values As Object(), Optional ByVal isHeader As Boolean = False, Optional ByVal alignment As ExcelCell.ExcelAlignment = ExcelCell.ExcelAlignment.Left)
        mRows(rowIndex) = values.Select(Function(v) New ExcelCell(v, isHeader, alignment)).ToArray
    End Sub

    ''' <summary>
    ''' Adds the rows of dt below the rows already added, after a header row of its column names
    ''' when the file was opened with headers.
    ''' </summary>
    Public Sub AddDataTable(ByVal dt As DataTable)
        Dim r = If(mRows.Count = 0, 0, mRows.Keys.Last + 1)
        If WithHeaders Then
            AddRow(r, dt.Columns.Cast(Of DataColumn).Select(Function(c) CObj(c.ColumnName)).ToArray, True, ExcelCell.ExcelAlignment.Center)
            r += 1
        End If
        For Each row As DataRow In dt.Rows
            AddRow(r, row.ItemArray, False, ExcelCell.ExcelAlignment.Left)
            r += 1
        Next
    End Sub

    Friend Sub WriteTo(ByVal wb As XSSFWorkbook)
        Dim sheet = wb.CreateSheet(mName)
        Dim styles As New Dictionary(Of String, ICellStyle)
        For Each pair In mRows
            Dim row = sheet.CreateRow(pair.Key)
            For c = 0 To pair.Value.Length - 1
                Dim item = pair.Value(c)
                Dim cell = row.CreateCell(c)
                Dim key = item.IsHeader.ToString & item.Alignment.ToString
                If Not styles.ContainsKey(key) Then styles(key) = MakeStyle(wb, item)
                cell.CellStyle = styles(key)
                item.WriteTo(cell)
            Next
        Next
    End Sub

    Private Function MakeStyle(ByVal wb As XSSFWorkbook, ByVal item As ExcelCell) As ICellStyle
        Dim style = CType(wb.CreateCellStyle, XSSFCellStyle)
        Select Case item.Alignment
            Case ExcelCell.ExcelAlignment.Center : style.Alignment = HorizontalAlignment.Center
            Case ExcelCell.ExcelAlignment.Right : style.Alignment = HorizontalAlignment.Right
            Case Else : style.Alignment = HorizontalAlignment.Left
        End Select
        If item.IsHeader Then
            Dim font = wb.CreateFont
            font.IsBold = True
            style.SetFont(font)
            If Not HeaderBackColour.IsEmpty Then
                style.SetFillForegroundColor(New XSSFColor(New Byte() {HeaderBackColour.R, HeaderBackColour.G, HeaderBackColour.B}))
                style.FillPattern = FillPattern.SolidForeground
            End If
        End If
        Return style
    End Function
End Class
