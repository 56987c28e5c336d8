''' <summary>
''' Fills clsSagTensCalcs by hand and checks that the sag from a 5 kN stringing tension matches the
''' parabola. It then feeds the no-wind sag back and expects 5 kN and a 100 m span, and requires
''' that no message boxes appear.
''' </summary>
Public Class SagTensionTemperatureTests
    ''' <summary>
    ''' SagTensionTemperature's calculation, filled as the window's SendDataToClass fills it: sags from a stringing
    ''' tension, then the tension back from the no-wind sag and the span that sag allows.
    ''' </summary>
    <Fact>
    Public Sub SagFromTensionAndBack()
        Dim api = SagTensionSetup.Api()
        ' The module's api is set before the calculation object is made.
        SagTensionTemperature.modSagTension.api = api
        Dim calc As New SagTensionTemperature.clsSagTensCalcs
        Dim cond As Structures.modStructures.CondParameters = PnWModel.clspnwmodel.CondDB("AAAC7/4.50")
        With calc
            .NowindIce = "None" : .W1Ice = "None" : .W2Ice = "None"
            .ActTemp = 50 : .W1Temp = 15 : .W2Temp = 15
            .StringingTension = 5 : .MES = 100 : .ConductorCode = cond.Code
            .W1Pressure = 500 : .W2Pressure = 900 : .SpanLength = 100 : .Vert = 0
            .BlowoutTemp = 15 : .BlowoutPressure = 500 : .ThisCond = cond
        End With
        Dim boxes As New List(Of String)
        Using mc As New ModalCloser
            calc.CalculateSagFromTension()
            Dim result = Function(d As String) CSng(calc.dtResults.Select("Description='" & d & "'")(0)("Result").ToString.Split(" "c)(0))
            ' w·L²/8T with T = 5000 N and L = 100 gives mass × 9.80665 × 10000 / 40000, about mass
            ' × 2.45.
            Assert.Equal(cond.Mass * 9.80665F * 100 ^ 2 / (8 * 5000), result("Sag @ standard temperature"), 2)
            Dim noWindSag = result("Sag (no wind condition)")
            Assert.True(noWindSag > result("Sag @ standard temperature"))

            calc.Sag = noWindSag
            Assert.Equal(5, calc.TensionFromSag(), 1)
            Assert.Equal(100, calc.MaxSpanFromSag(), 0)
            ' The titles are copied before the closer is disposed.
            boxes.AddRange(mc.Titles)
        End Using
        Assert.Empty(boxes)
    End Sub
End Class
