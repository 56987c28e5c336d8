Imports Profile
Imports ProfileFunctions.modCommonStuff
''' <summary>
''' frmProfile's drawing jobs on the sample profile: the drawing, zoom extents and window, vertical
''' scaling, undo, copy screen, span details, the summary tables, the tables window and other objects.
''' Entities are found as the program picks them: the engine's entity at a point of the window.
''' </summary>
Public Class ProfileDrawJobs
    ''' <summary>
    ''' The entity at drawing point (x, y): the window zoomed to a unit box round it, then picked at
    ''' the centre of the drawing window (the form's client area less the menu and the info column).
    ''' </summary>
    Private Shared Function EntAt(f As frmProfile, x As Double, y As Double) As Integer
        Lcad.WndZoomRect(Global.GUI.GUIcommon.hLcWnd, x - 0.5, y - 0.5, x + 0.5, y + 0.5)
        Return Lcad.WndGetEntByPoint(Global.GUI.GUIcommon.hLcWnd, (f.ClientSize.Width - f.lblInfo.Width) \ 2, (f.ClientSize.Height - f.MenuStrip1.Height) \ 2)
    End Function

    ''' <summary>Left, bottom, right and top of the active view.</summary>
    Private Shared Function View() As Double()
        Dim v = Lcad.PropGetHandle(Global.GUI.GUIcommon.hLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW)
        Return {Lcad.PropGetFloat(v, Lcad.acProp.LC_VIEW_PROP_DOUBLE_LEFT), Lcad.PropGetFloat(v, Lcad.acProp.LC_VIEW_PROP_DOUBLE_BOTTOM), Lcad.PropGetFloat(v, Lcad.acProp.LC_VIEW_PROP_DOUBLE_RIGHT), Lcad.PropGetFloat(v, Lcad.acProp.LC_VIEW_PROP_DOUBLE_TOP)}
    End Function

    ''' <summary>Answers the first shown window of type T (a dialog the click waits on) from a timer.</summary>
    Private Shared Function Answer(Of T As Form)(title As String, answerIt As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso x.Text = title)
                                If f IsNot Nothing Then tm.Stop() : answerIt(f)
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Shared Function Cct(label As String, lpole As String) As ProfileFunctions.CCTDetails
        Return CCTSegs.Cast(Of ProfileFunctions.CCTDetails).Single(Function(c) c.Label = label AndAlso c.LPole = lpole)
    End Function

    <Fact>
    Public Sub DrawsGroundPolesAndCircuitsAtEachTemperature()
        Using w As New ProfileWindow
            For Each r As DataRow In dt_ground.Rows
                r("level") = 100
            Next
            w.Click("RefreshToolStripMenuItem")
            Assert.Equal(Global.GUI.GUIcommon.lgnd, Lcad.PropGetHandle(EntAt(w.Form, 50, 100 * Vs), Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            ' A pole is picked by the box drawn over its line on the thick-pole layer.
            Assert.Equal(Global.GUI.GUIcommon.Lpole_thick, Lcad.PropGetHandle(EntAt(w.Form, 100, 105 * Vs), Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            ' On level ground the lowest point, at mid-span, is the attachment less the sag; the sag
            ' is the parabola's w L² / 8 T at each temperature's tension.
            Dim cold = Cct("cold", "P1"), hot = Cct("hot", "P1")
            For Each c In {cold, hot}
                Assert.Equal(110.0F, c.LattAbs)
                Assert.Equal(c.Handle, EntAt(w.Form, 49.9, (110 - c.Sag) * Vs))
                Assert.Equal(0.302 * 9.81 / 1000 * 100 ^ 2 / (8 * c.ActTens), c.Sag, 1)
            Next
            Assert.True(hot.Sag > cold.Sag + 0.5)
            Assert.Equal(3, CCTSegs.Cast(Of ProfileFunctions.CCTDetails).Count(Function(c) c.LPole = "P2"))
            ' Redrawing one segment erases its circuits and their labels before drawing them again.
            w.Form.DrawPic(New String() {"SS1"})
            Assert.Equal(6, CCTSegs.Count)
            Dim labels = 0, h = Lcad.BlockGetFirstEnt(Global.GUI.GUIcommon.hBLock)
            While h <> 0
                If Lcad.PropGetHandle(h, Lcad.acProp.LC_ENT_PROP_HND_LAYER) = Global.GUI.GUIcommon.lCCTLabels Then labels += 1
                h = Lcad.BlockGetNextEnt(Global.GUI.GUIcommon.hBLock, h)
            End While
            Assert.Equal(6, labels)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomExtentsShowsTheWholeProfile()
        Using w As New ProfileWindow
            Lcad.WndZoomRect(Global.GUI.GUIcommon.hLcWnd, 40, 1000, 60, 1010)
            w.Click("ExtentsToolStripMenuItem")
            Dim v = View()
            Assert.True(v(0) <= 0 AndAlso v(2) >= 200 AndAlso v(1) <= 980 AndAlso v(3) >= (102 + 10.65) * Vs, String.Join(",", v))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomWindowIsKeptOverARedraw()
        Using w As New ProfileWindow
            Dim before = View()
            ' The command waits for the user's rectangle; the engine then reports the new view.
            w.Click("WindowToolStripMenuItem")
            Assert.Equal(before, View())
            Dim zoomed = CType(GetType(frmProfile).GetField("EventZmd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w.Form), Lcad.F_ZOOM)
            zoomed(Global.GUI.GUIcommon.hLcWnd, 90, 1000, 110, 1050, 0.1)
            w.Click("RefreshToolStripMenuItem")
            Assert.Equal({90.0, 1000, 110, 1050}, View())
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub VerticalScalingRescalesTheDrawing()
        Using w As New ProfileWindow
            Using Answer(Of Form)("Scaling", Sub(f)
                                      f.Controls.OfType(Of TextBox).Single().Text = "5"
                                      f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                  End Sub)
                w.Click("SetVerticalScalingToolStripMenuItem")
            End Using
            Assert.Equal(5S, Vs)
            w.Click("RefreshToolStripMenuItem")
            Assert.Equal(Global.GUI.GUIcommon.lgnd, Lcad.PropGetHandle(EntAt(w.Form, 50, 101 * 5), Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            Assert.Equal(Global.GUI.GUIcommon.Lpole_thick, Lcad.PropGetHandle(EntAt(w.Form, 200, 108.6 * 5), Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub UndoRestoresTheLastTableChange()
        Using w As New ProfileWindow
            dt_profpoles.Select("id='P2'")(0)("heightag") = 12
            w.Click("RefreshToolStripMenuItem")
            Assert.Equal(12.0F, CType(PolesDet("P2"), ProfileFunctions.PoleDetails).HtAG)
            w.Click("UndoToolStripMenuItem")
            Assert.Equal(10.65F, CSng(dt_profpoles.Select("id='P2'")(0)("heightag")))
            Assert.Equal(10.65F, CType(PolesDet("P2"), ProfileFunctions.PoleDetails).HtAG)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub CopyScreenWritesThePng()
        Using w As New ProfileWindow
            Dim before = IO.Directory.GetFiles(IO.Path.GetTempPath, "*.tmp.png")
            ' Mono has no program to open the picture with: Process.Start fails after the file is written.
            Try
                w.Click("CopyScreenToolStripMenuItem")
            Catch ex As System.ComponentModel.Win32Exception
            End Try
            Dim png = IO.Directory.GetFiles(IO.Path.GetTempPath, "*.tmp.png").Except(before).Single()
            Using b As New Bitmap(png)
                Assert.Equal(w.Form.ClientSize, b.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SpanDetailsChosenForTheReport()
        Using w As New ProfileWindow
            Dim ini As New iniReader.Inireader(CStr(PnWModel.clspnwmodel.CommonInfo("optionsinipath")))
            Try
                Using Answer(Of frmSpanDetails)("Span Details", Sub(f)
                                                    f.CLB1.SetItemChecked(f.CLB1.Items.IndexOf("Sag"), False)
                                                    f.Button1.PerformClick()
                                                End Sub)
                    w.Click("ReportDetailsToolStripMenuItem")
                End Using
                Assert.Equal({"Circuit ID", "Conductor", "Span", "Temperature", "MES/RS", "Tension", "Pole details", "Actual No Wind Tens", "Profile image", "Full tipload reports"}, modProfile.DetailstoPrint)
                Assert.Equal("Unchecked", ini.ReadString("printdetails", "Sag", ""))
                Assert.Empty(w.Messages.Titles)
            Finally
                ini.Write("printdetails", "Sag", "Checked")
                modProfile.DetailstoPrint = New List(Of String)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SegmentAndSpansSummaryTables()
        Using w As New ProfileWindow
            w.Click("SummaryTableToolStripMenuItem")
            w.Click("SpansSummaryTableToolStripMenuItem")
            Dim rows = Function(title As String) Application.OpenForms.OfType(Of tip_poles).Single(Function(f) f.Text = title).DataGridView1.Rows.Cast(Of DataGridViewRow).
                           Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToList()
            Dim seg = rows("Segment summary")
            Assert.Equal(1, seg.Count)
            Assert.StartsWith("SS1;P1;P3;AAAC7/4.50;", seg(0))
            Assert.EndsWith(";20 %CBL;200;2", seg(0))
            ' One row a span and temperature; the uplift check's circuits are left out.
            Dim cold = Cct("cold", "P2")
            Assert.Equal(4, rows("Circuits summary").Count)
            Assert.Contains($"P2;P3;AAAC7/4.50;SS1;100;{cold.Sag};5;{cold.ActTens}", rows("Circuits summary"))
            For Each f In Application.OpenForms.OfType(Of tip_poles).ToList()
                f.Close()
            Next
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub ShowTablesInDebugMode()
        PnWModel.clspnwmodel.SetPnWOpt("misc", "debugmode", "yes")
        ModelSetup.Api().LoadOpts()
        Try
            Using w As New ProfileWindow
                Assert.True(w.Form.ShowTablesToolStripMenuItem.Available)
                w.Click("ShowTablesToolStripMenuItem")
                Dim f = Application.OpenForms.OfType(Of frmTables).Single()
                Dim poles = f.Controls.OfType(Of TabControl).Single().TabPages(2)
                Assert.Equal("poles", poles.Text)
                Assert.Equal(3, poles.Controls.OfType(Of DataGridView).Single().Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                f.Close()
                Assert.Empty(w.Messages.Titles)
            End Using
        Finally
            PnWModel.clspnwmodel.SetPnWOpt("misc", "debugmode", "no")
            ModelSetup.Api().LoadOpts()
        End Try
    End Sub

    <Fact>
    Public Sub OtherObjectAddedIsDrawn()
        Using w As New ProfileWindow
            w.Click("OtherObjectToolStripMenuItem")
            Dim f = Application.OpenForms.OfType(Of frmObject).Single()
            Dt_profobject.Rows.Add("Barn", 150, 6)
            f.Close()
            Application.DoEvents()
            ' A circle of radius 1 at the object's height above the ground (level 100 at chainage 150).
            Dim h = EntAt(w.Form, 151, 106 * Vs)
            Assert.Equal(Global.GUI.GUIcommon.lObjects, Lcad.PropGetHandle(h, Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            Assert.StartsWith("Object: Barn", CStr(collEnt(h)))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub
End Class
