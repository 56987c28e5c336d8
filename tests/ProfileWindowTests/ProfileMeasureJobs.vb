''' <summary>
''' The profile's measure and clearance jobs on the sample (spans P1-P2 and P2-P3, circuits cold 5 and
''' hot 50 of SS1). The stand-in raises no mouse events, so a pick calls the window's mouse-down handler
''' at the centre of a view set round the point, as a click there would.
''' </summary>
Public Class ProfileMeasureJobs
    Private Const Inst = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>The drawing's layer at (chainage, level), 0 for none, with the view centred there.</summary>
    Private Shared Function LayerAt(x As Double, level As Double) As Integer
        Dim hWnd = Global.GUI.GUIcommon.hLcWnd, y = level * ProfileFunctions.modCommonStuff.Vs
        Lcad.WndResize(hWnd, 0, 0, 1000, 1000)
        Lcad.WndZoomRect(hWnd, x - 50, y - 50, x + 50, y + 50)
        Return Lcad.PropGetHandle(Lcad.WndGetEntByPoint(hWnd, 500, 500), Lcad.acProp.LC_ENT_PROP_HND_LAYER)
    End Function

    Private Shared Sub Pick(w As ProfileWindow, x As Double, level As Double, Optional button As Integer = 1)
        LayerAt(x, level)
        GetType(Profile.frmProfile).GetMethod("ProcMouseDown", Inst).Invoke(w.Form, New Object() {Global.GUI.GUIcommon.hLcWnd, button, 0, 500, 500, x, level * ProfileFunctions.modCommonStuff.Vs})
    End Sub

    ''' <summary>The level of the circuit of that span (1 P1-P2, 2 P2-P3) and temperature at a chainage.</summary>
    Private Shared Function Cct(span As Integer, temp As Single) As CCTDetails
        Return Profile.Common_Variables.CCTSegs.Cast(Of CCTDetails).First(Function(c) c.LPole = "P" & span AndAlso c.Temp = temp AndAlso Not c.UpliftCheckonly)
    End Function
    Private Shared Function Lev(c As CCTDetails, x As Single) As Single
        Return clsProfileCommon.ProfileCommon.ProfilePoint(c.Lch, c.LattAbs, c.Rch, c.RattAbs, x - c.Lch, c.Sag)
    End Function

    ''' <summary>Waits for the drawing's worker that gives each circuit its least clearance to ground.</summary>
    Private Shared Sub WaitClearances()
        Dim t = Now
        Dim msg As String = Nothing
        While (Now - t).TotalSeconds < 20 AndAlso Profile.Common_Variables.CCTSegs.Cast(Of CCTDetails).Any(Function(c) Not c.UpliftCheckonly AndAlso Not (ProfileFunctions.modCommonStuff.collEnt.TryGetValue(c.Handle, msg) AndAlso msg.Contains("Min Clearance")))
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>Answers each modal dialog other than a message box: the named (or first) text box gets the text, then OK.</summary>
    Private Shared Function Answer(text As String, Optional box As String = Nothing) As OnForms
        Return New OnForms(Sub(f)
                               If f.Modal AndAlso f.GetType.Name <> "MessageBoxForm" Then
                                   Dim cs = f.Controls.Cast(Of Control)
                                   Dim tb = cs.OfType(Of TextBox).FirstOrDefault(Function(c) box Is Nothing OrElse c.Name = box)
                                   If tb IsNot Nothing Then tb.Text = text
                                   cs.OfType(Of Button).First(Function(b) {"OK", "Proceed"}.Contains(b.Text)).PerformClick()
                               End If
                           End Sub)
    End Function

    Private Shared Function Grid() As DataGridView
        Return Application.OpenForms.OfType(Of Profile.frmGrid0).Last.DataGridView1
    End Function
    Private Shared Function Rows(g As DataGridView) As String()
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray
    End Function

    <Fact>
    Public Sub MeasureCircuitToCircuitPoleObjectAndGround()
        Using w As New ProfileWindow
            Dim o = dt_profobject.NewRow : o("id") = "Tree" : o("distance") = 40 : o("heightag") = 5 : dt_profobject.Rows.Add(o)
            w.Form.RefreshProfile("")
            WaitClearances()
            Dim info = CType(GetType(Profile.frmProfile).GetField("_lblInfo2", Inst).GetValue(w.Form), Label)
            ' Cold then hot circuit of P1-P2: spacing at the second pick, closest where they meet at P1.
            Pick(w, 30, Lev(Cct(1, 5), 30))
            Pick(w, 60, Lev(Cct(1, 50), 60))
            w.Click("MeasureToolStripMenuItem")
            Assert.Equal("Vertical spacing 0.84 @ chainage 60" & vbCrLf & "[Horizontal spacing 0]" & vbCrLf & "[Absolute spacing 0.84]" & vbCrLf & "Closest 0 @ chainage 0", info.Text)
            ' A pole click lands on the pole's filled rectangle (layer poles_thick), drawn over its
            ' line, which the handler does not take: the pick is saved as its Lpole branch does.
            Pick(w, 30, Lev(Cct(1, 5), 30))
            Profile.modProfileCalcs.SaveSel("pole", 100)
            w.Click("MeasureToolStripMenuItem")
            Assert.Equal("Vertical spacing of " & vbCrLf & "-0.65 @ chainage 100" & vbCrLf & "above pole P2", info.Text)
            ' The object's top is 105.8, below the hot circuit.
            Pick(w, 30, Lev(Cct(1, 5), 30))
            Pick(w, 41, 105.8)
            w.Click("MeasureToolStripMenuItem")
            Assert.Equal("Vertical spacing of " & vbCrLf & "4.41 @ chainage 40" & vbCrLf & "to Tree" & vbCrLf & "Double Envelope Test FAIL", info.Text)
            Pick(w, 30, Lev(Cct(1, 5), 30))
            Pick(w, 50, 101)
            w.Click("MeasureToolStripMenuItem")
            Assert.Equal("Vertical spacing of 9.49 @ chainage 30" & vbCrLf & "Closest 9.39 @ chainage 50", info.Text)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub ClearanceChecksListSpansAndCircuitsBelowTheMinimum()
        Using w As New ProfileWindow
            ' The opening draw's clearance thread ends first, so the refresh's runs alone (one run lost a span).
            WaitClearances()
            ' A second strain section 2 m lower on P1-P2.
            Dim s = dt_segments.NewRow
            s("strainsect") = "SS2" : s("conductor") = ProfileSample.Aaac : s("numconds") = 3 : s("tension") = 20 : s("tensionunits") = "%CBL" : s("mestype") = -2 : s("mes") = 100
            dt_segments.Rows.Add(s)
            For Each p In {("P1", 0), ("P2", 100)}
                Dim a = dt_seg_attpt.NewRow
                a("strsection") = "SS2" : a("include") = True : a("id") = p.Item1 : a("chain") = p.Item2 : a("attht") = 8
                dt_seg_attpt.Rows.Add(a)
            Next
            For Each t In {("cold", 5, -16776961), ("hot", 50, -65536)}
                Dim r = Dt_seg_temps.NewRow
                r("strsection") = "SS2" : r("include") = True : r("label") = t.Item1 : r("temp") = t.Item2 : r("colour") = t.Item3
                Dt_seg_temps.Rows.Add(r)
            Next
            w.Form.RefreshProfile("")
            WaitClearances()
            Using Answer("9")
                w.Click("CheckAllClearancesToolStripMenuItem")
            End Using
            ' Only the hot circuits (8.51 m, SS2's 6.51 m) are under 9 m.
            Assert.Equal({"P1;P2;SS1;50;8.51", "P2;P3;SS1;50;8.51", "P1;P2;SS2;50;6.51"}, Rows(Grid))
            Using Answer("3")
                w.Click("CheckIntercircuitClearancesToolStripMenuItem")
            End Using
            ' SS1 hot over SS2 cold: 2 m at the poles less the sag difference at mid-span.
            Assert.Equal({"SS1;50;SS2;5;50;1.12"}, Rows(Grid))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub ThirdAndOffsetClearanceLinesAreDrawn()
        Using w As New ProfileWindow
            Assert.Equal(0, LayerAt(50, 105))
            Using Answer("4")
                w.Click("SetThirdClearanceLineToolStripMenuItem")
            End Using
            ' 4 m over the ground (101 at chainage 50).
            Assert.Equal(Global.GUI.GUIcommon.lgnd, LayerAt(50, 105))
            w.Click("ClearThirdClearanceLineToolStripMenuItem")
            Assert.Equal(0, LayerAt(50, 105))
            ' A right click on the hot circuit chooses its segment; an offset of 1 draws a curve 1 m below each hot circuit.
            Dim below = Lev(Cct(1, 50), 30) - 1
            Assert.Equal(0, LayerAt(30, below))
            Pick(w, 30, Lev(Cct(1, 50), 30), 2)
            Using Answer("1")
                w.Click("OffsetCurveToolStripMenuItem")
            End Using
            Assert.Equal(1.0F, CSng(dt_segments.Rows(0)("offsetdistance")))
            Assert.Equal(Global.GUI.GUIcommon.Lccts, LayerAt(30, below))
            Assert.Equal(1.0F, Cct(2, 50).OffsetClearanceLine)
            Assert.Equal(0.0F, Cct(2, 5).OffsetClearanceLine)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub RetensionSpanAndSagToMatch()
        Using w As New ProfileWindow
            ' The hot circuit of P1-P2 is 9.25 m over the ground at chainage 30; wanted 8.
            Pick(w, 30, Lev(Cct(1, 50), 30))
            Using Answer("8", "txtNew")
                w.Click("RetensionSpanToolStripMenuItem")
            End Using
            Assert.Equal({"Retension"}, w.Messages.Titles)
            Assert.InRange(CSng(dt_segments.Rows(0)("tension")), 1.0F, 19.0F)
            Assert.InRange(Lev(Cct(1, 50), 30) - 100.6, 7.9, 8.1)
            ' The hot circuit takes the cold one's sag.
            Dim coldSag = Cct(1, 5).Sag
            Pick(w, 30, Lev(Cct(1, 5), 30))
            Pick(w, 70, Lev(Cct(1, 50), 70))
            w.Click("mnuSagToMatch")
            Assert.Equal({"Retension", "Match Sag"}, w.Messages.Titles)
            w.Form.RefreshProfile("")
            Assert.InRange(Cct(1, 50).Sag, coldSag - 0.02, coldSag + 0.02)
        End Using
    End Sub

    <Fact>
    Public Sub SagToMatchOnSlopingGroundKeepsTheTensionOfTheSameSag()
        Using w As New ProfileWindow
            ' Ground at P2 raised 20 m: the attachments of P1-P2 are 22 m apart in level.
            dt_ground.Rows(1)("level") = 122
            w.Form.RefreshProfile("")
            ' The hot circuit matched to its own sag keeps the section's 20 %CBL.
            Pick(w, 30, Lev(Cct(1, 50), 30))
            Pick(w, 70, Lev(Cct(1, 50), 70))
            w.Click("mnuSagToMatch")
            Assert.Equal({"Match Sag"}, w.Messages.Titles)
            Assert.InRange(CSng(dt_segments.Rows(0)("tension")), 19.9F, 20.1F)
        End Using
    End Sub

    <Fact>
    Public Sub ImportGroundDataListsThePlugin()
        Using w As New ProfileWindow
            Dim listed As New List(Of String), titles As New List(Of String)
            ' The window's closer answers OK; here the clear question is answered Yes.
            Dim closer = w.MessagesTimer
            closer.Stop()
            Using t As New Timer With {.Interval = 100}
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If f.GetType().Name = "MessageBoxForm" Then
                                               titles.Add(f.Text)
                                               f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = If(f.Text = "Profile", "Yes", "OK")).PerformClick()
                                           ElseIf TypeOf f Is Profile.frmGndList Then
                                               Dim l = CType(f, Profile.frmGndList).ListBox1
                                               listed.AddRange(l.Items.Cast(Of String))
                                               l.SelectedItem = "Import Easting/Northing/Elevation, Poles with Constructions"
                                               GetType(Profile.frmGndList).GetMethod("ListBox1_DoubleClick", Inst).Invoke(f, {Nothing, Nothing})
                                           ElseIf f.Modal AndAlso f.GetType.Name <> "MessageBoxForm" Then
                                               ' The plug-in's own workbook dialog: cancelled.
                                               f.Controls.Cast(Of Control).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
                                           End If
                                       Next
                                   End Sub
                t.Start()
                w.Click("ImportGndDataMenuItem")
            End Using
            closer.Start()
            ' The plug-ins beside the program, sorted.
            Assert.Equal({"Import chainage/level from DXF file", "Import Easting/Northing/Elevation, Poles with Constructions", "Import Easting/Northing/Elevation/Pole/Segments data"}, listed)
            ' The clear question (answered Yes: the profile is cleared), then the plug-in's "not a valid import file".
            Assert.Equal({"Profile", "Import"}, titles)
            Assert.Equal(0, dt_profpoles.Rows.Count)
        End Using
    End Sub
End Class
