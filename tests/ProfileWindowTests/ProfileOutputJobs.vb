''' <summary>
''' frmProfile's outputs (the PDF report, the Excel schedules, the DXF export, the plan view's DXF) and
''' its ground import through the import_*.dll plug-ins beside the program.
''' </summary>
Public Class ProfileOutputJobs
    Implements IDisposable
    ' The report details chosen here are saved in the options file; it is put back after each test.
    Private ReadOnly optionsIni As String
    ''' <summary>
    ''' Holds the options file's text from before the test, or Nothing when no file existed, so
    ''' Dispose can tell whether to restore the file or delete it.
    ''' </summary>
    Private ReadOnly options As String

    ''' <summary>
    ''' The setup call runs first, and only then is the options path read from CommonInfo. xUnit
    ''' builds a new instance for each test, so every test takes its own snapshot.
    ''' </summary>
    Public Sub New()
        ModelSetup.Api()
        optionsIni = CStr(PnWModel.clspnwmodel.CommonInfo("optionsinipath"))
        options = If(IO.File.Exists(optionsIni), IO.File.ReadAllText(optionsIni), Nothing)
    End Sub

    ''' <summary>
    ''' Rewrites the options file with the saved text, or deletes it when none existed before. This
    ''' keeps report details chosen in one test out of the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If options Is Nothing Then IO.File.Delete(optionsIni) Else IO.File.WriteAllText(optionsIni, options)
    End Sub

    ''' <summary>
    ''' Returns a path in the temp folder with any earlier file of that name removed. File.Delete
    ''' does nothing for an absent file. Later Exists or read checks can therefore only see what
    ''' this test wrote.
    ''' </summary>
    Private Shared Function Temp(name As String) As String
        Dim f = IO.Path.Combine(IO.Path.GetTempPath, name)
        IO.File.Delete(f)
        Return f
    End Function

    ''' <summary>The report details dialog answered with every detail but the full tipload reports.</summary>
    Private Shared Sub Details(f As Form)
        ' The handler is meant for OnForms, which offers it any form, so it acts only on a visible
        ' frmSpanDetails. The item to untick is found by its text, not a fixed index.
        If TypeOf f Is Profile.frmSpanDetails AndAlso f.Visible Then
            Dim clb = f.Controls.OfType(Of CheckedListBox).First
            clb.SetItemChecked(clb.Items.IndexOf("Full tipload reports"), False)
            ' First throws InvalidOperationException if no button is captioned Continue, which
            ' fails the test at that point.
            f.Controls.OfType(Of Button).First(Function(b) b.Text = "Continue").PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' The report is checked end to end. The written PDF is rasterised by pdftoppm and read by
    ''' pdftotext, so both must be on the PATH.
    ''' </summary>
    <Fact>
    Public Sub PdfReportWithATiploadReportIsWrittenAndRenders()
        ' Every detail, the full tipload report of P2 alone.
        Using w As New ProfileWindow, d As New OnForms(Sub(f)
                                                           ' Unlike Details, this branch keeps the span details
                                                           ' dialog's default ticks, so the full tipload
                                                           ' reports stay included.
                                                           If TypeOf f Is Profile.frmSpanDetails AndAlso f.Visible Then
                                                               f.Controls.OfType(Of Button).First(Function(b) b.Text = "Continue").PerformClick()
                                                           ElseIf TypeOf f Is Profile.frmPolesSelect AndAlso f.Visible Then
                                                               Dim l = CType(f, Profile.frmPolesSelect).CheckedListBox1
                                                               ' Of the sample's three poles, unticking items 0 and
                                                               ' 2 leaves only the second, P2, for the full tipload
                                                               ' report.
                                                               l.SetItemChecked(0, False)
                                                               l.SetItemChecked(2, False)
                                                               CType(f, Profile.frmPolesSelect).Button1.PerformClick()
                                                           End If
                                                       End Sub)
            ' The time is taken before the click so the new report can be picked out by
            ' LastWriteTime. Older .plus.pdf files in the temp folder are skipped.
            Dim before = Now
            w.Click("PDFReportToolStripMenuItem")
            ' The test waits on the module's PDFreportFinished flag before it looks for the file.
            ProfileWindow.WaitFor(Function() Profile.modProfile.PDFreportFinished)
            ' Single throws if no matching PDF, or more than one, was written since before.
            Dim pdf = New IO.DirectoryInfo(IO.Path.GetTempPath).GetFiles("*.plus.pdf").Single(Function(x) x.LastWriteTime >= before).FullName
            ' This path is the output prefix for pdftoppm, which adds a dash and the page number
            ' to each image, hence the report-*.png pattern.
            Dim png = Temp("report")
            ' Page images from earlier runs are removed so the count below covers this render
            ' only.
            For Each f In IO.Directory.GetFiles(IO.Path.GetTempPath, "report-*.png")
                IO.File.Delete(f)
            Next
            ' At 30 dpi the images stay small, which is enough because only their number is
            ' checked. UseShellExecute False runs the program directly, found on the PATH.
            Dim p = Process.Start(New ProcessStartInfo("pdftoppm", $"-png -r 30 ""{pdf}"" ""{png}""") With {.UseShellExecute = False})
            p.WaitForExit()
            ' A non-zero exit code means pdftoppm could not render the PDF.
            Assert.Equal(0, p.ExitCode)
            ' The image page, a page a pole's tip loads, the segments and the circuits; then P2's three-page tipload report.
            Assert.Equal(9, IO.Directory.GetFiles(IO.Path.GetTempPath, "report-*.png").Length)
            ' The poles table lists the poles with their tip loads; the segments section lists its poles.
            Dim txt = Process.Start(New ProcessStartInfo("pdftotext", $"""{pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd
            ' The "-" output argument makes pdftotext write to standard output, which is read in
            ' full above. Plain substrings are then looked for in that text.
            Assert.Contains("ID: P3", txt)
            Assert.Contains("Sustained load Load:", txt)
            Assert.Contains("P1, P2, P3", txt)
            ' Only the opening of the finished file fails here, as no PDF viewer is installed.
            Assert.Equal({"Print report"}, w.Messages.Titles)
        End Using
    End Sub

    ''' <summary>
    ''' Each case clicks one schedule menu item. The save dialog is answered with a file per item,
    ''' and Details answers the span details dialog if it appears.
    ''' </summary>
    <Theory>
    <InlineData("PoleScheduleToolStripMenuItem", "P2")>
    <InlineData("ConductorScheduleToolStripMenuItem", "AAAC7/4.50")>
    <InlineData("PolePositionsToolStripMenuItem", "1100")>
    <InlineData("CircuitDetailsToolStripMenuItem", "AAAC7/4.50")>
    Public Sub ExcelScheduleHasTheProfilesValues(item As String, value As String)
        ' Naming the file after the item gives each theory case its own workbook.
        Dim file = Temp(item & ".xlsx")
        Using w As New ProfileWindow, d As New OnForms(AddressOf Details), a As New FileDialogAnswer(file)
            w.Click(item)
            ' No wait comes before this check, so the workbook must already be written when Click
            ' returns.
            Assert.True(IO.File.Exists(file))
            Using wb = NPOI.SS.UserModel.WorkbookFactory.Create(file)
                ' The cells of every sheet are flattened into their ToString text. A numeric cell
                ' must therefore print exactly as the expected value, e.g. "1100" for a pole
                ' position.
                Dim cells = Enumerable.Range(0, wb.NumberOfSheets).SelectMany(Function(i) wb.GetSheetAt(i).Cast(Of NPOI.SS.UserModel.IRow)).SelectMany(Function(r) r.Cells).Select(Function(c) c.ToString)
                Assert.Contains(value, cells)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The handler answers span details through Details, then types the target path into the DXFout
    ''' form and presses Create CAD file.
    ''' </summary>
    <Fact>
    Public Sub DxfExportHasGroundPolesAndCircuits()
        Dim file = Temp("profile.dxf")
        Using w As New ProfileWindow, d As New OnForms(Sub(f)
                                                           Details(f)
                                                           If TypeOf f Is Profile.DXFout AndAlso f.Visible Then
                                                               ' Find with searchAllChildren True also reaches a
                                                               ' text box inside containers. Indexing (0) throws if
                                                               ' it is missing.
                                                               f.Controls.Find("txtFilename", True)(0).Text = file
                                                               f.Controls.OfType(Of Button).First(Function(b) b.Text = "Create CAD file").PerformClick()
                                                           End If
                                                       End Sub)
            w.Click("ExportToDXFToolStripMenuItem1")
            ' DXF alternates group-code lines and value lines. After ReadAllLines, a layer or text
            ' value is matched as a whole line by Contains.
            Dim dxf = IO.File.ReadAllLines(file)
            For Each layer In {"GROUND", "POLES", "POLE_LABELS", "CCTS"}
                Assert.Contains(layer, dxf)
            Next
            Assert.Contains("P2", dxf)
            ' A DXF file ends with the pair 0 / EOF, so EOF as the last line shows the writer
            ' reached the end.
            Assert.Equal("EOF", dxf.Last)
            ' The export's closing message is recognised by its title, "DXF Export".
            Assert.Contains("DXF Export", w.Messages.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub PlanViewOpensAndExportsItsDxf()
        Dim file = Temp("plan.dxf")
        ' Once the handler has exported and closed the plan view, this flag stops any later pass
        ' from exporting a second time.
        Dim clicked As Boolean
        Using w As New ProfileWindow, a As New FileDialogAnswer(file), d As New OnForms(Sub(f)
                                                                                         If TypeOf f Is clsPlanView.frmPlanView AndAlso f.Visible AndAlso Not clicked Then
                                                                                             clicked = True
                                                                                             f.Controls.OfType(Of Button).First(Function(b) b.Text = "Export to DXF").PerformClick()
                                                                                             f.Close()
                                                                                         End If
                                                                                     End Sub)
            w.Click("PLanViewToolStripMenuItem1")
            Dim dxf = IO.File.ReadAllLines(file)
            ' The segment's layer from the plan view's own layer table, and the ground from its first point.
            Assert.Contains("SS1_CCTS", dxf)
            ' IndexOf gives -1 if no line is GROUND. Skip(-1) then starts at the first line, so
            ' the sequence check below fails.
            Dim g = Array.IndexOf(dxf, "GROUND")
            ' Read as DXF group codes: layer GROUND, then 66/1 (vertices follow), a base point of
            ' 0,0,0 under codes 10/20/30, and then the first VERTEX on GROUND at 10=1000, 20=5000.
            Assert.Equal({"GROUND", " 66", "1", " 10", "0", " 20", "0", " 30", "0", "  0", "VERTEX", "  8", "GROUND", " 10", "1000", " 20", "5000"}, dxf.Skip(g).Take(17))
            Assert.Contains("DXF Export", w.Messages.Titles)
        End Using
    End Sub

    ''' <summary>
    ''' Runs Import ground data file with the plug-in whose description starts with desc, answering its
    ''' file dialog with file and its questions with Yes; returns the messages shown.
    ''' </summary>
    Private Shared Function Import(w As ProfileWindow, desc As String, file As String, Optional act As Action(Of Form) = Nothing) As List(Of String)
        ' Collects the text of each message box in the order shown; the callers compare this list
        ' with Imported.
        Dim texts As New List(Of String)
        ' The window's message timer is stopped for the import and started again after Click, so
        ' the boxes reach this handler and are answered here.
        Dim closer = w.MessagesTimer
        closer.Stop()
        Using a As New FileDialogAnswer(file), d As New OnForms(Sub(f)
                                                                    ' The message box is matched by its type name, and
                                                                    ' its text is read from the non-public field
                                                                    ' msgbox_text by reflection, so this relies on that
                                                                    ' form's fields.
                                                                    If f.GetType().Name = "MessageBoxForm" Then
                                                                        texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                                        ' "&" is stripped because a caption may carry a
                                                                        ' mnemonic marker, e.g. "&Yes". The first button in
                                                                        ' control order whose text is Yes or OK is clicked.
                                                                        f.Controls.OfType(Of Button).First(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                                                                    ElseIf TypeOf f Is Profile.frmGndList AndAlso f.Visible Then
                                                                        Dim l = CType(f, Profile.frmGndList)
                                                                        ' The plug-in is chosen by setting Selectedgnd to
                                                                        ' the first list entry that starts with desc, then
                                                                        ' closing the list. First throws when no description
                                                                        ' matches.
                                                                        l.Selectedgnd = l.ListBox1.Items.Cast(Of String).First(Function(x) x.StartsWith(desc))
                                                                        l.Close()
                                                                    ElseIf act IsNot Nothing Then
                                                                        act(f)
                                                                    End If
                                                                End Sub)
            w.Click("ImportGndDataMenuItem")
        End Using
        closer.Start()
        Return texts
    End Function

    ''' <summary>The messages of an import that went through: the clear question and the advice after.</summary>
    Private Shared ReadOnly Imported As String() = {"Are you sure you want to clear the profile?", "It is recommended that you save this profile then close" & vbCrLf & "and reopen the Profile module before continuing."}

    ''' <summary>
    ''' Returns the column's values as strings in row order. DBNull.ToString gives "", which is how
    ''' empty comments compare.
    ''' </summary>
    Private Shared Function Col(t As DataTable, name As String) As String()
        Return t.Rows.Cast(Of DataRow).Select(Function(r) r(name).ToString).ToArray
    End Function

    ''' <summary>
    ''' The same survey is written with CRLF and with LF line ends, and both must import alike.
    ''' </summary>
    <Theory>
    <InlineData(vbCrLf)>
    <InlineData(vbLf)>
    Public Sub ImportsGroundAndPolesFromASolnotraTextFile(lineEnd As String)
        Dim file = Temp("survey.txt")
        ' Each row steps (30, 40) in plan, which is 50 m, so the chainages are 0, 50, 100 and 150.
        ' Only rows with an ID become poles: T1 at 50 with length 12, and T2 at 150. T2's row
        ' gives only a height of 9, and its length is expected to be 9. "edge" in the fourth field
        ' becomes the ground comment.
        IO.File.WriteAllText(file, String.Join(lineEnd, {"Easting,Northing,Elevation,ID,Height,Length", "1000,5000,100", "1030,5040,101,T1,10.5,12", "1060,5080,99,edge", "1090,5120,98,T2,9"}))
        Using w As New ProfileWindow
            Assert.Equal(Imported, Import(w, "Import Easting/Northing/Elevation/Pole", file))
            Assert.Equal({"0", "50", "100", "150"}, Col(dt_ground, "chainage"))
            Assert.Equal({"", "", "edge", ""}, Col(dt_ground, "comment"))
            Assert.Equal({"T1", "T2"}, Col(dt_profpoles, "id"))
            Assert.Equal({"50", "150"}, Col(dt_profpoles, "distance"))
            Assert.Equal({"12", "9"}, Col(dt_profpoles, "length"))
        End Using
    End Sub

    <Fact>
    Public Sub ImportsGroundAndPolesFromASolnotraDxfFile()
        ' A pole's height is the rise of its vertical line: 111.5 − 101 = 10.5 and 108 − 99 = 9.
        ' The unnamed second pole is expected as Auto2.
        Dim file = Temp("survey.dxf")
        ' Ground points in 3D on pnwground; on pnwpoles a pole 10.5 high at the middle point named by its text, and an unnamed one at the end.
        IO.File.WriteAllLines(file, {"0", "SECTION", "2", "ENTITIES",
                                     "0", "LINE", "8", "pnwground", "10", "1000", "20", "5000", "30", "100", "11", "1030", "21", "5040", "31", "101",
                                     "0", "POINT", "8", "pnwground", "10", "1060", "20", "5080", "30", "99",
                                     "0", "TEXT", "8", "pnwpoles", "10", "1030", "20", "5040", "30", "101", "40", "2", "1", "Q1",
                                     "0", "LINE", "8", "pnwpoles", "10", "1030", "20", "5040", "30", "101", "11", "1030", "21", "5040", "31", "111.5",
                                     "0", "LINE", "8", "pnwpoles", "10", "1060", "20", "5080", "30", "99", "11", "1060", "21", "5080", "31", "108",
                                     "0", "ENDSEC", "0", "EOF"})
        ' The plan steps are again (30, 40), so the chainages are 0, 50 and 100, and the levels
        ' are the points' 30 values.
        Using w As New ProfileWindow
            Assert.Equal(Imported, Import(w, "Import Easting/Northing/Elevation/Pole", file))
            Assert.Equal({"0", "50", "100"}, Col(dt_ground, "chainage"))
            Assert.Equal({"100", "101", "99"}, Col(dt_ground, "level"))
            Assert.Equal({"Q1", "Auto2"}, Col(dt_profpoles, "id"))
            Assert.Equal({"50", "100"}, Col(dt_profpoles, "distance"))
            Assert.Equal({"10.5", "9"}, Col(dt_profpoles, "length"))
        End Using
    End Sub

    <Fact>
    Public Sub ImportsGroundPolesConstructionsAndASectionFromASolnotraExcelFile()
        Dim file = Temp("survey.xlsx")
        Using w As New ProfileWindow
            ' The first entry of the construction database is used, so the imported codes can be
            ' checked against a code that exists.
            Dim con = CStr(Structures.modDBs.ConstrDB(1).code)
            Dim wb As New NPOI.XSSF.UserModel.XSSFWorkbook
            ' groundline: easting, northing, elevation, pole ID, structure, height, length, sunk, construction, its attachment height.
            Fill(wb.CreateSheet("groundline"), {({"1000", "5000", "100", "A1", "12.5/8", "10.5", "12.5", "", con, "10"}),
                                                ({"1060", "5080", "102", "A2", "12.5/8", "10.5", "12.5", "", con, "10"}),
                                                ({"1120", "5160", "98", "A3", "12.5/8", "10.5", "12.5", "", con, "10"})})
            ' segments: conductor, number, %CBL, tension, table, temperatures, pole, construction, attachment height; one pole a row.
            Fill(wb.CreateSheet("segments"), {({ProfileSample.Aaac, "3", "20", "", "", "5,50", "A1", con, "10"}),
                                              ({"", "", "", "", "", "", "A2", con, "10"}),
                                              ({"", "", "", "", "", "", "A3", con, "10"})})
            Using fs As New IO.FileStream(file, IO.FileMode.Create)
                wb.Write(fs)
            End Using
            ' The description here differs from the text and DXF importers' by ", Poles", so First
            ' in Import selects a different plug-in.
            Assert.Equal(Imported, Import(w, "Import Easting/Northing/Elevation, Poles", file))
            ' Each row steps (60, 80), which is 100 m in plan, so the chainages are 0, 100 and
            ' 200.
            Assert.Equal({"0", "100", "200"}, Col(dt_ground, "chainage"))
            Assert.Equal({"A1", "A2", "A3"}, Col(dt_profpoles, "id"))
            Assert.Equal({"SS1"}, Col(dt_segments, "strainsect"))
            Assert.Equal({"A1", "A2", "A3"}, Col(dt_seg_attpt, "id"))
            Assert.Equal({con, con, con}, Col(dt_constr, "code"))
            ' The "include" filter keeps only temperature rows whose include column is true. The
            ' expected 5 and 50 come from the "5,50" cell.
            Assert.Equal({"5", "50"}, Dt_seg_temps.Select("include").Select(Function(r) r("temp").ToString))
        End Using
    End Sub

    ''' <summary>
    ''' Writes each row at its index. An empty string leaves no cell, a string that parses as a
    ''' float becomes a numeric cell, and anything else stays text.
    ''' </summary>
    Private Shared Sub Fill(sh As NPOI.SS.UserModel.ISheet, rows As String()())
        For i = 0 To rows.Length - 1
            Dim r = sh.CreateRow(i)
            For j = 0 To rows(i).Length - 1
                If rows(i)(j) = "" Then Continue For
                Dim d As Double
                ' The invariant culture and NumberStyles.Float (no thousands separator) make
                ' "12.5" numeric on any locale, while "12.5/8" and "5,50" stay text cells.
                If Double.TryParse(rows(i)(j), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then r.CreateCell(j).SetCellValue(d) Else r.CreateCell(j).SetCellValue(rows(i)(j))
            Next
        Next
    End Sub

    <Theory>
    <InlineData("LINE")>
    <InlineData("POLYLINE")>
    Public Sub ImportsGroundAndPolesFromADxfFile(drawn As String)
        Dim file = Temp("ground.dxf")
        ' frmMain keeps its settings in the program's options file in the data folder an install makes.
        Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SylaVia", "polesnwires")
        IO.Directory.CreateDirectory(dir)
        Dim ini = IO.Path.Combine(dir, "options.ini")
        ' The options file under CommonApplicationData is saved here and restored or deleted at
        ' the end of the test.
        Dim saved = If(IO.File.Exists(ini), IO.File.ReadAllText(ini), Nothing)
        ' Ground drawn at 1 unit a metre from (500, 100), as two lines or as a polyline of vertices; poles 10 and 9 high at its ends, the first named by a text before it.
        Dim ground = If(drawn = "LINE", {"0", "LINE", "8", "ground", "10", "500", "20", "100", "11", "600", "21", "102",
                                         "0", "LINE", "8", "ground", "10", "600", "20", "102", "11", "700", "21", "98"},
                                        {"0", "POLYLINE", "8", "ground", "66", "1", "10", "0", "20", "0", "30", "0",
                                         "0", "VERTEX", "8", "ground", "10", "500", "20", "100", "30", "0",
                                         "0", "VERTEX", "8", "ground", "10", "600", "20", "102", "30", "0",
                                         "0", "VERTEX", "8", "ground", "10", "700", "20", "98", "30", "0",
                                         "0", "SEQEND", "8", "ground"})
        IO.File.WriteAllLines(file, {"0", "SECTION", "2", "HEADER", "9", "$ACADVER", "1", "AC1009", "0", "ENDSEC", "0", "SECTION", "2", "ENTITIES"}.Concat(ground).Concat({
                                     "0", "TEXT", "8", "poles", "10", "500", "20", "111", "40", "2", "1", "D1",
                                     "0", "LINE", "8", "poles", "10", "500", "20", "100", "11", "500", "21", "110",
                                     "0", "LINE", "8", "poles", "10", "700", "20", "98", "11", "700", "21", "107",
                                     "0", "ENDSEC", "0", "EOF"}))
        Using w As New ProfileWindow
            ' The handler sets a scale of 1 on X and Y and names the ground and pole layers before
            ' pressing cmdGo.
            Dim texts = Import(w, "Import chainage/level from DXF", file, Sub(f)
                                                                If f.Name = "frmMain" AndAlso f.Visible Then
                                                                    For Each t In {("txtX", "1"), ("txtY", "1"), ("txtLayer", "ground"), ("txtLayer1", "poles")}
                                                                        f.Controls.Find(t.Item1, True)(0).Text = t.Item2
                                                                    Next
                                                                    f.Controls.Find("cmdGo", True).OfType(Of Button).First.PerformClick()
                                                                End If
                                                            End Sub)
            Assert.Equal(Imported, texts)
            ' Chainage is x − 500, so 500, 600 and 700 become 0, 100 and 200. With LINEs, 600 is
            ' both the first line's end and the second's start, hence Distinct.
            Assert.Equal({"0", "100", "200"}, Col(dt_ground, "chainage").Distinct)
            ' Level is y − 100: 100, 102 and 98 give 0, 2 and −2.
            Assert.Equal({"0", "2", "-2"}, Col(dt_ground, "level").Distinct)
            Assert.Equal({"D1", "Auto2"}, Col(dt_profpoles, "id"))
            Assert.Equal({"0", "200"}, Col(dt_profpoles, "distance"))
            ' The pole lines rise from their ground points: 110 − 100 = 10 and 107 − 98 = 9.
            Assert.Equal({"10", "9"}, Col(dt_profpoles, "heightag"))
            ' The layer typed as "ground" is stored upper-case in the options file.
            Assert.Contains("Layer=GROUND", IO.File.ReadAllLines(ini))
        End Using
        ' Runs after the Using block, putting back the options file saved at the start.
        If saved Is Nothing Then IO.File.Delete(ini) Else IO.File.WriteAllText(ini, saved)
    End Sub
End Class
