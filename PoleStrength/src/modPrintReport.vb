' Builds an A4 pole strength report as a PDF with MigraDoc and can append an options report with
' PdfSharp. Printout2 creates the document and calls AddContent, which fills the section with a
' title, a footer, a pole details table, a results table and, for the limit state method, extra
' tables and a factors table. The row helpers all append to the module-level tbl, so AddContent
' must point tbl at the right table before calling them. Every temporary path (PDFs, logo, section
' picture) goes into tmpFiles and is deleted only in Printout2's Finally block, after rendering
' has read the images.
Option Compare Text
Imports PnWModel
Imports PnWModel.clspnwmodel
Imports PnWCommon2.modMisc
Imports PNWReports.Structures
Imports Structures
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Shapes
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

Module modPrintReport
    ''' <summary>
    ''' Seven-slot arrays used from index 1 to 6: desc feeds column 4 and meas feeds column 5 of the
    ''' results table. AddContent replaces both before use.
    ''' </summary>
    Private meas() As String = New String(6) {}
    Private desc() As String = New String(6) {}
    ''' <summary>
    ''' Text placed in the merged cell beside the results rows; this module only reads it.
    ''' </summary>
    Friend SectionDims As String
    ''' <summary>
    ''' Current table for TableBorders1 and the Insert* helpers; AddContent points it at each new
    ''' table before calling them.
    ''' </summary>
    Private tbl As MigraDoc.DocumentObjectModel.Tables.Table
    ''' <summary>
    ''' Shared across the whole run, including images written by AddContent, and cleared after the
    ''' deletions in Printout2's Finally.
    ''' </summary>
    Private tmpFiles As New System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' With no file name the report goes to a temporary PDF that is opened after saving; with a
    ''' file name it is saved there and not opened.
    ''' </summary>
    Public Sub Printout2(Optional Filenm As String = "")

        Try
            Dim aDoc As New Document
            Dim aSect As New Section
            Dim aFilename As String
            If Filenm <> "" Then
                aFilename = Filenm
            Else
                ' GetTempFileName creates an empty file at sTmp, so that path is listed for
                ' deletion as well as the .pdf name built from it.
                Dim sTmp As String = System.IO.Path.GetTempFileName
                tmpFiles.Add(sTmp)
                aFilename = sTmp + ".pdf"
            End If
            With aDoc.Info
                .Author = "SylaVia"
                .Title = "Pole strength report"
            End With
            DefineStyles(aDoc)

            aSect = aDoc.AddSection()
            ' MigraDoc keeps the document's default page setup fixed, so the section gets a copy.
            aSect.PageSetup = aDoc.DefaultPageSetup.Clone()
            aSect.PageSetup.PageFormat = PageFormat.A4
            aSect.PageSetup.LeftMargin = Unit.FromCentimeter(2.0)
            aSect.PageSetup.RightMargin = "1cm"
            AddContent(aSect)
            ' True selects Unicode text encoding, which the Φ character in the limit state results
            ' needs.
            Dim renderer As New PdfDocumentRenderer(True)
            renderer.Document = aDoc
            renderer.RenderDocument()
            renderer.PdfDocument.Save(aFilename)

            Dim ofile As String
            If CBool(PnWModelApi.GetPnWOpt("misc", "printoptions")) Then
                'build a new document with the options
                Dim PNWDoc As New PNWReports.Structures.PNWDocument("")
                ' Both the empty file made by GetTempFileName and the .pdf name built from it are
                ' listed, so the options PDF never outlives this call.
                Dim tmpfile As String = System.IO.Path.GetTempFileName
                tmpFiles.Add(tmpfile)
                tmpfile &= ".pdf"
                tmpFiles.Add(tmpfile)

                PNWDoc.Add(OptionsReport(New String() {"General", "poles", "Pole Strength"}))
                PNWDoc.Render(tmpfile)

                ' Import mode is what lets PdfSharp copy these pages into another document.
                Dim doc As PdfSharp.Pdf.PdfDocument = PdfReader.Open(aFilename, PdfDocumentOpenMode.Import)
                Dim sdoc As PdfSharp.Pdf.PdfDocument = PdfReader.Open(tmpfile, PdfDocumentOpenMode.Import)

                Dim newDoc As New PdfDocument()
                Dim pg As PdfSharp.Pdf.PdfPage

                ' Report pages go first and options pages follow, keeping each file's page order.
                For i As Int16 = 0 To doc.PageCount - 1
                    pg = doc.Pages(i)
                    newDoc.AddPage(pg)
                Next

                For i = 0 To sdoc.PageCount - 1
                    pg = sdoc.Pages(i)
                    newDoc.AddPage(pg)
                Next
                ' The combined file is saved beside the plain report, e.g. report.pdf gives
                ' report.pdf.options.pdf. A caller-named plain report stays; a temp one is deleted.
                ofile = aFilename + ".options.pdf"
                newDoc.Save(ofile)
                If Filenm = "" Then tmpFiles.Add(aFilename)
            Else
                ofile = aFilename
            End If

            ' Outside the options branch a temporary report is not in tmpFiles, so it survives the
            ' Finally block long enough to be opened.
            If Filenm = "" Then Process.Start(ofile)
        Catch ex As Exception
            ' The Finally block still runs after this message, so temporary files are removed even
            ' when rendering fails.
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' A file that cannot be deleted (for example one still locked) is skipped so the
            ' others are still removed.
            For Each f As String In tmpFiles
                Try
                    File.Delete(f)
                Catch
                End Try
            Next
            tmpFiles.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Adds everything to the section in page order; on any exception it shows a message and keeps
    ''' what was already added, and Printout2 then renders that partial document.
    ''' </summary>
    Private Sub AddContent(ByRef asec As Section)

        Try
            With asec
                Dim str0 As String
                If WPFController.LSCalc Then
                    str0 = "Pole strength Report (Limit state method)"
                Else
                    str0 = "Pole strength Report (Working stress method)"
                End If
                .AddParagraph(str0, "Title")
                ' now add the footer with date time and image
                Dim footer As Paragraph = New Paragraph
                footer.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                footer.AddTab()
                footer.AddTab()
                footer.AddText("Report by Poles 'n' Wires " & GetVers() & " #" & clsGlobalProperties.LicenceFileValues("serial"))

                ' MigraDoc takes images by file path, so the resource is written to a temporary
                ' PNG that must stay until RenderDocument has run.
                Dim newBitmap As New Bitmap(My.Resources.logo30mm600dpi) 'don't forget the system.drawing reference!!
                Dim imgFilename As String = System.IO.Path.GetTempFileName
                tmpFiles.Add(imgFilename)
                imgFilename &= ".png"
                tmpFiles.Add(imgFilename)
                newBitmap.Save(imgFilename, System.Drawing.Imaging.ImageFormat.Png)
                newBitmap.Dispose()
                Dim logo As Shapes.Image = footer.AddImage(imgFilename)
                logo.LockAspectRatio = True
                ' Only the height is set; LockAspectRatio scales the width to match.
                logo.Height = "12mm"
                .Footers.Primary.Add(footer)

                ' Column 2 never receives text and acts as a gap between the two label/value
                ' pairs.
                tbl = .AddTable()
                tbl.AddColumn("3cm")
                tbl.AddColumn(Unit.FromCentimeter(2))
                tbl.AddColumn(Unit.FromCentimeter(4))
                tbl.AddColumn(Unit.FromCentimeter(5))
                tbl.AddColumn(Unit.FromCentimeter(3))

                Dim row As Row = tbl.AddRow()
                Dim cell As Cell = row.Cells(0)
                cell.AddParagraph("Pole ID")
                If Not IsNothing(clsCalcModel.ID) Then
                    cell = row.Cells(1)
                    cell.AddParagraph(clsCalcModel.ID)
                End If

                cell = row.Cells(3)
                cell.AddParagraph("Species code")
                cell = row.Cells(4)
                Dim str1 As String = clsCalcModel.aSpec.Code
                cell.AddParagraph(str1)

                row = tbl.AddRow()
                cell = row.Cells(0)
                cell.AddParagraph("Length")
                cell = row.Cells(1)
                cell.AddParagraph(clsCalcModel.Len.ToString)
                cell = row.Cells(3)
                cell.AddParagraph("Species name")
                cell = row.Cells(4)
                str1 = clsCalcModel.aSpec.Desc
                cell.AddParagraph(str1)


                row = tbl.AddRow()
                cell = row.Cells(0)
                cell.AddParagraph("Sunk")
                cell = row.Cells(1)
                cell.AddParagraph(clsCalcModel.Sink.ToString)
                ' The row is added in both modes so the row indices stay the same; only the
                ' density cells depend on the method.
                If WPFController.LSCalc Then
                    cell = row.Cells(3)
                    cell.AddParagraph("Density")
                    cell = row.Cells(4)
                    cell.AddParagraph(clsCalcModel.Density.ToString)
                End If

                row = tbl.AddRow()
                cell = row.Cells(0)
                cell.AddParagraph("Height")
                cell = row.Cells(1)
                cell.AddParagraph(clsCalcModel.PoleHt.ToString)
                cell = row.Cells(3)
                cell.AddParagraph("Hard/Softwood")
                cell = row.Cells(4)
                Dim str2 As String = ""
                If clsCalcModel.aSpec.Softwood Then str2 = "Softwood" Else str2 = "Hardwood"
                cell.AddParagraph(str2)
                ' Only the limit state method adds this fifth row (index 4), with text in columns
                ' 3 and 4 only.
                If WPFController.LSCalc Then
                    row = tbl.AddRow()
                    cell = row.Cells(3)
                    cell.AddParagraph("Mid length taper")
                    cell = row.Cells(4)
                    cell.AddParagraph(clsCalcModel.midtaper.ToString)
                End If

                If ParametersObj.WP Then
                    If ParametersObj.PoleAge <= 0 Then
                        ' Row 4 is the mid length taper row, added only by the limit state branch
                        ' above; otherwise a new row is used. The label spans columns 0 to 2.
                        If WPFController.LSCalc Then row = tbl.Rows(4) Else row = tbl.AddRow()
                        cell = row.Cells(0)
                        cell.AddParagraph("New Pole Assessment")
                        ' Spanning columns 0 to 2 leaves columns 3 and 4 free for the taper cells
                        ' when row 4 is reused.
                        cell.MergeRight = 2
                    End If
                    row = tbl.AddRow()
                    cell = row.Cells(0)
                    cell.AddParagraph("to Western Power Standards")
                    cell.MergeRight = 3
                End If

                ' empty paragraph to get some whitespace
                .AddParagraph("", "HalfTitle")
                ' Here only meas(1), meas(2) and desc(2) receive text; the other slots stay empty
                ' strings.
                meas = New String(6) {"", "", "", "", "", "", ""}
                desc = New String(6) {"", "", "Tip Diameter", "", "", "", ""}
                ' The value is multiplied by 1000 for display, e.g. 0.25 becomes "250".
                meas(1) = (clsCalcModel.GroundlineDiameter_raw * 1000).ToString()
                If ParametersObj.PoleAge = 0 Then meas(2) = (clsCalcModel.TipDiameter * 1000).ToString Else meas(2) = "N/A"
                ' str2 is reused as the path for the cross section picture, which SectionDetails
                ' writes and AddImage then reads.
                str2 = System.IO.Path.GetTempFileName
                tmpFiles.Add(str2)
                str2 &= ".png"
                tmpFiles.Add(str2)
                ' Six columns: results in 0 to 2, 3 left empty, section label and values in 4 and
                ' 5.
                tbl = .AddTable()
                tbl.BottomPadding = Unit.FromMillimeter(1)

                tbl.AddColumn(Unit.FromCentimeter(4))
                tbl.AddColumn(Unit.FromCentimeter(2))
                tbl.AddColumn(Unit.FromCentimeter(2))
                tbl.AddColumn("2cm")
                tbl.AddColumn("4cm")
                tbl.AddColumn("4cm")


                row = tbl.AddRow()
                cell = row.Cells(0)
                cell.AddParagraph("RESULTS")
                cell.VerticalAlignment = VerticalAlignment.Top

                cell = row.Cells(4)
                cell.AddParagraph("Cross section")
                cell = row.Cells(5)
                cell.AddParagraph(SectionDetails(str2))
                ' The section name and picture occupy column 5 of rows 0 and 1.
                cell.MergeDown = 1
                ' now place the section picture on the table
                Dim img As Shapes.Image = cell.AddImage(str2)
                img.LockAspectRatio = True
                img.Height = "8mm"

                ' The header becomes row 1, holding the two load names shaded green.
                row = InsertResultHeader("At ground line")
                cell = row.Cells(4)
                cell.AddParagraph(desc(1))
                cell = row.Cells(5)
                cell.AddParagraph(meas(1))
                cell = row.Cells(4)
                cell.MergeRight = 1
                ' The SectionDims cell spans columns 4 and 5 and rows 1 to 6.
                cell.MergeDown = 5
                cell.AddParagraph(SectionDims)

                ' Tip capacity is row 2, bending moment row 3, and InsertARow adds rows 4 to 6,
                ' giving the seven rows that the limit state block below writes into.
                row = InsertTipCapResult(_dictResults)
                If meas(2) <> "" Then
                    cell = row.Cells(4)
                    cell.AddParagraph(desc(2))
                    cell = row.Cells(5)
                    cell.AddParagraph(meas(2))
                End If
                row = InsertBMResult(_dictResults)
                cell = row.Cells(4)
                cell.AddParagraph(desc(3))
                cell = row.Cells(5)
                cell.AddParagraph(meas(3))
                For i As Int16 = 4 To 6
                    InsertARow(i)
                Next
                ' With start 1 this boxes columns 1 and 2 of row 1 (the header), then columns 0 to
                ' 2 of rows 2 and 3 (tip capacity and bending moment).
                TableBorders1(1)

                If WPFController.LSCalc Then
                    .AddParagraph("", "Title")
                    ' The results table is still tbl here, so its rows 4 and 5 are filled in, not
                    ' a new table.
                    row = tbl.Rows(4)
                    cell = row.Cells(0)
                    cell.AddParagraph("")
                    row = tbl.Rows(5)
                    cell = row.Cells(0)
                    Dim cell1 = row.Cells(1)
                    If ParametersObj.WP Then
                        cell.AddParagraph("Compression Capacity (ΦN)")
                        ' The key must exist in _dictResults; a missing one throws, and
                        ' AddContent's handler skips the rest of the content.
                        cell1.AddParagraph(_dictResults("phiN"))
                    Else
                        cell.AddParagraph("Vertical strength")
                        cell1.AddParagraph(_dictResults("Vertical strength"))
                    End If

                    ' Boxes columns 0 and 1 of row 5 only, around the compression or vertical
                    ' strength value.
                    tbl.SetEdge(0, 5, 2, 1, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
                    If Not IsNothing(dictResultsAt3rdHt) Then
                        tbl = New Table
                        tbl = .AddTable()
                        tbl.BottomPadding = Unit.FromMillimeter(1)

                        tbl.AddColumn(Unit.FromCentimeter(4))
                        tbl.AddColumn(Unit.FromCentimeter(2))
                        tbl.AddColumn(Unit.FromCentimeter(2))
                        ' The height is shown to one decimal, e.g. 2.5 gives "At 2.5m"; the label
                        ' appears only when ParametersObj.WP is set, as InsertResultHeader
                        ' decides.
                        InsertResultHeader("At " & ParametersObj.SectionHt2.ToString("0.0") & "m")
                        InsertTipCapResult(dictResultsAt3rdHt)
                        InsertBMResult(dictResultsAt3rdHt)
                        ' This table has rows 0 to 2, so start 0 boxes the header load names and
                        ' then the two result rows.
                        TableBorders1(0)
                    End If
                    If Not IsNothing(dictResultsAt13) Then
                        tbl = New Table
                        tbl = .AddTable()
                        tbl.BottomPadding = Unit.FromMillimeter(1)

                        tbl.AddColumn(Unit.FromCentimeter(4))
                        tbl.AddColumn(Unit.FromCentimeter(2))
                        tbl.AddColumn(Unit.FromCentimeter(2))
                        InsertResultHeader("At 1.3m")
                        InsertTipCapResult(dictResultsAt13)
                        InsertBMResult(dictResultsAt13)
                        TableBorders1(0)
                    End If
                    ' Reached only with the limit state method, so working stress reports carry no
                    ' factors table.
                    InsertFactors(asec)
                End If
                str0 = vbCrLf & "Units:" & vbCrLf
                If Metric Then
                    str0 += "Pole lengths: m" & vbCrLf & "Section dimensions: mm" & vbCrLf & "Strengths: kN or kN.m"
                Else
                    str0 = "Pole lengths: ft" & vbCrLf & "Section dimensions: in" & vbCrLf & "Strengths: lb or ft.lb"
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Print report; content")
        End Try


    End Sub
    ''' <summary>
    ''' Borders a result block whose header is at row start: columns 1 and 2 of the header, then
    ''' columns 0 to 2 of the tip capacity and bending moment rows below it.
    ''' </summary>
    Private Sub TableBorders1(start As Int16)
        tbl.SetEdge(1, start, 2, 1, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
        tbl.SetEdge(0, start + 1, 3, 2, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
    End Sub


    ''' <summary>
    ''' Looks up keys made of each load name plus " (Bending moment)", e.g. name X gives "X (Bending
    ''' moment)". A missing key throws to the caller, since there is no handler here.
    ''' </summary>
    Private Function InsertBMResult(dictRes As Dictionary(Of String, String)) As Row

        'BM 
        Dim row As Row = tbl.AddRow()
        Dim cell As Cell = row.Cells(0)
        cell.AddParagraph("Bending moment")
        cell = row.Cells(1)
        cell.AddParagraph(dictRes(loadnames(1) + " (Bending moment)"))
        cell = row.Cells(2)
        cell.AddParagraph(dictRes(loadnames(2) + " (Bending moment)"))
        Return row
    End Function
    ''' <summary>
    ''' Uses the load names themselves as keys; a missing key throws to the caller.
    ''' </summary>
    Private Function InsertTipCapResult(dictRes As Dictionary(Of String, String)) As Row
        Dim row As Row = tbl.AddRow()
        Dim cell As Cell = row.Cells(0)
        cell.AddParagraph("Tip capacity")
        cell = row.Cells(1)
        cell.AddParagraph(dictRes(loadnames(1)))
        cell = row.Cells(2)
        cell.AddParagraph(dictRes(loadnames(2)))
        Return row
    End Function
    ''' <summary>
    ''' On an exception it shows a message and returns Nothing, so callers that use the returned row
    ''' will fail in turn.
    ''' </summary>
    Private Function InsertResultHeader(sDesc As String) As Row
        Try
            Dim row As Row = tbl.AddRow()
            Dim cell As Cell = row.Cells(0)
            If ParametersObj.WP Then
                Dim pg As Paragraph = cell.AddParagraph()
                pg.AddText(sDesc)
                pg.Style = "Norm-bold"
            End If
            cell = row.Cells(1)
            cell.AddParagraph(loadnames(1))
            cell.Shading.Color = Colors.PaleGreen
            cell = row.Cells(2)
            cell.AddParagraph(loadnames(2))
            cell.Shading.Color = Colors.PaleGreen
            Return row
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Insert results header")
        End Try
    End Function

    ''' <summary>
    ''' Fills only columns 4 and 5 and leaves the result columns of the new row empty.
    ''' </summary>
    Private Sub InsertARow(iIndex As Short)
        Dim row As Row = tbl.AddRow()
        Dim cell As Cell = row.Cells(4)
        cell.AddParagraph(desc(iIndex))
        cell = row.Cells(5)
        cell.AddParagraph(meas(iIndex))
    End Sub
    ''' <summary>
    ''' Does nothing when dtFactors is Nothing. Otherwise it builds its own table (tbl1), leaving
    ''' tbl unchanged.
    ''' </summary>
    Private Sub InsertFactors(ByRef aSec As Section)
        Try
            If IsNothing(dtFactors) Then Exit Sub
            With aSec
                .AddParagraph("", "HalfTitle")
                Dim tbl1 As Table
                tbl1 = .AddTable
                tbl1.BottomPadding = Unit.FromMillimeter(1)

                ' Column layout: 4.5 cm for factor names, one 2 cm column per remaining dtFactors
                ' column, then a 2 cm gap and a 5 cm units column.
                tbl1.AddColumn(Unit.FromCentimeter(4.5))
                For i As Int16 = 1 To dtFactors.Columns.Count - 1
                    tbl1.AddColumn(Unit.FromCentimeter(2))
                Next
                tbl1.AddColumn(Unit.FromCentimeter(2))
                tbl1.AddColumn(Unit.FromCentimeter(5))

                ' With Count columns in dtFactors the PDF table has Count + 2 columns, so lastcol
                ' is the units column. E.g. 3 columns give indices 0 to 4 with the gap at 3 and
                ' units at 4.
                Dim lastcol As Int16 = dtFactors.Columns.Count + 1
                Dim row As Row = tbl1.AddRow
                Dim cell As Cell = row.Cells(0)
                cell.AddParagraph("Factors used in the calculation")
                cell.MergeRight = 1  'spanning both columns

                row = tbl1.AddRow
                row.Shading.Color = Colors.PaleGreen
                ' The row is shaded green, then the gap and units cells are set back to white so
                ' only the header cells are coloured.
                row.Cells(lastcol).Shading.Color = Colors.White
                row.Cells(lastcol - 1).Shading.Color = Colors.White
                Dim idx = 1
                cell = row.Cells(0)
                cell.AddParagraph("Factor")
                For i As Int16 = 1 To dtFactors.Columns.Count - 1
                    cell = row.Cells(i)
                    Dim s As String = dtFactors.Columns(i).ColumnName
                    ' From the second data column on, spaces become dots, e.g. "Load 1" becomes
                    ' "Load.1"; the first data column keeps its name.
                    If i > 1 Then
                        If s.Contains(" ") Then s = s.Replace(" ", ".")  'fix up as column header
                    End If
                    cell.AddParagraph(s)
                    idx = idx + 1
                Next
                'Results
                PutFactorsIntoThePDFtable(tbl1)
                ' Boxes columns 0 to Count-1 from row 1 down over the header and every data row,
                ' e.g. 3 columns and 4 rows cover rows 1 to 5.
                tbl1.SetEdge(0, 1, dtFactors.Columns.Count, dtFactors.Rows.Count + 1, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))

                Dim str0 As String = "Units:" & vbCrLf
                If Metric Then
                    str0 += "Pole lengths: m" & vbCrLf & "Section dimensions: mm" & vbCrLf & "Strengths: kN or kN.m"
                Else
                    str0 += "Pole lengths: ft" & vbCrLf & "Section dimensions: in" & vbCrLf & "Strengths: lb or ft.lb"
                End If
                ' E.g. a title row, a header row and four factor rows give six rows, so MergeDown
                ' is 5 and the units text spans rows 0 to 5.
                row = tbl1.Rows(0)
                cell = row.Cells(lastcol)
                cell.AddParagraph(str0)
                ' Units text spans up to nine rows from the title row down, limited by the rows
                ' in the table.
                cell.MergeDown = Math.Min(8, tbl1.Rows.Count - 1)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one PDF row per DataTable row and copies each column into the cell with the same
    ''' index.
    ''' </summary>
    Private Sub PutFactorsIntoThePDFtable(tbl1 As Table)
        Try
            For idx As Int16 = 0 To dtFactors.Rows.Count - 1
                Dim row As Row = tbl1.AddRow()
                Dim cell As Cell
                For jdx As Int16 = 0 To dtFactors.Columns.Count - 1
                    cell = row.Cells(jdx)
                    ' String.Contains is ordinal and case-sensitive even under Option Compare
                    ' Text, so only a lower-case "kd" gets the subscript paragraph.
                    Dim str As String = dtFactors.Rows(idx)(jdx)
                    'if degradation 
                    If ParametersObj.WP AndAlso str.Contains("kd") Then cell.Add(Subscriptd) Else cell.AddParagraph(str)
                Next

            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Builds "Degradation (kd)/Age factor" from three formatted runs with only the d subscripted.
    ''' On an exception it shows a message and returns Nothing.
    ''' </summary>
    Private Function Subscriptd() As Paragraph
        Try
            Dim P1 As Paragraph = New Paragraph
            Dim fText As FormattedText = New FormattedText
            fText.AddFormattedText("Degradation (k")
            P1.Add(fText)
            fText = New FormattedText
            fText.AddFormattedText("d")
            fText.Subscript = True
            P1.Add(fText)
            fText = New FormattedText
            fText.AddFormattedText(")/Age factor")
            P1.Add(fText)
            Return P1
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Maps GroundSection to a label and picture: 1 to 4 pick solid, centre, single-sided or
    ''' double-sided decay, and any other value gives the rectangular solid. The picture is written
    ''' as a PNG to the path given.
    ''' </summary>
    Private Function SectionDetails(ByRef str2 As String) As String
        'originally had a function to use all options now use just the ground level
        Dim strVar As String = ""
        Dim flnm As Bitmap

        Try
            Select Case clsCalcModel.GroundSection
                Case 1
                    strVar = "Solid (round)"
                    flnm = New Bitmap(My.Resources.solid)
                Case 2
                    strVar = "Centre decay"
                    flnm = New Bitmap(My.Resources.centre)
                Case 3
                    strVar = "Single sided decay"
                    flnm = New Bitmap(My.Resources.one_sided)
                Case 4
                    strVar = "Double sided decay"
                    flnm = New Bitmap(My.Resources.two_sided)
                Case Else
                    strVar = "Solid (rectangular)"
                    flnm = New Bitmap(My.Resources.rect)
            End Select
            ' The path is only written to, never reassigned, and AddContent adds the image from it
            ' right after this call.
            flnm.Save(str2, System.Drawing.Imaging.ImageFormat.Png)
            flnm.Dispose()

            ' If loading or saving throws, the handler swallows it, this assignment is skipped and
            ' the function returns Nothing.
            SectionDetails = strVar
        Catch
        End Try

    End Function

End Module
