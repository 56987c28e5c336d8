' Builds a PDF tip-load report for one pole with MigraDoc, can append an options report using
' PdfSharp, and opens the result unless silent mode is set. The module also holds state shared
' with the form and calculation code: pole and stay records, the circuit table dt_Tip, per-load
' results in dictResults, and kingbolt rows in dtResult filled by CalcKingboltLoads. Printout sets
' theForm, lets AddContent fill the section, renders it, then deletes the logo file AddContent
' wrote. Those tables and dictionaries must be filled before printing. Option Compare Text makes
' the string comparisons below case-insensitive.
Option Compare Text

Imports System.IO
Imports BririRex.clsBririRex
Imports PNWCommon
Imports System.Reflection

Imports structures.modStructures

Module modMiscTipLd

    Friend TipResult As String
    Friend optINI As PNWCommon.IniReader
    ''' <summary>
    ''' When set, stay 1 rows are written into the pole details table.
    ''' </summary>
    Friend bStayed As Boolean

    Friend mOpenedfromProfilePoles As Boolean
    ''' <summary>
    ''' When set, the options report is never appended to the printout.
    ''' </summary>
    Friend mTipReportsfromProfile As Boolean
    ''' <summary>
    ''' Silent mode still writes the PDF but skips the form screenshot and does not open the file.
    ''' </summary>
    Friend mRunTipSilent As Boolean

    Friend api As New clsBririRex
    Private theForm As frmTipLoad
    Private logoFile As String

    ''' <summary>
    ''' Stay record printed in the pole details: AttHt with the length unit, Gnd and Dir with a
    ''' degree sign, and Wire as "Code" only when it is not empty.
    ''' </summary>
    Public Structure aStay
        Friend AttHt As Single
        Friend Gnd As Single
        Friend Dir As Single
        Friend Wire As String
    End Structure

    Friend Polea As PoleData
    Friend dt_Tip As New DataTable
    Friend Stay1 As aStay
    Friend Stay2 As aStay

    ''' <summary>
    ''' Number of load columns in the pole loadings table; each dictResults entry i writes to column
    ''' i+1, so dictResults should not hold more entries than this.
    ''' </summary>
    Friend LoadsTicked As Short
    ''' <summary>
    ''' dt_Tip column names that appear in the circuit tables; cols_Showing2 holds their printed
    ''' labels at the same index, so both arrays must keep the same length and order.
    ''' </summary>
    Friend cols_Showing() As String = {
        "Include",
        "Circuit ID",
        "Conductor",
        "Num Conductors",
        "Attach Ht",
        "Span Length",
        "MES",
        "vertical",
        "sectlen",
        "Angle",
        "iceperc",
        "tensvalue"
    }

    Friend cols_Showing2() As String = {
    "Include",
    "Circuit ID",
    "Conductor",
    "Number Conductors",
    "Attach Height",
    "Span Length",
    "RS/MES",
    "Vertical diff",
    "Section Length",
    "Direction",
    "Ice factor",
        "Tension"}

    ''' <summary>
    ''' Maps each cols_Showing name to its cols_Showing2 label; filled once by LoadColNames.
    ''' </summary>
    Private ColNames As New Dictionary(Of String, String)

    Private Sub LoadColNames()

        ' Returning early once filled stops a second print from calling Dictionary.Add with keys
        ' that already exist, which would throw.
        If ColNames.Count > 0 Then Exit Sub

        For i As Short = 0 To cols_Showing.Length - 1 Step 1
            ColNames.Add(cols_Showing(i), cols_Showing2(i))
        Next i
    End Sub

    ''' <summary>
    ''' Pass PDFfilename to write the report to that path; leave it empty to write to a new
    ''' temporary file. Errors are shown in a message box and not rethrown, so the caller cannot
    ''' tell that printing failed.
    ''' </summary>
    Public Sub Printout(TheForm0 As frmTipLoad, Optional PDFfilename As String = "")

        Try
            Dim doc As New MigraDoc.DocumentObjectModel.Document()
            Dim section As MigraDoc.DocumentObjectModel.Section = New MigraDoc.DocumentObjectModel.Section
            Dim pdffile As String = IO.Path.GetTempFileName() & ".pdf"
            theForm = TheForm0

            Dim InputFile As String

            ' An empty PDFfilename gives a temporary name with ".pdf" appended; any other value is
            ' used as the path unchanged.
            If PDFfilename = "" Then
                pdffile = IO.Path.GetTempFileName() & ".pdf"
            Else
                pdffile = PDFfilename
            End If

            With doc.Info
                .Author = "SylaVia"
                .Title = "Sag calculations"
            End With

            'create styles to be used for formatting
            PnWCommon2.modMisc.DefineStyles(doc)

            'create the page content
            section = doc.AddSection()
            'set page setup
            section.PageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.A4
            section.PageSetup.LeftMargin = MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2)
            section.PageSetup.RightMargin = "1cm"
            ' AddContent writes the footer logo to a temporary PNG and stores its path in
            ' logoFile. The renderer reads that file during RenderDocument, so it is deleted only
            ' after the save.
            AddContent(section)
            Dim renderer As New MigraDoc.Rendering.PdfDocumentRenderer(True)
            renderer.Document = doc
            renderer.RenderDocument()
            renderer.PdfDocument.Save(pdffile)
            If IO.File.Exists(logoFile) Then IO.File.Delete(logoFile)

            'add options report
            Dim doc2 As PNWReports.Structures.PNWDocument, pdfFile2 As String
            ' The options report is added only when the report was not started from a profile and
            ' the "misc/printoptions" option is set.
            If Not mTipReportsfromProfile AndAlso api.GetPnWOpt("misc", "printoptions") Then
                doc2 = New PNWReports.Structures.PNWDocument("")
                pdfFile2 = IO.Path.GetTempFileName() & ".pdf"
                doc2.Add(OptionsWPF.API.Report(False, {"General", "Sag Tension", "Tiploads", "Conductor Windage", "poles", "Span reduction Factor"}))
                doc2.Render(pdfFile2)

                ' Both files are opened in Import mode, which PdfSharp requires before their pages
                ' can be added to another document.
                Dim input As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(pdffile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim input2 As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(pdfFile2, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim output As New PdfSharp.Pdf.PdfDocument
                Dim page As PdfSharp.Pdf.PdfPage
                ' The tip-load pages go first, followed by the options pages.
                For idx As Short = 0 To input.PageCount - 1
                    ' Get page from 1st document
                    page = input.Pages(idx)
                    ' Add page to output document
                    output.AddPage(page)
                Next
                For idx = 0 To input2.PageCount - 1
                    ' Get page from 2nd document
                    page = input2.Pages(idx)
                    ' Add page to output document
                    output.AddPage(page)
                Next

                ' Save document
                InputFile = pdffile & ".options.pdf"
                ' The merged file is saved beside the main PDF with ".options.pdf" added; the main
                ' PDF is left in place.
                output.Save(InputFile)

            Else
                InputFile = pdffile
            End If

            If mRunTipSilent Then Exit Sub
            ' Opens the finished PDF with the viewer the shell has associated with the file type.
            Process.Start(InputFile)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report")
        End Try

    End Sub

    ''' <summary>
    ''' Fills the section in this order: title, footer, project table, pole details, tip-load
    ''' results, kingbolt table, then circuit pages. It needs theForm, Polea, the stays,
    ''' dictResults, dtResult and dt_Tip to be set first.
    ''' </summary>
    Private Sub AddContent(asec As MigraDoc.DocumentObjectModel.Section)
        Dim tableAr As MigraDoc.DocumentObjectModel.Tables.Table
        Dim row As MigraDoc.DocumentObjectModel.Tables.Row
        Dim cell As MigraDoc.DocumentObjectModel.Tables.Cell
        Dim Proj As String = "", bmp As Bitmap, para As MigraDoc.DocumentObjectModel.Paragraph

        Try
            With asec
                Proj = "Tipload"
                .AddParagraph(Proj, "Title")

                Dim vers As String = "v" & clsBririRex.CommonInfo("version").ToString

                'add footer
                para = New MigraDoc.DocumentObjectModel.Paragraph
                ' Footer line: date and time with the project ID, a tab, the page number, a tab,
                ' then version numbers and the licence serial.
                para.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString & ".  " & theForm.txtID.Text)
                para.AddTab()
                para.AddPageField()
                para.AddTab()
                para.AddText("Report by Poles 'n' Wires " & vers & "/" & Assembly.GetExecutingAssembly().GetName().Version.ToString & " #" & Util.LicenceFileValues("serial"))
                ' The resource image is copied into a Bitmap inside Using so the resource is
                ' disposed. The copy is saved as a PNG file because MigraDoc's AddImage takes a
                ' file path.
                Using logoRes As System.Drawing.Image = My.Resources.logo30mm600dpi
                    bmp = New Bitmap(logoRes)
                End Using
                Dim pic As String = System.IO.Path.GetTempFileName() & ".png"
                bmp.Save(pic, System.Drawing.Imaging.ImageFormat.Png)
                bmp.Dispose()
                logoFile = pic
                Dim gfximage As MigraDoc.DocumentObjectModel.Shapes.Image = para.AddImage(pic)
                gfximage.LockAspectRatio = True
                gfximage.Height = "12mm"
                asec.Footers.Primary.Add(para)

                'add project info 
                tableAr = .AddTable()
                tableAr.AddColumn("13cm")
                tableAr.AddColumn("5cm")
                row = tableAr.AddRow()

                cell = row.Cells(0)
                cell.Style = "norm-bold"
                cell.AddParagraph("Project name: " & theForm.txtID.Text)
                ' The option set name is read from the "misc/currentoptionsfile" entry of the
                ' options INI file.
                Dim d As New PNWCommon.IniReader(CommonInfo("OptionsIniPath"))
                Dim OptName As String = d.ReadString("misc", "currentoptionsfile")

                cell.AddParagraph("Option set: " & OptName)

                Proj = vbCrLf + "Report Units:" & vbCrLf
                ' The same Metric flag sets the unit suffixes u and uin further down, so the unit
                ' legend matches the values printed.
                If Metric Then
                    Proj = Proj & "Lengths: metres" & vbCrLf
                    Proj = Proj & "Tensions: kN" & vbCrLf
                    Proj = Proj & "Temperatures: °C" & vbCrLf
                Else
                    Proj = Proj & "Lengths: feet" & vbCrLf
                    Proj = Proj & "Tensions: lbs" & vbCrLf
                    Proj = Proj & "Temperatures: °F" & vbCrLf
                End If

                Dim paraUnits As New MigraDoc.DocumentObjectModel.Paragraph
                paraUnits = cell.AddParagraph()
                paraUnits.Format.Font.Size = 11
                paraUnits.Format.Font.Bold = False
                paraUnits.Format.Font.Color = MigraDoc.DocumentObjectModel.Color.FromArgb(&HFF, &H0, &HFF, &H0)
                paraUnits.AddText(Proj)

                cell = row.Cells(1)
                Dim pic2 As MigraDoc.DocumentObjectModel.Shapes.Image
                ' The screenshot's size is the panel plus the surrounding labels, and its origin
                ' comes from the positions of Label19 and Label13.
                If Not mRunTipSilent Then pic2 = cell.AddImage(modVarious.CopyScreen(theForm,
                                       theForm.Panel1.Height + theForm.Label13.Height + theForm.Label17.Height,
                                       theForm.Panel1.Width + theForm.Label18.Width + theForm.Label19.Width,
                                       theForm.Label19.Location.X, theForm.Label13.Location.Y))

                Dim u As String, uin As String
                If Metric Then u = "m" : uin = "mm" Else u = "ft" : uin = "in"
                LoadColNames()

                ''Add Circuit info
                .AddParagraph("Pole details", "norm-bold")
                .AddParagraph(" ")

                tableAr = .AddTable
                ' With a plant ticked, five columns hold a label and value, a spacer, then a plant
                ' label and value; with no plant, four columns hold two label and value pairs.
                If theForm.chkPlant.Checked Or theForm.chkPlant2.Checked Then 'then 1 or 2 plants only
                    tableAr.AddColumn("4cm")
                    tableAr.AddColumn("4cm")
                    tableAr.AddColumn("3cm")
                    tableAr.AddColumn("3cm")
                    tableAr.AddColumn("3cm")

                    ' And binds tighter than Or, so this test reduces to chkPlant being ticked,
                    ' whether or not chkPlant2 is.
                    If theForm.chkPlant.Checked Or theForm.chkPlant.Checked And theForm.chkPlant2.Checked Then 'then 1 or 2 plants, or 1 plant and plant 2
                        AddaRow(tableAr, "ID", Polea.ID, " ", "Plant", theForm.cmbPlant.Text)
                        AddaRow(tableAr, "Ht above ground", Polea.HtAG & u, " ", "Attachment Ht", theForm.txtPlantAtt.Text & u)
                        AddaRow(tableAr, "Length", Polea.Length & u, " ", "Direction", theForm.txtPlantDir.Text & "°")

                        ' Only the "fixed load" plant type adds its load value; under Option
                        ' Compare Text the match ignores case.
                        If theForm.cmbPlant.Text = "fixed load" Then
                            AddaRow(tableAr, "Sunk", Polea.Sinking & u, " ", "Load", theForm.txtFixedLoad.Text)
                        Else
                            AddaRow(tableAr, "Sunk", Polea.Sinking & u)
                        End If

                        AddaRow(tableAr, "Average Diameter", Polea.AveDiam & uin)
                        AddaRow(tableAr, "Point of contra flexure", theForm.txtFlex.ToSingle.ToString)
                        AddaRow(tableAr, "Type", theForm.cmbPoles.Text)

                    ElseIf theForm.chkPlant2.Checked And Not theForm.chkPlant.Checked Then
                        AddaRow(tableAr, "ID", Polea.ID, " ", "Plant", theForm.cmbPlant2.Text)
                        AddaRow(tableAr, "Ht above ground", Polea.HtAG & u, " ", "Attachment Ht",
                                theForm.txtPlantAttHt2.Text & u)
                        AddaRow(tableAr, "Length", Polea.Length & u, " ", "Direction", theForm.txtPlantDir2.Text & "°")
                        AddaRow(tableAr, "Sunk", Polea.Sinking & u)
                        AddaRow(tableAr, "Average Diameter", Polea.AveDiam & uin)
                        AddaRow(tableAr, "Point of contra flexure", theForm.txtFlex.ToSingle.ToString)
                        AddaRow(tableAr, "Type", theForm.cmbPoles.Text)
                    End If

                    'Stay info
                    If bStayed And theForm.chkPlant2.Checked And theForm.chkPlant.Checked Then
                        AddaRow(tableAr, "")
                        AddaRow(tableAr, "Stay 1:")
                        AddaRow(tableAr, "Stay att height", Stay1.AttHt & u, " ", "Plant", theForm.cmbPlant2.Text)
                        AddaRow(tableAr, "Angle to ground", Stay1.Gnd & "°", " ", "Attachment Ht", theForm.txtPlantAttHt2.Text & u)

                        AddaRow(tableAr, "Direction", Stay1.Dir & "°", " ", "Direction", theForm.txtPlantDir2.Text & "°")

                        If Not IsNothing(Stay1.Wire) AndAlso Stay1.Wire.Length > 0 Then AddaRow(tableAr, "Code", Stay1.Wire)
                    ElseIf bStayed Then
                        'plant 2 not selected but stay exists 

                        AddaRow(tableAr, "")
                        AddaRow(tableAr, "Stay 1:")
                        AddaRow(tableAr, "Stay att height", Stay1.AttHt & u)
                        AddaRow(tableAr, "Angle to ground", Stay1.Gnd & "°")
                        AddaRow(tableAr, "Direction", Stay1.Dir & "°")

                        If Not IsNothing(Stay1.Wire) AndAlso Stay1.Wire.Length > 0 Then AddaRow(tableAr, "Code", Stay1.Wire)

                    End If
                    ' In this layout, stay 2 is printed whenever api.NumStays is 2, even if
                    ' bStayed is not set; in the no-plant layout it is nested under bStayed.
                    If api.NumStays = 2 Then
                        AddaRow(tableAr, "")
                        AddaRow(tableAr, "Stay 2:")
                        AddaRow(tableAr, "Stay att height", Stay2.AttHt & u)
                        AddaRow(tableAr, "Angle to ground", Stay2.Gnd & "°")
                        AddaRow(tableAr, "Direction", Stay2.Dir & "°")
                        If Not IsNothing(Stay2.Wire) AndAlso Stay2.Wire.Length > 0 Then AddaRow(tableAr, "Code", Stay2.Wire)
                    End If

                Else  'No plants
                    tableAr.AddColumn("5cm")
                    tableAr.AddColumn("4cm")
                    tableAr.AddColumn("5cm")
                    tableAr.AddColumn("3cm")

                    AddaRow(tableAr, "ID", Polea.ID)
                    AddaRow(tableAr, "Ht above ground", Polea.HtAG & u, "Average Diameter", Polea.AveDiam & uin)
                    AddaRow(tableAr, "Length", Polea.Length & u)
                    AddaRow(tableAr, "Sunk", Polea.Sinking & u, "Point of contra flexure", theForm.txtFlex.ToSingle.ToString)
                    AddaRow(tableAr, "Type", theForm.cmbPoles.Text)

                    'Stay info
                    If bStayed Then
                        AddaRow(tableAr, "")
                        AddaRow(tableAr, "Stay 1:")
                        AddaRow(tableAr, "Stay att height", Stay1.AttHt & u)
                        AddaRow(tableAr, "Angle to ground", Stay1.Gnd & "°")
                        AddaRow(tableAr, "Direction", Stay1.Dir & "°")
                        If Not IsNothing(Stay1.Wire) AndAlso Stay1.Wire.Length > 0 Then AddaRow(tableAr, "Code", Stay1.Wire)

                        If api.NumStays = 2 Then
                            AddaRow(tableAr, "")
                            AddaRow(tableAr, "Stay 2:")
                            AddaRow(tableAr, "Stay att height", Stay2.AttHt & u)
                            AddaRow(tableAr, "Angle to ground", Stay2.Gnd & "°")
                            AddaRow(tableAr, "Direction", Stay2.Dir & "°")
                            If Not IsNothing(Stay2.Wire) AndAlso Stay2.Wire.Length > 0 Then AddaRow(tableAr, "Code", Stay2.Wire)
                        End If

                    End If
                End If

                'write the folder results
                asec.AddParagraph(" ", "title")
                asec.AddParagraph("Tipload result", "title")

                asec.AddParagraph("Pole loadings", "Heading3")

                ' Each dictResults value is a dictionary keyed by the picklist names below, such
                ' as "loadname" and "result".
                Dim LoadRes As New Dictionary(Of String, Object)

                Dim result As String
                Dim lTicked As Short = LoadsTicked

                tableAr = .AddTable
                tableAr.BottomPadding = MigraDoc.DocumentObjectModel.Unit.FromMillimeter(1)
                tableAr.Style = "norm-sml"
                tableAr.AddColumn("3cm")
                ' One 3cm label column, then one 2.1cm column per ticked load; for example,
                ' LoadsTicked = 3 gives four columns.
                For i As Short = 2 To lTicked + 1
                    tableAr.AddColumn("2.1cm")
                Next

                Dim s(lTicked) As String
                ' The picklist keys and the picklist2 labels are paired by index. The table is
                ' transposed: each row is one quantity and each column is one load.
                Dim picklist() As String = {"loadname", "result", "load", "direction", "worst dir", "%hor", "stayloads", "vert", "%vert"}
                Dim picklist2() As String = {"Load name", "Result", "Resultant load", "Direction", "Wind direction", "% Loaded (hor)", "Stay loads", "Vertical load", "% Loaded (vert)"}
                Dim countRows As Short = 0
                Dim WrittenAHeaderRow As Boolean
                For j As Short = 0 To picklist.Count - 1
                    WrittenAHeaderRow = False
                    s(0) = picklist2(j)
                    For x As Short = 1 To lTicked
                        s(x) = ""
                    Next


                    ' Load columns follow the key order of dictResults.
                    For i As Short = 0 To (dictResults.Count - 1)
                        ' A load whose dictionary lacks the key throws, and the exception is
                        ' swallowed, so its cell stays blank and it does not count toward showing
                        ' the row.
                        Try
                            LoadRes = dictResults(dictResults.Keys(i))

                            ' Loads that NotaWindLoad reports as non-wind show "N/A" in the wind
                            ' direction row.
                            If picklist2(j) = "Wind direction" Then 'just pick up on wind loads
                                If Not NotaWindLoad(LoadRes("loadname")) Then
                                    s(i + 1) = LoadRes(picklist(j)).ToString
                                Else
                                    s(i + 1) = "N/A"
                                End If
                                WrittenAHeaderRow = True
                                countRows += 1
                            ElseIf (picklist2(j) = "Result" And LoadRes.Keys.Contains("result")) Or picklist2(j) <> "Result" Then
                                s(i + 1) = LoadRes(picklist(j)).ToString
                                WrittenAHeaderRow = True
                                countRows += 1
                            Else 'when picking up results, only if there's a result
                                Continue For
                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    ' The first pass, the load names, becomes the shaded header row.
                    If j = 0 Then  'write the headings
                        AddHeaderRow(tableAr, s)
                    Else
                        ' A row is written only if at least one load supplied a value for it.
                        If WrittenAHeaderRow Then AddaRow(tableAr, s)
                    End If


                Next
                If dictResults.Count > 0 Then countRows = (countRows + 1) / dictResults.Count 'calc num of rows per load

                'write face, side results
                If theForm.txtFace.Text.Length > 0 AndAlso theForm.txtFace.ToSingle > 0 Then
                    Dim countRows2 As Short = 0
                    Dim picklist3() As String = {"worst-face", "%face", "worst-side", "%side", "worst-tip-on-face", "worst-tip-on-face-windangle", "worst-tip-on-side", "worst-tip-on-side-windangle"}
                    Dim p3() As String = {"Load - face", "% Loaded (face)", "Load - side", "% Loaded (side)", "Worst load on face", "(Wind from)", "Worst load on side", "(Wind from)"}
                    For j As Short = 0 To picklist3.Count - 1

                        WrittenAHeaderRow = False
                        s(0) = p3(j)
                        For x As Short = 1 To lTicked
                            s(x) = ""
                        Next

                        For i As Short = 0 To (dictResults.Count - 1)
                            Try
                                LoadRes = dictResults(dictResults.Keys(i))
                                s(i + 1) = LoadRes(picklist3(j)).ToString
                                WrittenAHeaderRow = True
                                countRows2 += 1
                            Catch ex As Exception

                            End Try

                        Next
                        If WrittenAHeaderRow Then AddaRow(tableAr, s)
                    Next
                    If dictResults.Count > 0 Then countRows += countRows2 / dictResults.Count 'calc num of rows per load
                End If


                ' Draws single 0.1mm box and interior borders over the label column plus lTicked
                ' load columns, and all rows.
                tableAr.SetEdge(0, 0, lTicked + 1, tableAr.Rows.Count, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))


                .AddParagraph("")

                PrintKingboltLoadings(asec)
                .AddParagraph("")

                Dim NumCircs As Short

                ' Each dt_Tip row is one circuit and is printed as a column.
                NumCircs = dt_Tip.Rows.Count()

                If NumCircs > 0 Then
                    .AddPageBreak()

                    .AddParagraph("Circuit details", "title")

                    'Add the Circuits info
                    Dim z(6) As String

                    Dim countingFrom As Short, countingTo As Short

                    ' Circuits are printed in blocks of six, one table per block. With NumCircs =
                    ' 8, k takes the values 1 and 7, giving indexes 0–5 and 6–7.
                    For k As Short = 1 To NumCircs Step 6
                        countingFrom = k - 1
                        ' countingTo is the last index in the block, capped at NumCircs - 1.
                        countingTo = IIf((countingFrom + 6) > NumCircs, NumCircs - 1, (countingFrom + 6) - 1)
                        ' A page break comes before every second block (k = 13, 25, …), so each
                        ' page holds twelve circuits.
                        If (k - 1) Mod 12 = 0 And k > 1 Then .AddPageBreak()

                        tableAr = .AddTable
                        tableAr.BottomPadding = MigraDoc.DocumentObjectModel.Unit.FromMillimeter(2)
                        tableAr.Style = "norm-sml"
                        tableAr.AddColumn("3cm")
                        For i = 1 To (countingTo - countingFrom) + 1
                            tableAr.AddColumn("2.5cm")
                            z(i) = "" 'clear out the 1st array
                        Next

                        Dim si As Integer

                        With tableAr
                            ' ReDim resizes z to one label slot plus one slot per circuit in the
                            ' block, clearing what it held before.
                            ReDim z((countingTo - countingFrom) + 1) 'redim array
                            z(0) = "Fields"

                            si = 1
                            For i = countingFrom To countingTo
                                ' Headings use each circuit's overall position, so index 6 becomes
                                ' "CCT 7".
                                z(si) = "CCT " & (i + 1).ToString
                                si += 1
                            Next
                            AddHeaderRow(tableAr, z)

                            Dim j As Short = 0, style As String, dr As DataRow

                            ' Field rows follow dt_Tip's own column order. Only columns named in
                            ' cols_Showing are printed, with labels taken from ColNames.
                            For i = 0 To dt_Tip.Columns.Count - 1
                                If cols_Showing.Contains(dt_Tip.Columns(i).ColumnName) Then

                                    j += 1
                                    style = IIf(j Mod 2 = 0, "tableheadingalt" & "8", "tableheading" & "8")

                                    'put the header into the 1st column
                                    z(0) = ColNames(dt_Tip.Columns(i).ColumnName)

                                    For q = 1 To (countingTo - countingFrom) + 1
                                        z(q) = ""
                                    Next

                                    'put each circuit field into its own column
                                    si = 1
                                    For count = countingFrom To countingTo
                                        dr = dt_Tip.Rows(count)
                                        If j Mod 2 = 0 Then
                                            style = "tablecellaltc8"
                                        Else
                                            style = "tablecellc8"
                                        End If


                                        z(si) = dr(i)

                                        ' The tension cell also gets its type appended. For type
                                        ' "Table", a second line shows the tension as a percentage
                                        ' of CBL from TableToPerCBL.
                                        If dt_Tip.Columns(i).ColumnName = "tensvalue" Then
                                            z(si) &= " " & dr("tenstype")
                                            If dr("tenstype") = "Table" Then z(si) &= vbCrLf & "(" & TableToPerCBL(dr) & " %CBL)"
                                        End If
                                        si += 1
                                    Next

                                    AddaRow(tableAr, z)
                                End If
                            Next

                            'add the span red factor
                            Dim Sr As Single

                            style = IIf(j Mod 2 = 0, "tableheading" & "8", "tableheadingalt" & "8")
                            For i = 1 To (countingTo - countingFrom) + 1
                                z(i) = ""
                            Next
                            z(0) = "Span Red factor"
                            si = 1
                            For count = countingFrom To countingTo
                                dr = dt_Tip.Rows(count)
                                ' The span reduction factor comes from api.GetSRF using the
                                ' circuit's section length, and is shown rounded to three
                                ' decimals.
                                Sr = api.GetSRF(api.SRF, dr("sectlen"), True, "")
                                If j Mod 2 = 0 Then
                                    style = "tablecellc8"
                                Else
                                    style = "tablecellaltc8"
                                End If
                                result = Math.Round(Sr, 3)
                                z(si) = result
                                si += 1
                            Next
                            AddaRow(tableAr, z)

                        End With

                        ' After the loop, si equals the label column plus the circuit count. The
                        ' row span is the header, up to twelve field rows and the span reduction
                        ' factor row.
                        tableAr.SetEdge(0, 0, si, cols_Showing.Count + 2, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))
                        .AddParagraph("", "title")
                    Next
                End If
            End With

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, "Print report; content")
        End Try

    End Sub

    ''' <summary>
    ''' Converts a table-type tension to kN with api.TabletokN, divides by the conductor's CBL from
    ''' CondDB and scales to a percentage rounded to one decimal. For example, 12 kN with a CBL of
    ''' 80 gives 15. On any error it shows a message and returns 0.
    ''' </summary>
    Private Function TableToPerCBL(dr As DataRow) As Single
        Dim ldTotal As Single
        'found a table
        Try
            '%CBL required
            ldTotal = api.TabletokN(dr.Item("tensvalue"), dr("conductor"))

            Dim conductor As CondParameters = CondDB(dr("conductor"))
            Dim ap As Single = ldTotal / conductor.CBL * 100
            Return Math.Round(ap, 1)

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Searches option sections loading1 to loading7 for a load with this name. It returns False
    ''' when that load's windcond is above zero, and True when it is zero or missing (the default is
    ''' "0"). If no name matches, or reading throws, it returns False, so the load is treated as a
    ''' wind load.
    ''' </summary>
    Friend Function NotaWindLoad(ldname As String) As Boolean
        Try
            For i As Short = 1 To 7
                If api.GetPnWOpt("loading" & i.ToString, "name") = ldname Then
                    If Convert.ToSingle(api.GetPnWOpt("loading" & i.ToString, "windcond", "0")) > 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Next

        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Adds one row and puts argument i into cell i. Fewer arguments than columns leave the
    ''' trailing cells blank, and a single "" gives a spacer row. More arguments than columns throw,
    ''' and the error is shown in a message box.
    ''' </summary>
    Private Sub AddaRow(ByRef tabl As MigraDoc.DocumentObjectModel.Tables.Table, ParamArray things() As String)
        Try
            Dim rw As MigraDoc.DocumentObjectModel.Tables.Row
            Dim cel As MigraDoc.DocumentObjectModel.Tables.Cell
            rw = tabl.AddRow

            For i As Short = 0 To things.Length - 1
                If Not IsDBNull(things(i)) Then
                    cel = rw.Cells(i)
                    cel.AddParagraph(things(i) & "")
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Same as AddaRow, but the row is shaded pale green, cells use the centred "norm-c" style, and
    ''' empty strings leave their cell untouched.
    ''' </summary>
    Private Sub AddHeaderRow(ByRef tabl As MigraDoc.DocumentObjectModel.Tables.Table, ParamArray things() As String)
        Try
            Dim rw As MigraDoc.DocumentObjectModel.Tables.Row
            Dim cel As MigraDoc.DocumentObjectModel.Tables.Cell
            rw = tabl.AddRow

            rw.Shading.Color = MigraDoc.DocumentObjectModel.Colors.PaleGreen


            For i As Short = 0 To things.Length - 1
                If Not IsDBNull(things(i)) AndAlso things(i).Length > 0 Then
                    cel = rw.Cells(i)
                    cel.AddParagraph(things(i) & "")
                    cel.Style = "norm-c"
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Lists each distinct attachment height in dtResult, highest first, with the largest load at
    ''' that height and that load's direction and case. For example, loads of 3.2 and 4.1 at height
    ''' 9.5 give one row showing 4.1. Any error is swallowed, which can leave a partly filled table.
    ''' </summary>
    Private Sub PrintKingboltLoadings(ByRef theSection As MigraDoc.DocumentObjectModel.Section)

        Try
            'generate the table of attachment heights from dtResult
            Dim dr As DataRow, drs() As DataRow
            Dim AttHts As New List(Of Single)

            drs = dtResult.Select(Nothing, "attht DESC")

            For Each dr In drs
                ' Heights are compared as exact Single values, so heights that differ only
                ' slightly produce separate rows.
                If Not AttHts.Contains(dr("attht")) Then AttHts.Add(dr("attht"))
            Next

            theSection.AddParagraph("Kingbolt Loadings", "Heading3")

            Dim tableAr As MigraDoc.DocumentObjectModel.Tables.Table

            tableAr = theSection.AddTable()
            tableAr.BottomPadding = MigraDoc.DocumentObjectModel.Unit.FromMillimeter(1)
            tableAr.Style = "norm-sml"
            tableAr.AddColumn("2.1cm")
            tableAr.AddColumn("2.1cm")
            tableAr.AddColumn("2.1cm")
            tableAr.AddColumn("3cm")

            AddHeaderRow(tableAr, {"Attach. Ht", "Load", "Direction", "Load case"})

            For Each A As Single In AttHts

                ' The invariant culture keeps "." as the decimal point in the Select filter,
                ' whatever the machine's locale.
                drs = dtResult.Select("attht=" & A.ToString(System.Globalization.CultureInfo.InvariantCulture), "load DESC")

                dr = drs(0)

                AddaRow(tableAr, A.ToString, dr("load").ToString, dr("direction").ToString, dr("loadname").ToString)

            Next
            ' The border covers the four columns and the header plus one row per height.
            tableAr.SetEdge(0, 0, 4, AttHts.Count + 1, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))

            theSection.AddParagraph("", "title")


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Takes an angle in degrees: it converts to radians before Math.Sin, so Sin(30) returns about
    ''' 0.5.
    ''' </summary>
    Function Sin(ByVal deg As Single) As Single
        Return CSng(Math.Sin((deg * Math.PI) / 180.0))
    End Function

    ''' <summary>
    ''' Takes an angle in degrees: it converts to radians before Math.Cos, so Cos(60) returns about
    ''' 0.5.
    ''' </summary>
    Function Cos(ByVal deg As Single) As Single
        Return CSng(Math.Cos((deg * Math.PI) / 180.0))
    End Function

    Friend TipXML As New Collection

    Friend WorstDir(7) As Short 'worst load by each wind direction

    Friend FullReport(7, 359) As BririRex.CommonDataTables.loadsByWindAngle

    Friend dictArrays As New Dictionary(Of String, Array)
    ''' <summary>
    ''' Keyed by load; each value is a dictionary of named results that AddContent prints as one
    ''' column of the pole loadings table.
    ''' </summary>
    Friend dictResults As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Rows hold poleid, attht, load, direction and loadname. CalcKingboltLoads writes them and
    ''' PrintKingboltLoadings reads them, so these columns must exist before the first calculation.
    ''' </summary>
    Friend dtResult As New DataTable

    ''' <summary>
    ''' For each distinct attachment height, sums the factored forces of the rows calculated at
    ''' WindAngle and adds one dtResult row holding the load's magnitude and direction. For example,
    ''' ftx = 1 and wnx = 0.5 with factors 1.5 and 2 and three conductors give (1.5 + 1) × 3 = 7.5.
    ''' If the y sum is 10, the load is √(7.5² + 10²) = 12.5.
    ''' </summary>
    Friend Sub CalcKingboltLoads(RawData As DataTable, PoleID As String,
                                    Ftfactor As Single, Wnfactor As Single, WindAngle As Single, aLoad As String)


        Try
            Dim ikingy As DataRow, drkingy() As DataRow, kingy As Single, kingx As Single, drkingynew As DataRow
            Dim dv As New DataView

            Dim AttHElst As New List(Of Single)
            Dim myDT As DataTable

            dv.Table = RawData
            dv.Sort = "attht"
            ' ToTable with distinct set to True returns each attachment height once, sorted
            ' ascending by the view.
            myDT = dv.ToTable("dt2", True, {"attht"})


            For Each ikingy In myDT.Rows
                AttHElst.Add(ikingy("attht"))
            Next

            For Each h As Single In AttHElst
                kingy = 0
                kingx = 0
                ' Only rows calculated at the given wind angle are included. The invariant culture
                ' keeps "." as the decimal point in the filter.
                drkingy = RawData.Select("attht=" & h.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND windangle=" & WindAngle.ToString(System.Globalization.CultureInfo.InvariantCulture)) 'only use loads that were calcd at selected wind angle

                'apply ft and wn factors 
                For i As Short = 0 To drkingy.Count - 1
                    ' kingy sums the ftx and wnx terms and kingx sums the fty and wny terms, each
                    ' term multiplied by the number of conductors. They are passed to
                    ' ReturnResultAngleEX in that order.
                    kingy += (drkingy(i)("ftx") * Ftfactor + drkingy(i)("wnx") * Wnfactor) * drkingy(i)("num conductors")
                    kingx += (drkingy(i)("fty") * Ftfactor + drkingy(i)("wny") * Wnfactor) * drkingy(i)("num conductors")
                Next

                drkingynew = dtResult.NewRow

                drkingynew("poleid") = PoleID
                drkingynew("attht") = h
                drkingynew("load") = Math.Round(Math.Sqrt((kingy ^ 2) + (kingx ^ 2)), 3)
                drkingynew("direction") = PnWCommon2.modMisc.ReturnResultAngleEX(kingy, kingx)
                drkingynew("loadname") = aLoad
                dtResult.Rows.Add(drkingynew)

            Next


        Catch ex As Exception
            ' An error shows the method name and message; any rows already added to dtResult are
            ' kept.
            MsgBox(ex.Message(), MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

End Module
