''' <summary>
''' A stay for the 3D pole analyses: Stay3D_orig with its two angles (radians, from the vertical)
''' under the names PoleWith3Dstays reads.
''' </summary>
Public Class Stay3D
    Inherits Stay3D_orig
    Public Sub New(angleDegrees_a As Single, angleDegrees_b As Single, area As Single, heightMetres As Single, modulus As Single?)
        MyBase.New(angleDegrees_a, angleDegrees_b, area, heightMetres, modulus)
    End Sub
    Public ReadOnly Property Alpha As Single
        Get
            Return angle_a
        End Get
    End Property
    Public ReadOnly Property Beta As Single
        Get
            Return angle_b
        End Get
    End Property
End Class
