''' <summary>The profile's data and files (ProfileFunctions, ProfileReporting, the DXF writer), as the profile windows use them.</summary>
Public Class ProfileDataTests

    ''' <summary>
    ''' Gives the pole ids of a table in row order, so one assertion can check both which poles were
    ''' read and their order.
    ''' </summary>
    Private Shared Function Ids(dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("id"))).ToArray
    End Function

    <Fact>
    Public Sub NewProfileSavedAsPnwxAndOpenedAgain()
        ProfileSample.Make()
        ' GetTempFileName creates an empty file, and the appended extension makes a second path
        ' that does not exist yet.
        Dim file = IO.Path.GetTempFileName & ".pnwx"
        Using closer As New ModalCloser
            ProfileSample.Save(file)
            ' Making the sample again and then clearing its three main tables means the values
            ' asserted below can only have come from the saved file.
            ProfileSample.Make()
            dt_profpoles.Clear() : dt_ground.Clear() : dt_segments.Clear()
            modOpenandSave.OpenXMLex(file)
            Assert.Empty(closer.Titles)
        End Using
        Assert.Equal({"P1", "P2", "P3"}, Ids(dt_profpoles))
        ' Row 1 is the sample's ground at chainage 100, which has level 102.
        Assert.Equal(102.0F, CSng(dt_ground.Rows(1)("level")))
        Assert.Equal(ProfileSample.Aaac, dt_segments.Rows(0)("conductor"))
        Assert.Equal(3, dt_seg_attpt.Rows.Count)
        Assert.Equal({"cold", "hot"}, Dt_seg_temps.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("label"))))
        Assert.Equal("Sample", ProjTitle)
    End Sub

    <Fact>
    Public Sub OldV6ProfileFileReadsItsGroundAndPoles()
        ProfileSample.Make()
        Dim pnw = IO.Path.GetTempFileName & ".pnw"
        ' Ground type 2: chainage, level, easting and northing as given. 22 keys a pole.
        Dim lines As New List(Of String) From {"[general]", "type=profile", "ground=2", "proftype=2", "poles=2", "ccts=0", "cond=0", "struc=0", "[ground]",
            "1=0,0,0,50,6,7,300,400,start", "2=80,0,80,54,6,7,380,400,end", "[poles]"}
        ' Each pole takes a block of 22 numbered keys after k, so A1's keys start at 1 and A2's at
        ' 23.
        For Each p In {(0, "A1", 0), (1, "A2", 80)}
            Dim k = p.Item1 * 22
            lines.AddRange({$"{k + 1}={p.Item2}", $"{k + 2}={p.Item3}", $"{k + 3}=10.65", $"{k + 4}=12.5", $"{k + 5}=1.85", $"{k + 6}={300 + p.Item3}", $"{k + 7}=400", $"{k + 8}=none", $"{k + 12}=260", $"{k + 14}=0"})
        Next
        IO.File.WriteAllLines(pnw, lines)
        Using closer As New ModalCloser
            ' It reads the ground, poles and conductors and then says the rest is not read.
            Assert.False(modOpenandSave.v6FileLoaded(pnw))
            Assert.Single(closer.Titles)
        End Using
        Assert.Equal({"A1", "A2"}, Ids(dt_profpoles))
        ' A2's distance of 80 is read from key 24, which is 22 + 2.
        Assert.Equal(80.0F, CSng(dt_profpoles.Rows(1)("distance")))
        Assert.Equal({50.0F, 54.0F}, dt_ground.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("level"))))
    End Sub

    <Fact>
    Public Sub SharedProfileIsZippedAndImportedBack()
        ProfileSample.Make()
        Dim zip As String
        Using closer As New ModalCloser
            modOpenandSave.ShareProfile()
            Assert.Equal({"Share Profile"}, closer.Titles)
            ' ShareProfile puts the zip's path on the clipboard as a file drop, and that is how
            ' the zip is found here.
            zip = CType(Clipboard.GetData(DataFormats.FileDrop), String())(0)
        End Using
        Using z = IO.Compression.ZipFile.OpenRead(zip)
            Assert.Contains("Sample.pnwx", z.Entries.Select(Function(e) e.Name))
        End Using
        ProfileSample.Make()
        dt_profpoles.Clear()
        ' The file dialog that the import opens is answered with the zip's path.
        Using closer As New ModalCloser, answer As New FileDialogAnswer(zip)
            modOpenandSave.ImportAsharedProfile()
            Assert.Empty(closer.Titles)
        End Using
        ' The poles were cleared after Make, so these three can only have come from the imported
        ' zip.
        Assert.Equal({"P1", "P2", "P3"}, Ids(dt_profpoles))
    End Sub

    <Fact>
    Public Sub ExcelSchedulesHoldTheProfilesValues()
        ProfileSample.Make()
        ' Opens a written workbook and returns its first sheet as a table, so cells can be read as
        ' Rows(row)(column).
        Dim sheet = Function(file As String) New ExcelWrapper.ExcelFile(file, False).GetFirstSheet(Nothing)
        ' Four output paths, one for each export below, each given to its own dialog answer.
        Dim files = Enumerable.Range(0, 4).Select(Function(i) IO.Path.GetTempFileName & ".xlsx").ToArray
        Using host As New Form, closer As New ModalCloser
            host.Show()
            ProfileSample.Draw(host)
            ' Three circuits a span: cold, hot and the uplift check, which the reports leave out.
            Assert.Equal(6, CCTsegs.Count)
            Dim rp As New ProfileReporting.Reporting(dt_seg_attpt, dt_profpoles, GroundLine, dt_ground, "S1", ProjTitle)
            Using New FileDialogAnswer(files(0))
                ' Each export opens a save dialog, so each call gets its own FileDialogAnswer and
                ' writes to its own path.
                rp.Conds2Excel(dt_segments, Dt_seg_temps, CCTsegs)
            End Using
            Using New FileDialogAnswer(files(1))
                rp.Poles2Excel(dt_constr)
            End Using
            Using New FileDialogAnswer(files(2))
                rp.PolesPositions2Excel()
            End Using
            ' Every item of the span details window ticked.
            modCommonStuff.DetailstoPrint.AddRange({"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Actual No Wind Tens"})
            Using New FileDialogAnswer(files(3))
                rp.GenerateCCTdetailsExcel(CCTTableinReport.dt.Copy)
            End Using
            ' There is one message for each export, in call order, and the conductor export's
            ' message is also titled Export poles.
            Assert.Equal({"Export poles", "Export poles", "Export pole positions", "Circuits"}, closer.Titles)
        End Using
        Dim conds = sheet(files(0))
        ' Row 1, column 2 of the conductor sheet holds the strain section SS1.
        Assert.Equal("SS1", conds.Rows(1)(2))
        Dim sag = CType(CCTsegs(1), CCTDetails).Sag
        ' The second circuit's sag, rounded to 2 places, must appear in column 13 of some row.
        Assert.Contains(conds.Rows.Cast(Of DataRow), Function(r) r(13).ToString = Math.Round(sag, 2).ToString)
        Assert.Equal({"P1", "P2", "P3"}, sheet(files(1)).Rows.Cast(Of DataRow).Skip(1).Take(3).Select(Function(r) CStr(r(0))))
        ' P2 stands at distance 100 with easting 1000 + 100, and 1100 is found in row 2, column 1
        ' of the positions sheet.
        Assert.Equal("1100", sheet(files(2)).Rows(2)(1).ToString)
        Dim ccts = sheet(files(3))
        ' Four rows: two spans at two temperatures, with the uplift circuits left out as in the
        ' other reports.
        Assert.Equal(4, ccts.Rows.Count)
        Assert.Equal("cold", ccts.Rows(0)(0))
    End Sub

    <Fact>
    Public Sub DxfExportHoldsThePolesAndCircuits()
        ProfileSample.Make()
        Dim dxf = IO.Path.GetTempFileName & ".dxf"
        Using host As New Form, closer As New ModalCloser
            host.Show()
            ProfileSample.Draw(host)
            ' Vs_DXF is the vertical factor for the written coordinates, so a ground level of 100
            ' is written as 500.
            modDXFstuff.DXFFile.Vs_DXF = 5
            Assert.True(modDXFstuff.DXFFile.Create(dxf))
            ' As the profile's export does, the uplift checks are left out.
            For Each c As CCTDetails In CCTsegs
                If Not c.UpliftCheckonly Then c.DrawCCT_DXF()
            Next
            For Each p As PoleDetails In PolesDet
                p.DrawPole_DXF()
            Next
            modDXFstuff.DXFFile.Close()
            Assert.Empty(closer.Titles)
        End Using
        Dim lines = IO.File.ReadAllLines(dxf).Select(Function(l) l.Trim).ToList
        Assert.Equal({"0", "SECTION", "2", "ENTITIES"}, lines.Take(4))
        Assert.Equal("EOF", lines.Last)
        ' Four polylines, one for each circuit drawn: the 6 circuits less the 2 uplift checks.
        Assert.Equal(4, lines.Where(Function(l) l = "POLYLINE").Count)
        ' P1 stands at chainage 0 on ground 100: its line runs from 100 to 110.65 times 5.
        Dim i = lines.FindIndex(Function(l) l = "LINE")
        ' Five lines after LINE come the group codes 10, 20 and 30 for the start and 11 and 21 for
        ' the end: x 0 and y 100 × 5 = 500, then y 110.65 × 5 = 553.25.
        Assert.Equal({"10", "0", "20", "500", "30", "0", "11", "0", "21", "553.25"}, lines.Skip(i + 5).Take(10).ToArray)
        Assert.Contains("P3", lines)
    End Sub

    <Fact>
    Public Sub PolesExportedToExcelAndImportedFromExcelAndXml()
        ProfileSample.Make()
        Dim xlsx = IO.Path.GetTempFileName & ".xlsx", xml = IO.Path.GetTempFileName & ".xml"
        Dim ie As New ImportExportPoles
        ' One answer serves both dialogs, so the export writes the xlsx and the import reads that
        ' same file back.
        Using closer As New ModalCloser, answer As New FileDialogAnswer(xlsx)
            ie.ExportPoles()
            dt_profpoles.Clear()
            ie.ImportPoles()
            Assert.Equal({"Export poles", "Import poles"}, closer.Titles)
        End Using
        Assert.Equal({"P1", "P2", "P3"}, Ids(dt_profpoles))
        Assert.Equal({0.0F, 100.0F, 200.0F}, dt_profpoles.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("distance"))))
        ' P2's easting of 1000 + 100 comes back unchanged after the round trip.
        Assert.Equal(1100.0, CDbl(dt_profpoles.Rows(1)("easting")))
        Dim t As New DataTable("poles")
        For Each c In {"id", "ht", "len", "sunk", "span"}
            t.Columns.Add(c)
        Next
        ' X2's distance, asserted below, equals X1's span of 50, so X1's span is what places X2.
        t.Rows.Add("X1", 9, 11, 1.7, 50) : t.Rows.Add("X2", 9, 11, 1.7, Nothing)
        t.WriteXml(xml)
        dt_profpoles.Clear()
        Using closer As New ModalCloser, answer As New FileDialogAnswer(xml)
            ie.ImportPoles()
        End Using
        Assert.Equal({"X1", "X2"}, Ids(dt_profpoles))
        Assert.Equal(50.0F, CSng(dt_profpoles.Rows(1)("distance")))
    End Sub

    <Fact>
    Public Sub DrawnCircuitsCarryTheirClearanceLoadsAndAPolesTipLoad()
        ProfileSample.Make()
        Dim pdf = IO.Path.GetTempFileName & ".pdf"
        Using host As New Form, closer As New ModalCloser
            host.Show()
            ProfileSample.Draw(host)
            ' The hot circuit of the first span, from P1 to P2.
            Dim hot = CCTsegs.Cast(Of CCTDetails).First(Function(c) c.Label = "hot" AndAlso c.LPole = "P1")
            hot.GetMinimumClearance()
            ' The span from P1 (ground 100) to P2 (ground 102), both attached at 10: the least
            ' clearance lies nearer the lower pole, the sag below it.
            Assert.InRange(hot.MinClearanceXY.Y, 10 - hot.Sag, 10)
            Assert.InRange(hot.MinClearanceXY.X, 1, 50)
            ' The text held for the circuit's handle is split at carriage returns, and its second
            ' line names the segment.
            Assert.Equal("Segment: SS1", collEnt(hot.Handle).Split(Chr(13))(1).Trim)
            ' Three conductors hang on the lower pole with less than half the span's weight.
            Assert.InRange(hot.VtL, 0.01, hot.VtR)
            Assert.True(hot.Blowout > 0)
            ' Row 1 of the poles is P2, the middle pole; its tipload result is checked in three
            ' parts, and the PDF it writes is checked once the window has closed.
            Dim res = modTiploadStuff.GetTiploadResult_New_WPF(dt_profpoles.Rows(1), pdf)
            Assert.Equal(2, tTipTable.Rows.Count)
            Assert.Contains("Load", res.Item1)
            Assert.Contains("<tipload_project", New IO.StreamReader(res.Item2).ReadToEnd)
            Assert.NotEmpty(res.Item3)
            Assert.Empty(closer.Titles)
        End Using
        ' The PDF is written at the path that was passed to the tipload call.
        Assert.True(IO.File.Exists(pdf))
    End Sub
End Class
