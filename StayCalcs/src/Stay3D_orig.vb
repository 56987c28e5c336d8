''' <summary>
''' Stores one stay's inputs in converted form: angle_a becomes radians of 90 minus the given
''' degrees, angle_b plain radians, and height millimetres.
''' </summary>
Public Class Stay3D_orig
    Public angle_a As Single
    Public angle_b As Single
    Public area As Single
    Public height As Single
    Public modulus As Single?
    Public tension As Single?
    Public Sub New(angleDegrees_a As Single, angleDegrees_b As Single, area As Single, heightMetres As Single, modulus As Single?)
        Me.angle_a = (90 - angleDegrees_a) / 180 * Math.PI
        Me.angle_b = angleDegrees_b / 180 * Math.PI
        Me.area = area
        Me.height = heightMetres * 1000
        Me.modulus = modulus
        Me.tension = Nothing
    End Sub


End Class
