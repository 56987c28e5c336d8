''' <summary>
''' The pole jobs of the profile window on the sample (P1/P2/P3 at 0/100/200): the poles window,
''' drop a pole, pole array, delete, snap, drag and the load cases.
''' </summary>
Public Class ProfilePoleJobs
    ''' <summary>
    ''' Returns the first pole with that id, or Nothing, which the delete test uses to show the row
    ''' is gone.
    ''' </summary>
    Private Shared Function Pole(id As String) As DataRow
        Return dt_profpoles.Select("id='" & id & "'").FirstOrDefault
    End Function

    ''' <summary>
    ''' Walks the control tree depth first, yielding each control of type T and then its matching
    ''' descendants, so controls inside panels and tabs are found.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Control) As IEnumerable(Of T)
        Return f.Controls.Cast(Of Control).SelectMany(Function(c) If(TypeOf c Is T, {c}, {}).Concat(Ctl(Of T)(c))).Cast(Of T)
    End Function

    ''' <summary>
    ''' Runs an action once, when a form of that type is open (a modal dialog of a click). Each
    ''' has its own timer: Mono does not tick a timer again while its tick is running.
    ''' </summary>
    Private Shared Function Driver(name As String, act As Action(Of Form)) As OnForms
        ' done is captured by the lambda, so act runs at most once for this driver.
        Dim done = False
        Return New OnForms(Sub(f)
                               ' The form is compared by runtime type name, not by TypeOf, so
                               ' forms such as MessageBoxForm can be matched by name alone.
                               If done OrElse f.GetType.Name <> name OrElse Not f.Visible Then Return
                               ' done is set before act runs, so a pass that arrives while act is
                               ' still running returns at once.
                               done = True : act(f)
                           End Sub)
    End Function

    Private Shared Function Call_(w As ProfileWindow, name As String, ParamArray args As Object()) As Object
        ' Invokes a non-public instance method of frmProfile on the window's form. An unknown name
        ' makes GetMethod return Nothing, and Invoke then throws.
        Return GetType(Profile.frmProfile).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Form, args)
    End Function

    <Fact>
    Public Sub PolesWindowShowsGridAndDetails()
        Using w As New ProfileWindow
            w.Click("PoleSummaryToolStripMenuItem")
            Dim f = Application.OpenForms.OfType(Of Profile.frmPoles).Single
            Dim grid = Ctl(Of DataGridView)(f).Single(Function(g) g.Name = "dgPoles")
            ' The editable grid shows a blank new row at the end, which is left out of the ids.
            Assert.Equal({"P1", "P2", "P3"}, grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("id").Value)))
            Assert.Equal("12.5/8", grid.Rows(1).Cells("pole type").Value)
            Dim summ = Ctl(Of DataGridView)(f).Single(Function(g) g.Name = "dgSummary")
            ' dgSummary holds label/value pairs, keyed here by column 0. ToDictionary throws if a
            ' label repeats.
            Dim rows = summ.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) r.Cells(1).Value)
            Assert.Equal("P1", rows("Pole ID"))
            Assert.Equal(10.65F, CSng(rows("Ht above ground")))
            f.Close()
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub PolesGridHeightEditKeepsTheLengthAndMovesTheSunk()
        Using w As New ProfileWindow
            w.Click("PoleSummaryToolStripMenuItem")
            Dim f = Application.OpenForms.OfType(Of Profile.frmPoles).Single
            Dim grid = Ctl(Of DataGridView)(f).Single(Function(g) g.Name = "dgPoles")
            ' P2's height above ground typed as 10.25: its length stays, its sunk follows.
            grid.CurrentCell = grid.Rows(1).Cells("heightag")
            ' The current cell is set first so that BeginEdit opens the heightag cell's editor.
            grid.BeginEdit(True)
            grid.EditingControl.Text = "10.25"
            grid.EndEdit()
            ' Leaving the row commits it to the table; the attachment question is answered OK (not Yes).
            grid.CurrentCell = grid.Rows(0).Cells("id")
            Dim p2 = dt_profpoles.Select("id='P2'")(0)
            Assert.Equal(10.25F, CSng(p2("heightag")))
            ' The sunk is the length minus the height above ground: 12.5 − 10.25 = 2.25, compared
            ' to two decimal places.
            Assert.Equal(2.25F, CSng(p2("sunk")), 2)
            Assert.Equal(12.5F, CSng(p2("length")))
            f.Close()
            Assert.Equal({"Pole height"}, w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DropPoleAtClickWithRelativeDistance()
        Using w As New ProfileWindow
            ' The menu click comes first, and the dialogs only open on the mouse down further on.
            ' The drivers are therefore registered after the click.
            w.Click("InsertPoleToolStripMenuItem")
            Dim clicked As String = ""
            ' frmRelativeDistance opens while d1's action is still running the double-click, so a
            ' second driver answers it.
            Using d1 = Driver("frmDropPole", Sub(f)
                                                Dim chain = Ctl(Of TextBox)(f).Single(Function(t) t.Name = "txtChain")
                                                clicked = chain.Text
                                                ' Double-click on the chainage: the pole list, second pole plus 15.
                                                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(chain, {EventArgs.Empty})
                                                Ctl(Of Button)(f).Single(Function(b) b.Name = "Button1").PerformClick()
                                            End Sub),
                  d2 = Driver("frmRelativeDistance", Sub(f)
                                                        ' Index 1 is the second pole, P2 at 100, so the new
                                                        ' pole goes to 100 + 15 = 115.
                                                        Ctl(Of ListBox)(f).Single.SelectedIndex = 1
                                                        Ctl(Of CustomControls.clsxTextBox)(f).Single.Text = "15"
                                                        f.Close()
                                                    End Sub)
                ' A left click on no entity, at chainage 42.5.
                Call_(w, "ProcMouseDown", 0, 1, 0, 0, 0, 42.5, 100.0)
            End Using
            ' The chainage box is read before the double-click changes it, so it shows the mouse
            ' down's chainage.
            Assert.Equal("42.5", clicked)
            Dim p = Pole("auto1")
            Assert.NotNull(p)
            ' In the sample, easting is 1000 plus chainage, so the pole at 115 has easting 1115.
            Assert.Equal(115.0F, CSng(p("distance")))
            Assert.Equal(1115.0, CDbl(p("easting")), 2)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub PoleArrayInserted()
        Using w As New ProfileWindow
            Using d = Driver("frmPoleArray", Sub(f)
                                                      Dim box = Ctl(Of TextBox)(f).ToDictionary(Function(b) b.Name)
                                                      Ctl(Of RadioButton)(f).Single(Function(r) r.Name = "radDet").Checked = True
                                                      ' Chainage 50, spacing 100 and two poles named from
                                                      ' A7 give A7 at 50 and A8 at 150, both 11 above
                                                      ' ground.
                                                      box("txtCh").Text = "50" : box("txtSpac").Text = "100" : box("txtNum").Text = "2" : box("txtHt").Text = "11"
                                                      box("txtPref").Text = "A" : box("txtStart").Text = "7"
                                                      Ctl(Of Button)(f).Single(Function(b) b.Name = "cmdGo").PerformClick()
                                                      f.Close()
                                                  End Sub)
                w.Click("InsertPoleArrayToolStripMenuItem")
            End Using
            Assert.Equal(150.0F, CSng(Pole("A8")("distance")))
            Assert.Equal(11.0F, CSng(Pole("A7")("heightag")))
            Assert.Equal(1050.0, CDbl(Pole("A7")("easting")), 2)
            ' The poles window gone to A7, a "User Defined" pole, shows its summary and tip loads without a message.
            w.Click("PoleSummaryToolStripMenuItem")
            Dim poles = Application.OpenForms.OfType(Of Profile.frmPoles).Single
            Dim tabs = Ctl(Of TabControl)(poles).Single(Function(t) t.Name = "TabControl1")
            ' The second tab is selected before the pole is chosen in cmbGotoPole.
            tabs.SelectedIndex = 1
            Ctl(Of ToolStrip)(poles).SelectMany(Function(s) s.Items.OfType(Of ToolStripComboBox)).Single(Function(c) c.Name = "cmbGotoPole").Text = "A7"
            Assert.Contains("A7", Ctl(Of DataGridView)(poles).Single(Function(g) g.Name = "dgSummary").Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value?.ToString))
            Assert.Equal({"Insert pole array"}, w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DeletePoleAnsweredYes()
        Using w As New ProfileWindow
            ' The private ChosenPole field is set directly, standing for P2 chosen in the drawing.
            GetType(Profile.frmProfile).GetField("ChosenPole", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(w.Form, "P2")
            Dim closer = w.MessagesTimer
            closer.Stop()
            ' Setting DialogResult on a modal form closes it, answering the delete question with
            ' Yes.
            Using d = Driver("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)
                w.Click("DeletePoleToolStripMenuItem")
            End Using
            closer.Start()
            Assert.Null(Pole("P2"))
            ' The pole's attachment points go with it.
            Assert.Empty(dt_seg_attpt.Select("id='P2'"))
            Assert.Equal(2, dt_profpoles.Rows.Count)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub SnapPoleToGroundPoints()
        Using w As New ProfileWindow
            ' A free ground point at chainage 150 gives P2 a target to its right before P3 at 200.
            Dim g = dt_ground.NewRow
            g("chainage") = 150 : g("level") = 101 : g("easting") = 1150 : g("northing") = 5000
            dt_ground.Rows.Add(g)
            GetType(Profile.frmProfile).GetField("ChosenPole", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(w.Form, "P2")
            w.Click("SnapPoleRightToolStripMenuItem")
            Assert.Equal(150.0F, CSng(Pole("P2")("distance")))
            Assert.Equal(1150.0, CDbl(Pole("P2")("easting")), 2)
            Assert.Equal(150.0F, CSng(dt_seg_attpt.Select("id='P2'")(0)("chain")))
            Assert.Empty(w.Messages.Titles)
            ' Left of 150 is the ground point at 100, now free; left again, 0 holds P1.
            w.Click("SnapPoleLeftToolStripMenuItem")
            Assert.Equal(100.0F, CSng(Pole("P2")("distance")))
            w.Click("SnapPoleLeftToolStripMenuItem")
            ' The second left snap finds chainage 0 held by P1, so P2 stays at 100 and one "Snap
            ' pole" message is shown.
            Assert.Equal(100.0F, CSng(Pole("P2")("distance")))
            Assert.Equal({"Snap pole"}, w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DragPoleMovesAndRedraws()
        Using w As New ProfileWindow
            Dim hEnt = CInt(Pole("P2")("dwghdl"))
            ' The pole's stored drawing handle must be an entity on the pole layer.
            Assert.Equal(Profile.modLCADdwgvariables.Lpole, Lcad.PropGetHandle(hEnt, Lcad.acProp.LC_ENT_PROP_HND_LAYER))
            ' The end of a drag of the pole's centre grip to chainage 130.
            Call_(w, "EntMoved", hEnt, 2, 130.0, 105.0, 0.0, 0)
            ' The move writes the new chainage to the pole row and its attachment point, and the
            ' easting follows it as 1000 + 130.
            Assert.Equal(130.0F, CSng(Pole("P2")("distance")))
            Assert.Equal(1130.0, CDbl(Pole("P2")("easting")), 2)
            Assert.Equal(130.0F, CSng(dt_seg_attpt.Select("id='P2'")(0)("chain")))
            ' The timer's tick redraws: the pole gets a new entity.
            Dim t = Now
            ' DoEvents pumps messages so the redraw timer can tick, for up to 10 seconds, until
            ' the pole gets a new handle.
            While CInt(Pole("P2")("dwghdl")) = hEnt AndAlso (Now - t).TotalSeconds < 10
                Application.DoEvents()
            End While
            Assert.NotEqual(hEnt, CInt(Pole("P2")("dwghdl")))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub LoadCaseTicksWritten()
        Using w As New ProfileWindow
            Dim shown As New List(Of String)
            Using d = Driver("frmTipLoadCases", Sub(f)
                                                         Dim l = Ctl(Of CheckedListBox)(f).Single
                                                         ' Each item is recorded with its tick state as
                                                         ' "name=True/False" before the first one is
                                                         ' unticked.
                                                         shown.AddRange(l.Items.Cast(Of Object).Select(Function(x) x.ToString & "=" & l.GetItemChecked(l.Items.IndexOf(x))))
                                                         l.SetItemChecked(0, False)
                                                         Ctl(Of Button)(f).Single(Function(b) b.Text = "OK").PerformClick()
                                                     End Sub)
                w.Click("SelectLoadCasesToolStripMenuItem")
            End Using
            ' The named cases of the sample options, all selected.
            Assert.Equal({"Sustained load=True", "Maximum wind=True", "Serviceability wind=True"}, shown)
            ' Written to the options file, read again as the tip load model does.
            ModelSetup.Api().LoadOpts()
            ' A missing key returns the default "-1", and CBool("-1") is True, so only a written
            ' False reads as not selected.
            Assert.False(CBool(PnWModel.clspnwmodel.GetPnWOpt("loading1", "selected", "-1")))
            Assert.True(CBool(PnWModel.clspnwmodel.GetPnWOpt("loading2", "selected", "-1")))
            ' loading1 is set back to selected and the options reloaded, so later tests read all
            ' three cases selected again.
            PnWModel.clspnwmodel.SetPnWOpt("loading1", "selected", "True")
            ModelSetup.Api().LoadOpts()
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub
End Class
