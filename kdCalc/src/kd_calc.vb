''' <summary>
''' The degradation factor kd of a timber pole's limit state capacity (phi·k1·k12·k20·k21·k22·kd·f),
''' as in the timber pole rules of the overhead line design standards (AS/NZS 4676, AS/NZS 7000).
''' The program's own rule is not in the repo; this is it reconstructed on that basis. kd is the
''' share of the ground line section modulus left once an outer ring of depth t has decayed:
''' kd = ((D - 2t) / D)^3, where t = the pole type's decay rate × the years allowed.
''' TypeOfPole: 1 treated softwood, 2 treated hardwood, 3 untreated durability class 1, 4 class 2.
''' A new pole is allowed its design life (20 or 50 years). A DraveNex pole takes its type from its
''' species (softwood treated; hardwood of strength group 1 or 2 durability class 1, else class 2),
''' an age given makes kd its age factor (the years are its age), and the sections measured at
''' 1.3 m or a third height, above the ground line decay, take kd = 1.
''' </summary>
Public Class kd_calc
    ''' <summary>
    ''' Decay depth at the ground line in mm a year, by TypeOfPole (index 0 unused). These rates are
    ''' the reconstruction's own, graded by in-ground durability; they are not taken from a standard.
    ''' </summary>
    Private Shared ReadOnly DecayRate_mm() As Single = {0, 0.2, 0.3, 0.5, 1.0}

    Public IsDraveNex As Boolean
    Public Is2ndCalc As Boolean
    Public Is3rdCalc As Boolean
    Public PoleIsSoftwood As Boolean
    Public PoleStrengthGroup As Short
    Public PoleAge As Single
    Public PoleDiameter_m As Single
    Public TypeOfPole As Short
    Public Degradation_20years As Boolean

    Public Function Calculatekd() As Single
        If IsDraveNex AndAlso (Is2ndCalc OrElse Is3rdCalc) Then Return 1
        Dim PoleType As Short = TypeOfPole
        If IsDraveNex Then PoleType = If(PoleIsSoftwood, 1, If(PoleStrengthGroup = 1 OrElse PoleStrengthGroup = 2, 3, 4))
        Dim Years As Single = If(Degradation_20years, 20, 50)
        If IsDraveNex AndAlso PoleAge > 0 Then Years = PoleAge
        ' e.g. a 300 mm treated hardwood pole over 20 years: t = 6 mm, kd = (288 / 300)^3 = 0.885
        Dim t As Single = DecayRate_mm(PoleType) * Years / 1000
        If PoleDiameter_m <= 2 * t Then Return 0
        Return CSng(Math.Round(((PoleDiameter_m - 2 * t) / PoleDiameter_m) ^ 3, 3))
    End Function
End Class
