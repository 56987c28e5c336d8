''' <summary>
''' Turns a CSV file written by the program into an .xlsx workbook of one sheet, through
''' ExcelWrapper. Fields are split on "," or, where the decimal separator is a comma, on ";" (the
''' way the program writes them); numbers go in as numbers and each line is one row, blank lines
''' included.
''' </summary>
Public Class clsCSV2XLS
    Private ReadOnly mVisible As Boolean
    Private ReadOnly mDisplayAlerts As Boolean

    ''' <summary>
    ''' Visible opens the new workbook in its viewer; DisplayAlerts shows a failure in a message
    ''' box instead of passing it to the caller.
    ''' </summary>
    Public Sub New(Visible As Boolean, DisplayAlerts As Boolean)
        mVisible = Visible
        mDisplayAlerts = DisplayAlerts
    End Sub

    Public Sub Convert(CSVfile As String, XLSfile As String)
        Try
            Dim culture = Globalization.CultureInfo.CurrentCulture
            Dim sep As Char = If(culture.NumberFormat.NumberDecimalSeparator = ".", ","c, ";"c)
            Dim ef As New ExcelWrapper.ExcelFile(XLSfile, False)
            Dim ws As New ExcelWrapper.WBSheet("Sheet1")
            ef.AddSheet(ws)
            Dim r As Integer = 0
            For Each sLine As String In File.ReadAllLines(CSVfile)
                Dim values As Object() = sLine.Split(sep).Cast(Of Object).ToArray
                For c As Integer = 0 To values.Length - 1
                    Dim d As Double
                    If Double.TryParse(CStr(values(c)), Globalization.NumberStyles.Float, culture, d) Then values(c) = d
                Next
                ws.AddRow(r, values, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
                r += 1
            Next
            ef.Save()
            If mVisible Then Process.Start(XLSfile)
        Catch ex As Exception
            If Not mDisplayAlerts Then Throw
            MsgBox(ex.Message, MsgBoxStyle.Information, "CSV2XLS")
        End Try
    End Sub
End Class
