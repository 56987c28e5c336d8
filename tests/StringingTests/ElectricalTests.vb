Imports ElectricalFunctions

Public Class ElectricalTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    ' 6/1/3.00 ACSR/GZ from the database: 0.679 Ω/km at 20 °C, 0.00403 /°C, 9 mm. At 75 °C and
    ' 50 Hz the DC resistance is 0.679·(1 + 0.00403·55) = 0.8295 and the skin factor for one
    ' layer of six strands round a single core strand is about 0.9997.
    <Fact>
    Public Sub AcResistanceOfAnAcsrConductorFromTheDatabase()
        Dim res = Electrical.ConvertDCresistanceToACresistance(75, api.GetCondParams("ACSR6/1/3.00"), 50)
        Assert.Equal(6, res.ACSRParm.OuterStrands)
        Assert.Equal(1, res.ACSRParm.CoreStrands)
        Assert.Equal(3.0F, res.ACSRParm.CoreDiam)
        Assert.Equal(0.8293, res.ACresistance, 3)
        ' AAAC has no steel core: the skin factor works on the whole diameter.
        Dim aaac = Electrical.ConvertDCresistanceToACresistance(20, api.GetCondParams("AAAC7/4.50"), 50)
        Assert.Equal(0, aaac.ACSRParm.CoreStrands)
        Assert.InRange(aaac.ACresistance, 0.266F, 0.267F)
    End Sub
End Class
