Imports ConductorSpacing

''' <summary>
''' The phase-spacing check of ConductorSpacing as its window runs it: the separations at the two poles are
''' averaged into X and Y, and the allowable mid-span sag is worked out for the standard in use.
''' The window itself is WPF, which Mono does not run.
''' </summary>
Public Class ConductorSpacingTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    <Fact>
    Public Sub AllowableSagPassesWideSpacingAndFailsNarrow()
        Dim held = clspnwmodel.StandardToUse
        Try
            clspnwmodel.StandardToUse = clspnwmodel.Standards.PNW
            ' 1.2 m and 0.8 m apart at the poles (1.0 m on average), 33 kV, k 0.4, 0.5 m insulators:
            ' ((1.0 − 33/150)/0.4)² − 0.5 = 3.30 m.
            Dim c As New Calculate With {.X = (1.2F + 0.8F) / 2, .Y = 0, .U = 33, .k = 0.4F, .LengthInsulator = 0.5F}
            Assert.Equal(3.3F, c.calcSag(), 2)
            ' The cross-arm for that sag and no vertical separation is the 1.0 m again.
            c.SagVertical = 3.3F
            Assert.Equal(1.0F, c.CalcXarm(), 2)
            ' 0.3 m apart leaves no sag that keeps the spacing: the window reports it cannot be worked out.
            c.X = 0.3F
            Assert.True(c.calcSag() <= 0)
            ' AS 7101 has its own rule: 1.2 × 0.9 m (1.5 m apart) at 22 kV gives ((1.5 − 22²/20000)/0.75)².
            clspnwmodel.StandardToUse = Standards.AS7101_2021
            c = New Calculate With {.X = 1.2F, .Y = 0.9F, .U = 22}
            Assert.Equal(3.87F, c.calcSag(), 2)
        Finally
            clspnwmodel.StandardToUse = held
        End Try
    End Sub
End Class
