''' <summary>
''' An Excel workbook at a path. Reading opens the file (.xls or .xlsx) when a sheet is first asked
''' for and gives each sheet as a DataTable. Writing collects the WBSheets added and Save writes
''' them as a new .xlsx file, replacing any file at the path.
''' </summary>
Public Class ExcelFile
    Private ReadOnly mFileName As String
    Private ReadOnly mHasHeaders As Boolean
    Private ReadOnly mSheets As New List(Of WBSheet)
    Private mWorkbook As IWorkbook

    ''' <summary>
    ''' hasHeaders tells whether the first row of a sheet holds column names: when reading, it
    ''' gives the DataTable's column names instead of a data row; when writing, AddDataTable puts
    ''' the column names in the first row.
    ''' </summary>
    Public Sub New(ByVal fileName As String, Optional ByVal hasHeaders As Boolean = True)
        mFileName = fileName
        mHasHeaders = hasHeaders
    End Sub

    ''' <summary>
    ''' True when the file could be opened as a workbook.
    ''' </summary>
    Public ReadOnly Property FileOpenedOK As Boolean
        Get
            Try
                Return Workbook() IsNot Nothing
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The sheet of that name (any case) as a table, or Nothing when the workbook has no such sheet.
    ''' </summary>
    Public Function GetSheet(ByVal sheetName As String, ByVal columnTypes As Dictionary(Of Short, Type)) As DataTable
        Dim sheet = Workbook().GetSheet(sheetName)
        If sheet Is Nothing Then Return Nothing
        Return SheetToTable(sheet, columnTypes)
    End Function

    Public Function GetFirstSheet(ByVal columnTypes As Dictionary(Of Short, Type)) As DataTable
        Return SheetToTable(Workbook().GetSheetAt(0), columnTypes)
    End Function

    Public Sub AddSheet(ByVal sheet As WBSheet)
        sheet.WithHeaders = mHasHeaders
        mSheets.Add(sheet)
    End Sub

    Public Sub Save()
        Dim wb As New XSSFWorkbook
        For Each sheet In mSheets
            sheet.WriteTo(wb)
        Next
        Using fs As New FileStream(mFileName, FileMode.Create, FileAccess.Write)
            wb.Write(fs)
        End Using
    End Sub

    Private Function Workbook() As IWorkbook
        If mWorkbook Is Nothing Then
            ' Shared so that a workbook open in Excel can still be read.
            Using fs As New FileStream(mFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                mWorkbook = WorkbookFactory.Create(fs)
            End Using
        End If
        Return mWorkbook
    End Function

    ''' <summary>
    ''' Columns start at column A; without headers (or for a blank or repeated header) a column is
    ''' named F1, F2 and so on. A column listed in columnTypes takes that type, and a cell that does
    ''' not convert to it is DBNull; other columns hold Double, String, Boolean or Date values. Blank
    ''' cells are DBNull, and blank rows after the last value are left out.
    ''' </summary>
    Private Function SheetToTable(ByVal sheet As ISheet, ByVal columnTypes As Dictionary(Of Short, Type)) As DataTable
        Dim dt As New DataTable(sheet.SheetName)
        Dim first = sheet.FirstRowNum
        Dim width = 0
        For r = first To sheet.LastRowNum
            If sheet.GetRow(r) IsNot Nothing Then width = Math.Max(width, CInt(sheet.GetRow(r).LastCellNum))
        Next
        For c = 0 To width - 1
            Dim name = "F" & (c + 1)
            If mHasHeaders AndAlso sheet.GetRow(first) IsNot Nothing Then
                Dim title = CellValue(sheet.GetRow(first).GetCell(c))
                If Not IsDBNull(title) AndAlso Not dt.Columns.Contains(title.ToString) Then name = title.ToString
            End If
            Dim t As Type = GetType(Object)
            If columnTypes IsNot Nothing AndAlso columnTypes.ContainsKey(CShort(c)) Then t = columnTypes(CShort(c))
            dt.Columns.Add(name, t)
        Next
        Dim lastWithValue = -1
        For r = If(mHasHeaders, first + 1, first) To sheet.LastRowNum
            Dim values(width - 1) As Object
            For c = 0 To width - 1
                values(c) = If(sheet.GetRow(r) Is Nothing, DBNull.Value, CellValue(sheet.GetRow(r).GetCell(c)))
                If Not IsDBNull(values(c)) AndAlso dt.Columns(c).DataType IsNot GetType(Object) Then
                    Try
                        values(c) = Convert.ChangeType(values(c), dt.Columns(c).DataType)
                    Catch ex As Exception
                        values(c) = DBNull.Value
                    End Try
                End If
            Next
            dt.Rows.Add(values)
            If values.Any(Function(v) Not IsDBNull(v)) Then lastWithValue = dt.Rows.Count - 1
        Next
        While dt.Rows.Count > lastWithValue + 1
            dt.Rows.RemoveAt(dt.Rows.Count - 1)
        End While
        Return dt
    End Function

    Private Shared Function CellValue(ByVal cell As ICell) As Object
        If cell Is Nothing Then Return DBNull.Value
        Dim kind = cell.CellType
        If kind = CellType.Formula Then kind = cell.CachedFormulaResultType
        Select Case kind
            Case CellType.Numeric
                If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                Return cell.NumericCellValue
            Case CellType.String
                If cell.StringCellValue = "" Then Return DBNull.Value
                Return cell.StringCellValue
            Case CellType.Boolean
                Return cell.BooleanCellValue
        End Select
        Return DBNull.Value
    End Function
End Class
