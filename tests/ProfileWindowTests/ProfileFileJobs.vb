''' <summary>frmProfile's file jobs: new, open (dialog, recent files, drop, v6), import of a shared profile, save, autosave, remarks, information.</summary>
Public Class ProfileFileJobs

    ''' <summary>Answers the dialogs that open while it lives: message boxes with the button named, other forms by the action given.</summary>
    Private Class Answer
        Implements IDisposable
        ''' <summary>
        ''' Watches for forms while this object lives and hands each one to the callback below; it
        ''' is disposed in Dispose.
        ''' </summary>
        Private ReadOnly d As OnForms
        Private ReadOnly closer As Timer
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>The window's own closer, which answers OK, is paused meanwhile.</summary>
        Public Sub New(w As ProfileWindow, button As String, Optional act As Action(Of Form) = Nothing)
            ' Kept so that Dispose restarts the same timer that is stopped here.
            closer = w.MessagesTimer
            closer.Stop()
            d = New OnForms(Sub(f)
                                If f.GetType().Name = "MessageBoxForm" Then
                                    ' The box's message is read by reflection from the private
                                    ' field msgbox_text.
                                    Dim txt = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                    ' Mnemonic ampersands are stripped, so a button shown as
                                    ' "&Yes" matches "Yes".
                                    Dim b = f.Controls.OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
                                    ' A box without the named button is left open and its text is
                                    ' not recorded, so Texts lists only the boxes this object
                                    ' answered.
                                    If b Is Nothing Then Return
                                    Texts.Add(txt)
                                    b.PerformClick()
                                ElseIf act IsNot Nothing Then
                                    ' Forms other than message boxes reach the action only when
                                    ' one was given; otherwise they are ignored.
                                    act(f)
                                End If
                            End Sub)
        End Sub
        ''' <summary>
        ''' The watcher is disposed before the closer restarts, so boxes that open later are
        ''' answered OK by the window again.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            d.Dispose()
            closer.Start()
        End Sub
    End Class

    ''' <summary>
    ''' Follows the block's first and next entity handles until a handle of 0, returning every
    ''' entity in drawing order.
    ''' </summary>
    Private Shared Function Ents() As List(Of Integer)
        Dim l As New List(Of Integer)
        Dim h = Lcad.BlockGetFirstEnt(Global.GUI.GUIcommon.hBLock)
        While h <> 0
            l.Add(h) : h = Lcad.BlockGetNextEnt(Global.GUI.GUIcommon.hBLock, h)
        End While
        Return l
    End Function

    Private Shared Function Ids() As String()
        ' Pole ids in the table's row order, which the tests compare with an ordered array.
        Return dt_profpoles.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("id"))).ToArray
    End Function

    ''' <summary>Runs what starts a save (written on its own thread) and waits until it is written.</summary>
    Private Shared Sub Saves(start As Action)
        Dim saved As Boolean
        ' The handler only sets a local flag, and it is added before start() so that a save
        ' finishing quickly is still seen.
        Dim h As modOpenandSave.FileHasBeenSavedEventHandler = Sub() saved = True
        AddHandler modOpenandSave.FileHasBeenSaved, h
        start()
        ProfileWindow.WaitFor(Function() saved)
        ' Removed so that later saves do not touch this call's flag; the assert fails if WaitFor
        ' returned before the event was raised.
        RemoveHandler modOpenandSave.FileHasBeenSaved, h
        Assert.True(saved)
    End Sub

    <Fact>
    Public Sub NewProfileAsksThenTakesTitleAndGroundKind()
        Using w As New ProfileWindow
            ' Yes answers the clear question; the new-profile form gets its title in its first
            ' text box and then OK.
            Using a As New Answer(w, "Yes", Sub(f)
                                                If TypeOf f Is Profile.frmNewProf Then
                                                    f.Controls.OfType(Of TextBox).First.Text = "Line A"
                                                    f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                                End If
                                            End Sub)
                w.Click("NewToolStripMenuItem")
                Assert.Equal({"Are you sure you want to clear the profile?"}, a.Texts)
            End Using
            Assert.Equal("Line A", ProjTitle)
            ' The stored ground kind is cast to the enum so it compares with
            ' GroundType.ChainageLevel.
            Assert.Equal(clsProfileCommon.GroundType.ChainageLevel, CType(clsProfileCommon.ProfileCommon.gndType, clsProfileCommon.GroundType))
            Assert.Empty(Ids)
            ' The empty ground: level 0 from chainage 0 to 200, in the profile's table and drawn alone
            ' on the ground layer.
            Assert.Equal({0.0F, 200.0F}, dt_ground.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("chainage"))))
            Dim hb = Global.GUI.GUIcommon.hBLock
            Dim gnd = Ents().Where(Function(e) Lcad.PropGetHandle(e, Lcad.acProp.LC_ENT_PROP_HND_LAYER) = Global.GUI.GUIcommon.lgnd).ToList
            Assert.Single(gnd)
            ' Everything except the single ground-layer entity is erased before the block's four
            ' float properties are read.
            For Each e In Ents().Except(gnd)
                Lcad.EntErase(e, 1)
            Next
            Assert.Equal({0.0, 0.0, 200.0, 0.0}, {4831, 4832, 4833, 4834}.Select(Function(i) Lcad.PropGetFloat(hb, i)))
            ' No message box was left for the window's own closer to answer.
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub OpensThroughDialogAndRecentList()
        Using w As New ProfileWindow
            ' A temporary old-format file with poles A1 and A2 and ground levels 50 and 54.
            Dim v6 = OldFile()
            ' File > Open asks to save the profile open (No), clears it and opens the old file picked.
            Using a As New Answer(w, "No"), d As New FileDialogAnswer(v6)
                w.Click("OpenToolStripMenuItem")
                Assert.Equal({"Do you want to save this profile?"}, a.Texts)
            End Using
            ' The picked file replaced the profile, so only its two poles remain.
            Assert.Equal({"A1", "A2"}, Ids)
            Assert.Equal({50.0F, 54.0F}, dt_ground.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("level"))))
            ' The title uses the opened file's name without its extension.
            Assert.Equal("Profile module :: profilefilejobs", w.Form.Text)
            ' Both files are in the recent list, the last opened first; picking the other opens it again.
            Dim mru = w.Form.FileToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(i) i.Tag IsNot Nothing).ToList
            ' The file just opened comes first, and the window's own file is second.
            Assert.Equal({v6, w.File}, mru.Take(2).Select(Function(i) CStr(i.Tag)))
            Using a As New Answer(w, "No")
                mru(1).PerformClick()
                ' Lets the reopen finish before the tables are checked.
                Application.DoEvents()
            End Using
            Assert.Equal({"P1", "P2", "P3"}, Ids)
            Assert.Equal(6, Profile.Common_Variables.CCTSegs.Count)
            Assert.Equal("Profile module :: profilewindow", w.Form.Text)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub SharedProfileImportedIsDrawnAndTitled()
        Using w As New ProfileWindow
            ' A shared zip holds the profile named after its title, as Share writes it.
            Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "profilefilejobs-share")
            IO.Directory.CreateDirectory(dir)
            ' Overwrite is allowed so that a rerun can copy over an earlier run's file.
            IO.File.Copy(w.File, IO.Path.Combine(dir, "Line B.pnwx"), True)
            ' An earlier zip is removed because CreateFromDirectory throws when the target exists;
            ' deleting a missing file does not throw.
            IO.File.Delete(dir & ".zip")
            IO.Compression.ZipFile.CreateFromDirectory(dir, dir & ".zip")
            ' Imported into the window emptied as File > New leaves it.
            w.Form.ClearTheLot()
            Using New FileDialogAnswer(dir & ".zip")
                w.Click("ImportToolStripMenuItem")
            End Using
            ' The title comes from the profile file inside the zip, "Line B", not from the zip's
            ' name.
            Assert.Equal("Profile module :: Line B", w.Form.Text)
            Assert.Equal(6, Profile.Common_Variables.CCTSegs.Count)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    ''' <summary>An old (v6) profile file: section ground, two poles.</summary>
    Private Shared Function OldFile() As String
        Dim pnw = IO.Path.Combine(IO.Path.GetTempPath, "profilefilejobs.pnw")
        ' The counts under [general] match the sections that follow: two ground rows and two
        ' poles.
        Dim lines As New List(Of String) From {"[general]", "type=profile", "ground=2", "proftype=2", "poles=2", "ccts=0", "cond=0", "struc=0", "[ground]",
            "1=0,0,0,50,6,7,300,400,start", "2=80,0,80,54,6,7,380,400,end", "[poles]"}
        ' Each tuple is (index, id, chainage).
        For Each p In {(0, "A1", 0), (1, "A2", 80)}
            ' Each pole has its own block of 22 numbered keys: A1 uses keys 1 to 22 and A2 uses 23
            ' to 44, so A2's key 24 holds 80 and key 28 holds 380. Only some keys in each block
            ' are written.
            Dim k = p.Item1 * 22
            lines.AddRange({$"{k + 1}={p.Item2}", $"{k + 2}={p.Item3}", $"{k + 3}=10.65", $"{k + 4}=12.5", $"{k + 5}=1.85", $"{k + 6}={300 + p.Item3}", $"{k + 7}=400", $"{k + 8}=none", $"{k + 12}=260", $"{k + 14}=0"})
        Next
        IO.File.WriteAllLines(pnw, lines)
        Return pnw
    End Function

    <Fact>
    Public Sub DroppedOldFileOpens()
        Using w As New ProfileWindow
            Dim data As New DataObject(DataFormats.FileDrop, New String() {OldFile()})
            ' OnDragDrop is protected, so it is invoked by reflection with a drop that carries one
            ' path.
            GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Form, {New DragEventArgs(data, 0, 10, 10, DragDropEffects.All, DragDropEffects.All)})
            Application.DoEvents()
            Assert.Equal({"A1", "A2"}, Ids)
            ' The second pole's distance, 80, comes from key 24 of the old file.
            Assert.Equal(80.0F, CSng(dt_profpoles.Rows(1)("distance")))
            Assert.Equal(80.0F, CSng(dt_ground.Rows(1)("chainage")))
            Assert.Equal("Profile module :: profilefilejobs", w.Form.Text)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub RemarksAndInformationAreSavedAndAutosaved()
        Using w As New ProfileWindow
            Using a As New Answer(w, "OK", Sub(f)
                                              If TypeOf f Is Profile.frmText1 Then
                                                  CType(f, Profile.frmText1).TextBox1.Text = "Crossing at P2"
                                                  f.Controls.OfType(Of Button).First.PerformClick()
                                              End If
                                          End Sub)
                w.Click("RemarksToolStripMenuItem")
                w.Click("ProjectInformationToolStripMenuItem")
                ' The remarks form is not a message box, so only the information box is recorded.
                Assert.Single(a.Texts)
                Assert.StartsWith("Project Information:" & vbNewLine & "Author:", a.Texts(0))
                Assert.EndsWith("Poles:  3" & vbNewLine & "Circuit Segments:  1" & vbNewLine & "Ground elements:  3", a.Texts(0))
            End Using
            ' File > Save writes the remarks to the file open.
            IO.File.Delete(w.File)
            ' The file is deleted first, so the remarks found afterwards must come from this save.
            Saves(Sub() w.Click("SaveToolStripMenuItem"))
            Assert.Contains("remarks=""Crossing at P2""", IO.File.ReadAllText(w.File))
            ' The backup timer runs every 10 minutes (the option's default) and saves a copy to a new temporary file.
            Assert.True(w.Form.timBackup.Enabled)
            ' 600000 ms is 10 minutes.
            Assert.Equal(600000, w.Form.timBackup.Interval)
            ' Setting a 100 ms interval makes the backup tick almost at once, and Saves waits for
            ' the copy it writes.
            Saves(Sub() w.Form.timBackup.Interval = 100)
            ' Stopped so that no further backups overwrite the checked file.
            w.Form.timBackup.Stop()
            Assert.EndsWith(".pnwx", FileNameToSaveTo)
            Assert.Contains("Crossing at P2", IO.File.ReadAllText(FileNameToSaveTo))
            ' The backup leaves the name of the open file unchanged.
            Assert.Equal(w.File, SavedFileName)
            ' Save As writes the file named in the dialog, which becomes the one open.
            Dim saveAs = IO.Path.Combine(IO.Path.GetTempPath, "profilefilejobs-saveas.pnwx")
            ' Removed so that the contents checked below come from this Save As.
            IO.File.Delete(saveAs)
            Using New FileDialogAnswer(saveAs)
                Saves(Sub() w.Click("SaveAsToolStripMenuItem"))
            End Using
            Assert.Contains("Crossing at P2", IO.File.ReadAllText(saveAs))
            Assert.Equal(saveAs, SavedFileName)
            ' The title follows the name chosen in the dialog.
            Assert.Equal("Profile module :: profilefilejobs-saveas", w.Form.Text)
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub
End Class
