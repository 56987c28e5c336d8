''' <summary>
''' A stay in the vertical plane of the tip load. The angle is given from the horizontal in degrees
''' and stored from the vertical in radians; the height is given in metres and stored in millimetres.
''' </summary>
Public Class Stay2D
    Public angle_a As Single
    Public area As Single
    Public height As Single
    Public modulus As Single?
    Public tension As Single?
    Public Sub New(angleDegrees As Single, area As Single, heightMetres As Single, modulus As Single?)
        Me.angle_a = (90 - angleDegrees) / 180 * Math.PI
        Me.area = area
        Me.height = heightMetres * 1000
        Me.modulus = modulus
        Me.tension = Nothing
    End Sub
End Class

''' <summary>
''' A pole with two stays in the plane of its tip load. The analysis writes the stay tensions back
''' into the stay objects.
''' </summary>
Public Class PoleWith2Dstays
    Public height As Single
    Public load As Single
    Public modulus As Single?
    Public radius As Single
    Public stays As New List(Of Stay2D)
    Public Sub New(diameter As Single, heightMetres As Single, modulus As Single?, stays As List(Of Stay2D), load As Single)
        Me.height = heightMetres * 1000
        Me.load = load
        Me.modulus = modulus
        Me.radius = diameter / 2
        Me.stays = stays
    End Sub
    ''' <summary>
    ''' The pole is rigid and hinged at the ground, so it turns through one small angle. Each stay
    ''' stretches by that angle times its height times the sine of its angle from the vertical, so
    ''' its tension is the angle times EA sin(a) cos(a) (stay length = height / cos(a)); the moments
    ''' of the stay pulls about the base balance the tip load times the pole height.
    ''' </summary>
    Public Sub AnalyseHingedPole2Stays2D()
        Dim stay_m = stays.ElementAt(0)
        Dim stay_n = stays.ElementAt(1)
        If Not stay_m.modulus.HasValue OrElse Not stay_n.modulus.HasValue Then
            MsgBox("Stay Modulus value is missing", vbInformation, "2D stay")
            Exit Sub
        End If
        Dim km = stay_m.modulus.Value * stay_m.area * Math.Sin(stay_m.angle_a) * Math.Cos(stay_m.angle_a)
        Dim kn = stay_n.modulus.Value * stay_n.area * Math.Sin(stay_n.angle_a) * Math.Cos(stay_n.angle_a)
        Dim Rotation = load * Me.height / (km * Math.Sin(stay_m.angle_a) * stay_m.height + kn * Math.Sin(stay_n.angle_a) * stay_n.height)
        stay_m.tension = km * Rotation
        stay_n.tension = kn * Rotation
    End Sub
End Class
