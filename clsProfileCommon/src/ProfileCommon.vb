''' <summary>
''' The profile's pole, ground and attachment-point tables, and the geometry read from them: span
''' and segment lengths, and the level of a conductor along a span.
''' </summary>
Public Class ProfileCommon

    ''' <summary>
    ''' The kinds of ground, numbered as gndType: the grid starts at chainage 0 for the last two.
    ''' </summary>
    Public Enum GROUNDTYPE As Short
        PROFILE = 1
        GNDPLUSLINES = 2
        OVERHEAD = 3
        POLESTANDALONE = 4
    End Enum

    ''' <summary>
    ''' The tables are held in module2, so every ProfileCommon, and every PoleDetails, reads the ones
    ''' given last.
    ''' </summary>
    Public Sub New(dtPoles As DataTable, dtGnd As DataTable, dtAttpt As DataTable)
        dt_profpoles_pc = dtPoles
        dt_ground_pc = dtGnd
        dt_seg_attpt_pc = dtAttpt
    End Sub

    ''' <summary>
    ''' The ground type (module2.GroundType) that GroundObject works with.
    ''' </summary>
    Public Shared Property gndType As Short
        Get
            Return _gndType
        End Get
        Set(value As Short)
            _gndType = value
        End Set
    End Property

    Public Property dt_gnd As DataTable
        Get
            Return dt_ground_pc
        End Get
        Set(value As DataTable)
            dt_ground_pc = value
        End Set
    End Property

    Public Property dt_poles As DataTable
        Get
            Return dt_profpoles_pc
        End Get
        Set(value As DataTable)
            dt_profpoles_pc = value
        End Set
    End Property

    ''' <summary>
    ''' The span between two poles: the difference of their chainages, or with InPlan the straight
    ''' distance between their eastings and northings. Poles at chainage 100 and 180 give 80.
    ''' </summary>
    Public Function GetSpanLen(PoleID1 As String, PoleID2 As String, InPlan As Boolean) As Single
        Try
            Dim p1 As DataRow = dt_profpoles_pc.Select("id='" & PoleID1.Replace("'", "''") & "'")(0)
            Dim p2 As DataRow = dt_profpoles_pc.Select("id='" & PoleID2.Replace("'", "''") & "'")(0)
            If InPlan Then
                Return CSng(Math.Sqrt((p2("easting") - p1("easting")) ^ 2 + (p2("northing") - p1("northing")) ^ 2))
            End If
            Return Math.Abs(CSng(p2("distance")) - CSng(p1("distance")))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The length of a segment (strain section): its spans between the included attachment points in
    ''' chainage order, added up and rounded to 2 places.
    ''' </summary>
    Public Function GetSegmentLength(seg As String) As Single
        Dim len As Single = 0
        Dim drs() As DataRow = dt_seg_attpt_pc.Select("strsection='" & seg.Replace("'", "''") & "' AND include", "chain")
        For i As Integer = 0 To drs.Length - 2
            len += GetSpanLen(drs(i)("id"), drs(i + 1)("id"), False)
        Next
        Return CSng(Math.Round(len, 2))
    End Function

    ''' <summary>
    ''' The level of a conductor hung from (Lch, Latt) to (Rch, Ratt), at x from the left end. It hangs
    ''' as a catenary whose sag, the largest vertical drop below the straight line between the ends
    ''' (as the sag-tension engine gives it), is Sag; no sag gives that straight line. A level span of
    ''' 100 with sag 2 is 2 below its ends at mid-span.
    ''' </summary>
    Public Shared Function ProfilePoint(Lch As Single, Latt As Single, Rch As Single, Ratt As Single, x As Single, Sag As Single) As Single
        Dim L As Double = Rch - Lch, h As Double = Ratt - Latt
        If L <= 0 Then Return Latt
        If Sag <= 0 Then Return CSng(Latt + h * x / L)
        ' The catenary constant c is found by halving between a very deep and a very shallow curve
        ' (on a log scale): the sag falls as c grows.
        Dim lo As Double = Math.Log(L / 200), hi As Double = Math.Log(L * 1000000.0)
        For i As Integer = 1 To 100
            Dim mid As Double = (lo + hi) / 2
            If CatenarySag(Math.Exp(mid), L, h) > Sag Then lo = mid Else hi = mid
        Next
        Dim c As Double = Math.Exp((lo + hi) / 2)
        Return CSng(Latt + CatenaryRise(c, L, h, x))
    End Function

    ''' <summary>
    ''' Height above the left end, at x along the span, of the catenary with constant c through both
    ''' ends (span L, right end h higher).
    ''' </summary>
    Private Shared Function CatenaryRise(c As Double, L As Double, h As Double, x As Double) As Double
        ' Chainage of the lowest point, from h = 2c·sinh(L/2c)·sinh((L/2 - xLow)/c).
        Dim xLow As Double = L / 2 - c * Asinh(h / (2 * c * Math.Sinh(L / (2 * c))))
        Return c * (Math.Cosh((x - xLow) / c) - Math.Cosh(xLow / c))
    End Function

    ''' <summary>
    ''' The largest vertical drop below the chord, found where the curve runs parallel to it.
    ''' </summary>
    Private Shared Function CatenarySag(c As Double, L As Double, h As Double) As Double
        Dim xLow As Double = L / 2 - c * Asinh(h / (2 * c * Math.Sinh(L / (2 * c))))
        Dim xs As Double = xLow + c * Asinh(h / L)
        Return h * xs / L - CatenaryRise(c, L, h, xs)
    End Function

    Private Shared Function Asinh(v As Double) As Double
        Return Math.Sign(v) * Math.Log(Math.Abs(v) + Math.Sqrt(v * v + 1))
    End Function

End Class
