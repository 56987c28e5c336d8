' Computes a pole footing's soil strength from public fields set by the caller, looking up the
' soil's kMax value in the shared soil table each time Strength is read.
Imports PnWModel

Public Class FoundationObject
    Public SoilType As String
    Public FootingDiameter As Single
    Public Sinking As Single
    Public PoleHeight As Single 'needed for footing strength equation
    Public FootingFactor As Single  'this factor could be used to take into account the depths of the embedded poles
    Public ReadOnly Property Strength As Single
        Get
            Return FootingStrength()
        End Get
    End Property
    Private Function FootingStrength() As Single
        Try
            Dim foundr() As DataRow = clspnwmodel.Soil_table.Select("code='" & Replace(SoilType, "'", "''") & "'")
            ' Returns 0 when no soil code matches, and also on any error.
            If foundr.Count > 0 Then
                Dim kmax = CSng(foundr(0)("kMax_kPa_m"))
                ' For example, kMax 1000, diameter 600, sinking 2 and height 10 give 600 × 8 / 138
                ' ≈ 34.78 before the factor is applied.
                Dim cs = CSng(kmax * FootingDiameter / 1000 * Math.Pow(Sinking, 3) / (12 * (PoleHeight + 0.75 * Sinking)))
                cs = CSng(Math.Round(cs * Me.FootingFactor, 2))
                Return CSng(Math.Round(cs, 3))
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
