''' <summary>
''' The profile's ground line with its clearance lines: two above the ground by the options'
''' clearances (profiler/clear1 and clear2) or a ground row's own, and a third at Line3rd.
''' </summary>
Public Class GroundObject
    Inherits clsProfileCommon.ProfileObjects.GroundObject
    Public bDrawClearance1, bDrawClearance2, bDrawClearance3 As Boolean
    Public hClear1, hClear2, hClear3 As IntPtr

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
