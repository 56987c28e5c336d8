''' <summary>
''' Test helper: a profile made as the profile windows make one (the model and drawing handed to
''' clsProfileFunctions, the tables created, the ground line given its table): three
''' poles on level ground with one strain section of AAAC at two temperatures.
''' </summary>
Public Module ProfileSample
    Public Const Aaac As String = "AAAC7/4.50"
    Public ReadOnly Gui As New GUI.clsGUI

    Public Sub Make()
        ' The start sets the version from the program's assembly.
        PnWModel.clspnwmodel.CommonInfo("version") = "7.2"
        PnWModel.clspnwmodel.CommonInfo("version_full") = "7.2.1"
        ' The serial the licence check reads.
        PnWModel.clsGlobalProperties.LicenceFileValues("serial") = "TEST-1"
        Dim pf As New clsProfileFunctions(ModelSetup.Api(), Gui)
        pf.ClearTheLotEX()
        modCreateDTs.CreateProfileDBTables(False)
        For Each g In {(0, 100.0), (100, 102.0), (200, 98.0)}
            Dim r = dt_ground.NewRow
            r("chainage") = g.Item1 : r("level") = g.Item2 : r("easting") = 1000 + g.Item1 : r("northing") = 5000
            dt_ground.Rows.Add(r)
        Next
        For Each p In {("P1", 0), ("P2", 100), ("P3", 200)}
            Dim r = dt_profpoles.NewRow
            r("id") = p.Item1 : r("distance") = p.Item2 : r("heightag") = 10.65 : r("length") = 12.5 : r("sunk") = 1.85
            r("easting") = 1000 + p.Item2 : r("northing") = 5000 : r("structure") = "12.5/8"
            dt_profpoles.Rows.Add(r)
            Dim a = dt_seg_attpt.NewRow
            a("strsection") = "SS1" : a("include") = True : a("id") = p.Item1 : a("chain") = p.Item2 : a("attht") = 10
            dt_seg_attpt.Rows.Add(a)
        Next
        Dim s = dt_segments.NewRow
        s("strainsect") = "SS1" : s("conductor") = Aaac : s("numconds") = 3 : s("tension") = 20 : s("tensionunits") = "%CBL"
        s("mestype") = -2 : s("mes") = 100
        dt_segments.Rows.Add(s)
        For Each t In {("cold", 5, -16776961), ("hot", 50, -65536)}
            Dim r = Dt_seg_temps.NewRow
            r("strsection") = "SS1" : r("include") = True : r("label") = t.Item1 : r("temp") = t.Item2 : r("colour") = t.Item3
            Dt_seg_temps.Rows.Add(r)
        Next
        GroundLine.GlTable = dt_ground
        ProjTitle = "Sample"
    End Sub

    ''' <summary>Saves through SaveFile, which writes on its own thread, and waits for it.</summary>
    Public Sub Save(file As String)
        Dim done As New Threading.ManualResetEvent(False)
        Dim h As modOpenandSave.FileHasBeenSavedEventHandler = Sub() done.Set()
        AddHandler modOpenandSave.FileHasBeenSaved, h
        modOpenandSave.SaveFile(file)
        Assert.True(done.WaitOne(30000))
        RemoveHandler modOpenandSave.FileHasBeenSaved, h
    End Sub
    ''' <summary>
    ''' Draws the poles and circuits as the WPF profile does (its pole loop and its Segment_Draw,
    ''' here on a plain form through the LiteCAD stand-in), filling PolesDet and CCTsegs.
    ''' </summary>
    Public Sub Draw(host As Form)
        Gui.ResetGUI(host.Handle)
        For Each drp As DataRow In dt_profpoles.Rows
            Dim p As New PoleDetails With {.PoleID = CStr(drp("id")), .Ch = CSng(drp("distance")), .HtAG = CSng(drp("heightag"))}
            p.gndLevel = GroundLine.GroundHeightAtChainage(p.Ch)
            p.DrawPole()
            PolesDet.Add(p, p.PoleID)
        Next
        Dim d As New SampleDraw
        d.Segment_Draw()
    End Sub

    Private Class SampleDraw
        Inherits DrawSegments
        Public Overrides Sub Segment_Draw()
            stdtemp = PnWModel.clspnwmodel.StandardTemperature
            Gui.SetToLayer(Global.GUI.GUIcommon.Lccts)
            UpliftTemperature = CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "uplifttemp", 0.0F))
            For Each dr_a_segment In SegmentsStuff.WorkOutWhatSegmentsToInclude(SectToDraw)
                StrainSection = CStr(dr_a_segment("strainsect"))
                DrawIfAValidSegment()
            Next
        End Sub
    End Class
End Module
