Imports StayCalcs

Public Class StayCalcsTests
    ' A 10 m pole with a 1 kN tip load held by two stays of the same wire at 45° and 60° to the
    ' ground, attached at 8 m and 9 m.
    <Fact>
    Public Sub TwoStaysTakeTheTipLoad()
        Dim s1 As New Stay2D(45, 50, 8, 200000000000.0)
        Dim s2 As New Stay2D(60, 50, 9, 200000000000.0)
        Dim pole As New PoleWith2Dstays(300, 10, 10000000000.0, New List(Of Stay2D) From {s1, s2}, 1000)
        pole.AnalyseHingedPole2Stays2D()
        ' The horizontal pulls balance the load's moment about the base.
        Dim moment = s1.tension.Value * Math.Cos(Math.PI / 4) * 8 + s2.tension.Value * Math.Cos(Math.PI / 3) * 9
        Assert.Equal(10000, moment, 0)
        ' The stiffer (flatter) stay takes the larger share: EA sin·cos is largest at 45°.
        Assert.True(s1.tension.Value > s2.tension.Value)
        Assert.Equal(Math.Sin(Math.PI / 4) * Math.Cos(Math.PI / 4) / (Math.Sin(Math.PI / 3) * Math.Cos(Math.PI / 3)), s1.tension.Value / s2.tension.Value, 3)
    End Sub

    ' The 3D hinged analysis: 10 kN at 10 m held by two stays at 8 m, at 60° and 45° to the ground;
    ' each stay pulls down on the pole by its tension times the sine of its angle to the ground.
    <Fact>
    Public Sub ThreeDStaysAddTheirVerticalPullToThePole()
        Dim s1 As New Stay3D(60, 60, 50, 8, 200000000000.0)
        Dim s2 As New Stay3D(45, 120, 50, 8, 200000000000.0)
        Dim pole As New PoleWith3Dstays(300, 10, 10000000000.0, New List(Of Stay3D) From {s1, s2}, 10000)
        pole.AnalyseHingedPole2Stays3D()
        Assert.True(s1.tension.Value > 0 AndAlso s2.tension.Value > 0)
        Assert.Equal(s1.tension.Value * Math.Sin(Math.PI / 3) + s2.tension.Value * Math.Sin(Math.PI / 4), CSng(pole.VerticalLoadDueToStays), 0)
    End Sub
End Class
