' Builds the tipload report as a PDF with MigraDoc and saves it to PDFFilename. GeneratePDFReport
' creates the document, styles and A4 page setup, and puts a single section in Section0.
' AddContent then fills that section through the Insert methods: footer, heading, load results and
' the circuit tables. The section is rendered to a temporary PDF, and when the options setting
' allows, PdfSharp appends a rendered options document. The result is copied to PDFFilename and
' the temporary files are deleted. Errors are shown in message boxes and not rethrown, so a
' failing table is left partly built while the rest of the report still renders.
Option Compare Text
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.DocumentObjectModel
Imports TiploadModel
Imports System.IO
Imports MigraDoc.Rendering
Imports PnWModel
Imports iniReader
Imports System.Reflection
Imports PNWReports.StructuresForReports
Imports structures
Partial Public Class TipPDFReport
    Inherits clsPDFreport
    ''' <summary>
    ''' Supplies the pole object and its ID, the per-load result dictionaries in ResultsAll, the
    ''' ticked-load count and the circuit DataTable dt_Tip.
    ''' </summary>
    Private TipModel As clsTiploadModel
    ''' <summary>
    ''' Destination path for the finished PDF; it must be set before GeneratePDFReport, and an
    ''' existing file there is overwritten.
    ''' </summary>
    Public PDFFilename As String
    ''' <summary>
    ''' Every Insert method writes through this field, so GeneratePDFReport must replace it with
    ''' doc.AddSection before AddContent runs; the instance created here never reaches the rendered
    ''' document.
    ''' </summary>
    Dim Section0 As Section = New Section
    Dim units As String
    Dim units2 As String 'millimetres or inches
    ''' <summary>
    ''' dt_Tip column names that appear as rows in the circuit tables. They are paired by index with
    ''' the labels in LoadColNames, so both arrays must keep the same length and order. Its count of
    ''' 12 also sets the bordered row count in InsertCCTDetails.
    ''' </summary>
    Dim cols_Showing() As String = New String() {"Include",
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
                                                 "tensvalue"}
    Dim _PolarFile As String
    ''' <summary>
    ''' Maps a dt_Tip column name to its printed label; LoadColNames must fill it before
    ''' InsertCCTDetails looks labels up with Item.
    ''' </summary>
    Dim ColNames As New Dictionary(Of String, String)

    ''' <summary>
    ''' Setting this stores the image path that InsertHeading places in the heading table.
    ''' </summary>
    Public Property PolarImageFile As String
        Get
        End Get
        Set(value As String)
            _PolarFile = value
        End Set
    End Property

    ''' <summary>
    ''' Stores references to the tipload model and to the api object whose GetSRF supplies span
    ''' reduction factors in InsertCCTDetails.
    ''' </summary>
    Public Sub New(ByRef TipClass As clsTiploadModel, ByRef TheApi As PnWModel.clspnwmodel)
        Me.TipModel = TipClass
        Me.api = TheApi
    End Sub


    ''' <summary>
    ''' Returns True once the PDF has been copied to PDFFilename, or False after showing the
    ''' exception message.
    ''' </summary>
    Public Function GeneratePDFReport() As Boolean
        Dim doc As New Document
        Static r As Int16
        r += 1

        Try

            ' GetTempFileName creates an empty .tmp file; its name with ".pdf" in place of ".tmp"
            ' (for example tmpAB12.tmp to tmpAB12.pdf) receives the rendered report, and both
            ' files are deleted at the end.
            Dim tmpFilename As String = System.IO.Path.GetTempFileName
            Dim Filename = tmpFilename.Replace(".tmp", ".pdf")

            ' Holds the path of the file that is finally copied: the merged file when the options
            ' pages are appended, otherwise the plain report.
            Dim sanity As String
            Dim di As DocumentInfo = doc.Info
            di.Author = "SylaVia"
            di.Title = "Tipload report"

            Dim clspnw As New clsMisc
            ' Runs before any content is added because the Insert methods assign paragraph, table
            ' and cell styles by name.
            clspnw.DefineStyles(doc)



            ' A 2 cm left margin and 1 cm right margin leave 21 − 3 = 18 cm of width, which the 13
            ' + 5 cm heading table and the 3 + 6 × 2.5 cm circuit tables fill exactly.
            doc.DefaultPageSetup.PageFormat = PageFormat.A4
            doc.DefaultPageSetup.LeftMargin = (Unit.FromCentimeter(2))
            doc.DefaultPageSetup.RightMargin = (Unit.FromCentimeter(1))
            doc.DefaultPageSetup.TopMargin = (Unit.FromCentimeter(1))


            Section0 = doc.AddSection()
            Me.AddContent()

            ' The True argument makes the renderer embed Unicode text, which the degree signs in
            ' the units text need.
            Dim pdfRenderer0 As New PdfDocumentRenderer(True) With {
                .Document = doc
            }

            pdfRenderer0.RenderDocument()
            pdfRenderer0.PdfDocument.Save(Filename)

            ' The options document is appended only when the report was not started from a profile
            ' and the misc/printoptions setting is true.
            If TipModel.TipReportsFromProfile = False AndAlso clspnwmodel.GetPnWOpt("misc", "printoptions") Then

                ' The options document renders to tempoptionsTmp & ".pdf", so both that file and
                ' the empty .tmp file from GetTempFileName are deleted after the merge.
                Dim options As PNWDocument = New PNWDocument("")
                Dim tempoptionsTmp As String = Path.GetTempFileName
                Dim tempoptionsPDFfile As String = tempoptionsTmp & ".pdf"
                options.Render(tempoptionsPDFfile)

                ' Pages can be copied into another PdfDocument with AddPage only from documents
                ' opened in Import mode.
                Dim pdf1 As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(Filename, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim pdf2 = PdfSharp.Pdf.IO.PdfReader.Open(tempoptionsPDFfile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim newdoc As New PdfSharp.Pdf.PdfDocument

                Dim pag As PdfSharp.Pdf.PdfPage
                ' Report pages go first, followed by all the options pages, in their original
                ' order.
                For i As Int16 = 0 To pdf1.PageCount - 1
                    pag = pdf1.Pages(i)
                    newdoc.AddPage(pag)
                Next
                For t = 0 To pdf2.PageCount - 1
                    pag = pdf2.Pages(t)
                    newdoc.AddPage(pag)
                Next
                sanity = Filename + ".options.pdf"
                newdoc.Save(sanity)
                File.Delete(tempoptionsPDFfile)
                File.Delete(tempoptionsTmp)
            Else
                sanity = Filename
            End If


            ' When no merge happened, sanity equals Filename, so the second delete finds no file,
            ' which File.Delete allows.
            System.IO.File.Copy(sanity, PDFFilename, True)
            File.Delete(sanity)
            File.Delete(Filename)
            File.Delete(tmpFilename)

            Return True


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the title and a two-column table. The left column holds the project name, the option
    ''' set name and then the units. The right cell spans both rows and shows the polar image when
    ''' one was set.
    ''' </summary>
    Private Sub InsertHeading()
        Try
            With Section0

                .AddParagraph("Tipload Project Report", "Title")
                Dim Table As Table = .AddTable()
                Table.AddColumn(Unit.FromCentimeter(13))
                Table.AddColumn(Unit.FromCentimeter(5))
                Dim row As Row = Table.AddRow()
                Dim cell As Cell = row.Cells(0)
                cell.Style = "norm-bold"
                cell.AddParagraph("Project name: " & TipModel.TiploadPoleObject.ID)

                ' The option set name is read from the ini file whose path is stored in
                ' CommonInfo("OptionsIniPath"); when the key is absent an empty name is printed.
                Dim oni As New iniReader.Inireader(clspnwmodel.CommonInfo.Item("OptionsIniPath"))
                Dim showname As String = oni.ReadString("misc", "currentoptionsfile", "")
                cell.AddParagraph("Option set: " & showname)

                cell = row.Cells(1)
                ' MergeDown = 1 extends the image cell over the second row, so only the left cell
                ' of the units row receives text.
                cell.MergeDown = 1
                If IsNothing(Me._PolarFile) = False Then
                    Dim p As Shapes.Image = cell.AddImage(_PolarFile)
                End If


                row = Table.AddRow
                cell = row.Cells(0)
                ' Sets units and units2 from the Metric flag; AddContent sets them again after the
                ' heading is written.
                If clspnwmodel.Metric Then
                    units = "m"
                    units2 = "mm"
                Else
                    units = "ft"
                    units2 = "in"
                End If
                Dim msg As String = vbCrLf & "Units:" & vbCrLf
                If clspnwmodel.Metric Then
                    msg = msg & "Lengths: metres" & vbCrLf
                    msg = msg & "Tensions: kN" & vbCrLf
                    msg = msg & "Temperature: °C" & vbCrLf
                Else
                    msg = msg & "Lengths: feet" & vbCrLf
                    msg = msg & "Tensions: lbs" & vbCrLf
                    msg = msg & "Temperature: °F" & vbCrLf
                End If
                cell.Style = "norm-sml"
                cell.AddParagraph(msg)
            End With


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Fills ColNames by pairing each cols_Showing entry with the legend entry at the same index,
    ''' for example "sectlen" with "Section Length". The early exit stops a repeat call from
    ''' throwing on Dictionary.Add with a key that already exists.
    ''' </summary>
    Private Sub LoadColNames()
        Dim legend() = New String() {"Include",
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
        If ColNames.Count > 0 Then Exit Sub
        For i = 0 To cols_Showing.Length - 1
            ColNames.Add(cols_Showing(i), legend(i))
        Next
    End Sub
    ''' <summary>
    ''' Writes the load results as a transposed table: the first column holds metric labels and
    ''' there is one column per load result. Each row looks up one key in every result dictionary. A
    ''' missing key throws inside the inner Try and leaves that cell blank, and a row appears only
    ''' when at least one result supplied a value.
    ''' </summary>
    Private Sub InsertTiploadResults()
        Try
            Dim nowind1 As New Dictionary(Of String, Object)
            With Section0
                .AddParagraph(" ", "title")
                .AddParagraph("Tipload result", "title")
                .AddParagraph("Pole loadings", "Heading3")
                Dim joint() As String
                Dim ic, i As Int16


                ' LoadsTicked sets the number of result columns, so the table width is 3 + 2.1 ×
                ' jj cm; for 4 loads that is 11.4 cm.
                Dim jj As Int16 = TipModel.LoadsTicked
                Dim Table As Table = .AddTable()
                Table.BottomPadding = Unit.FromMillimeter(1)
                Table.Style = "norm-sml"
                Table.AddColumn(Unit.FromCentimeter(3))
                For ic = 2 To jj + 1
                    Table.AddColumn(Unit.FromCentimeter(2.1))
                Next

                Dim ctr As Int16
                ReDim joint(0 To jj)
                ' keys and legaend are paired by index; the first pair, loadname, becomes the
                ' shaded header row.
                Dim keys As String() = New String() {"loadname", "result", "load", "direction", "worst dir", "%hor", "stayloads", "vert", "%vert"}
                Dim legaend As String() = New String() {"Load name", "Result", "Resultant load", "Direction", "Wind direction", "% Loaded (hor)", "Stay loads", "Vertical load", "% Loaded (vert)"}
                ctr = 0
                For i = 0 To keys.Count - 1
                    Dim keepitup As Boolean = False
                    joint(0) = legaend(i)
                    For j = 1 To jj
                        joint(j) = ""
                    Next

                    For ic = 0 To TipModel.ResultsAll.Count - 1
                        Try
                            ' Result dictionaries are taken in the order their keys enumerate, and
                            ' result ic fills column ic + 1.
                            nowind1 = TipModel.ResultsAll(TipModel.ResultsAll.Keys(ic))
                            ' Wind direction shows "N/A" for loads that NotaWindLoad reports as
                            ' having no wind condition.
                            If legaend(i) = "Wind direction" Then
                                If NotaWindLoad(nowind1("loadname")) = False Then
                                    joint(ic + 1) = nowind1(keys(i)).ToString
                                Else
                                    joint(ic + 1) = "N/A"
                                End If

                                keepitup = True
                                ctr += 1

                            ElseIf (legaend(i) = "Result" And nowind1.Keys.Contains("result") Or legaend(i) <> "Result") Then
                                joint(ic + 1) = nowind1(keys(i)).ToString
                                keepitup = True
                                ctr += 1
                            Else
                                joint(ic + 1) = ""


                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' The header row is always added, but later rows only when some result
                    ' produced a value (keepitup).
                    If i = 0 Then
                        AddHeaderRow(Table, joint)
                    ElseIf keepitup Then
                        AddaRow(Table, joint)
                    End If

                Next
                ctr = (ctr + 1) / TipModel.ResultsAll.Count

                'faces
                If TipModel.TiploadPoleObject.Face.ToString.Length > 0 AndAlso TipModel.TiploadPoleObject.Face > 0 Then
                    Dim ctr2 As Int16 = 0
                    Dim keys1 As String() = New String() {"worst-face", "%face", "worst-side", "%side", "worst-tip-on-face", "worst-tip-on-face-windangle", "worst-tip-on-side", "worst-tip-on-side-windangle"}
                    Dim legaend1 As String() = New String() {"Load - face", "% Loaded (face)", "Load - side", "% Loaded (side)", "Worst load on face", "(Wind from)", "Worst load on side", "(Wind from)"}
                    For i = 0 To keys1.Count - 1
                        Dim keepitup As Boolean = False
                        joint(0) = legaend1(i)
                        For j = 1 To jj
                            joint(j) = ""
                        Next
                        For ic = 0 To TipModel.ResultsAll.Count - 1
                            Try
                                nowind1 = TipModel.ResultsAll(TipModel.ResultsAll.Keys(ic))
                                joint(ic + 1) = nowind1(keys1(i)).ToString
                                keepitup = True
                                ctr2 += 1
                            Catch ex As Exception

                            End Try
                        Next
                        If keepitup Then
                            AddaRow(Table, joint)

                        End If
                    Next
                    ctr = ctr + ctr2 / TipModel.ResultsAll.Count
                End If

                ' Draws box and interior borders over all jj + 1 columns and every row added so
                ' far.
                Table.SetEdge(0, 0, jj + 1, Table.Rows.Count, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub
    ''' <summary>
    ''' Scans option sections loading1 to loading7 for a load with this name. It returns True when
    ''' that load's windcond is 0 or less, and a missing windcond defaults to "0". It returns False
    ''' when the windcond is positive, when no section matches, or when the value fails to convert.
    ''' </summary>
    Private Function NotaWindLoad(ldname As String) As Boolean
        Try
            For i As Int16 = 1 To 7

                If clspnwmodel.GetPnWOpt("loading" & i.ToString, "name") = ldname Then
                    If Convert.ToSingle(clspnwmodel.GetPnWOpt("loading" & i.ToString, "windcond", "0")) <= 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The order matters: the footer and heading must precede the results, and LoadColNames must
    ''' run before InsertCCTDetails uses ColNames. InsertCCTDetails runs after the With block and
    ''' starts on a new page.
    ''' </summary>
    Private Sub AddContent()
        Try
            Dim sanity As String
            With Section0
                Me.InsertFooter()
                Me.InsertHeading()
                If clspnwmodel.Metric Then
                    units = "m"
                    units2 = "mm"
                Else
                    units = "ft"
                    units2 = "in"
                End If
                Me.LoadColNames()

                Me.InsertPoleDetails()


                Me.InsertTiploadResults()
                .AddParagraph("")

                incomplete_PrintKingboltLoadings()

                .AddParagraph("")


                sanity = "Units:" & vbCrLf
                If clspnwmodel.Metric Then
                    sanity = sanity & "Lengths: metres" & vbCrLf
                    sanity = sanity & "Tensions: kN" & vbCrLf
                    sanity = sanity & "Temperature: °C" & vbCrLf
                Else
                    sanity = sanity & "Lengths: feet" & vbCrLf
                    sanity = sanity & "Tensions: lbs" & vbCrLf
                    sanity = sanity & "Temperature: °F" & vbCrLf
                End If

            End With

            Me.InsertCCTDetails()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub

    Private Sub incomplete_PrintKingboltLoadings()
        Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds a footer with the date, time and pole ID, then tabs to the page number field and to a
    ''' version and licence serial text. The footer goes in the primary footer, so it repeats on
    ''' every page of the section. For example, the version text reads "v" plus
    ''' CommonInfo("version"), a slash, then this assembly's version.
    ''' </summary>
    Private Sub InsertFooter()
        Try

            Dim thisversion As String = "v" & clspnwmodel.CommonInfo.Item("version").ToString
            thisversion = thisversion & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

            Dim para As New Paragraph
            para.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString & ".  " & TipModel.TiploadPoleObject.ID)
            para.AddTab()
            para.AddPageField()
            para.AddTab()
            para.AddText("Report by Poles 'n' Wires " & thisversion & " #" & PnWModel.clsGlobalProperties.LicenceFileValues("serial"))
            Section0.Footers.Primary.Add(para)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Prints circuits as columns and the shown dt_Tip fields as rows, six circuits per table, and
    ''' adds a page break before every twelfth circuit after the first. For 14 circuits, the tables
    ''' cover rows 0–5 and 6–11, then a break, then rows 12–13.
    ''' </summary>
    Private Sub InsertCCTDetails()
        Try
            Dim nrows As Int16
            With Section0
                Dim startrow, endrow As Int16
                Dim Table As Table
                nrows = TipModel.dt_Tip.Rows.Count

                If nrows > 0 Then
                    .AddPageBreak()
                    .AddParagraph("Circuit details", "title")
                    Dim joint(6) As String
                    Dim sanityi As Int16
                    For i = 1 To nrows Step 6
                        startrow = i - 1
                        ' The last block is clipped to the final row: with nrows 14 and startrow
                        ' 12, endrow is 13.
                        endrow = IIf(startrow + 6 > nrows, nrows - 1, startrow + 6 - 1)
                        If (i - 1) Mod 12 = 0 And i > 1 Then .AddPageBreak()
                        Table = .AddTable
                        Table.BottomPadding = Unit.FromMillimeter(2)
                        Table.Style = "norm-sml"
                        Table.AddColumn(Unit.FromCentimeter(3))

                        For j = 1 To endrow - startrow + 1
                            Table.AddColumn(Unit.FromCentimeter(2.5))
                            joint(j) = ""
                        Next


                        With Table
                            ' ReDim resizes the row buffer to one label cell plus one cell per
                            ' circuit in this block, clearing earlier values.
                            ReDim joint(0 To endrow - startrow + 1)
                            joint(0) = "Fields"
                            sanityi = 1
                            For mm = startrow To endrow

                                joint(sanityi) = "CCT " & (mm + 1).ToString
                                sanityi += 1
                            Next
                            AddHeaderRow(Table, joint)

                            Dim hr As Int16 = 0
                            Dim style As String
                            ' Fields appear in dt_Tip's column order, not in cols_Showing's order,
                            ' and their labels come from ColNames.
                            For col = 0 To TipModel.dt_Tip.Columns.Count - 1
                                If cols_Showing.Contains(TipModel.dt_Tip.Columns(col).ColumnName) Then
                                    hr += 1
                                    style = IIf(hr Mod 2 = 0, "tableheadingalt8", "tableheading8")
                                    joint(0) = ColNames.Item(TipModel.dt_Tip.Columns(col).ColumnName)
                                    For jk = 1 To endrow - startrow + 1
                                        joint(jk) = ""
                                    Next
                                    sanityi = 1
                                    For row = startrow To endrow
                                        Dim dr As DataRow = TipModel.dt_Tip.Rows(row)

                                        If hr Mod 2 = 0 Then
                                            style = "tablecellaltc8"
                                        Else
                                            style = "tablecellc8"
                                        End If
                                        joint(sanityi) = dr.Item(col)



                                        ' Tension cells get the tension type appended. For type
                                        ' "Table", matched without case under Option Compare Text,
                                        ' a second line shows the %CBL from TableToPerCBL.
                                        If TipModel.dt_Tip.Columns(col).ColumnName = "tensvalue" Then
                                            joint(sanityi) = joint(sanityi) & " " & dr("tenstype")
                                            If dr("tenstype") = "Table" Then
                                                joint(sanityi) = joint(sanityi) & vbCrLf & "(" & TableToPerCBL(dr) & " %CBL)"
                                            End If

                                        End If

                                        sanityi += 1
                                    Next
                                    AddaRow(Table, joint)
                                End If
                            Next
                            'sectlen
                            style = IIf(hr Mod 2 = 0, "tableheading8", "tableheadingalt8")
                            For jk = 1 To endrow - startrow + 1
                                joint(jk) = ""
                            Next
                            ' The last row holds the span reduction factor that api.GetSRF
                            ' computes from each circuit's sectlen, rounded to 3 decimals.
                            joint(0) = "Span Red factor"
                            sanityi = 1
                            Dim srf As Single
                            For row = startrow To endrow
                                Dim dr As DataRow = TipModel.dt_Tip.Rows(row)
                                srf = api.GetSRF(api.SRF, dr("sectlen"), True, "")
                                If hr Mod 2 = 0 Then
                                    style = "tablecellc8"
                                Else
                                    style = "tablecellaltc8"
                                End If
                                joint(sanityi) = Math.Round(srf, 3)
                                sanityi += 1
                            Next
                            AddaRow(Table, joint)
                        End With
                        ' After the SRF loop, sanityi equals the block's column count. The row
                        ' count 12 + 2 covers the header, one row per cols_Showing field and the
                        ' SRF row.
                        Table.SetEdge(0, 0, sanityi, cols_Showing.Count + 2, Edge.Box Or Edge.Interior, BorderStyle.Single, Unit.FromMillimeter(0.1))
                        .AddParagraph("", "title")
                    Next
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub
    ''' <summary>
    ''' Converts the table tension to kN and divides it by the conductor's CBL, rounding to one
    ''' decimal: 10 kN against a CBL of 80 gives 12.5. After an error it shows the message and
    ''' returns 0.
    ''' </summary>
    Private Function TableToPerCBL(dr As DataRow) As Single
        Try
            Dim tenskN As Single = clspnwmodel.TabletokN(dr("tensvalue"), dr("conductor"))
            Dim cb As CondParameters = clspnwmodel.CondDB.Item(dr("conductor"))
            Dim percbl As Single = tenskN / cb.CBL * 100
            Return Math.Round(percbl, 1)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#Region "general table functions"


    ''' <summary>
    ''' Adds one row with one cell per element. More elements than table columns makes row.Cells
    ''' throw, which is shown as a message. Appending "" prints a Nothing element as an empty
    ''' paragraph.
    ''' </summary>
    Private Sub AddaRow(ByRef tabl As Table, ByVal ParamArray things() As String)
        Try
            Dim cell As Cell
            Dim row As Row = tabl.AddRow()
            For i As Int16 = 0 To things.Length - 1

                If IsDBNull(things(i)) = False Then
                    cell = row.Cells(i)
                    cell.AddParagraph(things(i) & "")
                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a PaleGreen row in the "norm-c" style; empty strings are skipped, so their cells stay
    ''' blank.
    ''' </summary>
    Private Sub AddHeaderRow(ByRef tabl As Table, ByVal ParamArray things() As String)
        Try
            Dim cell As Cell
            Dim row As Row = tabl.AddRow()
            row.Shading.Color = Colors.PaleGreen
            For i As Int16 = 0 To things.Length - 1
                If (IsDBNull(things(i)) = False AndAlso things(i).Length > 0) Then
                    cell = row.Cells(i)
                    cell.AddParagraph(things(i) & "")
                    cell.Style = "norm-c"
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

End Class
