Imports PnWModel
Imports TipLoadModele

''' <summary>
''' The model set up as the program's start leaves it, and the tipload window (TipLoadModele) on it.
''' </summary>
Friend Module TipSetup
    Public Function Window() As frmTipLoad
        ModelSetup.Api()
        BririRex.clsBririRex.Metric = clspnwmodel.Metric
        clspnwmodel.CommonInfo("version") = "7.2"
        clspnwmodel.CommonInfo("version_full") = "7.2.1"
        ' The serial the licence check reads, which the reports print in their footers (PNWCommon.Util's too).
        clsGlobalProperties.LicenceFileValues("serial") = "TEST-1"
        Dim f As New frmTipLoad
        f.Show()
        Return f
    End Function

    ''' <summary>A 12.5/8 pole (10.65 m above ground) and two circuits of three AAAC at 5 kN, attached at 10.5 m.</summary>
    Public Sub Fill(f As frmTipLoad, ParamArray angles() As Single)
        f.txtID.Text = "P1"
        f.cmbPoles.Text = "12.5/8"
        f.txtLength.Text = "12.5" : f.txtSunk.Text = "1.85" : f.txtHt.Text = "10.65" : f.txtAveDiam.Text = "260"
        For Each a In angles
            Dim r = modMiscTipLd.dt_Tip.NewRow
            r("Circuit ID") = "C" & a : r("Angle") = a : r("Conductor") = "AAAC7/4.50" : r("Num Conductors") = 3
            r("Attach Ht") = 10.5 : r("tenstype") = "Tension" : r("tensvalue") = 5
            modMiscTipLd.dt_Tip.Rows.Add(r)
        Next
    End Sub

    Public Function Result(loadcase As String) As Dictionary(Of String, Object)
        Return modMiscTipLd.dictResults(loadcase)
    End Function
End Module

Public Class TipLoadWindowTests
    Private Const Aaac As String = "AAAC7/4.50"

    <Fact>
    Public Sub TwoCircuitsWithStaysAndPlant()
        Using closer As New ModalCloser, f = TipSetup.Window()
            ' No circuits: the window shows the code's result, no load without wind and the wind
            ' on the pole alone in the wind cases.
            f.btnCalc.PerformClick()
            Assert.Contains("<B>Sustained load Load: </b>0 kN<br>", f.HtmlPanel1.Text)
            Assert.True(CSng(Result("Maximum wind")("load")) > 0)

            TipSetup.Fill(f, 0, 90)
            f.btnCalc.PerformClick()
            ' Sustained load (5 °C, no wind, tension factor 1.1): each circuit 3 × T(5 °C) × 1.1 ×
            ' 10.5 / 10.65 m, the two at right angles.
            Dim t5 = ModelSetup.Api.ActTensCalc(5, 100, 5, Aaac, 0, 100)
            Dim one = 3 * t5 * 1.1 * 10.5 / 10.65
            Dim r = Result("Sustained load")
            Assert.Equal(Math.Sqrt(2) * one, CSng(r("load")), 1)
            Assert.Equal(45.0F, CSng(r("direction")))
            ' Strength class 2 takes the 12.5/8's no-wind limit, 5 kN.
            Assert.Equal(5.0F, CSng(r("polecapacity")))
            Assert.Equal("FAIL (combined)", r("result"))
            Assert.Contains("<B>Sustained load Load: </b>" & r("load").ToString & " kN @ 45°", f.HtmlPanel1.Text)
            ' Maximum wind: ultimate limit 20 kN × reduction factor 0.6; wind worst from 180°.
            r = Result("Maximum wind")
            Assert.Equal(12.0F, CSng(r("polecapacity")))
            Assert.Equal(180, CInt(r("worst dir")))
            Assert.NotEqual(45.0F, CSng(r("direction")))

            ' A stay at 180° takes the 0° circuit: 20.1 kN / cos 45° × 10.65 / 10.3 m in the stay.
            f.chkStay.Checked = True : f.txtStDir.Text = "180" : f.txtStGnd.Text = "45" : f.txtStHt.Text = "10.3" : f.cmbStay1.Text = "STAY1"
            f.btnCalc.PerformClick()
            r = Result("Sustained load")
            Assert.Equal(one, CSng(r("load")), 1)
            Assert.Equal(90.0F, CSng(r("direction")))
            Assert.StartsWith("Stay @ 180°: " & Math.Round(one / Math.Cos(Math.PI / 4) * 10.65 / 10.3, 1), CStr(r("stayloads")))

            ' A second stay at 270° takes the other circuit: nothing is left on the pole.
            f.chkSt2.Checked = True : f.txtStDir2.Text = "270" : f.txtStGnd2.Text = "45" : f.txtStHt2.Text = "10.3" : f.cmbStay2.Text = "STAY1"
            f.btnCalc.PerformClick()
            r = Result("Sustained load")
            Assert.Equal(0.0F, CSng(r("load")))
            Assert.Contains("Stay @ 270°", CStr(r("stayloads")))
            Assert.Equal("PASS (combined)", r("result"))

            ' The 550 kg TX100 at 7 m adds at least its weight to the vertical load.
            f.chkStay.Checked = False : f.chkSt2.Checked = False
            f.btnCalc.PerformClick()
            Dim vert = CSng(Result("Sustained load")("vert"))
            f.chkPlant.Checked = True : f.cmbPlant.Text = "TX100" : f.txtPlantAtt.Text = "7" : f.txtPlantDir.Text = "0"
            f.btnCalc.PerformClick()
            Assert.True(CSng(Result("Sustained load")("vert")) - vert > 550 * 9.80665 / 1000)
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub OpenMergeSaveAndSaveToProfile()
        ' An old (v6) project in the numbered layout: 33 keys a cable; a circuit, then a stay.
        Dim v6 = IO.Path.GetTempFileName & ".pnw"
        IO.File.WriteAllLines(v6, {"[general]", "version=6.13", "limitstate=no", "[misc]", "1=OLD1", "2=11", "3=9.3", "4=1.7",
            "5=225", "7=2", "struct=11/6", "[tip]", "1=Y", "4=A", "5=30", "6=N", "7=" & Aaac, "8=3", "9=9", "11=80", "14=80",
            "18=20", "29=0", "34=Y", "38=210", "39=Y", "41=45", "42=8.8"})
        Dim pnwx = IO.Path.GetTempFileName & ".pnwx"
        Using closer As New ModalCloser, f = TipSetup.Window()
            f.OpenTiploadFile(v6)
            Assert.Equal("OLD1", f.txtID.Text)
            Assert.Equal("11/6", f.cmbPoles.Text)
            Assert.True(f.chkStay.Checked)
            Assert.Equal("210", f.txtStDir.Text)
            Dim row = modMiscTipLd.dt_Tip.Rows.Cast(Of DataRow).Single
            Assert.Equal("A", row("Circuit ID"))
            Assert.Equal("%CBL", row("tenstype"))
            Assert.Equal(20.0F, CSng(row("tensvalue")))
            GetType(frmTipLoad).GetMethod("SavetoXML", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {pnwx})
            Assert.Empty(closer.Titles)
        End Using
        Using closer As New ModalCloser, f = TipSetup.Window()
            f.OpenTiploadFile(pnwx)
            Assert.Equal("OLD1", f.txtID.Text)
            Assert.Equal("9.3", f.txtHt.Text)
            Assert.True(f.chkStay.Checked)
            Assert.Equal(1, modMiscTipLd.dt_Tip.Rows.Count)
            ' A merge adds the file's circuits and keeps the pole.
            f.txtID.Text = "MERGED"
            f.OpenTiploadFile(pnwx, True)
            Assert.Equal(2, modMiscTipLd.dt_Tip.Rows.Count)
            Assert.Equal("MERGED", f.txtID.Text)
            Assert.Empty(closer.Titles)
        End Using
        ' From the profile: the project comes in as a stream and goes back when the menu item is clicked.
        Using closer As New ModalCloser, f = TipSetup.Window()
            f.OpenedFromProfilePoles = True
            f.OpenTiploadFile(New IO.MemoryStream(IO.File.ReadAllBytes(pnwx)), False)
            f.txtHt.Text = "9.5"
            f.SaveDataToProfileToolStripMenuItem.PerformClick()
            Assert.True(f.UserClickedSaveDataToProfiler)
            Assert.False(f.Visible)
            Dim back As New Xml.XmlDocument
            f.SavedStream.Position = 0
            back.Load(f.SavedStream)
            Assert.Equal("9.5", back.DocumentElement.GetAttribute("ht"))
            Assert.Equal("A", back.SelectSingleNode("/tipload_project/ccts/cct/Circuit_ID").InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub WindAnglesAndCircuitsFromExcel()
        Dim xlsx = IO.Path.GetTempFileName & ".xlsx"
        Dim x As New ExcelWrapper.ExcelFile(xlsx)
        Dim sheet As New ExcelWrapper.WBSheet("circuits")
        x.AddSheet(sheet)
        sheet.AddRow(0, {"Circuit ID", "Angle", "Conductor", "Num Conductors", "Attach Ht", "tenstype", "tensvalue"}, True, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
        sheet.AddRow(1, {"X1", 0, Aaac, 3, 10.5, "Tension", 5}, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
        sheet.AddRow(2, {"X2", 90, Aaac, 3, 10.5, "Tension", 5}, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
        x.Save()
        Using closer As New ModalCloser, f = TipSetup.Window()
            TipSetup.Fill(f)
            f.ImportCircuitsFromExcel(xlsx)
            Assert.Equal({"X1", "X2"}, modMiscTipLd.dt_Tip.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Circuit ID"))))
            Assert.Equal(90.0F, CSng(modMiscTipLd.dt_Tip.Rows(1)("Angle")))
            f.btnCalc.PerformClick()
            f.WindAnglesToolStripMenuItem.PerformClick()
            Dim angles As DataTable = f.OwnedForms.Last.Controls.OfType(Of DataGridView).Single.DataSource
            ' One row a load case: no wind direction for the sustained load.
            Assert.Equal({"Sustained load", "N/A"}, {CStr(angles.Rows(0)(0)), CStr(angles.Rows(0)(1))})
            Assert.Equal({"Maximum wind", "180"}, {CStr(angles.Rows(1)(0)), CStr(angles.Rows(1)(1))})
            f.FullReportToolStripMenuItem1.PerformClick()
            Dim full As DataTable = f.OwnedForms.Last.Controls.OfType(Of DataGridView).Single.DataSource
            ' tiploads/step is 10°: one row without wind, 36 for each wind case.
            Assert.Equal(1 + 36 + 36, full.Rows.Count)
            Assert.Equal(Result("Sustained load")("load").ToString, full.Rows(0)("Tipload"))
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    ' With tiploads/step 1 the full report lists every degree, and 359° carries its loads too.
    <Fact>
    Public Sub FullReportAtOneDegreeStepFillsAngle359()
        Using closer As New ModalCloser, f = TipSetup.Window()
            clspnwmodel.SetPnWOpt("tiploads", "step", "1")
            PnWModel.modCommonAPI_model.ReloadAndResetOptions()
            Try
                TipSetup.Fill(f, 0, 90)
                f.btnCalc.PerformClick()
                f.FullReportToolStripMenuItem1.PerformClick()
                Dim full As DataTable = f.OwnedForms.Last.Controls.OfType(Of DataGridView).Single.DataSource
                Assert.Equal(1 + 360 + 360, full.Rows.Count)
                ' Maximum wind from 359° is within a whisker of its load from 0° (37 kN).
                Assert.Equal({"Maximum wind", "359"}, {CStr(full.Rows(360)(0)), CStr(full.Rows(360)(1))})
                Dim at0 = CDbl(full.Rows(1)("Tipload"))
                Assert.InRange(CDbl(full.Rows(360)("Tipload")), at0 - 0.5, at0 + 0.5)
                Assert.Empty(closer.Titles)
            Finally
                clspnwmodel.SetPnWOpt("tiploads", "step", "10")
                PnWModel.modCommonAPI_model.ReloadAndResetOptions()
            End Try
        End Using
    End Sub

    ' Saving again after a circuit is deleted writes the project without it.
    <Fact>
    Public Sub SaveAfterACircuitIsDeletedLeavesItOut()
        Dim pnwx = IO.Path.GetTempFileName & ".pnwx"
        Dim save = GetType(frmTipLoad).GetMethod("SavetoXML", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using closer As New ModalCloser, f = TipSetup.Window()
            TipSetup.Fill(f, 0, 90)
            save.Invoke(f, {pnwx})
            Dim saved = IO.File.ReadAllText(pnwx)
            Assert.Contains("<Circuit_ID>C90</Circuit_ID>", saved)
            ' The Delete key on the first circuit's row.
            f.dgCcts.Rows(0).Selected = True
            GetType(DataGridView).GetMethod("ProcessDeleteKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.dgCcts, {Keys.Delete})
            save.Invoke(f, {pnwx})
            ' The delete's own question, then no message from the save.
            Assert.Equal({"Delete row"}, closer.Titles)
            saved = IO.File.ReadAllText(pnwx)
            Assert.DoesNotContain("<Circuit_ID>C0</Circuit_ID>", saved)
            Assert.Contains("<Circuit_ID>C90</Circuit_ID>", saved)
        End Using
    End Sub

    ' The delete's question answered No keeps the saved circuit, with the edit made since.
    <Fact>
    Public Sub DeleteAnsweredNoKeepsTheCircuit()
        Dim titles As New List(Of String)
        Using no As New Timer With {.Interval = 100}, f = TipSetup.Window()
            AddHandler no.Tick, Sub()
                                    For Each b In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                        titles.Add(b.Text) : b.DialogResult = DialogResult.No : b.Close()
                                    Next
                                End Sub
            no.Start()
            TipSetup.Fill(f, 0, 90)
            GetType(frmTipLoad).GetMethod("SavetoXML", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {IO.Path.GetTempFileName & ".pnwx"})
            modMiscTipLd.dt_Tip.Rows(0)("tensvalue") = 6
            f.dgCcts.Rows(0).Selected = True
            GetType(DataGridView).GetMethod("ProcessDeleteKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.dgCcts, {Keys.Delete})
            Assert.Equal("Delete row", titles(0))
            Dim kept = modMiscTipLd.dt_Tip.Select("[Circuit ID] IS NOT NULL")
            Assert.Equal({"C0", "C90"}, kept.Select(Function(r) CStr(r("Circuit ID"))))
            Assert.Equal(6.0F, CSng(kept(0)("tensvalue")))
        End Using
    End Sub

    <Fact>
    Public Sub PdfReportsAreWritten()
        Dim pdf1 = IO.Path.GetTempFileName & ".pdf", pdf2 = IO.Path.GetTempFileName & ".pdf"
        Using closer As New ModalCloser, f = TipSetup.Window()
            TipSetup.Fill(f, 0, 90)
            f.btnCalc.PerformClick()
            ' The window's report (a silent run does not open it).
            f.RunSilent = True
            modMiscTipLd.Printout(f, pdf1)
            ' The model's report.
            Dim m As New TiploadModel.clsTiploadModel(ModelSetup.Api)
            m.dt_Tip.Merge(modMiscTipLd.dt_Tip)
            m.TiploadPoleObject.ID = "P1" : m.TiploadPoleObject.Height = 10.65 : m.TiploadPoleObject.Length = 12.5
            m.TiploadPoleObject.Sinking = 1.85 : m.TiploadPoleObject.PoleType = "12.5/8" : m.TiploadPoleObject.Round = True
            m.CalcTiploadForAllCases()
            Dim rep As New TiploadModel.clsPDFReport(m, ModelSetup.Api) With {.PDFFilename = pdf2}
            Assert.True(rep.GeneratePDFReport())
            Assert.Empty(closer.Titles)
        End Using
        For Each pdf In {pdf1, pdf2}
            Dim p = Process.Start(New ProcessStartInfo("pdftoppm", "-png -r 30 " & pdf & " " & pdf) With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Assert.True(IO.File.Exists(pdf & "-1.png"))
        Next
    End Sub

    <Fact>
    Public Sub BatchOfThreePoles()
        ' Pole rows: ID, length, sunk, height, diameter, number of rows that follow. Circuit rows:
        ' ID, angle, "N", conductor, number, attach height, span, MES, and field measurements
        ' (pole heights 10 and 10, 8 m measured 50 m out: 2 m of sag). A row without "N" is a stay.
        Dim xlsx = IO.Path.GetTempFileName & ".xlsx", pdf = IO.Path.GetTempFileName & ".pdf"
        Dim x As New ExcelWrapper.ExcelFile(xlsx, False)
        Dim sheet As New ExcelWrapper.WBSheet("poles")
        x.AddSheet(sheet)
        Dim n = 0
        Dim cct = Function(id As String, angle As Integer) New Object() {id, angle, "N", Aaac, 3, 10.5, 100, 100, "", "", "", "", 15, "", 10, 10, 8, 50}
        For Each row In {New Object() {"B1", 12.5, 1.85, 10.65, 260, 2}, cct("a", 0), cct("b", 90),
                         New Object() {"B2", 12.5, 1.85, 10.65, 260, 2}, cct("a", 0), New Object() {"s", 180, "S", "", 45, 10.3},
                         New Object() {"B3", 11, 1.7, 9.3, 225, 1}, cct("a", 45)}
            sheet.AddRow(n, row, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
            n += 1
        Next
        x.Save()
        ModelSetup.Api()
        Using closer As New ModalCloser, f As New batchtipload.frmBatchTip(ModelSetup.Api)
            f.Show()
            f.txtFile.Text = xlsx
            f.txtSave.Text = pdf
            f.btnGo.PerformClick()
            Assert.Contains("Batch tiploads", closer.Titles)
            Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table = GetType(batchtipload.frmBatchTip).GetField("tbl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
            Assert.Equal(3, tbl.Rows.Count)
            Dim text = Function(i As Integer, c As Integer) String.Concat(CType(tbl.Rows(i).Cells(c).Elements(0), MigraDoc.DocumentObjectModel.Paragraph).Elements.OfType(Of MigraDoc.DocumentObjectModel.Text).Select(Function(t) t.Content))
            Assert.Equal({"B1", "B2", "B3"}, {text(0, 0), text(1, 0), text(2, 0)})
            ' The stayed pole reports its stay; each pole has a result for each load case.
            Assert.Contains("Stay @ 180°", text(1, 1))
            Assert.Contains("Maximum wind Load:", text(2, 1))
            Assert.True(IO.File.Exists(pdf))
        End Using
    End Sub
End Class
