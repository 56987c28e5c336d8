''' <summary>
''' The profile's geometry (clsProfileCommon), its ground line and the drawing facade (GUI) over the LiteCAD
''' stand-in, used as the profile windows use them.
''' </summary>
Public Class DrawingTests

    <Fact>
    Public Sub SpanLengthAndTheCatenaryAlongASpanWithTheModelsSag()
        Dim poles As New DataTable
        For Each c In {"id", "distance", "easting", "northing"}
            poles.Columns.Add(c, If(c = "id", GetType(String), GetType(Double)))
        Next
        poles.Rows.Add("P1", 100, 0, 0)
        poles.Rows.Add("P2", 200, 30, 40)
        Dim pc As New ProfileCommon(poles, New DataTable, New DataTable)
        Dim span = pc.GetSpanLen("P1", "P2", False)
        Assert.Equal(100.0F, span)
        Assert.Equal(50.0F, pc.GetSpanLen("P2", "P1", True))
        ' As the profile draws a circuit: the sag from the model for the span and the rise between
        ' the attachments (20 m and 40 m), then the level along the span.
        Dim sag = ModelSetup.Api().SagCalc(5, "AAAC7/4.50", span, 20)
        Assert.InRange(sag, 0.5F, 5.0F)
        Assert.Equal(20.0F, ProfileCommon.ProfilePoint(100, 20, 200, 40, 0, sag), 3)
        Assert.Equal(40.0F, ProfileCommon.ProfilePoint(100, 20, 200, 40, span, sag), 3)
        ' Its largest drop below the straight line between the attachments is the sag.
        Dim drops = Enumerable.Range(0, 201).Select(Function(i) 20 + 0.1 * i - ProfileCommon.ProfilePoint(100, 20, 200, 40, i / 2, sag)).ToList()
        Assert.Equal(sag, drops.Max(), 2)
        Dim levelSag = ModelSetup.Api().SagCalc(5, "AAAC7/4.50", span, 0)
        Assert.Equal(20 - levelSag, ProfileCommon.ProfilePoint(100, 20, 200, 20, 50, levelSag), 3)
    End Sub

    <Fact>
    Public Sub GroundFromSlopeReadingsGivesLevelsPositionsAndItsDrawnLine()
        ProfileCommon.gndType = module2.GroundType.SlopeDistanceAngle
        Dim readings As New DataTable
        For Each c In {"distance", "slope", "chainage", "level", "clearance1", "clearance2"}
            readings.Columns.Add(c, GetType(Single))
        Next
        readings.Columns.Add("easting", GetType(Double))
        readings.Columns.Add("northing", GetType(Double))
        readings.Columns.Add("comment", GetType(String))
        readings.Rows.Add(100, 30, Nothing, Nothing, 6)
        readings.Rows.Add(50, 0, Nothing, Nothing, 6)
        Dim ground As New ProfileObjects.GroundObject With {.GlTable = readings}
        ' 100 m up at 30° ends at chainage 86.603 and level 50; the next 50 m are level.
        Assert.Equal(86.603F, CSng(ground.GlTable.Rows(0)("chainage")), 3)
        Assert.Equal(136.603F, CSng(ground.GlTable.Rows(1)("chainage")), 3)
        Assert.Equal(25.0F, ground.GroundHeightAtChainage(43.3), 2)
        Assert.Equal(50.0F, ground.GroundHeightAtChainage(120))
        Dim en = ground.GetENfromChainage(111.6)
        Assert.Equal(111.6, en.X, 2)
        Assert.Equal(0.0, en.Y)
        Assert.Equal(136.6F, ground.Xmax, 2)
        Assert.Equal(50.0F, ground.YMax)

        Using host As New Form With {.ClientSize = New Size(400, 300)}
            Dim g As New clsGUI
            g.ResetGUI(host.Handle)
            ground.Draw()
            g.ZoomExtents()
            ' The ground line from chainage 0 and its clearance line 6 above, levels ×10, on the ground layer.
            Dim lineGround = Lcad.BlockGetFirstEnt(GUIcommon.hBLock)
            Dim lineClear = Lcad.BlockGetNextEnt(GUIcommon.hBLock, lineGround)
            Assert.Equal(0, Lcad.BlockGetNextEnt(GUIcommon.hBLock, lineClear))
            Assert.Equal(GUIcommon.lgnd, Lcad.PropGetHandle(lineGround, Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            Dim view = Lcad.PropGetHandle(GUIcommon.hLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW)
            Assert.Equal(0.0, Lcad.PropGetFloat(view, Lcad.acProp.LC_VIEW_PROP_DOUBLE_LEFT))
            Assert.Equal(136.6, Lcad.PropGetFloat(view, Lcad.acProp.LC_VIEW_PROP_DOUBLE_RIGHT), 2)
            Assert.Equal(560.0, Lcad.PropGetFloat(view, Lcad.acProp.LC_VIEW_PROP_DOUBLE_TOP), 3)
        End Using
    End Sub

    <Fact>
    Public Sub ADrawingIsSetUpDrawnClearedAndRedrawnInTheSameView()
        Using host As New Form With {.ClientSize = New Size(400, 300)}
            Dim g As New clsGUI
            g.ResetGUI(host.Handle)
            Dim dash = g.AddLineType("dashed", "5,-3")
            ' Drawn as the WPF profile draws: the call forms of Profiler.xaml.vb.
            g.SetToLayer(GUIcommon.LGrid)
            Dim axis = g.AddLine(0, 0, 200, 0)
            g.AddText2("50", 50, -2.5, 7, 2)
            g.SetToLayer(GUIcommon.lObjects)
            Dim obj = g.AddCircle(120, 60, 1)
            g.SetObjectColour(obj, "0,0,204")
            g.AddText2("Obj1", 123, 60, , 2)
            g.SetToLayer(GUIcommon.lNotes)
            Dim note = g.AddMtext("Crossing\Proad", 10, 100, 200.0, CTextAttachmentPoint.AttachTopLeft, 0, 2.5)
            Dim id = g.GetEntityID(note)
            Assert.Equal(note, g.GetEntbyID(id))
            Assert.Equal("0,0,204", Lcad.PropGetStr(obj, 3003))
            Assert.Equal(GUIcommon.lObjects, Lcad.PropGetHandle(obj, 5020))
            g.ZoomExtents()
            ' The extents are 0 to 210 by -2.5 to 100 (the note hangs 2 lines of 2.5 from 100), shown
            ' at 0.525 a pixel in the 400 x 300 window with (105, 48.75) at pixel (200, 150).
            Dim px = Function(x As Double) CInt(200 + (x - 105) / 0.525)
            Dim py = Function(y As Double) CInt(150 - (y - 48.75) / 0.525)
            Assert.Equal(obj, CType(Lcad.WndGetEntByPoint(GUIcommon.hLcWnd, px(119), py(60)), IntPtr))
            Assert.Equal(axis, CType(Lcad.WndGetEntByPoint(GUIcommon.hLcWnd, px(100), py(0.5)), IntPtr))
            Assert.Equal(0, Lcad.WndGetEntByPoint(GUIcommon.hLcWnd, 5, 5))

            ' DrawPic: keep the user's view, clear, draw again, restore the view.
            g.SetZoomWindow(100, 40, 140, 80)
            g.SaveCurrentWindow()
            g.ClearDrawing()
            Assert.Equal(0, Lcad.BlockGetFirstEnt(GUIcommon.hBLock))
            Assert.Equal(IntPtr.Zero, g.GetEntbyID(id))
            g.SetToLayer(GUIcommon.lObjects)
            Dim again = g.AddCircle(120, 60, 1)
            g.PutHandle(again, 5021, CType(dash, IntPtr))
            g.ZoomExtents()
            g.UpdateGUI()
            g.RestoreWindow()
            Dim view = Lcad.PropGetHandle(GUIcommon.hLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW)
            Assert.Equal(100.0, Lcad.PropGetFloat(view, Lcad.acProp.LC_VIEW_PROP_DOUBLE_LEFT))
            Assert.Equal(80.0, Lcad.PropGetFloat(view, Lcad.acProp.LC_VIEW_PROP_DOUBLE_TOP))
            Assert.Equal(dash, Lcad.PropGetHandle(again, Lcad.acProp.LC_ENT_PROP_HND_LINETYPE))
            Assert.Equal(again, CType(Lcad.BlockGetFirstEnt(GUIcommon.hBLock), IntPtr))
        End Using
    End Sub

End Class
