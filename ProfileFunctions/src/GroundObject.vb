''' <summary>
''' The profile's ground line with its clearance lines: two above the ground by the options'
''' clearances (profiler/clear1 and clear2) or a ground row's own, and a third at Line3rd.
''' </summary>
Public Class GroundObject
    Inherits clsProfileCommon.ProfileObjects.GroundObject
    Public bDrawClearance1, bDrawClearance2, bDrawClearance3 As Boolean
    Public hClear1, hClear2, hClear3 As IntPtr

    ''' <summary>
    ''' The ground and its two clearance lines at the profile's vertical scale, as the poles and circuits
    ''' are, then the third clearance line Line3rd above the ground where it is set.
    ''' </summary>
    Public Overrides Sub Draw()
        VerticalScale = Vs
        MyBase.Draw()
        DoWeDrawClearanceLines()
        If Not bDrawClearance3 Then Exit Sub
        Dim g As New GUI.clsGUI
        g.SetToLayer(GUI.GUIcommon.lgnd)
        hClear3 = g.PolylineAdd(0, False, False)
        For Each r As DataRow In GlTable.Select(Nothing, "chainage")
            g.PolylineVertex(hClear3, IntPtr.Zero, CDbl(r("chainage")), (CDbl(r("level")) + Line3rd) * VerticalScale)
        Next
        g.SetObjectColour(hClear3, "yellow")
    End Sub

    ''' <summary>
    ''' A new profile's ground: the first rows go into the profile's ground table, from which each
    ''' draw takes its copy.
    ''' </summary>
    Public Overrides Sub InitialiseGroundTable()
        MyBase.InitialiseGroundTable()
        If dt_ground.Rows.Count = 0 Then
            For Each r As DataRow In GlTable.Rows
                dt_ground.ImportRow(r)
            Next
        End If
    End Sub

    ''' <summary>A clearance line is drawn where some clearance for it is above 0; the third where Line3rd is set.</summary>
    Public Sub DoWeDrawClearanceLines()
        Dim m = MaxClearances
        bDrawClearance1 = m.Item1 > 0
        bDrawClearance2 = m.Item2 > 0
        bDrawClearance3 = Line3rd > 0
    End Sub

    ''' <summary>The largest clearance 1 and clearance 2 along the ground (the option's, or a row's own).</summary>
    Public ReadOnly Property MaxClearances As (Single, Single)
        Get
            Dim c1 As Single = CSng(clspnwmodel.GetPnWOpt("profiler", "clear1", 0.0F))
            Dim c2 As Single = CSng(clspnwmodel.GetPnWOpt("profiler", "clear2", 0.0F))
            For Each r As DataRow In GlTable.Rows
                If r("clearance1").ToString <> "" Then c1 = Math.Max(c1, CSng(r("clearance1")))
                If r("clearance2").ToString <> "" Then c2 = Math.Max(c2, CSng(r("clearance2")))
            Next
            Return (c1, c2)
        End Get
    End Property

    ''' <summary>
    ''' Run on a background worker once the ground is drawn: the ground level at each whole chainage
    ''' into collGLHt (keyed by the chainage), then GndCollDone.
    ''' </summary>
    Public Sub GLHtsGenerate(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        GndCollDone = False
        collGLHt.Clear()
        For ch As Integer = CInt(Math.Floor(Xmin)) To CInt(Math.Ceiling(Xmax))
            collGLHt.Add(GroundHeightAtChainage(ch), ch.ToString)
        Next
        GndCollDone = True
    End Sub
End Class
