Public Class StressStrainTests
    Const Cond As String = "795 kcmil 26/7 ACSR"

    ''' <summary>
    ''' StressStrain on JalriMex's controller, joined as frmSagTenUS joins it: the conductor table and the load case
    ''' "heavy" loaded, the conductor chosen, then one run gives initial and final (after load and
    ''' 10-year creep) sags and tensions over the load case's temperatures, in °F, ft and lb.
    ''' </summary>
    <Fact>
    Public Sub InitialAndFinalSagTensionOverTemperatures()
        Dim calc = Run(59)
        Dim rows = calc.TotalReport.Rows.Cast(Of DataRow).ToList
        ' The heaviest initial line of the load case (-18 °C, 12.7 mm ice, 190 Pa wind, k 0.31)
        ' comes first, its weight the resultant of iced weight and wind on the iced diameter, plus k.
        Dim w = 1.094, d = 1.108, t = 0.5, p = 4.0
        Dim wIce = w + 56.6563 * Math.PI * t * (d + t) / 144
        Assert.Equal(Math.Sqrt(wIce ^ 2 + (p * (d + 2 * t) / 12) ^ 2) + 0.31, CDbl(rows(0)("effectiveWeight")), 2)
        ' The bare rows, one per temperature of the load case, the final line's and the creep's.
        Dim bare = rows.Where(Function(r) CDbl(r("Wind")) = 0 AndAlso CDbl(r("ice")) = 0).ToList
        Assert.Equal({-4.0F, 32, 59, 60, 86, 122, 167}, bare.Select(Function(r) CSng(r("TC"))))
        For i = 0 To bare.Count - 1
            Dim r = bare(i)
            ' Final (stretched) is slacker than initial; each sag matches its tension: w·S²/8H.
            Assert.True(CDbl(r("sagft final")) > CDbl(r("SagFt")) And CDbl(r("H final")) < CDbl(r("H")))
            Assert.InRange(CDbl(r("SagFt")) / (w * 600 ^ 2 / (8 * CDbl(r("H")))), 0.98, 1.02)
            Assert.InRange(CDbl(r("sagft final")) / (w * 600 ^ 2 / (8 * CDbl(r("H final")))), 0.98, 1.02)
            If i > 0 Then Assert.True(CDbl(r("SagFt")) > CDbl(bare(i - 1)("SagFt")) And CDbl(r("H")) < CDbl(bare(i - 1)("H")))
        Next
        Assert.Equal("Creep governs the final sag", calc.ReportingCase)
    End Sub

    ''' <summary>A creep temperature of 50 °F (10 °C) gets its row, though the load case has 50 °C (122 °F).</summary>
    <Fact>
    Public Sub CreepTemperatureRowIsAddedByItsCelsiusValue()
        Dim bare = Run(50).TotalReport.Rows.Cast(Of DataRow).Where(Function(r) CDbl(r("Wind")) = 0 AndAlso CDbl(r("ice")) = 0)
        Assert.Equal({-4.0F, 32, 50, 59, 60, 86, 122, 167}, bare.Select(Function(r) CSng(r("TC"))))
    End Sub

    ''' <summary>
    ''' A second initial line, as the limits grid adds it, with more wind than the first (10.5
    ''' against 4 lb/ft²): the report's loaded lines run by wind, most first.
    ''' </summary>
    <Fact>
    Public Sub LoadedLinesRunByWindMostFirst()
        Dim winds = Run(59, Sub(c) StressStrain.modClsCT.dtLoadings.Rows.Add(True, "initial", 59, 0, 10.5, 0, 30, True)) _
            .TotalReport.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Wind"))).Where(Function(w) w > 0).ToList
        Assert.Equal(2, winds.Count)
        Assert.Equal(10.5, winds(0))
    End Sub

    ''' <summary>
    ''' A messenger (one extra wire) with metric units: the metric report's loaded table starts with
    ''' the line saved from the bare run, as the results' metric extra-wires table does.
    ''' </summary>
    <Fact>
    Public Sub MessengerMetricReportStartsWithTheSavedLine()
        Try
            Dim calc = Run(59, Sub(c)
                                   StressStrain.modClsCT.IsMessenger = True
                                   StressStrain.modVars.InterfaceIsMetric = True
                                   c.NumExtraWires = 1 : c.DiamExtraWires = 0.5 : c.WtExtraWires = 0.3 : c.DatabaseFile = StressStrain.modVars.dbName
                               End Sub)
            Assert.Equal(calc.tblReportWithExtraWires_metric.Rows(0).ItemArray, StressStrain.modClsCT.dtTotalReport_metric.Rows(0).ItemArray)
        Finally
            StressStrain.modClsCT.IsMessenger = False
            StressStrain.modVars.InterfaceIsMetric = False
        End Try
    End Sub

    ''' <summary>The run described above, with the creep temperature creepF in °F and the run changed by edit.</summary>
    Private Function Run(creepF As Single, Optional edit As Action(Of StressStrain.clsLoadAndCalc) = Nothing) As StressStrain.clsLoadAndCalc
        SagTensionSetup.Api()
        Dim calc As New StressStrain.clsLoadAndCalc
        Using mc As New ModalCloser
            calc.Setup()
            StressStrain.modClsCT.initUTSetc(Cond)
            StressStrain.modClsCT.SetUpDTs()
            StressStrain.modMisc.GetaLoadCaseEX("heavy")
            StressStrain.modMisc.ChooseCondEX(Cond, False)
            If edit IsNot Nothing Then edit(calc)
            calc.CreepIsTicked = True
            calc.CreepTemperature = creepF
            calc.IceDens = 56.6563
            calc.SpanFT = 600
            calc.ConcantenatedConductorName = Cond
            Assert.True(calc.LoadandCalcEX())
            Assert.Empty(mc.Titles)
        End Using
        Return calc
    End Function
End Class
