''' <summary>
''' Format 1 stringing table: a row for each span from MinLen to MaxLen and a column for each
''' temperature from MinTemp to MaxTemp, each cell the sag, the time for 3 waves, the actual
''' tension or the blowout of the conductor strung at the given tension. The ruling span is MES,
''' or with UseMES False each span itself. Calculate writes the table to the .xlsx file _SaveTo.
''' </summary>
Friend Class clsCalcFormat1
    Public BlowWindPress, LenIncrement, MaxLen, MaxTemp, MES, MinLen, MinTemp, TempIncrement, TensionValue, WindPress As Single
    Public DoActTension, DoBlowout, DoSag, DoTime, UseMES As Boolean
    Public TensionType, UnitsString, _CondCode, _Loading, _SaveTo As String

    Public Sub Calculate()
        Try
            Dim oC As CondParameters = api.GetCondParams(_CondCode)
            api.DragFactorCond = oC.Drag
            ' "None" is no loading.
            api.Loading = If(_Loading = "None", "", _Loading)
            Dim ef As New ExcelFile(_SaveTo, False)
            Dim ws As New WBSheet("Stringing") With {.HeaderBackColour = HeaderBackColour}
            ef.AddSheet(ws)
            Dim sShown As String = If(DoSag, "SAG (distance)", If(DoTime, "SAG (time in seconds for 3 waves)", If(DoActTension, "ACTUAL TENSION", "BLOWOUT")))
            Dim lines() As String = {"Stringing table for " & _CondCode & " " & oC.Name1, "Displaying " & sShown,
                "Tension: " & TensionValue.ToString & " " & TensionType & ", Std Temp: " & clspnwmodel.StandardTemperature.ToString,
                "RS: " & If(UseMES, MES.ToString, "span length"),
                "Loading: " & _Loading & ", Wind: " & WindPress.ToString & ", Blowout wind: " & BlowWindPress.ToString}
            For i As Integer = 0 To lines.Length - 1
                ws.AddRow(i, {lines(i)}, False, ExcelCell.ExcelAlignment.Left)
            Next
            Dim header As New List(Of Object) From {"SPANS"}
            For t As Single = MinTemp To MaxTemp Step TempIncrement
                header.Add(t)
            Next
            Dim r As Integer = lines.Length + 1
            ws.AddRow(r, header.ToArray, True, ExcelCell.ExcelAlignment.Center)
            ' The tension object turns the tension and its type into the standard tension; a
            ' "% Span length" tension differs from span to span.
            Dim oTens As New APICommon.clsTensionObject(_CondCode, TensionType, TensionValue)
            For L As Single = MinLen To MaxLen Step LenIncrement
                Dim RS As Single = If(UseMES, MES, L)
                With oTens
                    .SpanLength = L
                    .MES = RS
                    .Temperature = clspnwmodel.StandardTemperature
                    .TensValue = TensionValue
                End With
                Dim row As New List(Of Object) From {L}
                For c As Integer = 1 To header.Count - 1
                    row.Add(CellValue(oTens.StandardTension, RS, L, CSng(header(c))))
                Next
                r += 1
                ws.AddRow(r, row.ToArray, False, ExcelCell.ExcelAlignment.Center)
            Next
            r += 1
            For Each sLine As String In UnitsString.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                r += 1
                ws.AddRow(r, {sLine}, False, ExcelCell.ExcelAlignment.Left)
            Next
            ef.Save()
            MsgBox("File saved", MsgBoxStyle.Information, "Stringing tables")
        Catch ex As Exception
            MsgBox("Error in generate" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stringing tables")
        End Try
    End Sub

    ''' <summary>
    ''' One cell: blowout under the blowout wind, else the actual tension under the wind and its
    ''' sag, the sag rounded to 2 places before it is turned into the time for 3 waves.
    ''' </summary>
    Private Function CellValue(StdTens As Single, RS As Single, Span As Single, Temperature As Single) As Single
        If DoBlowout Then Return CSng(Math.Round(api.CalcBlowout(0, Span, Temperature, StdTens, RS, _CondCode, BlowWindPress), 2))
        Dim tens As Single = api.ActTensCalc(StdTens, RS, Temperature, _CondCode, WindPress, Span, 0)
        If DoActTension Then Return CSng(Math.Round(tens, 2))
        Dim sag As Single = CSng(Math.Round(api.SagCalc(tens, api.CondLoad(_CondCode, WindPress, Span, 0), Span, 0), 2))
        If DoTime Then Return api.Sag2Time(sag, 3)
        Return sag
    End Function
End Class
