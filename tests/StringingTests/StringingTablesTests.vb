Imports clsStringTables

''' <summary>
''' The stringing tables window (clsStringTables) as the host opens it: StringingTables shows frmStrTables
''' modally, and the test fills and clicks it from a timer once it is up.
''' </summary>
Public Class StringingTablesTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    Private Sub WithStringingTables(file As String, drive As Action(Of frmStrTables))
        Using closer As New ModalCloser, t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of frmStrTables).FirstOrDefault
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   t.Stop()
                                   drive(f)
                                   f.Close()
                               End Sub
            t.Start()
            Dim st As New StringingTables(api, file)
        End Using
    End Sub

    Private Shared Function Sheet(file As String) As DataTable
        Return New ExcelWrapper.ExcelFile(file, False).GetFirstSheet(Nothing)
    End Function

    ' 7/4.50 AAAC (2.962 N/m) strung at 10 % of its 24.4 kN CBL: at the standard temperature, with
    ' the span as ruling span, the tension is the stringing tension and the sag about wL²/8T.
    <Fact>
    Public Sub Format1GivesTheSagOfEachSpanAtEachTemperature()
        Dim file = IO.Path.GetTempFileName & ".xlsx"
        WithStringingTables(file, Sub(f)
                                      f.txtCode.Text = "AAAC7/4.50"
                                      f.cmbTens.Text = "%CBL"
                                      f.txtTens.Text = "10"
                                      f.txtStdTemp.Text = "15"
                                      f.txtMin.Text = "50" : f.txtMax.Text = "100" : f.txtLenInc.Text = "50"
                                      f.txtminTemp.Text = "15" : f.txtMAxTemp.Text = "65" : f.txtIncTemp.Text = "50"
                                      f.radSag.Checked = True
                                      f.btnCalc1.PerformClick()
                                  End Sub)
        Dim dt = Sheet(file)
        Dim head = dt.Rows.Cast(Of DataRow).First(Function(r) "SPANS".Equals(r(0)))
        Assert.Equal({15.0, 65.0}, {head(1), head(2)})
        Dim i = dt.Rows.IndexOf(head)
        Assert.Equal(50.0, dt.Rows(i + 1)(0))
        Assert.Equal(0.38, CDbl(dt.Rows(i + 1)(1)), 2)
        Assert.Equal(100.0, dt.Rows(i + 2)(0))
        Assert.Equal(1.52, CDbl(dt.Rows(i + 2)(1)), 2)
        ' Warmer, the conductor lengthens and sags more.
        Assert.True(CDbl(dt.Rows(i + 2)(2)) > 1.7)
        Assert.Equal("Units:", dt.Rows(i + 4)(0))
    End Sub

    ' Format 2 (metric): tension, sag and the time for three return waves at each temperature for
    ' one ruling span, written as CSV and turned into the .xlsx.
    <Fact>
    Public Sub Format2GivesTensionSagAndWaveTimeForTheRulingSpan()
        Dim file = IO.Path.GetTempFileName & ".xlsx"
        WithStringingTables(file, Sub(f)
                                      f.TabControl1.SelectedIndex = 1
                                      f.txtCode2.Text = "AAAC7/4.50"
                                      f.cmbTens2.Text = "%CBL"
                                      f.txtTens2.Text = "10"
                                      f.txtStdTemp2.Text = "15"
                                      f.txtMES2.Text = "100"
                                      f.txtTempMin2.Text = "15" : f.txtTempMax2.Text = "65" : f.txtTempInc2.Text = "50"
                                      f.cmdCalc2.PerformClick()
                                  End Sub)
        Dim rows = Sheet(file).Rows.Cast(Of DataRow).ToList
        Dim tens = rows.First(Function(r) "Tension (no wind)".Equals(r(0)))
        Dim sag = rows.First(Function(r) "Sag".Equals(r(0)))
        Dim time = rows.First(Function(r) "Time (sec)".Equals(r(0)))
        Assert.Equal(2.44, CDbl(tens(1)), 2)
        Assert.True(CDbl(tens(2)) < CDbl(tens(1)))
        Assert.Equal(1.52, CDbl(sag(1)), 2)
        ' Three waves: 3·√(32·sag/g).
        Assert.Equal(Math.Round(3 * Math.Sqrt(32 * CDbl(sag(1)) / 9.80665), 1), CDbl(time(1)), 1)
    End Sub

    ''' <summary>Runs a Format 1 table for 7/4.50 AAAC, spans 50 and 100, at 15 and 65 °C; gives the value rows.</summary>
    Private Function Format1(setup As Action(Of clsCalcFormat1)) As List(Of Double())
        Dim file = IO.Path.GetTempFileName & ".xlsx"
        Dim calc As New clsCalcFormat1 With {._CondCode = "AAAC7/4.50", .TensionType = "%CBL", .TensionValue = 10, ._Loading = "None",
            .MinLen = 50, .MaxLen = 100, .LenIncrement = 50, .MinTemp = 15, .MaxTemp = 65, .TempIncrement = 50,
            .BlowWindPress = 500, .UnitsString = "Units:", ._SaveTo = file}
        setup(calc)
        modVariablesStringing.api = api
        Structures.modVariables.TempFromSagTenForm = 15
        Using closer As New ModalCloser
            calc.Calculate()
        End Using
        Structures.modVariables.TempFromSagTenForm = Nothing
        Dim rows = Sheet(file).Rows.Cast(Of DataRow).ToList
        Dim head = rows.FindIndex(Function(r) "SPANS".Equals(r(0)))
        Return rows.Skip(head + 1).Take(2).Select(Function(r) {CDbl(r(0)), CDbl(r(1)), CDbl(r(2))}).ToList
    End Function

    ' The other outputs of Format 1, and the ruling span and tension types they rest on.
    <Fact>
    Public Sub Format1TensionTimeBlowoutAndRulingSpan()
        ' At the standard temperature the actual tension is the stringing tension; warmer it drops.
        Dim tens = Format1(Sub(c) c.DoActTension = True)
        Assert.Equal(2.44, tens(1)(1), 2)
        Assert.True(tens(1)(2) < 2.44)
        ' With one ruling span for all spans, each span has the tension of that ruling span.
        Dim rs = Format1(Sub(c)
                             c.DoActTension = True
                             c.UseMES = True
                             c.MES = 100
                         End Sub)
        Assert.Equal(tens(1)(2), rs(0)(2), 2)
        Assert.Equal(tens(1)(2), rs(1)(2), 2)
        ' Time for three return waves of the 1.52 m sag.
        Dim time = Format1(Sub(c) c.DoTime = True)
        Assert.Equal(Math.Round(3 * Math.Sqrt(32 * 1.52 / 9.80665), 1), time(1)(1), 1)
        ' A sag of 1.52 % of the span at the standard temperature is the same stringing.
        Dim pct = Format1(Sub(c)
                              c.DoSag = True
                              c.TensionType = "% Span length"
                              c.TensionValue = 1.52
                          End Sub)
        Assert.Equal(1.52, pct(1)(1), 2)
        Assert.Equal(0.76, pct(0)(1), 2)
        ' Blowout is the sideways part of the sag under that wind: 500 Pa on 13.5 mm is 6.75 N/m
        ' against 2.962 N/m of weight.
        Dim blow = Format1(Sub(c) c.DoBlowout = True)
        Dim windSag = Format1(Sub(c)
                                  c.DoSag = True
                                  c.WindPress = 500
                              End Sub)
        Assert.Equal(windSag(1)(1) * 6.75 / Math.Sqrt(6.75 ^ 2 + 2.962 ^ 2), blow(1)(1), 0.02)
    End Sub
End Class
