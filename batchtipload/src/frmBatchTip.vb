' Runs tip-load calculations for a batch of poles read from a spreadsheet and gathers the results
' into one PDF report, with an optional XML project file for each pole. Each pole row is followed
' by its circuit and stay rows. These are loaded into the shared clspnwmodel instance together
' with the pole, and the tip load is calculated once for each ticked load case in the grid.
' StartPrintout must run before any AddaRow call and FinishPrintout after the last one, because
' they share doc1, sec1, tbl and the temporary logo file. Polea, dictCCTs and collCcts hold the
' current pole between the calculation and SaveAsTiploadProjectFile. rwcnt is both the read
' position and the cancel signal.
Option Compare Text
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering
Imports PdfSharp
Imports PdfSharp.Pdf
Imports Structures
Imports PNWCommon
Imports PnWCommon2
Imports PnWModel
Imports Util = PNWCommon.Util

Public Class frmBatchTip
    ''' <summary>
    ''' Calculation engine handed in by the caller; its pole, stay and loading properties are
    ''' overwritten for each pole and each load case, so values persist from one call to the next.
    ''' </summary>
    Dim apiM As clspnwmodel
    ''' <summary>
    ''' Conductors keyed by name, filled in the Load handler; a circuit whose conductor key is
    ''' missing here gets an error message and only its first four dictionary entries.
    ''' </summary>
    Friend CondsDB As New Collection
    ''' <summary>
    ''' Grid row r1 is read with loadsect(r1), which works because the Load handler adds exactly one
    ''' grid row per section, in this order.
    ''' </summary>
    Private loadsect() As String = New String() {"loading1", "loading2", "loading3", "loading4",
                                                "loading5", "loading6", "loading7"}
    Private rwcnt As Short
    Private tTipTable As New DataTable
    Private Polea As PoleData
    ''' <summary>
    ''' Holds the same entries as dictCCTs plus a "rowcount" item; this is the form passed to
    ''' LoadTipData.
    ''' </summary>
    Dim collCcts As Collection
    ''' <summary>
    ''' Keys are a two-digit circuit number, an underscore and a field name, e.g. "03_Angle" for the
    ''' third circuit; LocalPutCCTsinTipload splits them back into table rows.
    ''' </summary>
    Dim dictCCTs As Dictionary(Of String, Object)
    Dim doc1 As New Document
    Dim sec1 As New Section
    Dim tbl As Table
    ''' <summary>
    ''' Path of the temporary logo PNG; an empty string means there is nothing to delete.
    ''' </summary>
    Dim logoFile As String = ""
    Sub New(ByRef TheAPI As clspnwmodel)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        apiM = TheAPI

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles btnSaveTip.Click
        Try
            ' The dialog result is not checked; txtFolder takes whatever SelectedPath holds once
            ' the dialog closes.
            With FolderBrowserDialog1
                .ShowNewFolderButton = True
                .ShowDialog()
                txtFolder.Text = .SelectedPath
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnBrIn.Click
        Try

            With OpenFileDialog1
                .DefaultExt = "xlsx"
                ' The filter holds description|pattern pairs, so this offers two entries, with
                ' .xlsx first.
                .Filter = "*.xlsx|*.xlsx|*.xls|*.xls"
                .ShowDialog()
                txtFile.Text = .FileName
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnBrOut.Click
        Try

            With SaveFileDialog1
                .DefaultExt = "pdf"
                .Filter = "*.pdf|*.pdf"
                .ShowDialog()
                txtSave.Text = .FileName
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A pole row gives ID (col0), length (col1), sinking (col2), height above ground (col3),
    ''' average diameter (col4) and the number of rows that follow it (col5). In each following row,
    ''' col2 = "N" marks a circuit; any other value marks a stay.
    ''' </summary>
    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Dim sw As StreamWriter
        Try
            Dim dtIn As New DataTable
            Dim dt As New DataTable
            Dim rw As DataRow
            Dim rws As DataRow()
            Dim rwc As Short
            Dim colLoads As New Collection
            Dim usedloads As Short
            Dim loadname As String
            Dim loadSection As String
            Dim strf As Single
            Dim dictres As Dictionary(Of String, Object)
            ' Filled from index 1, because usedloads is incremented before it is used as the
            ' index.
            Dim worstdir(100) As Short
            Dim worstdirtxt As String
            Dim cctcond As String
            Dim cctspan As Single
            Dim cctsag As Single
            Dim cctla As Single
            Dim cctlb As Single
            Dim cctt As Single
            Dim cctTens As Single
            Dim cctTemp As Single
            Dim cctcount As Short

            If chkSaveTip.Checked And txtFolder.Text = "" Then
                MsgBox("Enter a path to save the tipload projects", vbInformation, "Save")
                Exit Sub
            End If

            ' The first sheet, read through ExcelWrapper with no heading row; columns A to R
            ' give indexes 0 to 17, and the highest one read is rw(17).
            dtIn = New ExcelWrapper.ExcelFile(txtFile.Text, False).GetFirstSheet(Nothing)
            ' Padding to 18 columns means the names col0 to col17 and the rw(17) reads exist even
            ' when the sheet is narrower.
            Do While dtIn.Columns.Count < 18 : dtIn.Columns.Add() : Loop
            ' Only the first stay is ever set during a batch, so the second is cleared once for
            ' the whole run.
            apiM.Stay2_attht = 0
            For rwc = 0 To dtIn.Columns.Count - 1
                dtIn.Columns(rwc).ColumnName = "col" & rwc.ToString
            Next
            ' Selects rows with col3 filled and col14 empty, which the loop treats as pole rows;
            ' the result only sizes the progress bar and gives the final count.
            rws = dtIn.Select("(not (col3 is NULL)) and (col14 is NULL)")
            'init progress bar and show it
            Dim pgProg1 As ProgressBar = ProgressBar1
            With pgProg1
                .Minimum = 0
                .Maximum = rws.Count
                .Value = 0
            End With
            StartPrintout()

            rwcnt = 0 'row count for input spreadsheet

            ' The loop reads a pole row, processes the rows after it, then jumps past them; this
            ' relies on every pole row being directly followed by exactly col5 rows.
            Do While rwcnt <= dtIn.Rows.Count - 1
                rw = dtIn.Rows(rwcnt)
                ' A blank or non-numeric col5 makes CShort throw, and the outer Catch ends the
                ' whole run with a message.
                Dim cctsthiswire As Short = CShort(rw(5)) 'cct count for this wire
                ' From here rwcnt points at the first circuit or stay row, where the For loop
                ' below starts.
                rwcnt += 1 'increment the read row counter
                cctcount = 0

                collCcts = New Collection
                dictCCTs = New Dictionary(Of String, Object)
                ProgressBar1.Value += 1 'progress bar
                Application.DoEvents() 'yield
                ' DoEvents is the only point where a Cancel click can be handled, so the check
                ' comes straight after it.
                If rwcnt >= 32000 Then Throw New OperationCanceledException()
                tTipTable.Clear() 'clear out the tipload table
                'populate the pole data structure
                With Polea
                    .ID = CStr(rw(0))
                    .HtAG = CSng(rw(3))
                    .AveDiam = CSng(rw(4))
                    .Length = CSng(rw(1))
                    .Sinking = CSng(rw(2))
                    ' Every batch pole is treated as round and unoriented, with no type or
                    ' measured widths.
                    .Type = ""
                    .Orient = 0
                    .Round = True
                    .WidthSideAve = 0
                    .WidthFaceAve = 0
                    .Flex = 0
                End With
                ' Resetting the stay for each pole stops one pole's stay from carrying over to the
                ' next; if there are several stay rows, the last one wins.
                apiM.Stay1_attht = 0
                apiM.NumStays = 0
                'reinit stay load
                'parse the wires
                For rwc = rwcnt To rwcnt + (cctsthiswire - 1)
                    rw = dtIn.Rows(rwc)
                    Try
                        ' ToUpper makes the marker case-insensitive, so "n" also marks a circuit.
                        If rw(2).ToString.ToUpper = "N" Then
                            cctcount += 1
                            dictCCTs.Add(Format(cctcount, "00") & "_Include", True)
                            dictCCTs.Add(Format(cctcount, "00") & "_Circuit ID", rw(0))
                            dictCCTs.Add(Format(cctcount, "00") & "_Angle", rw(1))
                            cctcond = rw(3).ToString.ToUpper
                            dictCCTs.Add(Format(cctcount, "00") & "_Conductor", cctcond)
                            cctspan = CSng(rw(6))
                            If CondsDB.Contains(CStr(rw(3))) Then
                                With dictCCTs
                                    .Add(Format(cctcount, "00") & "_Num Conductors", rw(4))
                                    .Add(Format(cctcount, "00") & "_Attach Ht", rw(5))
                                    .Add(Format(cctcount, "00") & "_Span Length", cctspan)
                                    .Add(Format(cctcount, "00") & "_MES", rw(7))
                                    .Add(Format(cctcount, "00") & "_strsect", "")
                                    .Add(Format(cctcount, "00") & "_sectlen", cctspan)
                                    .Add(Format(cctcount, "00") & "_iceperc", 1)
                                    ' In circuit rows, col14 and col15 are two measured heights;
                                    ' their difference is saved as "_vertical", e.g. 7.25 and 9.5
                                    ' give 2.25.
                                    cctla = CSng(rw(14))
                                    cctlb = CSng(rw(15))
                                    cctt = CSng(rw(16))
                                    cctTemp = CSng(rw(17))
                                    ' cctTemp holds the col17 value only for this sag call; it is
                                    ' then replaced by the col12 temperature, or the form
                                    ' temperature when col12 is empty, before the tension is
                                    ' derived.
                                    cctsag = apiM.SagFromMeas(cctla, cctlb, cctTemp, cctt, cctspan, 0)
                                    If Not IsDBNull(rw(12)) Then
                                        cctTemp = CSng(rw(12))
                                    Else
                                        cctTemp = CSng(txtTemp.ToSingle)
                                    End If
                                    cctTens = clspnwmodel.StrTensfromSag(cctsag, cctTemp, cctspan, cctcond, CSng(rw(7)), cctlb - cctla)
                                    .Add(Format(cctcount, "00") & "_tenstype", "Tension")
                                    .Add(Format(cctcount, "00") & "_tensvalue", cctTens)
                                    .Add(Format(cctcount, "00") & "_vertical", Math.Round(cctlb - cctla, 2))
                                End With
                            Else
                                MsgBox("Error in row " & (rwc + 1).ToString & vbCrLf &
                                       "Conductor " & rw(3) & " is not in the " &
                                       "database", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
                                       "Batch tipload")
                            End If
                        Else
                            apiM.Stay1_attht = CSng(rw(5))
                            apiM.Stay1_angle = CSng(rw(4))
                            apiM.Stay1_dir = CSng(rw(1))
                            apiM.NumStays = 1
                        End If
                    Catch ex As Exception
                        MsgBox("Error in row " & (rwc + 1).ToString, vbCritical, "Import")
                    End Try
                Next
                'add the ccts to the dict of ccts
                For Each cct In dictCCTs
                    collCcts.Add(cct.Value, cct.Key)
                Next
                ' "rowcount" counts the accepted circuit rows, including those with an unknown
                ' conductor; LocalPutCCTsinTipload creates this many table rows.
                collCcts.Add(cctcount, "rowcount")
                'for each cct, add a row for each one
                colLoads.Clear()
                usedloads = 0
                worstdirtxt = ""
                ' Each ticked grid row is a load case; its option section supplies the wind,
                ' factor, temperature and ice settings that are copied into the model before
                ' calculating.
                For r1 As Short = 0 To dgLoads.Rows.Count - 1
                    If CBool(dgLoads.Rows(r1).Cells("selected").Value) Then
                        loadname = CStr(dgLoads.Rows(r1).Cells("loadname").Value)
                        usedloads += 1
                        colLoads.Add(loadname)
                        loadSection = loadsect(r1)
                        apiM.WindPressOnPole = CSng(clspnwmodel.GetPnWOpt(loadSection, "windpole"))
                        apiM.WindPressOnConductors = CSng(clspnwmodel.GetPnWOpt(loadSection, "windcond"))
                        apiM.Ftfactor = CSng(clspnwmodel.GetPnWOpt(loadSection, "ftfactor"))
                        apiM.Wnfactor = CSng(clspnwmodel.GetPnWOpt(loadSection, "wnfactor"))
                        apiM.Gsfactor = CSng(clspnwmodel.GetPnWOpt(loadSection, "gsfactor"))
                        apiM.Gcfactor = CSng(clspnwmodel.GetPnWOpt(loadSection, "gcfactor"))
                        apiM.Temp = CSng(clspnwmodel.GetPnWOpt(loadSection, "temp"))
                        apiM.Loading = CStr(clspnwmodel.GetPnWOpt(loadSection, "ice"))
                        apiM.WindPressPlant = CSng(clspnwmodel.GetPnWOpt(loadSection, "windplant"))
                        strf = CSng(dgLoads.Rows(r1).Cells("strf").Value)
                        ' LoadTipData must run before CalcTipLoad in every case, so the
                        ' calculation sees the current pole and circuits with this case's
                        ' settings.
                        apiM.LoadTipData(Polea, collCcts)
                        dictres = apiM.CalcTipLoad("", "")
                        dictres.Add("loadname", loadname)
                        worstdir(usedloads) = CShort(dictres("worst dir"))
                        worstdirtxt &= vbCrLf & loadname & " Load: " & dictres("load").ToString & "kN @ " & dictres("direction").ToString & "°" & vbCrLf
                        ' The moment is the load times the height above ground, e.g. 5 kN at 9.5 m
                        ' gives 47.5 kN.m.
                        worstdirtxt += "Moment: " & Math.Round(dictres("load") * Polea.HtAG, 2) & "kN.m" & vbCrLf
                        ' String.Contains is case-sensitive even under Option Compare Text, so
                        ' only names containing lower-case "no wind" leave out the wind direction
                        ' line.
                        If Not loadname.Contains("no wind") Then
                            worstdirtxt += "(Wind from " & dictres("worst dir") & "°)" & vbCrLf
                        End If
                        If dictres("stayloads").ToString.Length > 0 Then
                            worstdirtxt += dictres("stayloads") & vbCrLf
                        End If
                        worstdirtxt &= "Vertical load: " & dictres("vert").ToString & "kN" & vbCrLf
                    End If
                Next
                ' Each pole gets one report row: its ID in the first column and the text for all
                ' its load cases in the second.
                AddaRow(tbl, False, Polea.ID, worstdirtxt)
                If chkSaveTip.Checked And txtFolder.Text <> "" Then
                    ' The project file is written after the calculations, because it reads the
                    ' Polea and circuit data built for this pole.
                    SaveAsTiploadProjectFile(txtFolder.Text & "\" & Polea.ID & "_tipload.pnwx")
                End If
                ' Skips the rows just processed, so the next pass starts at the next pole row.
                rwcnt += cctsthiswire
            Loop
            ' The PDF is produced only when every pole has been processed; on error or cancel the
            ' Catch deletes the logo without rendering.
            FinishPrintout(txtSave.Text)
            MsgBox("Finished " & rws.Count.ToString & " poles", vbInformation, "Batch tiploads")
        Catch ex As Exception
            Try : sw.Close() : Catch : End Try
            DeleteLogoFile()
            ' A counter of 32000 or more can only come from btnCancel_Click, so it is reported as
            ' a cancel.
            If rwcnt < 32000 Then
                MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
            Else
                MsgBox("Process cancelled", vbInformation, "Processing")
            End If
        End Try
    End Sub


    Private Sub frmBatchTip_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Conductors are loaded once, when the form opens, and every later batch checks
            ' against them.
            CondsDB = modVarious.ExtractCondsInfoFromCollection
            'setup the datagridview
            Dim dgv As DataGridView = Me.dgLoads
            Dim chk = New DataGridViewCheckBoxColumn
            chk.HeaderText = "Select"
            chk.Name = "selected"
            chk.Width = 50
            dgv.Columns.Add(chk)
            dgv.Columns.Add("loadname", "Load")
            dgv.Columns.Add("strf", "Strength reduction factor")
            dgv.Columns("strf").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv.Columns(1).Width = 100
            dgv.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgv.AllowUserToResizeRows = False
            dgv.AllowUserToResizeColumns = False
            dgv.AllowUserToOrderColumns = False
            Dim ld As String
            Dim loadname As String
            ' Sections with no name still get a row, hidden and unticked, so grid row indexes keep
            ' matching loadsect.
            For Each ld In loadsect
                'section = "loading1" to "loading7"
                loadname = CStr(clspnwmodel.GetPnWOpt(ld, "name", ""))
                If loadname.Length > 0 Then
                    ' The defaults mean a named section with no stored choice starts ticked ("-1"
                    ' converts to True), with a reduction factor of 1.
                    dgLoads.Rows.Add(CBool(clspnwmodel.GetPnWOpt(ld, "selected", "-1")),
                                     loadname, clspnwmodel.GetPnWOpt(ld, "srf", "1"))
                Else
                    dgLoads.Rows.Add(False, "blank")
                    dgLoads.Rows(dgLoads.RowCount - 1).Visible = False
                End If
            Next

            Me.Icon = apiM.FormIcon()

            Util.SetFonts(Me, 0)
            txtTemp.Text = clspnwmodel.StandardTemperature.ToString
            tTipTable = apiM.TipTable 'get a tip table DT
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancelling works by pushing the row counter past any row the sheet range can return (at
        ' most 20000), while staying under the Short limit of 32767. btnGo_Click checks it after
        ' each yield and throws, and its Catch treats a counter of 32000 or more as a cancel
        ' rather than an error.
        rwcnt = 32000
    End Sub

    Private Sub StartPrintout()
        Try
            ' A new document for each run keeps rows from earlier runs out of the report.
            doc1 = New Document
            With doc1.Info
                .Author = "SylaVia"
                .Title = "Batch Tipload Report"
            End With
            modMisc.DefineStyles(doc1)

            sec1 = doc1.AddSection
            sec1.PageSetup.PageFormat = PageFormat.A4
            sec1.PageSetup.LeftMargin = Unit.FromCentimeter(2)
            sec1.PageSetup.RightMargin = "1cm"
            With sec1
                Dim txt As String = "Batch Tipload Report"
                .AddParagraph(txt, "Title")
                Dim ver As String = "v" & clspnwmodel.CommonInfo("version").ToString
                Dim par1 As New Paragraph
                ' The footer holds the date and time, the page number and the version and licence
                ' serial, separated by tabs, followed by the logo.
                par1.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                par1.AddTab()
                par1.AddPageField()
                par1.AddTab()
                par1.AddText("Report by Poles 'n' Wires " & ver & " #" & PNWCommon.Util.LicenceFileValues("serial"))
                'logo
                Dim bmp As New Bitmap(My.Resources.logo30mm600dpi)
                'temp file to store logo
                Dim tmpName As String = System.IO.Path.GetTempFileName()
                ' GetTempFileName creates an empty file; the PNG is written under that name plus
                ' ".png", and the empty file is then deleted.
                Dim fileName As String = tmpName & ".png"
                'save logo to temp file
                bmp.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)
                bmp.Dispose()
                Try : File.Delete(tmpName) : Catch : End Try
                ' The image is added by path, so the PNG has to stay on disk until FinishPrintout
                ' renders the document.
                logoFile = fileName
                Dim temppic1 = par1.AddImage(fileName)
                temppic1.LockAspectRatio = True
                temppic1.Height = "12mm"
                .Footers.Primary.Add(par1)
                'add a table to print all the poles' data
                tbl = .AddTable
                tbl.BottomPadding = Unit.FromMillimeter(2)
                ' Two columns, one for the pole ID and one for the results text; AddaRow fills
                ' cells by position.
                tbl.AddColumn("6cm")
                tbl.AddColumn("13cm")
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Print report")
        End Try
    End Sub

    ''' <summary>
    ''' Each string goes into the cell with the same index, so more strings than the table has
    ''' columns makes Cells throw, which is caught and shown. bSmall applies the "norm-sml" style to
    ''' the filled cells.
    ''' </summary>
    Private Sub AddaRow(ByRef tabl As Table, ByVal bSmall As Boolean, ParamArray things() As String)
        Try
            Dim rw As Row = tabl.AddRow
            For cl As Short = 0 To things.Length - 1
                If Not IsDBNull(things(cl)) Then
                    Dim xcell As Cell = rw.Cells(cl)
                    ' Appending "" turns a Nothing argument into an empty paragraph instead of
                    ' failing.
                    xcell.AddParagraph(things(cl) & "")
                    If bSmall Then xcell.Style = "norm-sml"
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub FinishPrintout(ByVal aFile As String)
        Try

            ' Renders the document to PDF, saves it under the chosen name and opens it in the
            ' default viewer.
            Dim pdfrender As New MigraDoc.Rendering.PdfDocumentRenderer(True)
            pdfrender.Document = doc1
            pdfrender.RenderDocument()

            pdfrender.PdfDocument.Save(aFile)
            Process.Start(aFile)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Print report")
        Finally
            ' Runs whether rendering succeeded or not, so the temporary logo is removed in both
            ' cases.
            DeleteLogoFile()
        End Try
    End Sub

    Private Sub DeleteLogoFile()
        Try
            If logoFile <> "" Then File.Delete(logoFile)
        Catch
        End Try
        ' Clearing the path makes a second call do nothing, which matters because both the error
        ' path and FinishPrintout can call this.
        logoFile = ""
    End Sub
    ''' <summary>
    ''' With an empty name nothing is written. Otherwise the root element holds the pole and stay
    ''' attributes, with a "ccts" child that has one "cct" element per circuit.
    ''' </summary>
    Private Sub SaveAsTiploadProjectFile(Optional ByVal aFile As String = "")
        Dim xmlDoc As XmlDocument = New XmlDocument
        Dim xmlElem As XmlElement
        Dim subElem As XmlElement
        Dim sElem As XmlElement

        Dim fname As String
        Try
            fname = aFile
            If fname <> "" Then
                sElem = xmlDoc.CreateElement("tipload_project")
                sElem.SetAttribute("saved", Now)
                sElem.SetAttribute("title", Polea.ID)
                sElem.SetAttribute("ht", CStr(Polea.HtAG))
                sElem.SetAttribute("length", CStr(Polea.Length))
                sElem.SetAttribute("sink", Polea.Sinking)
                sElem.SetAttribute("diam", CStr(Polea.AveDiam))
                sElem.SetAttribute("poletype", "User Defined")
                sElem.SetAttribute("orient", "0")
                'Stay: always transmitted as a 0 stay in tiploads
                If apiM.Stay1_attht > 0 Then    'SAVE this stay for the reading thing
                    SaveElem(sElem, "stay1_dir", apiM.Stay1_dir)
                    SaveElem(sElem, "stay1_angle", apiM.Stay1_angle)
                    SaveElem(sElem, "stay1_att_ht", apiM.Stay1_attht)
                    SaveElem(sElem, "stay1_checked", CStr(True))
                Else
                    SaveElem(sElem, "stay1_dir", "0")
                    SaveElem(sElem, "stay1_angle", "0")
                    SaveElem(sElem, "stay1_att_ht", "0")
                    SaveElem(sElem, "stay1_checked", CStr(False))
                End If
                'second stay is always empty
                SaveElem(sElem, "stay2_dir", "0")
                SaveElem(sElem, "stay2_angle", "0")
                SaveElem(sElem, "stay2_att_ht", "0")
                SaveElem(sElem, "stay2_checked", CStr(False))

                ' Save cct grid on form
                Dim dtx As New DataTable
                dtx = LocalPutCCTsinTipload()
                Dim l As Short
                xmlElem = xmlDoc.CreateElement("ccts")
                'Save cct grid on form
                For Each dr In dtx.Rows
                    ' Rows with an empty angle are skipped, so no "cct" element is written for
                    ' them.
                    If dr.Item("angle").ToString <> "" Then
                        subElem = xmlDoc.CreateElement("cct")
                        For l = 0 To dtx.Columns.Count - 1
                            Try
                                Dim elemName As String = dtx.Columns(l).ColumnName
                                ' Spaces and "%" are removed so column names are valid XML element
                                ' names, e.g. "Num Conductors" becomes "Num_Conductors".
                                elemName = elemName.Replace(" ", "_")
                                elemName = elemName.Replace("%", "")
                                Dim elem = xmlDoc.CreateElement(elemName)
                                elem.InnerText = dr.Item(l) & ""
                                subElem.AppendChild(elem)
                            Catch e As Exception
                                MsgBox(e.Message)
                            End Try
                        Next
                        xmlElem.AppendChild(subElem)
                    End If
                Next
                sElem.AppendChild(xmlElem)               'ends ccts

                xmlDoc.AppendChild(sElem)

                xmlDoc.Save(fname)
            End If
        Catch ex As Exception
            MsgBox("Error in Save" & vbNewLine & ex.Message, vbCritical, "Save")
        End Try
    End Sub
    ''' <summary>
    ''' Empty or DBNull values are stored as "0"; any error is shown with the attribute key and does
    ''' not stop the save.
    ''' </summary>
    Private Sub SaveElem(ByVal root As XmlElement, ByVal key As String, ByVal value As Object)
        Try
            Dim val As String
            If IsDBNull(value) OrElse value.ToString.Length = 0 Then
                val = "0"
            Else
                val = value.ToString
            End If
            root.SetAttribute(key, val)
        Catch e As Exception
            MsgBox("error with " & key & vbNewLine & e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh TipTable with one empty row per circuit, then places each dictionary entry by
    ''' its key. For example, "02_Span Length" goes to row index 1, column "Span Length". On error
    ''' it shows the message and returns Nothing.
    ''' </summary>
    Private Function LocalPutCCTsinTipload() As DataTable
        Try
            ''cct grid on form
            Dim dtTemp As New DataTable
            Dim NoCcts As Short
            dtTemp = apiM.TipTable()
            NoCcts = CShort(collCcts.Item("rowcount"))

            For cctno As Short = 1 To NoCcts
                Dim drow = dtTemp.NewRow
                dtTemp.Rows.Add(drow)
            Next

            For Each kp As KeyValuePair(Of String, Object) In dictCCTs
                ' Only keys with the underscore at index 2, i.e. a two-digit prefix, are placed.
                If kp.Key.IndexOf("_") = 2 Then
                    Dim hdrArray() As String = kp.Key.Split("_"c)
                    Dim rowNo = CShort(hdrArray(0)) - 1
                    dtTemp.Rows(rowNo).Item(hdrArray(1)) = kp.Value
                End If
            Next

            LocalPutCCTsinTipload = dtTemp
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
            LocalPutCCTsinTipload = Nothing
        End Try
    End Function
End Class
