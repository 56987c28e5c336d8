' Holds the shared state for one sag-tension run and turns its results into a PDF report with
' MigraDoc. MainCalculationCall runs the calculation and, only when it succeeds, GeneratePDF
' builds a section. In that section AddContent writes the headings and the loading-limits grid
' from the loadings table, then the results grid. CreateReportTable builds that grid from
' tblInitial and tblAfterIceWindLoad by reordering, filling, pruning and sorting rows into
' dtTotalReport and its metric copy. Both source tables need the columns SetUpDTs gives them. For
' a messenger, two passes share one document: the first, with FirsttimeThrough set, saves ob and
' the bare-cable tensions, and the second adds its section with ob written over the top row and
' renders the file.
Option Compare Text
Imports SagCalcOneInstalation
Imports System.IO
Imports PnWModel
Imports JalriMex
Imports MigraDoc
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering

Module modClsCT
  'copied from clsCT
  Public conductorPopertyDataTable As New DataTable
    Public conductorPopertyDataTable_original As DataTable
  Friend IceDens As Single
  ''' <summary>
  ''' The same coefficient appears as a literal in lbft2mph and mph2lbft, so this constant and those
  ''' two functions must change together.
  ''' </summary>
  Friend Const AirDens As Single = 0.00256
  Friend Const cCreepa As Single = 0.1
  Friend Const cCreepb As Single = 0.2
  Friend Const MinSpanLen As Single = 50
  Public helper As New SagCalcHelper
  Friend TempList(20) As Decimal  '21 temps accepted in a load
  Friend cntLoadings As Int16
  Public WithEvents dtLoadings As New DataTable
  Public dtLoadTemps As New DataTable
  Public dtLoadingsForDisplay As New DataTable
  Public dtLoadTempsForDisplay As New DataTable
  Public ProjName As String
  Public tblAfterLoad As New DataTable
  Public tblAfterIceWindLoad As New DataTable
  Public tblInitial As New DataTable  'for columns tcpfm, tlotsn, H, sag,effectiveWeight, currentPcentRTS
  Public tblReport As New DataTable   'tcpfm, tlotsn, H, sag,effectiveWeight, currentPcentRTS,H final, sag final
  Public collCases As New Collection
  Friend Creepline As Int16 = -1
  ''' <summary>
  ''' Like windiceline and windonlyline, a negative value makes CreateReportTable leave this case's
  ''' wind, ice and k unfilled, so they print as 0.
  ''' </summary>
  Friend INstLine As Int16 = -1
  Friend lowLine As Int16 = -1
  Friend windiceline As Int16 = -1
  Friend windonlyline As Int16 = -1
  Public GovLoadCase As String
  Friend FinalLimit As Single
  Friend time1, time2, time3, time4 As Object
  Friend ThereisAfinalLimit As Boolean
  Public TempTens As New Dictionary(Of String, Object)
  Public mXMLcontents As String
  Friend mMES As Single
  Friend mInclinedFt As Single
  Friend mDefCond As String
  Friend mUseForSegment As Boolean
  Friend mUseforTipload As Boolean
  Friend creepTempr As Decimal
    ''' <summary>
    ''' Printed under the loading-limits heading when it is not Nothing.
    ''' </summary>
    Public _Reportingcase As String
    ''' <summary>
    ''' When False, AddContent prints the creep temperature taken from collCases("creept") and
    ''' converted to °F.
    ''' </summary>
    Friend DontUseCreep As Boolean = False
    Friend second_init_limit As Single
    Friend maxinitlimit As Double
    Public dtTotalReport As New DataTable
    Public dtTotalReport_metric As New DataTable
    Public dataSetLoadings As New DataSet
    Public CondBasicParams As String  'weight, diameter, etc
    Friend Twinned As Boolean = False
    Friend OriginalWt As Double
    Public IsMessenger As Boolean
    ''' <summary>
    ''' Set by CreateReportTable on messenger runs from the H of the low-temperature row (row 2
    ''' before pruning).
    ''' </summary>
    Friend MessLoadedTens As Single
    ''' <summary>
    ''' Always set by CreateReportTable from the wind-ice row (row 0), even when that row is later
    ''' dropped from the report.
    ''' </summary>
    Friend BareLoadedTens As Single
    Friend BareLoadedWt As Single
    ''' <summary>
    ''' Filled on a messenger's first pass with one value per report column: columns 0 to 3 (TC,
    ''' wind, ice, k) from the wind-ice row, the rest from the low-temperature row. The second pass
    ''' writes it over the top sorted row.
    ''' </summary>
    Friend ob() As Object
    Friend hiWt As Single
    Friend thisDiam As Single
    Friend thisCondWt As Single
    ''' <summary>
    ''' Chooses between the two messenger passes in GeneratePDF, AddContent and CreateReportTable;
    ''' it has no effect when IsMessenger is False.
    ''' </summary>
    Friend FirsttimeThrough As Boolean
    ''' <summary>
    ''' Module-level, so a messenger's second pass adds its section to the document and output path
    ''' created on the first pass.
    ''' </summary>
    Dim doc1 As Document
    Dim aFile As String
    Friend MessNum As Single
    Friend MessWt As Single
    Friend MessDiam As Single
    Friend Issag10_v2_compatible As Boolean

    Friend LoadName As String
    ''' <summary>
    ''' Same order as the nine columns CreateReportTable leaves in dtTotalReport: TC, Wind, ice, k,
    ''' effectiveWeight, sagft final, H final, SagFt, H. colDisplayName holds the matching headings
    ''' in the same positions.
    ''' </summary>
    Friend colname() As String = {"tc", "wind", "ice", "k", "effectiveweight", "sagft final", "h final", "sagft", "h"}
  Friend colDisplayName() As String = {"Temp °F", "Wind", "Ice", "k", "Effective Weight", "Final sag", "Final Tension", "Initial sag", "Initial Tension"}
  Friend TrialMode As Boolean
  Friend apim As New clspnwmodel  'a model for solo, that is, no integrated segments

  ''' <summary>
  ''' Raised from dtLoadings_RowChanged whenever a row of dtLoadings changes.
  ''' </summary>
  Public Event LoadingsCustomised()

  ''' <summary>
  ''' When helper is Nothing, builds a new SagCalcHelper whose output file name in the temp folder
  ''' carries a time stamp, with new conductor and install objects, and looks nothing up. Otherwise
  ''' it stores sCond and copies the maximum operating temperature, RTS and unit weight from the
  ''' matching row of conductorPopertyDataTable. Any failure, including no matching row, ends in a
  ''' message box instead of an exception.
  ''' </summary>
  Public Sub initUTSetc(ByVal sCond As String)
    'call SagCalc to get cable UTS, diam, etc
    Try
      If IsNothing(helper) Then
        helper = New SagCalcHelper
        helper.CalcParamsOrig.OutputDirectory = System.IO.Path.GetTempPath
        helper.CalcParamsOrig.OutputDataXMLFileName = helper.CalcParamsOrig.OutputDirectory & System.IO.Path.DirectorySeparatorChar & "SagCalcresult.out" & Date.Now.ToString("MM.dd.yyyy.hh.mm.ss") & ".xml"
        helper.CalcParamsOrig.Conductor = New ACCCSagCalcConductor
        helper.CalcParamsOrig.InstallCondition = New ACCCSagCalcInstallCondition
        helper.CalcParamsOrig.Conductor.ConductorProperty = New ConductorProperty
        helper.CalcParamsOrig.databasefilename = modVars.dbName
      Else
        helper.condctrName = sCond
        ' Single quotes are doubled so a name containing an apostrophe still forms a valid Select
        ' filter. Only the first match is used, and an empty result makes ROs(0) throw into the
        ' Catch.
        Dim ROs() As DataRow = conductorPopertyDataTable.Select("ConcantenatedConductorName='" & helper.condctrName.Replace("'", "''") & "'")
        helper.CalcParamsOrig.Conductor.ConductorProperty.MaxOperTempr = ROs(0)!MaxOpTemp_C
        ' A TW pair has twice the strength and weight of one conductor, as JalriMex's controller
        ' takes them.
        Dim pair As Short = If(helper.CalcParamsOrig.Conductor.ConductorProperty.IsTW, 2, 1)
        helper.CalcParamsOrig.Conductor.ConductorProperty.RTSUltimateTension = ROs(0)!TotalRTS_lbf * pair
        ' The table weight is per 1000 ft, so dividing by 1000 gives lb/ft: 1200 becomes 1.2, or
        ' 2.4 for a TW pair.
        helper.CalcParamsOrig.Conductor.ConductorProperty.wUnitWeight = ROs(0)!TotalNominalWeight_lbpkft / 1000 * pair
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub
  ''' <summary>
  ''' Runs one case through modMainCalc and builds the report only on success. A failed run leaves
  ''' doc1 and the saved file as they were, and the result goes back to the caller.
  ''' </summary>
  Friend Function MainCalculationCall(ByVal aCond As String, ByVal RSLEn As Single, ByVal showpdf As Boolean, Optional ByVal secondRun As Boolean = False) As Boolean
    'aCond="conductor name"
    Dim Sucess As Boolean
    'called for each case
    Sucess = modMainCalc.MainCalculationCallex(aCond, RSLEn, secondRun)
    If Sucess Then GeneratePDF(showpdf)
    Return Sucess
  End Function
  ''' <summary>
  ''' Columns added by name alone are String-typed. tblAfterLoad and tblAfterIceWindLoad are clones
  ''' with the same six columns, and SetUptblReports reads its column types from them.
  ''' </summary>
  Public Sub SetUpDTs()
    tblInitial.Columns.Clear()
    tblInitial.Columns.Add("TC")
    tblInitial.Columns.Add("TlTsn")
    tblInitial.Columns.Add("H")
    tblInitial.Columns.Add("SagFt")
    tblInitial.Columns.Add("effectiveWeight")
    tblInitial.Columns.Add("currentPcentRTS")
    tblAfterLoad = tblInitial.Clone
    tblAfterIceWindLoad = tblInitial.Clone
    SetUptblReports()
  End Sub
  ''' <summary>
  ''' Rebuilds an empty tblReport with tblInitial's columns plus H final and sagft final, then
  ''' reorders them. DataTable column lookups ignore case, so "h" finds "H" and "effectiveweight"
  ''' finds "effectiveWeight".
  ''' </summary>
  Private Sub SetUptblReports()
    Dim acol As DataColumn
    Try
      tblReport = Nothing
      tblReport = New DataTable
      tblReport.TableName = "reports"
      For Each col As DataColumn In tblInitial.Columns
        acol = New DataColumn
        acol.ColumnName = col.ColumnName
        acol.DataType = col.DataType
        tblReport.Columns.Add(acol)
      Next
      acol = New DataColumn
      acol.ColumnName = "H final"
      acol.DataType = tblAfterIceWindLoad.Columns("h").DataType
      tblReport.Columns.Add(acol)
      acol = New DataColumn
      acol.ColumnName = "sagft final"
      acol.DataType = tblAfterIceWindLoad.Columns("sagft").DataType
      tblReport.Columns.Add(acol)
      ' Starting order TC, TlTsn, H, SagFt, effectiveWeight, currentPcentRTS, H final, sagft
      ' final. The five SetOrdinal calls turn it into TC, effectiveWeight, sagft final, H final,
      ' SagFt, H, TlTsn, currentPcentRTS.
      tblReport.Columns("effectiveweight").SetOrdinal(1)
      tblReport.Columns("sagft final").SetOrdinal(tblReport.Columns("effectiveweight").Ordinal + 1)
      tblReport.Columns("h final").SetOrdinal(tblReport.Columns("sagft final").Ordinal + 1)
      tblReport.Columns("sagft").SetOrdinal(tblReport.Columns("h final").Ordinal + 1)
      tblReport.Columns("h").SetOrdinal(tblReport.Columns("sagft").Ordinal + 1)
      ' A column's type can only change while the table holds no rows, which holds here because
      ' the table was just created. As a Single, tc sorts by number rather than as text, so 100
      ' comes after 20.
      tblReport.Columns("tc").DataType = GetType(Single)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub
  Friend Function F2C(ByVal what As Single) As Single
    ' Rounded to four decimals: 212 gives 100 and 32 gives 0.
    Return Math.Round((what - 32) * 5 / 9, 4)
  End Function
  Public Function C2F(ByVal what As Single) As Single
    ' Inverse of F2C: 100 gives 212, and -40 gives -40.
    Return Math.Round(what * 9 / 5 + 32, 4)
  End Function
  Friend Function lbft2mph(ByVal what As Single) As Single
    ' Inverse of mph2lbft with the same coefficient: 25.6 gives 100.
    Return Math.Round(Math.Sqrt(what / 0.00256), 2)
  End Function
  Friend Function mph2lbft(ByVal what As Single) As Single
    ' 100 gives 0.00256 × 10000 = 25.6. Rounding to two decimals costs precision at low values: 10
    ' gives 0.256, stored as 0.26.
    Return Math.Round(0.00256 * Math.Pow(what, 2), 2)
  End Function
  Private Sub GeneratePDF(ByVal ShowPDF As Boolean)
    Try
      ' A new document, temp path and style set are created only for a non-messenger run or a
      ' messenger's first pass. A messenger's second pass appends to the doc1 already built, so
      ' the first pass has to come first.
      If IsMessenger = False Or (IsMessenger And FirsttimeThrough) Then
        doc1 = New MigraDoc.DocumentObjectModel.Document
        ' The output path is the temp file name with ".pdf" appended.
        aFile = System.IO.Path.GetTempFileName() & ".pdf"
        'set doc info
        With doc1.Info
          .Author = "Example Author"
          .Title = "Sag Tension Report"
        End With
        DefineStyles(doc1)
      End If
      Dim asec As New Section()
      asec = doc1.AddSection
      asec.PageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.A4
      asec.PageSetup.LeftMargin = Unit.FromCentimeter(2)
      asec.PageSetup.RightMargin = "1cm"
      AddContent(asec)
      ' Rendering happens for a non-messenger run or a messenger's second pass. A messenger's
      ' first pass only adds its section and saves nothing.
      If (IsMessenger And Not (FirsttimeThrough)) Or Not (IsMessenger) Then
        'after all sags generated, or this is the only sag for this project
        Dim render As MigraDoc.Rendering.PdfDocumentRenderer
        PNWReports.Fonts.SetFontResolver()
        render = New PdfDocumentRenderer(True)
        render.Document = doc1
        render.RenderDocument()
        render.PdfDocument.Save(aFile)
        If ShowPDF = True Then
          ' Starting a process on a file path opens it in whatever program the system associates
          ' with .pdf files.
          System.Diagnostics.Process.Start(aFile)
        Else
          Exit Sub
        End If
      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub

    ''' <summary>
    ''' Called only when GeneratePDF creates a document, so the custom styles are added once per
    ''' document. AddContent and the header and footer helpers refer to Title, Norm-bold and Norm-c.
    ''' </summary>
    Private Sub DefineStyles(ByVal adocument As Document)
        Try
            ' Get the predefined style Normal.
            Dim style As Style = adocument.Styles("Normal")
            ' Because all styles are derived from Normal, the next line changes the 
            ' font of the whole document. Or, more exactly, it changes the font of
            ' all styles and paragraphs that do not redefine the font.
            style.Font.Name = "Times New Roman"
            style.Font.Size = 12
            ' Heading1 to Heading9 are predefined styles with an outline level. An outline level
            ' other than OutlineLevel.BodyText automatically creates the outline (or bookmarks) 
            ' in PDF.
            style = adocument.Styles("Heading1")
            style.Font.Name = "Tahoma"
            style.Font.Size = 14
            style.Font.Bold = True
            style.Font.Color = Colors.DarkBlue
            style.ParagraphFormat.PageBreakBefore = True
            style.ParagraphFormat.SpaceAfter = 6
            style = adocument.Styles("Heading2")
            style.Font.Size = 12
            style.Font.Bold = True
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.SpaceBefore = 6
            style.ParagraphFormat.SpaceAfter = 6
            style = adocument.Styles("Heading3")
            style.Font.Size = 10
            style.Font.Bold = True
            style.Font.Italic = True
            style.ParagraphFormat.SpaceBefore = 6
            style.ParagraphFormat.SpaceAfter = 3
            style = adocument.Styles("Header")
            style.ParagraphFormat.AddTabStop("16cm", MigraDoc.DocumentObjectModel.TabAlignment.Right)
            style = adocument.Styles("Footer")
            ' InsertFooter adds two tabs after the date, so its company text lands on the
            ' right-aligned 16.5 cm stop.
            style.ParagraphFormat.AddTabStop("8cm", MigraDoc.DocumentObjectModel.TabAlignment.Center)
            style.ParagraphFormat.AddTabStop("16.5cm", MigraDoc.DocumentObjectModel.TabAlignment.Right)
            style.Font.Size = 8
            ' Create a new style called TextBox based on style Normal
            style = adocument.Styles.AddStyle("TextBox", "Normal")
            style.ParagraphFormat.Alignment = ParagraphAlignment.Justify
            style.ParagraphFormat.Borders.Width = 2.5
            style.ParagraphFormat.Borders.Distance = "3pt"
            style.ParagraphFormat.Shading.Color = Colors.SkyBlue
            'Add new style for Titles
            Dim stl = adocument.Styles.AddStyle("Title", "Normal")
            stl.ParagraphFormat.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            stl.ParagraphFormat.Alignment = ParagraphAlignment.Center
            stl.ParagraphFormat.SpaceAfter = "1cm"
            stl.Font.Size = 16
            stl = adocument.Styles.AddStyle("Norm-bold", "Normal")
            stl.Font.Bold = True
            stl = adocument.Styles.AddStyle("Norm-c", "Normal")
            stl.ParagraphFormat.Alignment = ParagraphAlignment.Center
            stl = adocument.Styles.AddStyle("Norm-sml", "Normal")
            stl.Font.Size = 10
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Print report; styles")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one section. The title and footer go in every time; the project headings and
    ''' loading-limits table only on a non-messenger run or a messenger's first pass. The
    ''' loads-and-sags table, rebuilt by CreateReportTable, always follows.
    ''' </summary>
    Private Sub AddContent(ByVal asec As Section)
        Dim reporttitl As String = ""
        Try
            Dim Tbl As Table
            Dim row1 As Row
            Dim cell1 As Cell
            Dim cn As Int16
            Dim nof_rows As Int16

            asec.AddParagraph("Sag Tension Report (Non-linear methodology)", "Title")
            InsertFooter(asec)

            If (IsMessenger = False Or (IsMessenger And FirsttimeThrough)) Then
                InsertHeaders(asec)
                'insert loading limit tables, which is used for display only
                reporttitl = "Loading limits"
                If LoadName <> "" Then
                    reporttitl &= " (Load case: " & LoadName & ")"
                End If
                asec.AddParagraph(reporttitl)
                If Not IsNothing(_Reportingcase) Then
                    asec.AddParagraph(_Reportingcase)
                End If
                asec.AddParagraph("")
                Tbl = asec.AddTable
                Tbl.BottomPadding = Unit.FromMillimeter(2)
                Dim dtForLoadings As DataTable
                If interfaceIsMetric Then
                    dtForLoadings = dtLoadingsForDisplay
                Else
                    dtForLoadings = dtLoadings
                End If
                ' Column 0 of the loadings table is never printed, so the PDF table has one column
                ' fewer. The six fixed headings need at least six columns, otherwise Cells.Item
                ' throws into the Catch.
                For cn = 1 To dtForLoadings.Columns.Count - 1
                    Tbl.AddColumn(Unit.FromCentimeter(2))
                Next
                row1 = Tbl.AddRow
                row1.Shading.Color = Colors.PaleGreen
                Dim celtitl() As String = {"Usage", "Temp", "Ice", "Wind", "k", "% limit"}

                For cn = 0 To 5
                    cell1 = row1.Cells.Item(cn)
                    cell1.Style = "norm-c"
                    cell1.AddParagraph(celtitl(cn))
                Next

                nof_rows = InsertLoadingsGrid(Tbl, dtForLoadings)
                ' The border covers that many columns and nof_rows + 1 rows, the extra row being
                ' the heading row.
                Tbl.SetEdge(0, 0, dtForLoadings.Columns.Count - 1, nof_rows + 1, Edge.Box Or Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, Unit.FromMillimeter(0.1))

                asec.AddParagraph("Limiting load case: " & GovLoadCase)
                If DontUseCreep = False Then
                    ' collCases stores the creep temperature in °C: 15 prints as 59.
                    asec.AddParagraph("Creep temperature: " & C2F(collCases("creept")).ToString)
                End If
                asec.AddParagraph(" ", "title")
            End If
            'end if firsttime through
            asec.AddParagraph("Loads and Sags")
            If IsMessenger And Not (FirsttimeThrough) Then
                asec.AddParagraph("Below: " & MessNum.ToString & " non-supporting cables added, diameter " & MessDiam.ToString & " in, weight " & MessWt.ToString & " lb/ft")
            End If
            ' CreateReportTable must run before the column count is read, because it replaces
            ' dtTotalReport.
            CreateReportTable()
            Tbl = asec.AddTable
            Tbl.BottomPadding = Unit.FromMillimeter(2)
            For cn = 1 To dtTotalReport.Columns.Count
                Tbl.AddColumn(Unit.FromCentimeter(1.8))
            Next
            InsertResultsHeaderRow(Tbl)
            ' Overwrites the first sorted row of dtTotalReport with the values saved in ob on the
            ' first pass, and converts the table to metric again.
            If IsMessenger And Not (FirsttimeThrough) Then
                For ij As Int16 = 0 To tblReport.Columns.Count - 1
                    dtTotalReport.Rows(0).Item(ij) = ob(ij)
                Next
                dtTotalReport_metric = ConvertReportTableToMetric(dtTotalReport)
            End If
            nof_rows = InsertResultsGrid(Tbl)
            Tbl.SetEdge(0, 0, dtTotalReport.Columns.Count, nof_rows + 1, Edge.Box Or Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, Unit.FromMillimeter(0.1))
            ' On a messenger run, the first pass labels its table as the data before the extra
            ' cables. The second pass may add the compatibility line instead.
            If (IsMessenger And FirsttimeThrough) Then
                asec.AddParagraph("Above: data before non-supporting cables are installed")
            ElseIf IsMessenger And Not (FirsttimeThrough) Then
                If Issag10_v2_compatible = True Then
                    asec.AddParagraph("(Compatible with sag10® version 2)")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a PDF row for each loadings row whose include value is true, putting table column n
    ''' into cell n - 1. Returns the number of rows added. If an error is caught, the function ends
    ''' without a Return and yields 0.
    ''' </summary>
    Private Function InsertLoadingsGrid(ByVal tbl As Tables.Table, ByVal dtForLoadings As DataTable) As Int16
    'this grid is after loadings are added with creep, k, etc on dtLoadings
    Dim inum, cn As Int16
        Dim row1 As Tables.Row
        Dim cell1 As Tables.Cell
        Dim recorded As Int16 = 0
        Try
      For inum = 0 To dtForLoadings.Rows.Count - 1
        If CBool(dtForLoadings.Rows(inum)("include")) Then
                    row1 = tbl.AddRow
                    For cn = 1 To dtForLoadings.Columns.Count - 1
                        ' DBNull values leave their cell empty rather than printing a placeholder.
                        If IsDBNull(dtForLoadings.Rows(inum).Item(cn)) = False Then
                            cell1 = row1.Cells.Item(cn - 1)
                            cell1.AddParagraph(dtForLoadings.Rows(inum).Item(cn))
                        End If
                    Next
                    recorded += 1
                End If
      Next
            Return recorded
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
  End Function

    ''' <summary>
    ''' Copies every row of the metric or imperial report table, chosen by interfaceIsMetric, cell
    ''' by cell into tbl. DBNull prints as 0, and the number of rows added is returned.
    ''' </summary>
    Private Function InsertResultsGrid(ByRef tbl As Tables.Table) As Int16
        'Tbl is the table object, filled with column names
        Dim inum As Int16
        Dim cn As Int16
        Dim row1 As Tables.Row
        Dim cell1 As Tables.Cell

    Dim recorded As Int16 = 0
    Try
      Dim dt As DataTable
      If interfaceIsMetric = True Then
        dt = dtTotalReport_metric
      Else
        dt = dtTotalReport
      End If


      For inum = 0 To dt.Rows.Count - 1
        row1 = tbl.AddRow
        For cn = 0 To dt.Columns.Count - 1
          If IsDBNull(dt.Rows(inum).Item(cn)) = False Then
            cell1 = row1.Cells.Item(cn)
            cell1.AddParagraph(dt.Rows(inum).Item(cn))
          Else
            cell1 = row1.Cells.Item(cn)
            cell1.AddParagraph("0")
          End If
        Next
        recorded += 1
      Next
      InsertResultsGrid = recorded
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
    End Function
    ''' <summary>
    ''' The footer holds the date and time, two tabs to the right-aligned Footer stop, the company
    ''' text, and the logo. Each section calls this, so each gets its own footer and its own temp
    ''' image.
    ''' </summary>
    Private Sub InsertFooter(ByRef aSec As Section)
        Try
            With aSec
                Dim parftr As New Paragraph()
                parftr.AddText(Now.ToShortDateString() & " " & Now.ToShortTimeString())
                parftr.AddTab()
                parftr.AddTab()
                parftr.AddText("Report by Example Engineering")
                Dim bm As New Bitmap(My.Resources.logo30mm600dpi)
                ' AddImage takes a file path, so the logo resource is first written out as a
                ' temporary PNG.
                Dim imageFile = Path.GetTempFileName & ".png"
                bm.Save(imageFile, Imaging.ImageFormat.Png)
                bm.Dispose()
                Dim anImg As MigraDoc.DocumentObjectModel.Shapes.Image = parftr.AddImage(imageFile)
                anImg.LockAspectRatio = True
                ' With the aspect ratio locked, setting only the height to 12 mm scales the width
                ' to match.
                anImg.Height = "12mm"
                .Footers.Primary.Add(parftr)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the project and conductor lines, CondBasicParams, and the span and vertical distance
    ''' from the helper's install condition to two decimals. It ends with a units line chosen by
    ''' interfaceIsMetric.
    ''' </summary>
    Private Sub InsertHeaders(ByRef aSec As Section)
        Try
            With aSec
                .AddParagraph("Project name: " & ProjName, "norm-bold")
                Dim ParagraphTitle As String
                ParagraphTitle = "Conductor: " & helper.condctrName
                If Twinned Then ParagraphTitle = ParagraphTitle & " (Twinned pair)"

                .AddParagraph(ParagraphTitle)
                .AddParagraph(CondBasicParams)
                .AddParagraph("RS: " & helper.CalcParamsOrig.InstallCondition.Sspan.ToString("0.00"))
                .AddParagraph("Vertical distance: " & helper.CalcParamsOrig.InstallCondition.Sincline.ToString("0.00"))
                .AddParagraph(vbNewLine & "Units:", "norm-bold")
                Dim unitstxt As String = ""
                If modVars.interfaceIsMetric Then
                    unitstxt = "Lengths: m" & vbTab & vbTab & "Tensions: kN" & vbTab & vbTab & "Temperatures: °C"
                Else
                    unitstxt = "Lengths: ft" & vbTab & vbTab & "Tensions: lb" & vbTab & vbTab & "Temperatures: °F"
                End If
                .AddParagraph(unitstxt)
                .AddParagraph(" ", "title")
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the shaded heading row, one cell per dtTotalReport column. The dictionary compares
    ''' keys case-sensitively regardless of Option Compare Text. Only the exact names TC,
    ''' effectiveWeight, sagft final and SagFt are shortened; "H final", for example, is printed as
    ''' it stands.
    ''' </summary>
    Private Sub InsertResultsHeaderRow(ByRef tbl As Tables.Table)
    Dim shortheads As New Dictionary(Of String, String)
    shortheads.Add("TC", "Temp")
    shortheads.Add("effectiveWeight", "Wt")
    shortheads.Add("sagft final", "Sag (final)")
    shortheads.Add("SagFt", "Sag (initial)")
    Dim row1 As Tables.Row
    Dim cell1 As Tables.Cell
    Dim cn As Int16
    Try
      With tbl
        row1 = .AddRow
        row1.Shading.Color = Colors.PaleGreen
        For cn = 0 To dtTotalReport.Columns.Count - 1
          cell1 = row1.Cells.Item(cn)
          cell1.Style = "norm-c"
          If shortheads.Keys.Contains(dtTotalReport.Columns(cn).ColumnName) Then
            cell1.AddParagraph(shortheads(dtTotalReport.Columns(cn).ColumnName))
          Else
            cell1.AddParagraph(dtTotalReport.Columns(cn).ColumnName)
          End If
        Next
      End With
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub
  ''' <summary>
  ''' Copies tblInitial with the final tension and sag from tblAfterIceWindLoad and moves the last
  ''' five rows, the load cases, to the top. It then sets wind, ice and k per case, drops unused
  ''' cases, zeroes DBNull cells, and sorts into dtTotalReport and its metric copy. tblInitial needs
  ''' at least five rows, or the indexing below throws into the Catch.
  ''' </summary>
  Private Sub CreateReportTable()
    'definetbl reports
    'copy tblinitial with renamed columns to  reports
    Try
      SetUptblReports()
      Dim arow, arowicewind, newr As DataRow
      Dim icol, irow As Int16
      'stuff the rows of reports with data
      For irow = 0 To tblInitial.Rows.Count - 1
        arow = tblReport.NewRow
        For icol = 0 To tblInitial.Columns.Count - 1
          ' Values are copied by column name, which works because tblReport was just rebuilt from
          ' tblInitial's columns.
          arow.Item(tblInitial.Columns(icol).ColumnName) = tblInitial.Rows(irow).Item(tblInitial.Columns(icol).ColumnName)
        Next
        ' Final values come from the row with the same index. If tblAfterIceWindLoad has fewer
        ' rows, the error is ignored and these cells stay DBNull until they are zeroed below.
        Try
          arow.Item("h final") = tblAfterIceWindLoad.Rows(irow).Item("h")
          arow.Item("sagft final") = tblAfterIceWindLoad.Rows(irow).Item("sagft")
        Catch ex As Exception
        End Try
        tblReport.Rows.Add(arow)
      Next
      'do the following, disturbing row order, once for each loading
      For irow = 1 To 5
        newr = tblReport.NewRow
        newr.ItemArray = tblReport.Rows(tblReport.Rows.Count - 1).ItemArray
        tblReport.Rows.Remove(tblReport.Rows(tblReport.Rows.Count - 1))
        tblReport.Rows.InsertAt(newr, 0)
      Next
      tblReport.Columns.Remove("currentPcentRTS")
      tblReport.Columns.Remove("TlTsn")

      ' The three new Double columns take ordinals 1 to 3, leaving TC, Wind, ice, k,
      ' effectiveWeight, sagft final, H final, SagFt, H.
      tblReport.Columns.Add("Wind", GetType(Double))
      tblReport.Columns("wind").SetOrdinal(1)
      tblReport.Columns.Add("ice", GetType(Double))
      tblReport.Columns("ice").SetOrdinal(2)
      tblReport.Columns.Add("k", GetType(Double))
      tblReport.Columns("k").SetOrdinal(3)
      'stuff the loading rows with new data
      If Not windiceline < 0 Then
        arowicewind = tblReport.Rows(0)
        arowicewind.BeginEdit()
        arowicewind("wind") = mph2lbft(collCases("WindiceWindspeed"))
        arowicewind("ice") = collCases("windiceiceThickness")
        arowicewind("k") = collCases("windiceNesc")
        arowicewind.EndEdit()
      End If
      If Not windonlyline < 0 Then
        arowicewind = tblReport.Rows(1)
        arowicewind.BeginEdit()
        arowicewind("wind") = mph2lbft(collCases("WindonlyWindspeed"))
        arowicewind("ice") = collCases("windonlyiceThickness")
        arowicewind("k") = collCases("windonlyNesc")
        arowicewind.EndEdit()
      End If
      If CBool(collCases("uselow")) Then
        arowicewind = tblReport.Rows(2)
        arowicewind.BeginEdit()
        arowicewind("wind") = mph2lbft(collCases("lowtempWindspeed"))
        arowicewind("ice") = collCases("lowtempriceThickness")
        arowicewind("k") = collCases("lowtemprNesc")
        arowicewind.EndEdit()
      End If
      If Not INstLine < 0 Then
        arowicewind = tblReport.Rows(4)
        arowicewind.BeginEdit()
        arowicewind("wind") = mph2lbft(collCases("installWindspeed"))
        arowicewind("ice") = collCases("installiceThickness")
        arowicewind("k") = collCases("installNesc")
        arowicewind.EndEdit()
      End If
      'create a separate table for each limit because we want to shift rows
      'and we cannot shift rows in an existing datatable
      Dim als(4) As DataRow
      For ii As Int16 = 0 To 4
        als(ii) = tblReport.Rows(ii)
      Next
      If Not collCases("useinstall") Then
        tblReport.Rows.Remove(als(4))
      End If
      If Not collCases("usehigh") Then
        tblReport.Rows.Remove(als(3))
      End If
      ' On a messenger's first pass ob is taken from rows that are about to be removed, so it must
      ' be filled here, before any of them go.
      If IsMessenger AndAlso FirsttimeThrough Then
        ReDim ob(0 To tblReport.Columns.Count - 1)
        For ij As Int16 = 4 To tblReport.Columns.Count - 1
          'copy stretch row
          ob(ij) = als(2)(ij)
        Next
        For msgs As Int16 = 0 To 3
          ob(msgs) = als(0)(msgs) 'get hi wind
        Next
      End If
      ' Each row is read before it is removed: als(2) here, als(0) a few lines below.
      If IsMessenger Then
        MessLoadedTens = als(2).Item("h") 'if this is messenger, save for later use
        tblReport.Rows.Remove(als(2))
      Else
        If Not collCases("uselow") Then
          tblReport.Rows.Remove(als(2))
        End If
      End If
      If Not collCases("usewindonly") Then
        tblReport.Rows.Remove(als(1))
      End If
      'save data for barestrungs for messenger
      BareLoadedTens = als(0).Item("h")
      BareLoadedWt = als(0).Item("effectiveWeight")
      If Not collCases("usewindice") Then
        tblReport.Rows.Remove(als(0))
      End If
      ' Every DBNull becomes 0, so the plain temperature rows sort with zero wind, ice and k and
      ' print 0.
      For Each arw As DataRow In tblReport.Rows
        For Each aCol As DataColumn In tblReport.Columns
          If IsDBNull(arw(aCol)) Then
            arw(aCol) = 0
          End If
        Next
      Next

      Dim dv As New DataView
      dv.Table = tblReport
      ' Loaded rows come first by falling wind, then ice, then k; rows without load follow by
      ' rising temperature. ToTable(True) keeps distinct rows only, so two rows equal in all nine
      ' columns collapse into one.
      dv.Sort = "wind desc,ice desc,k desc,tc"
      dtTotalReport = dv.ToTable(True)

      ' The metric copy is made from the sorted table, so both tables have the same row order.
      dtTotalReport_metric = ConvertReportTableToMetric(dtTotalReport)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub
  ''' <summary>
  ''' Works on a copy, so the imperial table passed in keeps its values. On an error it shows the
  ''' message and returns Nothing.
  ''' </summary>
  Friend Function ConvertReportTableToMetric(ByVal SrcTbl As DataTable) As DataTable
    'convert to metric
    Try
      Dim newTbl As DataTable
      newTbl = SrcTbl.Copy
      ' Each row is typed as Object, so every Item call is late bound and depends on the column
      ' names CreateReportTable sets.
      For Each item As Object In newTbl.Rows
        item.Item("TC") = modConvert.Conv_F2C(item.Item("TC"))
        item.Item("wind") = modConvert.Conv_lbsft22pa(item.Item("wind"))
        item.Item("ice") = modConvert.Conv_in2mm(item.Item("ice"))
        ' k and the effective weight are per length (lb/ft): k in N/m, the weight in kg/m.
        item.Item("k") = modConvert.Conv_lbsp10002kgpm(item.Item("k") * 1000 * 9.80665)
        item.Item("effectiveweight") = modConvert.Conv_lbsp10002kgpm(item.Item("effectiveweight") * 1000)
        item.Item("sagft final") = modConvert.Conv_ft2m(item.Item("sagft final"))
        item.Item("H final") = modConvert.Conv_lbs2kN(item.Item("H final"))
        item.Item("sagft") = modConvert.Conv_ft2m(item.Item("sagft"))
        item.Item("H") = modConvert.Conv_lbs2kN(item.Item("H"))
      Next
      ConvertReportTableToMetric = newTbl.Copy
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
      ConvertReportTableToMetric = Nothing
    End Try
  End Function

  ''' <summary>
  ''' RowChanged fires after row actions on dtLoadings, including adds and edits made in code. Every
  ''' such action raises LoadingsCustomised.
  ''' </summary>
  Private Sub dtLoadings_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles dtLoadings.RowChanged
    RaiseEvent LoadingsCustomised()
  End Sub

End Module
