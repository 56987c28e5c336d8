Imports PnWModel
''' <summary>
''' The WPF modules' windows can't be loaded under Mono (no PresentationFramework): these run the code
''' those windows run, as they join it.
''' </summary>
Public Class WpfModulesTests
    <Fact>
    Public Sub PoleOpenedInTheTipLoadWindowIsCalculatedChartedAndSavedBack()
        ProfileSample.Make()
        Using host As New Form, closer As New ModalCloser
            host.Show()
            ProfileSample.Draw(host)
            ' The poles editor's "open in tipload" (clsPolesUI.OpenTipload): the pole's data, as a
            ' tip-load project stream, into the window's model.
            Dim dr As DataRow = dt_profpoles.Rows(1)
            modProfile.LoadTipDataAndGetReport1(dr, False)
            Dim ms = CreateAtiploadStream(dr)
            ms.Position = 0
            Dim api = ModelSetup.Api()
            Dim m As New TiploadModel.clsTiploadModel(api)
            m.OpenTiploadFile(ms, False)
            Assert.Equal("P2", m.TiploadPoleObject.ID)
            Assert.Equal(2, m.dt_Tip.Rows.Count)
            ' The window's calculation, and the directions the polar diagram draws.
            Dim res = m.CalcTiploadForAllCases()
            Assert.NotEmpty(res.Item2)
            ' Its text is what mnuCalc_Click hands back to the caller as TipResult.
            Assert.Contains(" Load: ", res.Item1)
            For Each c As Dictionary(Of String, Object) In m.ResultsAll.Values
                Assert.InRange(CSng(c("direction")), 0.0F, 360.0F)
            Next
            ' The chart report's curve: the resultant of the full report at each direction.
            Dim r = m.FullReport(1, 0)
            Assert.True(Math.Sqrt(r.xMWL_unstayed ^ 2 + r.yMWL_unstayed ^ 2) > 0)
            ' "Save relevant data to profiler": the window passes its fields (an empty file name)
            ' to the model and its stream is kept against the pole.
            m.TiploadPoleObject.File = ""
            SaveToExternalTiploadsCollection(m.SavetoStream, "P2")
            Assert.True(ExternalTiploads.Contains("P2"))
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub WpfProfileDrawsItsGroundAndCircuitsThroughClsGUI()
        ProfileSample.Make()
        Using host As New Form, closer As New ModalCloser
            host.Show()
            Profiler_WPF.modProfiler.apiModel = ModelSetup.Api()
            Profiler_WPF.modProfiler.GUI.ResetGUI(host.Handle)
            ' As the profile window's SetupWindow and DrawPic: its own ground object and segments.
            Dim g As New Profiler_WPF.modDrawThings.GroundObject With {.GlTable = dt_ground}
            modCommonStuff.GroundLine = g
            g.Draw()
            For Each drp As DataRow In dt_profpoles.Rows
                Dim p As New PoleDetails With {.PoleID = CStr(drp("id")), .Ch = CSng(drp("distance")), .HtAG = CSng(drp("heightag"))}
                p.gndLevel = g.GroundHeightAtChainage(p.Ch)
                p.DrawPole()
                PolesDet.Add(p, p.PoleID)
            Next
            Call New Profiler_WPF.modDrawThings.DrawSegments().Segment_Draw()
            Dim n As Integer = 0
            Dim h = Lcad.BlockGetFirstEnt(Global.GUI.GUIcommon.hBLock)
            While h <> 0
                n += 1 : h = Lcad.BlockGetNextEnt(Global.GUI.GUIcommon.hBLock, h)
            End While
            ' Two spans, each at its two temperatures and the uplift check; the ground and poles too.
            Assert.Equal({"cold", "hot", "uplift-check"}, CCTsegs.Cast(Of CCTDetails).Where(Function(c) c.LPole = "P2").Select(Function(c) c.Label))
            Assert.Equal(6, CCTsegs.Count)
            Assert.True(n > 7, n.ToString)
            Assert.Equal(102.0F, g.GroundHeightAtChainage(100))
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub PolesEditorRowRulesMovePoleRenameItAndFillItsLength()
        ProfileSample.Make()
        Using closer As New ModalCloser
            PolesSegmentsWPF.modPSW._apiModel = ModelSetup.Api()
            PolesSegmentsWPF.modPSW.FormLoading = False
            Dim rw As DataRow = dt_profpoles.Rows(1)
            PolesSegmentsWPF.modPSW.clsUI.OldChainage = 100
            PolesSegmentsWPF.modPSW.clsUI.IDoldValue = "P2"
            rw("id") = "P2A" : rw("distance") = 150 : rw("length") = DBNull.Value
            PolesSegmentsWPF.modPSW.clsUI.PoleRowChanged0(dt_profpoles, New DataRowChangeEventArgs(rw, DataRowAction.Change))
            ' Moved 50 m: its position from the ground line; no length: the height, none sunk.
            Assert.Equal(1150.0, CDbl(rw("easting")), 1)
            Assert.Equal(10.65F, CSng(rw("length")))
            Assert.Equal(0.0F, CSng(rw("sunk")))
            ' Renamed: its attachment row follows.
            Assert.Contains(dt_seg_attpt.Rows.Cast(Of DataRow), Function(a) CStr(a("id")) = "P2A")
            ' A row with no ID is refused.
            rw("id") = ""
            PolesSegmentsWPF.modPSW.clsUI.PoleRowChanged0(dt_profpoles, New DataRowChangeEventArgs(rw, DataRowAction.Change))
            Assert.Equal({"PolesSegmentsWPF:PoleRowChanged0"}, closer.Titles)
        End Using
    End Sub
End Class
