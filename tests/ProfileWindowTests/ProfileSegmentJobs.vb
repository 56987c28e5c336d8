''' <summary>The segments window (frmSegment) and what frmProfile's Conductors menu does with segments.</summary>
Public Class ProfileSegmentJobs
    ''' <summary>Runs act on the first shown form of type T (a modal dialog the window opens), from a Forms timer.</summary>
    Private Shared Function OnModal(Of T As Form)(act As Action(Of T)) As OnForms
        ' The OnForms timer looks at every open form except the profile each 50 ms, so this flag,
        ' captured by the lambda and new for each call, makes act run once only, on the first
        ' visible T, and leaves later dialogs of that type alone.
        Dim done = False
        Return New OnForms(Sub(f)
                               ' A T that is not yet visible is skipped until a later tick, so act
                               ' never runs on a dialog that is not yet shown.
                               If done OrElse Not TypeOf f Is T OrElse Not f.Visible Then Return
                               done = True : act(CType(f, T))
                           End Sub)
    End Function

    ''' <summary>
    ''' Clicks the Conductors menu item and takes the window from Common_Variables.SegForm, where
    ''' the program keeps it, rather than from the click.
    ''' </summary>
    Private Shared Function OpenSegments(w As ProfileWindow) As Profile.frmSegment
        w.Click("DetailsToolStripMenuItem")
        ' Five rounds of message pumping with 40 ms sleeps, about 200 ms, let the window load
        ' before its controls are read.
        For i = 1 To 5 : Application.DoEvents() : Threading.Thread.Sleep(40) : Next
        Return Profile.Common_Variables.SegForm
    End Function

    ''' <summary>Picks row of frmGrid0's list as a double-click on it does.</summary>
    Private Shared Function PickRow(row As Integer) As IDisposable
        ' OnCellDoubleClick is protected, so reflection calls it with column 0 and the given row.
        ' The returned OnForms must be live while the call that opens frmGrid0 runs, and disposing
        ' it stops its timer.
        Return OnModal(Of Profile.frmGrid0)(Sub(m) GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m.DataGridView1, {New DataGridViewCellEventArgs(0, row)}))
    End Function

    Private Shared Function Ids(seg As String) As String
        ' Gives the segment's attachment point ids ordered by chain and joined by commas, e.g.
        ' "P1,P2,P3". A segment with no points gives an empty string.
        Return String.Join(",", dt_seg_attpt.Select("strsection='" & seg & "'", "chain").Select(Function(r) CStr(r("id"))))
    End Function

    ''' <summary>A construction of the database with n attachment points.</summary>
    Private Shared Function Constr(n As Integer) As Structures.aConstr
        ' The number of points is the count of semicolon-separated outreaches, so "a;b;c" counts
        ' 3. LINQ's First throws if no construction has n points.
        Return PnWModel.clspnwmodel.ConstrDB.Cast(Of Structures.aConstr).First(Function(x) x.attachOutreach.Split(";"c).Length = n)
    End Function

    ''' <summary>Gives pole i of SS1 construction cs(i), as frmPoles adds one.</summary>
    Private Shared Sub GiveConstructions(ParamArray cs() As Structures.aConstr)
        For i = 0 To cs.Length - 1
            ' Construction i goes to row i of dt_seg_attpt, so there can be no more constructions
            ' than attachment points.
            Dim c = cs(i), a = dt_seg_attpt.Rows(i), r = dt_constr.NewRow
            r("code") = c.code : r("attht") = 9.5 : r("pole") = a("id") : r("voltage") = c.nomVoltLL : r("segment") = "SS1"
            r("attachht") = c.attachHt : r("attachoutreach") = c.attachOutreach
            ' Gives the unchanged order 1 to n, e.g. "1;2;3;4" for four points, which the
            ' attachment-order tests compare against.
            r("attachorder") = String.Join(";", Enumerable.Range(1, c.attachOutreach.Split(";"c).Length))
            dt_constr.Rows.Add(r)
            ' The description is built after Rows.Add, so "unique" is read from the row once it
            ' belongs to dt_constr.
            r("descr") = c.code & " (" & r("unique").ToString & ")"
            ' The point refers to its construction by that description, and useconstr turns the
            ' construction on for it.
            a("constr") = r("descr") : a("useconstr") = True
        Next
    End Sub

    <Fact>
    Public Sub ConductorTensionTemperatureAndHeightsAreSavedAndDrawn()
        Using w As New ProfileWindow
            Dim f = OpenSegments(w)
            ' This is the sample's starting segment, SS1, ending at P3 with {200} shown beside it.
            Assert.Equal("SS1", f.txtStrSect.Text)
            Assert.Equal("P3  {200}", f.cmbFinishPole.Text)
            Assert.True(f.txtCondCode.Enabled)
            ' A code not in the database is refused on saving.
            f.txtCondCode.Text = "NOSUCH"
            f.SaveToolStripButton.PerformClick()
            ' A refused code raises one message, titled "Segments", and leaves the stored
            ' conductor at the sample's.
            Assert.Equal({"Segments"}, w.Messages.Titles)
            Assert.Equal(ProfileSample.Aaac, dt_segments.Rows(0)("conductor"))
            ' Clearing the titles here means the final Assert.Empty checks only the steps that
            ' follow.
            w.Messages.Titles.Clear()
            ' Typed codes are upper-cased and named.
            f.txtCondCode.Text = "acsr6/1/3.00"
            ' Upper-casing and naming happen as the text changes, before any save.
            Assert.Equal("ACSR6/1/3.00", f.txtCondCode.Text)
            Assert.Equal("6/1/3.00 ACSR/GZ", f.lblCodeName.Text)
            ' A tension as % of span length forces individual spans.
            f.txtTens.Text = "25"
            f.cmbTens.Text = "% span length"
            Assert.True(f.radInd.Checked)
            ' Attachment 1.5 below the pole tops.
            f._optBelow_0.PerformClick()
            f._txtOptBelow_0.Text = "1.5"
            ' Every attachment point's attht is already 9.15 once the offset is typed, before
            ' saving.
            Assert.All(dt_seg_attpt.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(9.15F, CSng(r("attht"))))
            ' The cold curve at 10 degrees.
            f.dgTemps.CurrentCell = f.dgTemps.Item("temp", 0)
            ' The edit goes through BeginEdit, the editing control and EndEdit as a user's would,
            ' and ValidateChildren then commits the values before the save reads them.
            f.dgTemps.BeginEdit(True)
            f.dgTemps.EditingControl.Text = "10"
            f.dgTemps.EndEdit()
            f.ValidateChildren()
            f.SaveToolStripButton.PerformClick()
            Application.DoEvents()
            Dim s = dt_segments.Rows(0)
            ' The units are stored as "% Span length", cased unlike the combo text, and mestype is
            ' stored as -1 with individual spans chosen.
            Assert.Equal({"ACSR6/1/3.00", "25", "% Span length", "-1"}, {s("conductor"), s("tension"), s("tensionunits"), s("mestype")}.Select(Function(x) x.ToString))
            Assert.Equal(10.0F, CSng(Dt_seg_temps.Select("label='cold'")(0)("temp")))
            ' Redrawn: each circuit of the new conductor hangs 9.15 above the ground at its poles.
            Dim ents As New List(Of Integer)
            Dim h = Lcad.BlockGetFirstEnt(Global.GUI.GUIcommon.hBLock)
            ' Walks the block's entities from the first until the next handle is 0, collecting
            ' every handle for the check below.
            While h <> 0 : ents.Add(h) : h = Lcad.BlockGetNextEnt(Global.GUI.GUIcommon.hBLock, h) : End While
            ' Circuits used only for the uplift check are left out of the height checks.
            Dim ccts = Profile.Common_Variables.CCTSegs.Cast(Of CCTDetails).Where(Function(c) Not c.UpliftCheckonly).ToList
            Assert.NotEmpty(ccts)
            For Each c In ccts
                Assert.Equal("ACSR6/1/3.00", c.Cond)
                ' Each circuit is compared to two decimal places: the ground height at its
                ' chainage plus 9.15.
                Assert.Equal(GroundLine.GroundHeightAtChainage(c.Lch) + 9.15F, c.LattAbs, 2)
                ' A circuit handle found among the block's entities shows the segment was drawn
                ' again after saving.
                Assert.Contains(c.Handle, ents)
            Next
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RenamedTwiceTheSegmentKeepsItsPointsAndTemperatures()
        Using w As New ProfileWindow
            Dim f = OpenSegments(w)
            ' The second save must find and rename the rows that the first save put under "A".
            For Each name In {"A", "B"}
                f.txtStrSect.Text = name
                f.SaveToolStripButton.PerformClick()
                Application.DoEvents()
            Next
            ' The second save renames the rows the first put under "A".
            Assert.Equal("P1,P2,P3", Ids("B"))
            ' Both temperature rows follow the name, with none left under "A" or "SS1".
            Assert.Equal(2, Dt_seg_temps.Select("strsection='B'").Length)
            Assert.Equal({"B"}, dt_segments.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("strainsect"))))
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RulingSpanFromSpansEntered()
        Using w As New ProfileWindow
            Dim f = OpenSegments(w)
            ' Span lengths: the MES of the section's spans.
            Assert.Equal("Span lengths (100)", f.radMES.Text)
            f.radSpec.PerformClick()
            ' The dialog's handler is set up before the click because the dialog runs modally, and
            ' the timer fills and confirms it from inside that modal loop.
            Using OnModal(Of LoadMESform.frmMESfromSag)(Sub(m)
                                                                Dim g = CType(m.Controls.Find("dgvSpans", True)(0), DataGridView)
                                                                g.Rows.Add() : g.Rows.Add()
                                                                g.Rows(0).Cells(0).Value = "100" : g.Rows(1).Cells(0).Value = "50"
                                                                CType(m.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                                            End Sub)
                f.btnCalcMES.PerformClick()
            End Using
            ' √((100³ + 50³) / 150)
            Assert.Equal("86.6", f.txtSpecMES.Text)
            ' (1 000 000 + 125 000) / 150 = 7500, and √7500 = 86.60, so two decimals' tolerance is
            ' enough for the stored value.
            f.ValidateChildren()
            f.SaveToolStripButton.PerformClick()
            ' With a specified ruling span, mestype holds the span itself rather than -1.
            Assert.Equal(86.6, CDbl(dt_segments.Rows(0)("mestype")), 3)
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CopySplitAndCombineSegments()
        Using w As New ProfileWindow
            Dim f = OpenSegments(w)
            ' Index 1 copies the segment with its points and temperatures, and the window moves to
            ' the copy.
            f.cmbFns.SelectedIndex = 1
            Assert.Equal("SS1_copy1", f.txtStrSect.Text)
            Assert.Equal("P1,P2,P3", Ids("SS1_copy1"))
            Assert.Equal(2, Dt_seg_temps.Select("strsection='SS1_copy1'").Length)
            ' Split the copy at P2, the one inner pole offered.
            Using PickRow(0)
                f.cmbFns.SelectedIndex = 2
            End Using
            Assert.Equal("P1,P2", Ids("SS1_copy1"))
            ' P2 ends one part and starts the other.
            Assert.Equal("P2,P3", Ids("SS1_copy2"))
            ' Combine SS1_copy1 with SS1_copy2 (listed after SS1, which matches at both ends).
            Using PickRow(2)
                ' Index 3 combines the current segment with the segment picked from the list.
                f.cmbFns.SelectedIndex = 3
            End Using
            Assert.Equal("P1,P2,P3", Ids("SS1_copy1"))
            Assert.Equal({"SS1", "SS1_copy1"}, dt_segments.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("strainsect"))))
            ' The absorbed segment loses its temperature rows as well as its segment row.
            Assert.Empty(Dt_seg_temps.Select("strsection='SS1_copy2'"))
            Assert.Equal("SS1_copy1", f.txtStrSect.Text)
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ConstructionAttachmentOrderIsSaved()
        Using w As New ProfileWindow
            ' Each pole carries a three-point construction.
            Dim c = Constr(3)
            ' Each of the three sample poles gets the same three-point construction.
            GiveConstructions(c, c, c)
            Dim f = OpenSegments(w)
            Assert.True(f.btnConstr.Enabled)
            Dim shown As New List(Of String)
            Using OnModal(Of Profile.frmConAtt)(Sub(m)
                                                        Dim g = m.DataGridView1
                                                        ' The column headers read "Pn: code (unique)", one
                                                        ' per pole.
                                                        shown.AddRange(g.Columns.Cast(Of DataGridViewColumn).Select(Function(col) col.HeaderText))
                                                        ' Drag the first point of P1 onto its second.
                                                        Dim v = g(0, 0).Value : g(0, 0).Value = g(0, 1).Value : g(0, 1).Value = v
                                                        ' Save writes the new order, and Cancel closes the
                                                        ' dialog so btnConstr's click can return.
                                                        m.btnSave.PerformClick()
                                                        m.btnCancel.PerformClick()
                                                    End Sub)
                f.btnConstr.PerformClick()
            End Using
            Assert.Equal({"P1: " & c.code & " (0)", "P2: " & c.code & " (1)", "P3: " & c.code & " (2)"}, shown)
            Dim o = c.attachOutreach.Split(";"c), ht = c.attachHt.Split(";"c)
            Dim p1 = dt_constr.Rows(0)
            ' Swapping points 1 and 2 of P1 gives the order "2;1;3" and swaps the first two
            ' outreaches and heights in the same way.
            Assert.Equal({"2;1;3", o(1) & ";" & o(0) & ";" & o(2), ht(1) & ";" & ht(0) & ";" & ht(2)}, {p1("attachorder"), p1("attachoutreach"), p1("attachht")})
            ' P2, left alone, keeps its order.
            Assert.Equal("1;2;3", dt_constr.Rows(1)("attachorder"))
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ConstructionsOfThreeAndFourPointsAreSaved()
        Using w As New ProfileWindow
            ' A three-point construction and two four-point ones, saved with no edits, each keep
            ' the order 1 to n.
            GiveConstructions(Constr(3), Constr(4), Constr(4))
            Dim f = OpenSegments(w)
            Using OnModal(Of Profile.frmConAtt)(Sub(m)
                                                        m.btnSave.PerformClick()
                                                        m.btnCancel.PerformClick()
                                                    End Sub)
                f.btnConstr.PerformClick()
            End Using
            Assert.Equal({"1;2;3", "1;2;3;4", "1;2;3;4"}, dt_constr.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("attachorder"))))
            Assert.Empty(w.Messages.Titles)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAllSegmentsClearsThemAndTheirCircuits()
        Dim titles As New List(Of String)
        ' Answers the question with Yes and any other message with OK.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each m In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                       titles.Add(m.Text)
                                       m.DialogResult = If(m.Text = "Delete", DialogResult.Yes, DialogResult.OK)
                                       m.Close()
                                   Next
                               End Sub
            t.Start()
            Using w As New ProfileWindow
                ' Messages is disposed so that its timer cannot answer the question before this
                ' one does.
                w.Messages.Dispose()
                titles.Clear()
                w.Click("DeleteAllSegmentsToolStripMenuItem")
                Dim t0 = Now
                ' Messages are pumped until the segments are gone, for at most 10 seconds.
                While dt_segments.Rows.Count > 0 AndAlso (Now - t0).TotalSeconds < 10
                    Application.DoEvents()
                End While
                ' Only the "Delete" question appears, with no other message.
                Assert.Equal({"Delete"}, titles)
                Assert.Equal({0, 0, 0}, {dt_segments.Rows.Count, dt_seg_attpt.Rows.Count, Dt_seg_temps.Rows.Count})
                Assert.Empty(Profile.Common_Variables.CCTSegs)
            End Using
        End Using
    End Sub
End Class
