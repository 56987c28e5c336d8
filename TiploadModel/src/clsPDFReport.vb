' Builds a PDF tipload report for one pole. MigraDoc lays out a single A4 section and PdfSharp
' merges page sets. GeneratePDFReport creates the document, points the shared Section0 field at
' its section and calls AddContent. AddContent appends, in order, the footer, heading, pole and
' plant/stay details, topographic multipliers, per-load-case results, kingbolt loadings and a
' per-circuit table. When options printing applies, a separately rendered options report is
' appended after the report pages. The result is copied to PDFFilename and the temporary files are
' deleted. Each step catches its own errors and shows them in a message box, so one failing
' section leaves the others in place.
Option Compare Text

Imports PnWModel.clspnwmodel
Imports PnWModel.clsMisc
Imports MigraDoc
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering
Imports Structures.modStructures
Imports System.IO
Imports System.Reflection

Imports Structures.modFunctions

''' <summary>
''' Produces the report from the tipload model and API given to the constructor. PDFFilename must be
''' set before GeneratePDFReport, because the finished file is copied there.
''' </summary>
Public Class clsPDFReport

    ''' <summary>
    ''' Source of the pole, plant, stay, per-load-case results, kingbolt results and circuit table
    ''' shown in the report.
    ''' </summary>
    Private TipModel As clsTiploadModel
    ''' <summary>
    ''' Destination of the finished report; an existing file is overwritten, and an unset path makes
    ''' the final copy fail so GeneratePDFReport returns False.
    ''' </summary>
    Public PDFFilename As String
    ''' <summary>
    ''' Path of an image placed in the right-hand column of the heading table; while it is Nothing
    ''' the heading has no image.
    ''' </summary>
    Public Property PolarImageFile As String
        Get
            Return _PolarFile
        End Get
        Set(value As String)
            _PolarFile = value
        End Set
    End Property
    ''' <summary>
    ''' Appended after the common version number in the footer; left empty, the executing assembly's
    ''' version is used instead.
    ''' </summary>
    Public Version As String = ""
    ''' <summary>
    ''' Used in this class only for span reduction factor lookups in the circuit table.
    ''' </summary>
    Public Property api As clspnwmodel
    ''' <summary>
    ''' Shared target of every Insert method; GeneratePDFReport replaces it with the document's own
    ''' section, so content can only be added after that assignment.
    ''' </summary>
    Private Section0 As New MigraDoc.DocumentObjectModel.Section
    ''' <summary>
    ''' Length unit suffix, "m" or "ft", set in InsertHeading and again in AddContent before
    ''' InsertPoleDetails appends it to values.
    ''' </summary>
    Private units As String
    ''' <summary>
    ''' Smaller unit suffix, "mm" or "in", used for pole diameters and widths.
    ''' </summary>
    Private units2 As String
    ''' <summary>
    ''' Names of dt_Tip columns that appear as rows in the circuit table; also the keys of ColNames,
    ''' paired by position with the labels in LoadColNames. Its length sizes the bordered area of
    ''' each circuit table.
    ''' </summary>
    Private cols_Showing() As String = {"Include", "Circuit ID", "Conductor", "Num Conductors", "Attach Ht", _
                                        "Span Length", "MES", "vertical", "sectlen", "Angle", "iceperc", "tensvalue"}
    Private _PolarFile As String
    ''' <summary>
    ''' Evaluated when the instance is created, so it reflects the Metric setting at construction
    ''' time, not at report time.
    ''' </summary>
    Private LoadIM As String = IIf(Metric, "kN", "lbs")
    ''' <summary>
    ''' Maps a dt_Tip column name to its printed label; filled once by LoadColNames.
    ''' </summary>
    Private ColNames As New Dictionary(Of String, String)

    ''' <summary>
    ''' Only stores both references; no report work happens until GeneratePDFReport.
    ''' </summary>
    Public Sub New(ByRef TipClass As clsTiploadModel, ByRef TheApi As clspnwmodel)
        'Constructor
        TipModel = TipClass
        api = TheApi
    End Sub

    ''' <summary>
    ''' Returns True once the final PDF has been copied to PDFFilename, and False after showing the
    ''' error message. The report is rendered to a temp PDF and, if needed, merged with an options
    ''' PDF before the copy.
    ''' </summary>
    Public Function GeneratePDFReport() As Boolean
        'creates a pdf document - no options, tip info only

        Dim myDoc As New MigraDoc.DocumentObjectModel.Document
        Static cnt As Int16
        Dim tmpfile_Report As String, tmpfile_options As String
        Dim tmpFile_final As String
        ' Starting these as empty strings lets the Finally block pass them to DeleteTempFile,
        ' which skips empty names, even when a failure comes before they are assigned.
        Dim tmpBase_Report As String = "", tmpBase_options As String = ""

        cnt += 1

        Try
            ' GetTempFileName creates an empty uniquely named .tmp file on disk; the report name
            ' reuses that base, e.g. C:\Temp\tmpA1B2.tmp becomes C:\Temp\tmpA1B2.pdf, and both are
            ' removed in Finally.
            tmpBase_Report = Path.GetTempFileName()
            tmpfile_Report = tmpBase_Report.Replace(".tmp", ".pdf")

            With myDoc.Info
                .Author = "SylaVia"
                .Title = "Tipload report"
            End With

            ' Sets up the document styles before any paragraph or table is added to it.
            Dim MiscClass = New PnWModel.clsMisc
            MiscClass.DefineStyles(myDoc)

            ' Each MigraDoc document needs at least one section.
            Me.Section0 = myDoc.AddSection()
            Me.Section0.PageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.A4
            Me.Section0.PageSetup.LeftMargin = MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2)
            ' MigraDoc parses unit strings such as "1cm", which is why string and Unit forms can
            ' be mixed here.
            Me.Section0.PageSetup.RightMargin = "1cm"
            Me.Section0.PageSetup.TopMargin = "1cm"

            ' Fills Section0 with all report content; rendering below sees only what was added by
            ' this point.
            AddContent()

            ' The True argument asks the renderer for Unicode text, which lets symbols such as °
            ' and Ø print.
            Dim PdfRendr = New MigraDoc.Rendering.PdfDocumentRenderer(True)
            PdfRendr.Document = myDoc
            PdfRendr.RenderDocument()

            'Save the document
            PdfRendr.PdfDocument.Save(tmpfile_Report)

            'add Stringing options?
            If Not TipModel.TipReportsFromProfile AndAlso PnWModel.clspnwmodel.GetPnWOpt("misc", "printoptions") Then

                'add options report first...

                Dim optDoc As New PNWReports.Structures.PNWDocument("")
                tmpBase_options = Path.GetTempFileName
                ' Here ".pdf" is appended rather than substituted, so both the .tmp base and the
                ' .tmp.pdf file exist and both are deleted in Finally.
                tmpfile_options = tmpBase_options & ".pdf"
                ' The array lists the option sections to include in the appended report.
                optDoc.Add(OptionsReport({"General", "Sag Tension", "Tiploads", "Conductor Windage", "poles", "Span reduction Factor", "Load Combinations"}))
                optDoc.Render(tmpfile_options)


                ' PdfSharp only lets pages be copied into another document from files opened in
                ' Import mode.
                Dim DocPages = PdfSharp.Pdf.IO.PdfReader.Open(tmpfile_Report, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Dim OptionsPages = PdfSharp.Pdf.IO.PdfReader.Open(tmpfile_options, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)

                ' Report pages are added first and options pages second, so the options follow the
                ' report in the merged file.
                Dim MasterDoc = New PdfSharp.Pdf.PdfDocument() 'combined ,master document

                Dim pagex As PdfSharp.Pdf.PdfPage
                For i As Int16 = 0 To DocPages.PageCount - 1

                    pagex = DocPages.Pages(i)
                    MasterDoc.AddPage(pagex)

                Next

                For i = 0 To OptionsPages.PageCount - 1

                    pagex = OptionsPages.Pages(i)
                    MasterDoc.AddPage(pagex)

                Next

                ' Derived from the report temp name, so the merged file is also unique per call.
                tmpFile_final = tmpfile_Report & ".options.pdf"
                MasterDoc.Save(tmpFile_final)

            Else
                ' Without options the rendered report is itself the final file.
                tmpFile_final = tmpfile_Report
            End If

            ' Overwrites an existing file at PDFFilename.
            System.IO.File.Copy(tmpFile_final, PDFFilename, True)
            Return True

        Catch ex As Exception
            ' The caption names the assembly and method so the message shows where the failure
            ' happened.
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        Finally
            ' Every temp file is removed after the copy, including the final one; when the final
            ' file and report file are the same, the second delete finds nothing and does nothing.
            DeleteTempFile(tmpBase_Report)
            DeleteTempFile(tmpfile_Report)
            DeleteTempFile(tmpBase_options)
            DeleteTempFile(tmpfile_options)
            DeleteTempFile(tmpFile_final)
        End Try


    End Function

    ''' <summary>
    ''' Skips empty names and files that no longer exist, and swallows delete errors so cleanup in a
    ''' Finally block never throws.
    ''' </summary>
    Private Sub DeleteTempFile(ByVal f As String)
        Try
            If Not String.IsNullOrEmpty(f) AndAlso File.Exists(f) Then File.Delete(f)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the title and a two-column table. The top-left cell holds the pole ID as project name
    ''' and the option set name read from the options ini file. The right cell spans both rows for
    ''' the image. The lower-left cell lists the units in use.
    ''' </summary>
    Private Sub InsertHeading()

        Try
            With Section0
                .AddParagraph("Tipload Project Report", "Title")
                'insert project name
                Dim tbl = .AddTable

                tbl.AddColumn("13cm")
                tbl.AddColumn("5cm")

                Dim row = tbl.AddRow
                Dim cell = row.Cells(0)
                cell.Style = "norm-bold"
                cell.AddParagraph("Project name: " & TipModel.TiploadPoleObject.ID)
                Dim inifile As New iniReader.Inireader(CommonInfo("OptionsIniPath"))
                ' When the key is missing the default is empty, so "Option set: " prints with no
                ' name after it.
                Dim Optionfilename = inifile.ReadString("misc", "currentoptionsfile", "")
                cell.AddParagraph("Option set: " & Optionfilename)

                cell = row.Cells(1)
                ' MergeDown = 1 stretches this cell over the row added next, so the image sits
                ' beside both the project text and the unit list.
                cell.MergeDown = 1
                If Not IsNothing(_PolarFile) Then
                    Dim photo = cell.AddImage(_PolarFile)
                End If


                row = tbl.AddRow
                cell = row.Cells(0)

                ' Sets the unit suffixes that InsertPoleDetails appends to lengths and diameters.
                If Metric Then
                    units = "m"
                    units2 = "mm"
                Else
                    units = "ft"
                    units2 = "in"
                End If
                Dim units_txt = vbCrLf & "Units:" & vbCrLf
                If Metric Then
                    units_txt &= "Lengths: metres" & vbCrLf
                    units_txt &= "Tensions: kN" & vbCrLf
                    units_txt &= "Temperature: °C" & vbCrLf
                Else
                    units_txt &= "Lengths: feet" & vbCrLf
                    units_txt &= "Tensions: lbs" & vbCrLf
                    units_txt &= "Temperature: °F" & vbCrLf
                End If
                cell.Style = "norm-sml"
                cell.AddParagraph(units_txt)

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try



    End Sub

    ''' <summary>
    ''' Pairs cols_Showing(i) with cols_txt(i) by position, so both arrays must keep the same length
    ''' and order. The early return keeps repeat calls on the same instance from adding duplicate
    ''' keys, which Dictionary.Add would reject.
    ''' </summary>
    Private Sub LoadColNames()
        Dim cols_txt() As String = {"Include", "Circuit ID", "Conductor", "Number Conductors", "Attach Height", _
                                        "Span Length", "RS/MES", "Vertical diff", "Section Length", "Direction", "Ice factor", "Tension"}

        If ColNames.Count > 0 Then Return 'already loaded

        For i As Int16 = 0 To cols_Showing.Length - 1
            ColNames.Add(cols_Showing(i), cols_txt(i))
        Next
    End Sub
    ''' <summary>
    ''' Writes a four-column table of label/value pairs for the pole. When any plant or stay is
    ''' included, it adds a second table with one column per included item. An optional comment line
    ''' follows.
    ''' </summary>
    Private Sub InsertPoleDetails()
        Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table
        Dim al As ArrayList
        Dim isRound = Me.TipModel.TiploadPoleObject.Round
        Dim stayExists = TipModel.oStay1.Include Or TipModel.oStay2.Include

        Try

            With Section0

                .AddParagraph("Pole details", "norm-bold")

                .AddParagraph(" ")
                tbl = .AddTable

                tbl.AddColumn("5cm")
                tbl.AddColumn("4cm")
                tbl.AddColumn("5cm")
                tbl.AddColumn("3cm")
                ' Passing two strings fills only the first two cells; four strings fill both
                ' label/value pairs of the row.
                AddaRow(tbl, "ID", TipModel.TiploadPoleObject.ID)
                al = New ArrayList
                ' Values are joined directly to the unit suffix, e.g. TipHt 10.5 with units "m"
                ' prints as "10.5m".
                al.AddRange({"Ht above ground", TipModel.Polea.TipHt & units})
                If isRound Then
                    al.AddRange({"Average Diameter", TipModel.Polea.AveDiam & units2})

                Else

                    ' Rectangular poles show face and side widths together, e.g. 250 and 200 with
                    ' "mm" give "250/200mm".
                    al.AddRange({"Ave. Widths", TipModel.Polea.WidthFaceAve & "/" & TipModel.Polea.WidthSideAve & units2})
                End If
                AddaRow(tbl, al)
                AddaRow(tbl, "Length", TipModel.Polea.Length & units)
                AddaRow(tbl, "Sunk", TipModel.Polea.Sinking & units, "Point of contra-flexure", TipModel.TiploadPoleObject.Flex.ToString)


                al = New ArrayList
                al.AddRange({"Type", TipModel.TiploadPoleObject.PoleType})
                If Not isRound Then
                    ' Orientation is listed only for non-round poles, where it changes which face
                    ' takes the load.
                    al.AddRange({"Orientation", TipModel.TiploadPoleObject.Orientation.ToString & "°"})
                End If
                AddaRow(tbl, al)
                ' Adds the strength row to the same pole table.
                InsertPoleDetails2(tbl)

                al = New ArrayList
                If TipModel.oPlant1.Include Or TipModel.oPlant2.Include Or stayExists Then
                    .AddParagraph(" ")
                    .AddParagraph("Plant/Stay details", "norm-bold")

                    .AddParagraph(" ")
                    tbl = .AddTable

                    ' The first column holds row labels; then there is one column per included
                    ' item in the fixed order Plant 1, Plant 2, Stay 1, Stay 2. Every row below
                    ' must add its values in that same order to stay aligned.
                    tbl.AddColumn("3.7cm")
                    If TipModel.oPlant1.Include Then tbl.AddColumn("3.5cm")
                    If TipModel.oPlant2.Include Then tbl.AddColumn("3.5cm")
                    If TipModel.oStay1.Include Then tbl.AddColumn("3.5cm")
                    If TipModel.oStay2.Include Then tbl.AddColumn("3.5cm")

                    al.Add("Stay/Plant Code")
                    If TipModel.oPlant1.Include Then al.Add(TipModel.oPlant1.Code)
                    If TipModel.oPlant2.Include Then al.Add(TipModel.oPlant2.Code)
                    ' A stay with no code gets a placeholder name so its column still has a
                    ' heading.
                    If TipModel.oStay1.Include Then
                        If Not IsNothing(TipModel.oStay1.Code) AndAlso TipModel.oStay1.Code.Length > 0 Then
                            al.Add(TipModel.oStay1.Code)
                        Else
                            al.Add("(Stay 1)")
                        End If
                    End If
                    If TipModel.oStay2.Include Then
                        If Not IsNothing(TipModel.oStay2.Code) AndAlso TipModel.oStay2.Code.Length > 0 Then
                            al.Add(TipModel.oStay2.Code)
                        Else
                            al.Add("(Stay 2)")
                        End If

                    End If
                    AddaRow(tbl, al)

                    al = New ArrayList
                    al.Add("Attachment Ht")
                    If TipModel.oPlant1.Include Then al.Add(TipModel.oPlant1.AttachHt & units)
                    If TipModel.oPlant2.Include Then al.Add(TipModel.oPlant2.AttachHt & units)
                    If TipModel.oStay1.Include Then al.Add(TipModel.oStay1.AttachHt & units)
                    If TipModel.oStay2.Include Then al.Add(TipModel.oStay2.AttachHt & units)
                    AddaRow(tbl, al)

                    al = New ArrayList
                    al.Add("Direction")
                    If TipModel.oPlant1.Include Then al.Add(TipModel.oPlant1.Direction & "°")
                    If TipModel.oPlant2.Include Then al.Add(TipModel.oPlant2.Direction & "°")
                    If TipModel.oStay1.Include Then al.Add(TipModel.oStay1.Direction & "°")
                    If TipModel.oStay2.Include Then al.Add(TipModel.oStay2.Direction & "°")
                    AddaRow(tbl, al)

                    ' Plants get blank cells in this row so stay angles stay under their stay
                    ' columns, e.g. with Plant 1 and Stay 1 included the row is "Angle to Gnd",
                    ' "", "30°".
                    If stayExists Then
                        al = New ArrayList
                        al.Add("Angle to Gnd")
                        If TipModel.oPlant1.Include Then al.Add("")
                        If TipModel.oPlant2.Include Then al.Add("")
                        If TipModel.oStay1.Include Then al.Add(TipModel.oStay1.AngletoGround & "°")
                        If TipModel.oStay2.Include Then al.Add(TipModel.oStay2.AngletoGround & "°")
                        AddaRow(tbl, al)
                    End If

                    If TipModel.oPlant1.Include Then
                        ' Option Compare Text makes this code comparison case-insensitive.
                        If TipModel.oPlant1.Code = "fixed load" Then
                            al = New ArrayList
                            al.Add("Fixed load mag.")
                            al.Add(TipModel.oPlant1.Load & " " & LoadIM)
                            ' Plant 1 is always the second column when included. The blanks pad
                            ' the row with one cell per other included item.
                            If TipModel.oPlant2.Include Then al.Add("")
                            If TipModel.oStay1.Include Then al.Add("")
                            If TipModel.oStay2.Include Then al.Add("")

                            AddaRow(tbl, al)
                        End If
                    End If

                End If

                .AddParagraph(" ") 'space

                ' In VB a Nothing string equals "", so a pole with no comment adds no comment
                ' paragraph.
                If TipModel.TiploadPoleObject.Comment <> "" Then
                    .AddParagraph("Comment: " & TipModel.TiploadPoleObject.Comment, "Norm-italic")
                    .AddParagraph(" ")
                End If

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a strength row when the pole type is found in StructuresDB_orig, and nothing otherwise.
    ''' The ultimate limit is shown, followed by the transverse limit when that is positive. For
    ''' example, 20 and 12 give "20/12" plus the load unit.
    ''' </summary>
    Private Sub InsertPoleDetails2(ByRef tbl As MigraDoc.DocumentObjectModel.Tables.Table)
        'strength

        Try

            Dim structdta As StructParameters
            If StructuresDB_orig.Contains(TipModel.TiploadPoleObject.PoleType) Then
                structdta = StructuresDB_orig(TipModel.TiploadPoleObject.PoleType)

                Dim strength = structdta.limitultimate.ToString
                If Not IsDBNull(structdta.limitTrans) AndAlso structdta.limitTrans > 0 Then strength &= "/" & structdta.limitTrans.ToString
                AddaRow(tbl, "Strength", strength & LoadIM)

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the results table with a label column plus one column per ticked load case, in the
    ''' order of ResultsAll's keys. Each row reads one key from every case's value dictionary. A
    ''' missing key leaves that cell blank, and a row is kept only if some case supplied a value.
    ''' Rectangular poles get extra face/side rows in the same table.
    ''' </summary>
    Private Sub InsertTiploadResults()

        Try

            Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table = Nothing

            With Section0
                .AddParagraph(" ", "title")
                .AddParagraph("Tipload result", "title")
                .AddParagraph("Pole loadings", "Heading3")

                Dim valuesCollection As New Dictionary(Of String, Object)
                Dim rowIDX As Int16
                Dim colIDX As Int16
                ' Sets the number of case columns; rowContent holds the label plus one slot per
                ' case.
                Dim numConditions = TipModel.LoadsTicked

                'now add a table to contain the temp info
                tbl = .AddTable
                tbl.BottomPadding = Unit.FromMillimeter(1)
                tbl.Style = "norm-sml"

                Dim Column1Width = "4cm"
                ' Narrows columns when there are many cases so the table fits the 18cm between
                ' margins: 5 cases take 4 + 5×2.5 = 16.5cm, whereas 4 cases at 3.4cm take 17.6cm.
                Dim ColumnWidths = If(numConditions > 4, "2.5cm", "3.4cm")

                tbl.AddColumn(Column1Width)

                'add the columns
                For colIDX = 2 To numConditions + 1 'first col is for field names
                    tbl.AddColumn(ColumnWidths)

                Next

                'now start to add rows...
                Dim rowContent(numConditions) As String

                ' fields and Labels are parallel arrays; the label text "Wind direction" and
                ' "Result" is tested below, so renaming those labels changes behaviour.
                Dim fields() As String = {"loadname", "result", "load", "direction", "worst dir", "polecapacity", "%hor", _
                 "stayloads", "vert", "%vert", "overlimit", "B&C check", "worst load unstayed"}

                Dim Labels() As String = {"Load name", "Result", "Resultant load", "Direction", "Wind direction", "Pole capacity ØR", _
                                           "% Loaded (hor)", "Stay loads", "Vertical load", "% Loaded (vert)", "Conductor over Limit", "B&C Check", "Max unstayed Load"}
                Dim CountValuesWeWantIs As Int16 = 0
                For rowIDX = 0 To fields.Count - 1 'For each desired item of info...

                    Dim GotInfo As Boolean = False

                    ' Resets every case cell so values from the previous row cannot carry over
                    ' into this one.
                    rowContent(0) = Labels(rowIDX)

                    For i As Int16 = 1 To numConditions
                        'add a column
                        rowContent(i) = "" 'reset all fields in that row
                    Next

                    For colIDX = 0 To TipModel.ResultsAll.Count - 1

                        Try
                            ' Indexing Keys by position walks the dictionary's enumeration order,
                            ' which sets the column order for every row.
                            valuesCollection = TipModel.ResultsAll(TipModel.ResultsAll.Keys(colIDX))

                            ' Wind direction is meaningful only for wind loads; NotaWindLoad
                            ' returns True for other loads, which print "N/A".
                            If Labels(rowIDX) = "Wind direction" Then
                                'special case, do not display where not needed...
                                If Not NotaWindLoad(valuesCollection("loadname")) Then
                                    rowContent(colIDX + 1) = valuesCollection.Item(fields(rowIDX)).ToString
                                Else
                                    rowContent(colIDX + 1) = "N/A"
                                End If
                                GotInfo = True
                                CountValuesWeWantIs += 1

                            ElseIf fields(rowIDX) = "overlimit" Then
                                'we may need to present more than one line (one for each overload)
                                If valuesCollection.Keys.Contains("overlimit") Then

                                    ' The value is a 1-based VB Collection whose items are
                                    ' Collections keyed condcode, direction, attht and
                                    ' percentloaded. Every overload is joined into one multi-line
                                    ' cell, e.g. "Cond: …", then "Direction 90°; Height 9.5", then
                                    ' "@ 112%".
                                    Dim overloadCol As Collection = valuesCollection.Item(fields(rowIDX)) 'a collection of collections
                                    Dim comboArray = "" 'a string to contain the array items above, formatted.

                                    For i As Int16 = 1 To overloadCol.Count 'for each item in the master collection
                                        Dim tmp As Collection = overloadCol.Item(i)

                                        comboArray += "Cond: " & tmp("condcode") & vbCrLf &
                                        "Direction " & tmp("direction") & "°" & "; Height " &
                                        tmp("attht") & vbCrLf &
                                        "@ " & tmp("percentloaded") & "%" & vbCrLf
                                    Next
                                    rowContent(colIDX + 1) = comboArray

                                    GotInfo = True
                                    CountValuesWeWantIs += 1
                                End If
                            Else

                                ' And binds tighter than Or, so this reads (label is "Result" And
                                ' the key exists) Or label is not "Result". A load case that lacks
                                ' "result" leaves its cell blank; the Result row still prints if
                                ' any case had one.
                                If Labels(rowIDX) = "Result" And valuesCollection.Keys.Contains("result") Or Labels(rowIDX) <> "Result" Then
                                    rowContent(colIDX + 1) = valuesCollection.Item(fields(rowIDX)).ToString
                                    GotInfo = True
                                    CountValuesWeWantIs += 1
                                Else
                                    ' Skips to the next case, leaving this case's Result cell
                                    ' blank.
                                    Continue For

                                End If

                            End If

                        Catch ex As Exception
                        End Try
                    Next

                    ' The load-name row is always added as the shaded header; later rows appear
                    ' only when at least one case filled a cell.
                    If rowIDX = 0 Then
                        AddHeaderRow(tbl, rowContent)
                    Else
                        If GotInfo Then AddaRow(tbl, rowContent)
                    End If

                Next

                If TipModel.ResultsAll.Count > 0 Then CountValuesWeWantIs = ((CountValuesWeWantIs + 1) / TipModel.ResultsAll.Count)

                'now add face and  side stuff - not for round poles...
                If TipModel.TiploadPoleObject.Face.ToString.Length > 0 AndAlso TipModel.TiploadPoleObject.Face > 0 Then

                    Dim CountValuesActuallyFound As Int16 = 0
                    Dim fields2() As String = {"worst-face", "%face", "worst-side", "%side", "worst-tip-on-face", "worst-tip-on-face-windangle",
                                           "worst-tip-on-side", "worst-tip-on-side-windangle"}

                    Dim Labels2() As String = {"Load - face", "% Loaded (face)", "Load - side", "% Loaded (side)", "Worst load on face", "(Wind from)",
                                           "Worst load on side", "(Wind from)"}

                    For rowIDX = 0 To fields2.Count - 1 'For each desired item of info...

                        Dim GotInfo As Boolean = False
                        rowContent(0) = Labels2(rowIDX)
                        For i As Int16 = 1 To numConditions
                            rowContent(i) = "" 'reset all fields in that row
                        Next

                        For colIDX = 0 To TipModel.ResultsAll.Count - 1 'For each circuit...

                            Try

                                valuesCollection = TipModel.ResultsAll(TipModel.ResultsAll.Keys(colIDX))
                                rowContent(colIDX + 1) = valuesCollection.Item(fields2(rowIDX)).ToString
                                GotInfo = True
                                CountValuesActuallyFound += 1

                            Catch ex As Exception
                            End Try
                        Next

                        If GotInfo Then AddaRow(tbl, rowContent)

                    Next

                    If TipModel.ResultsAll.Count > 0 Then CountValuesWeWantIs += (CountValuesActuallyFound / TipModel.ResultsAll.Count)

                End If
                ' Draws the outer box and inner grid over every column (label plus cases) and
                ' every row added so far.
                tbl.SetEdge(0, 0, numConditions + 1, tbl.Rows.Count, Tables.Edge.Box Or Tables.Edge.Interior, _
                      BorderStyle.Single, Unit.FromMillimeter(0.1))

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Checks option sections loading1 to loading7 for the load name, and the first match decides.
    ''' A windcond of zero or less returns True, meaning not a wind load. If no section matches, or
    ''' the conversion fails, the result is False and the wind direction is shown.
    ''' </summary>
    Private Function NotaWindLoad(ByVal ldname As String) As Boolean
        'returns true if ldname is not a wind-only load
        Try

            For i As Int16 = 1 To 7
                If PnWModel.clspnwmodel.GetPnWOpt("loading" & i.ToString, "name") = ldname Then
                    'An item of name ldname was found
                    If Convert.ToSingle(PnWModel.clspnwmodel.GetPnWOpt("loading" & i.ToString, "windcond", "0")) <= 0 Then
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
    ''' The call order here is the order of content in the report. LoadColNames must run before
    ''' InsertCCTDetails, which looks labels up in ColNames. The circuit table comes last and starts
    ''' on a new page.
    ''' </summary>
    Private Sub AddContent()

        Try

            With Section0

                Dim content As String

                InsertFooter()
                InsertHeading()
                If Metric Then
                    units = "m"
                    units2 = "mm"
                Else
                    units = "ft"
                    units2 = "in"
                End If

                LoadColNames()
                InsertPoleDetails()
                InsertTopoMults()
                InsertTiploadResults()
                .AddParagraph("")

                InsertKingboltLoadings()
                .AddParagraph("")

                content = "Units: " & vbCrLf


                If Metric Then
                    content &= "Lengths: metres" & vbCrLf
                    content &= "Tensions: kN" & vbCrLf
                    content &= "Temperature: °C" & vbCrLf
                Else
                    content &= "Lengths: feet" & vbCrLf
                    content &= "Tensions: lbs" & vbCrLf
                    content &= "Temperature: °F" & vbCrLf
                End If


            End With

            InsertCCTDetails()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub


    ''' <summary>
    ''' Reads eight multipliers from the "topomult" option section, keys "1" to "8" (default 1.0),
    ''' and prints them on one line. directionNames has a blank entry at index 0 so that key i lines
    ''' up with name i, e.g. "N: 1.00, NE: 1.10, …, NW: 1.00".
    ''' </summary>
    Private Sub InsertTopoMults()

        Try
            Dim toppos = "", tp As String

            Dim directionNames() As String = {"", "N", "NE", "E", "SE", "S", "SW", "W", "NW"}

            For i As Int16 = 1 To 8
                tp = CStr(Format(PnWModel.clspnwmodel.GetPnWOpt("topomult", i.ToString, 1.0F), "0.00"))

                toppos &= directionNames(i) & ": " & tp & ", "

            Next
            ' Removes the trailing ", " left by the last entry.
            toppos = toppos.Substring(0, toppos.Length - 2)
            Section0.AddParagraph("Topographic Multipliers", "norm-bold")
            Section0.AddParagraph(toppos)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Lists each distinct attachment height from dtKingboltResults, highest first, with the
    ''' largest load found at that height and its direction and load case. Nothing is printed when
    ''' there are no rows.
    ''' </summary>
    Private Sub InsertKingboltLoadings()

        Try
            Dim dr As DataRow
            Dim drs_KingboltResults() As DataRow

            Dim SR_attht As Single
            Dim attht_List As New List(Of Single)
            Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table

            'first test if there are any datarows before displaying anything
            drs_KingboltResults = TipModel.dtKingboltResults.Select(Nothing, "attht DESC")

            'Get a list of attachment heights column
            For Each dru In drs_KingboltResults
                ' Selecting with "attht DESC" first means the distinct list keeps heights in
                ' descending order.
                If Not attht_List.Contains(dru("attht")) Then attht_List.Add(dru("attht"))
            Next

            If attht_List.Count > 0 Then
                'there is a message
                Section0.AddParagraph("Kingbolt Loadings", "Heading3")
                tbl = Section0.AddTable
                tbl.BottomPadding = Unit.FromMillimeter(1)
                tbl.Style = "norm-sml"

                tbl.AddColumn("2.1cm")
                tbl.AddColumn("2.1cm")
                tbl.AddColumn("2.1cm")
                tbl.AddColumn("3cm")

                AddHeaderRow(tbl, "Attach. Ht", "Load", "Direction", "Load case")

                For Each SR_attht In attht_List
                    'Get SortedResults.
                    drs_KingboltResults = TipModel.dtKingboltResults.Select("attht=" & SR_attht.ToString(System.Globalization.CultureInfo.InvariantCulture), "load DESC")

                    ' Sorting by "load DESC" puts the largest load for this height first.
                    dr = drs_KingboltResults(0)
                    'table shows attht, load, direction,

                    AddaRow(tbl, SR_attht.ToString, dr("load").ToString, dr("direction").ToString, dr("loadname").ToString)
                Next

                ' Borders cover the 4 columns and the header plus one row per height.
                tbl.SetEdge(0, 0, 4, attht_List.Count + 1, Tables.Edge.Box Or Tables.Edge.Interior, _
                 BorderStyle.Single, Unit.FromMillimeter(0.1))

                Section0.AddParagraph("", "title")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try


    End Sub

    ''' <summary>
    ''' Adds one primary footer paragraph with three parts separated by tabs: date, time and pole
    ''' ID; the page number; and a version string with the licence serial. For example, common
    ''' version 3.2 with an empty Version gives "v3.2/" followed by the assembly version.
    ''' </summary>
    Private Sub InsertFooter()
        Try

            Dim p As MigraDoc.DocumentObjectModel.Paragraph

            Dim tmp1 As String = "v" & CommonInfo("version").ToString
            Dim tmp2 As String = Me.Version
            If tmp2 = "" Then tmp2 = Assembly.GetExecutingAssembly.GetName().Version.ToString()
            tmp1 &= "/" & tmp2

            p = New MigraDoc.DocumentObjectModel.Paragraph
            p.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString & ".  " & TipModel.TiploadPoleObject.ID)

            p.AddTab()
            p.AddPageField()
            p.AddTab()
            p.AddText("Report by Poles 'n' Wires " & tmp1 & " #" & PnWModel.clsGlobalProperties.LicenceFileValues("serial"))
            Section0.Footers.Primary.Add(p)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' Prints dt_Tip transposed, with circuits as columns and selected fields as rows. Each table
    ''' holds at most 6 circuits, and a page break comes before every second table. The last row
    ''' gives each circuit's span reduction factor.
    ''' </summary>
    Private Sub InsertCCTDetails()
        Try
            Dim numCircuits As Int16

            With Section0
                Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table

                tbl = Nothing
                Dim int1, int2 As Int16
                Dim dr As DataRow
                Dim cq As Single

                Dim dv_tip As DataView

                dv_tip = New DataView()
                dv_tip.Table = TipModel.dt_Tip
                numCircuits = dv_tip.Count
                ' A pole with no circuits gets neither the page break nor the heading.
                If numCircuits = 0 Then Return 'nothing to do

                .AddPageBreak()
                .AddParagraph("Circuit details", "title")

                Dim content(6) As String

                'do the table row by row, same as above

                For cctcol1 As Int16 = 1 To numCircuits Step 6

                    'First CCT is in column two... 2 -7
                    int1 = cctcol1 - 1
                    ' int1 and int2 are the zero-based first and last rows in this chunk. With 8
                    ' circuits the passes give 0 to 5 and then 6 to 7, since 6 + 6 exceeds 8.
                    int2 = IIf(int1 + 6 > numCircuits, numCircuits - 1, int1 + 6 - 1)

                    ' cctcol1 takes 1, 7, 13, 19, 25…, so the break fires at 13 and 25, placing
                    ' two tables on each page.
                    If (cctcol1 - 1) Mod 12 = 0 And cctcol1 > 1 Then
                        .AddPageBreak()
                    End If
                    tbl = .AddTable
                    tbl.BottomPadding = Unit.FromMillimeter(2)
                    tbl.Style = "norm-sml"

                    tbl.AddColumn("3cm")

                    Dim icol As Int16
                    For icol = 1 To (int2 - int1) + 1
                        tbl.AddColumn("2.5cm")
                        content(icol) = ""
                    Next

                    With tbl
                        ' Resizes content to the label plus this chunk's circuits, so shorter
                        ' final chunks produce shorter rows.
                        ReDim content((int2 - int1) + 1)
                        content(0) = "Fields"
                        Dim colcnt As Int16 = 1
                        For inTmp = int1 To int2
                            ' Circuit headers are numbered from 1 across all chunks, e.g. the
                            ' second chunk starts at "CCT 7".
                            content(colcnt) = "CCT " & (inTmp + 1).ToString
                            colcnt += 1
                        Next
                        AddHeaderRow(tbl, content)

                        Dim RowNo As Int16 = 0
                        Dim bg As String

                        ' Rows follow the column order of dt_Tip, not of cols_Showing; only listed
                        ' columns are printed.
                        For cctcol2 = 0 To dv_tip.Table.Columns.Count - 1
                            Dim colname = dv_tip.Table.Columns(cctcol2).ColumnName

                            If cols_Showing.Contains(colname) Then
                                RowNo += 1
                                bg = IIf(RowNo Mod 2 = 0, "tableheadingalt8", "tableheading8") 'can be overridden...
                                'first col has the name even if the final cct properties differ!
                                content(0) = ColNames(colname)

                                For i As Int16 = 1 To (int2 - int1) + 1
                                    content(i) = ""
                                Next
                                colcnt = 1
                                For cctrow = int1 To int2
                                    dr = dv_tip(cctrow).Row
                                    If RowNo Mod 2 = 0 Then
                                        bg = "tablecellaltc8"
                                    Else
                                        bg = "tablecellc8"
                                    End If

                                    content(colcnt) = dr(cctcol2)
                                    ' The tension cell carries its type when it is not plain
                                    ' tension. "Table" values also show %CBL and tension in
                                    ' brackets, e.g. 12.3 on a conductor with CBL 41 adds "(30
                                    ' %CBL)" and "(12.3)". "%CBL" values show the equivalent
                                    ' tension.
                                    If colname = "tensvalue" Then

                                        If dr("tenstype") <> "Tension" Then content(colcnt) &= " " & dr("tenstype")
                                        If dr("tenstype") = "Table" Then
                                            Dim tmp = TableToPerCBL(dr)
                                            content(colcnt) &= vbCrLf & "(" & tmp.Item1 & " %CBL)" & vbCrLf & "(" & tmp.Item2 & ")"
                                        End If
                                        If dr("tenstype") = "%CBL" Then
                                            content(colcnt) &= vbCrLf & "(Tension " & PerCBLToTension(dr) & ")"
                                        End If
                                    End If

                                    colcnt += 1

                                Next

                                AddaRow(tbl, content)
                            End If
                        Next

                        bg = IIf(RowNo Mod 2 = 0, "tableheading8", "tableheadingalt8")
                        For i As Int16 = 1 To (int2 - int1) + 1
                            content(i) = ""
                        Next
                        ' Adds a final row with each circuit's span reduction factor, computed
                        ' through api from the circuit's section length and rounded to 3 decimals.
                        content(0) = "Span Red factor"
                        colcnt = 1
                        For cctrow = int1 To int2
                            dr = dv_tip(cctrow).Row
                            cq = api.GetSRF(api.SRF, dr("sectlen"), True, "")
                            If RowNo Mod 2 = 0 Then
                                bg = "tablecellc8"
                            Else
                                bg = "tablecellaltc8"
                            End If

                            content(colcnt) = Math.Round(cq, 3)
                            colcnt += 1

                        Next

                        AddaRow(tbl, content)

                        Dim hdr As Int16 = 2

                        ' colcnt has moved one past the last circuit, so it equals the label
                        ' column plus circuit columns. The row count is the header plus the SRF
                        ' row plus one row per cols_Showing name, e.g. 12 names give 14 rows when
                        ' dt_Tip holds all of them.
                        tbl.SetEdge(0, 0, colcnt, cols_Showing.Count + hdr, Tables.Edge.Box Or Tables.Edge.Interior,
                                    BorderStyle.Single, Unit.FromMillimeter(0.1))

                    End With
                    ' Adds spacing after each chunk's table.
                    .AddParagraph("", "title")
                Next 'CCT

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Multiplies the percentage by the conductor's CBL from CondDB and divides by 100, rounding to
    ''' 0.1; e.g. 25 % of a 40 CBL gives 10.0. After an error message the function returns 0.
    ''' </summary>
    Private Function PerCBLToTension(ByVal dr As DataRow) As Single
        'Only to be called where dr.Item("tenstype") = "%CBL"
        '41.1 % CBL = 12.3 kN
        Try

            Dim cp As CondParameters = CondDB(dr("conductor"))
            Dim tens As Single = (dr("tensvalue") * cp.CBL) / 100

            Return Math.Round(tens, 1)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Converts a table-type tension to kN with TabletokN, then expresses it as a percentage of the
    ''' conductor's CBL. It returns (percent, tension), each rounded to 0.1. After an error message
    ''' the result is (0, 0).
    ''' </summary>
    Private Function TableToPerCBL(ByVal dr As DataRow) As (Single, Single)
        'Only to be called where dr.Item("tenstype") = "Table"

        Try
            Dim tens = PnWModel.clspnwmodel.TabletokN(dr("tensvalue"), dr("conductor"))
            Dim cp As CondParameters = CondDB(dr("conductor"))
            Dim percbl = tens / cp.CBL * 100

            Return (Math.Round(percbl, 1), Math.Round(tens, 1))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Adds one row and fills its cells left to right from the list. DBNull entries leave their
    ''' cell empty, and appending "" turns Nothing into empty text. The table needs at least as many
    ''' columns as the list has items.
    ''' </summary>
    Private Sub AddaRow(ByRef tabl As MigraDoc.DocumentObjectModel.Tables.Table, ByVal al As ArrayList)
        Try
            Dim firstRow = tabl.AddRow()
            Dim firstRowCell As MigraDoc.DocumentObjectModel.Tables.Cell

            For colnum As Int16 = 0 To al.Count - 1
                If Not IsDBNull(al(colnum)) Then
                    firstRowCell = firstRow.Cells.Item(colnum)
                    firstRowCell.AddParagraph(al(colnum) & "")
                End If
            Next colnum
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the strings into an ArrayList so both overloads share the same cell-filling rules.
    ''' </summary>
    Private Sub AddaRow(ByRef tabl As MigraDoc.DocumentObjectModel.Tables.Table, ByVal ParamArray things() As String)
        Try
            Dim al As New ArrayList
            For i As Int16 = 0 To things.Length - 1
                al.Add(things(i))
            Next i
            AddaRow(tabl, al)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a pale green header row with the "norm-c" style on each filled cell; empty strings
    ''' leave their cell blank and unstyled.
    ''' </summary>
    Private Sub AddHeaderRow(ByRef tabl As MigraDoc.DocumentObjectModel.Tables.Table, ByVal ParamArray things() As String)
        Try
            Dim firstRow = tabl.AddRow()
            Dim firstRowCell As MigraDoc.DocumentObjectModel.Tables.Cell

            firstRow.Shading.Color = Colors.PaleGreen

            For colnum As Int16 = 0 To things.Length - 1
                If Not IsDBNull(things(colnum)) AndAlso things(colnum).Length > 0 Then
                    firstRowCell = firstRow.Cells.Item(colnum)
                    firstRowCell.AddParagraph(things(colnum) & "")
                    firstRowCell.Style = "norm-c"

                End If
            Next colnum
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
