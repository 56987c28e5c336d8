''' <summary>
''' Solves for the tensions in two stays holding a round pole under a load, using the pole's bending
''' stiffness EI. The constructor stores the height in millimetres and derives EI from the solid
''' circular section and the modulus. Each analysis reads the first two elements of stays and writes
''' their tension fields. The fixed-pole solves build a 4x4 linear system with Math.NET and also set
''' MomentY and MomentZ. The hinged solve uses closed-form equilibrium and sets
''' VerticalLoadDueToStays.
''' </summary>
Public Class PoleWith3Dstays
    Public EI As Single
    Public height As Single
    Public load As Single
    Public modulus As Single
    Public radius As Single
    Public stays As New List(Of Stay3D)
    Public MomentY As Single
    Public MomentZ As Single
    Public VerticalLoadDueToStays
    ''' <summary>
    ''' Holds the second moment of area πr⁴/4 of the solid section, not a modulus; a diameter of 200
    ''' gives radius 100 and about 7.85e7.
    ''' </summary>
    Private E As Single
    Public Sub New(diameter As Single, heightMetres As Single, modulus As Single, stays As List(Of Stay3D), load As Single)
        ' Metres are scaled by 1000, so stay heights used alongside this value must be in the same
        ' unit.
        Me.height = heightMetres * 1000
        Me.load = load
        Me.modulus = modulus
        Me.radius = diameter / 2
        Me.stays = stays
        E = Math.Pow(radius, 4) * Math.PI / 4
        EI = E * modulus
    End Sub
    ''' <summary>
    ''' Builds the same system as AnalyseFixedPole2Stays3D, but it fills the array cell by cell from
    ''' angle_a/angle_b and has no Try, so any exception reaches the caller.
    ''' </summary>
    Public Sub AnalyseFixedPole2Stays3D_orig()
        Dim stay_m = stays.ElementAt(0)
        Dim stay_n = stays.ElementAt(1)
        ' A missing modulus on either stay shows a message and leaves all tensions and moments
        ' unchanged.
        If Not stay_m.modulus.HasValue OrElse Not stay_n.modulus.HasValue Then
            MsgBox("Stay Modulus value is missing", vbInformation, "3D stay")
            Exit Sub
        End If
        'axial stiffness of stay = E * Area. When called the moduls is checked so OK.
        Dim MathMatrix = MathNet.Numerics.LinearAlgebra.Matrix(Of Single).Build
        ' VB array bounds are upper indices, so (3, 3) gives a 4x4 array, and any cell not
        ' assigned stays 0.
        Dim matString(,) As Single = New Single(3, 3) {} 'These must be Singles!
        ' Matlist refers to the same array as matString, so writes through either name build one
        ' matrix.
        Dim Matlist(,) As Single = matString
        Dim i As Integer = 0
        Dim j As Integer = 0
        ' This diagonal entry adds the stay's axial flexibility 2/(E·A·sin2a) to a pole bending
        ' term in h²/(3EI).
        Matlist(i, j) = _
            2 / (stay_m.modulus * stay_m.area * Math.Sin(2 * stay_m.angle_a)) +
            Math.Sin(stay_m.angle_a) * Math.Cos(stay_m.angle_b) * Math.Pow(stay_m.height, 2) / (3 * EI)
        matString(0, 1) = Math.Sin(stay_n.angle_a) * Math.Cos(stay_m.angle_b) * Math.Pow(stay_n.height, 2) / (2 * EI) * (1 - stay_n.height / (3 * stay_m.height))
        matString(1, 0) = -1 * Math.Sin(stay_m.angle_a) * Math.Cos(stay_n.angle_b) * Math.Pow(stay_n.height, 2) / (6 * EI)
        matString(1, 1) = 2 / (stay_n.modulus * stay_n.area * Math.Sin(2 * stay_n.angle_a)) -
            Math.Sin(stay_n.angle_a) * Math.Cos(stay_n.angle_b) * Math.Pow(stay_n.height, 2) / (6 * EI)
        matString(1, 3) = -1 * Math.Cos(stay_n.angle_b) * stay_n.height / (2 * EI)
        matString(2, 0) = Math.Cos(stay_m.angle_a) * Math.Sin(stay_m.angle_b) * stay_m.height
        matString(2, 1) = Math.Cos(stay_n.angle_a) * Math.Sin(stay_n.angle_b) * stay_n.height
        matString(2, 2) = 1
        matString(3, 0) = Math.Sin(stay_m.angle_a) * stay_m.height
        matString(3, 1) = Math.Sin(stay_n.angle_a) * stay_n.height
        matString(3, 3) = 1 '(For the torque about the z axis)
        Dim MatrixAandB = MathMatrix.DenseOfArray(matString)
        Dim column1 = Math.Cos(stay_m.angle_b) * stay_m.height * (2 * Me.height + (Me.height - stay_m.height)) / (6 * EI)
        Dim column2 = -1 * Math.Cos(stay_n.angle_b) / (6 * EI) * Math.Pow(stay_n.height, 2)
        Dim MatrixB = Me.load * MathNet.Numerics.LinearAlgebra.Vector(Of Single).Build.DenseOfArray(New Single() {column1, column2, 0, Me.height})
        ' Solving by explicit inverse in Single precision means a singular matrix gives an
        ' exception or non-finite results.
        Dim VecX = MatrixAandB.Inverse.Multiply(MatrixB)
        stay_m.tension = VecX.At(0)
        stay_n.tension = VecX.At(1)
        Me.MomentY = VecX.At(2)
        Me.MomentZ = VecX.At(3)
    End Sub
    ''' <summary>
    ''' Any exception, including a list with fewer than two stays failing ElementAt, is caught and
    ''' shown in a message box titled with the assembly and method name.
    ''' </summary>
    Public Sub AnalyseFixedPole2Stays3D()
        Try
            Dim stay_m = stays.ElementAt(0)
            Dim stay_n = stays.ElementAt(1)
            If Not stay_m.modulus.HasValue OrElse Not stay_n.modulus.HasValue Then
                MsgBox("Stay Modulus value is missing", vbInformation, "3D stay")
                Exit Sub
            End If

            'axial stiffness of stay = E * Area. When called the moduls is checked so OK.
            Dim a = 2 / (stay_m.modulus * stay_m.area * Math.Sin(2 * stay_m.Alpha)) + Math.Sin(stay_m.Alpha) * Math.Cos(stay_m.Beta) * Math.Pow(stay_m.height, 2) / (3 * EI)
            Dim c = Math.Sin(stay_n.Alpha) * Math.Cos(stay_m.Beta) * Math.Pow(stay_n.height, 2) / (2 * EI) * (1 - stay_n.height / (3 * stay_m.height))
            Dim d = -1 * Math.Sin(stay_m.Alpha) * Math.Cos(stay_n.Beta) * Math.Pow(stay_n.height, 2) / (6 * EI)
            Dim eTerm = 2 / (stay_n.modulus * stay_n.area * Math.Sin(2 * stay_n.Alpha)) - Math.Sin(stay_n.Alpha) * Math.Cos(stay_n.Beta) * Math.Pow(stay_n.height, 2) / (6 * EI)
            Dim g = -1 * Math.Cos(stay_n.Beta) * stay_n.height / (2 * EI)
            Dim p = Math.Cos(stay_m.Alpha) * Math.Sin(stay_m.Beta) * stay_m.height
            Dim q = Math.Cos(stay_n.Alpha) * Math.Sin(stay_n.Beta) * stay_n.height
            Dim s = Math.Sin(stay_m.Alpha) * stay_m.height
            Dim t = Math.Sin(stay_n.Alpha) * stay_n.height
            Dim MathMatrix = MathNet.Numerics.LinearAlgebra.Matrix(Of Single).Build
            ' The column order is tension m, tension n, MomentY, MomentZ, which matches the order
            ' VecX is read back below.
            Dim matString(,) As Single = {
                {a, c, 0, 0},
                {d, eTerm, 0, g},
                {p, q, 1, 0},
                {s, t, 0, 1}
                }

            Dim MatrixAandB = MathMatrix.DenseOfArray(matString)
            Dim column1 = Math.Cos(stay_m.Beta) * stay_m.height * (2 * Me.height + (Me.height - stay_m.height)) / (6 * EI)
            Dim column2 = -1 * Math.Cos(stay_n.Beta) / (6 * EI) * Math.Pow(stay_n.height, 2)
            ' The whole right-hand side is scaled by load; the third row balances with no load
            ' term and the fourth with load times pole height.
            Dim MatrixB = Me.load * MathNet.Numerics.LinearAlgebra.Vector(Of Single).Build.DenseOfArray(New Single() {column1, column2, 0, Me.height})
            Dim VecX = MatrixAandB.Inverse.Multiply(MatrixB)
            stay_m.tension = VecX.At(0)
            stay_n.tension = VecX.At(1)
            Me.MomentY = VecX.At(2)
            Me.MomentZ = VecX.At(3)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Analyses the 2 stahy condition where the 2 stays are incline within the same vertical plane (as two-dimensions) and the pole is fully free to deflect. In othe words
    ''' torque about the long axis of the pole is not constrained (in 3D )
    ''' </summary>
    Public Sub AnalyseHingedPole2Stays3D()
        ' These calls sit outside the Try, so a list with fewer than two stays throws to the
        ' caller rather than showing a message.
        Dim stay_m = stays.ElementAt(0)
        Dim stay_n = stays.ElementAt(1)
        Try
            ' For two identical stays (Alpha a, Beta b, height h), both formulas reduce to
            ' load·H/(2·h·sin a); with H = h and a = 30°, each tension equals the load.
            Dim TensionM = load * Me.height * Math.Cos(stay_n.Alpha) * Math.Sin(stay_n.Beta) / (stay_m.height * (Math.Cos(stay_m.Alpha) * Math.Sin(stay_n.Alpha) * Math.Sin(stay_m.Beta) + Math.Cos(stay_n.Alpha) * Math.Sin(stay_m.Alpha) * Math.Sin(stay_n.Beta)))
            Dim TensionN = load * Me.height * Math.Cos(stay_m.Alpha) / Math.Sin(stay_n.Alpha) * Math.Sin(stay_m.Beta) / (stay_n.height * (Math.Cos(stay_m.Alpha) * Math.Sin(stay_m.Beta) + Math.Sin(stay_m.Alpha) / Math.Tan(stay_n.Alpha) * Math.Sin(stay_n.Beta)))
            ' Each stay's vertical share: Alpha is its angle from the vertical, in radians.
            Dim vertLoad As Single = TensionM * Math.Cos(stay_m.Alpha) + TensionN * Math.Cos(stay_n.Alpha)

            stay_m.tension = TensionM
            stay_n.tension = TensionN
            ' Only this method sets this field; the fixed-pole solves leave it as it was.
            VerticalLoadDueToStays = vertLoad
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    ''' <summary>
    ''' Takes degrees, for example Sind(30) = 0.5.
    ''' </summary>
    Private Function Sind(deg As Single) As Single
        Return Math.Sin(deg * Math.PI / 180)
    End Function

End Class
