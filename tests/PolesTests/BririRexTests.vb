Imports BririRex

Public Class BririRexTests
    Private ReadOnly api As PnWModel.clspnwmodel = ModelSetup.Api()

    <Fact>
    Public Sub TheImperialFacadeGivesTheMetricChangeOfStateConverted()
        ' Metric and the standard temperature are shared settings, so their values are kept here
        ' and restored in Finally for the other tests.
        Dim wasMetric = clsBririRex.Metric
        Dim stdTemp = APICommon.clsAPICommon.StandardTemperature
        Try
            Dim rex As New clsBririRex("code")
            ' 6 kN at a standard 15 °C, to 50 °C in 500 Pa of wind, 80 m span; the standard
            ' temperature is kept in the units of the run, as the options are.
            clsBririRex.Metric = True
            clsBririRex.StandardTemperature = 15
            Dim tensM = rex.ActTensCalc(6.0F, 80.0F, 50.0F, "AAAC7/4.50", 500.0F, 80.0F)
            Dim sagM = rex.SagCalc(tensM, rex.CondLoad("AAAC7/4.50", 500.0F, 80.0F), 80.0F, 0)
            clsBririRex.Metric = False
            clsBririRex.StandardTemperature = 59
            ' The same case in imperial units: 6 kN becomes 6000 / 9.80665 kgf times 2.204623 lb,
            ' 80 m becomes 262.5 ft, 50 °C becomes 122 °F and 500 Pa becomes 10.46 lb/ft².
            Dim tensI = rex.ActTensCalc(6000 / 9.80665F * 2.204623F, 80 * 3.28084F, 122.0F, "AAAC7/4.50", 500 * 0.02092F, 80 * 3.28084F)
            Dim sagI = rex.SagCalc(tensI, rex.CondLoad("AAAC7/4.50", 500 * 0.02092F, 80 * 3.28084F), 80 * 3.28084F, 0)
            Assert.InRange(tensM, 1.0F, 6.0F)
            ' tensM is in kN, so it is turned into pounds the same way before the ratio is taken,
            ' and the two runs must agree within half a percent.
            Assert.InRange(tensI / (tensM * 1000 / 9.80665F * 2.204623F), 0.995, 1.005)
            Assert.InRange(sagI / (sagM * 3.28084F), 0.995, 1.005)
        Finally
            clsBririRex.Metric = wasMetric
            APICommon.clsAPICommon.StandardTemperature = stdTemp
            PnWModel.modCommonAPI_model.mAPICommon.TheModel = api
        End Try
    End Sub
End Class
