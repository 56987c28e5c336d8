' Resets the open profile, exports the profile drawing and its circuit and strain-section tables
' to a DXF file, and handles the menu commands that rescale the view or open the child windows.
' ClearTheLot rebuilds the dataset, blanks the title and file names, empties the working
' collections and redraws an empty picture. DXFOut shows a modal options dialog that leaves the
' chosen path in DXFFilename_. It then writes the grid, ground, circuits, poles and remarks, and
' finally calls DrawCCTDetails_DXF to place two tables relative to the origin returned by the grid
' drawing. Most window commands keep a single instance in a shared field and reactivate it rather
' than opening a second copy, and the backup timer saves the whole profile to a fresh temporary
' file on each tick.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ProfileFunctions.modCommonStuff
Imports ProfileFunctions.modReportStuff
Imports ProfileFunctions.modDataTables
Imports ProfileFunctions.modDrawingprocs
Imports ProfileFunctions.modOpenandSave
Imports ProfileFunctions.modDatamanagement
Imports ProfileFunctions.modProfilerMain
Imports clsProfileCommon.clsCommon
Imports ProfileFunctions
Imports ProfileFunctions.modCreateDTs
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports clsProfileCommon.modWriteProfile
Imports clsProfileCommon.modExcelCommon
Imports clsProfileCommon
Imports PNWReports
Imports ProfileFunctions.modStrandeddXML
Imports clsProfileCommon.clsImages
Imports ProfileReporting.modDWGs
Imports ProfileReporting.modDWGVariables
Imports ProfileFunctions.clsXMLSegments
Imports PnWCommon2
Imports Structures.modStructures
Imports Structures.modDBs
Imports PNWCommon.modVarious
Imports PnWModel
Imports PnWModel.modFns

Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the dataset before blanking the title and file names, then empties the collections
    ''' before DrawPic(Nothing, "") redraws. A failure at any step skips the remaining steps and is
    ''' only reported in a message box.
    ''' </summary>
    Public Sub ClearTheLot()
        Try
            ResetDatasetProfile()
            ProjTitle = ""
            Me.Text = "Profile module"
            FileFirstSaved = ""
            SavedFileName = ""
            ClearCollections()
            DrawPic(Nothing, "")
            FileInfoDict.Clear()
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Clear the lot")
        End Try
    End Sub

    ''' <summary>
    ''' Every table is removed from ds_Prof and then CreateProfileDBTables(False) recreates the
    ''' table set, so the old rows and any old table definitions are both discarded.
    ''' </summary>
    Private Sub ResetDatasetProfile()
        Try
            ds_Prof.Tables.Clear()
            Call CreateProfileDBTables(False)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' One Try covers all the Clear calls, so if one of them throws, the collections after it keep
    ''' their contents.
    ''' </summary>
    Private Sub ClearCollections()
        Try
            PolesDet.Clear()
            CCTSegs.Clear()
            UndoCollection.Clear()
            collCCTlabels.Clear() '5.0.11    'G222
            ExternalTiploads.Clear()
            collImages.Clear()
            SegXML.Clear()
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' The export runs only when the dialog leaves a non-empty DXFFilename_, and a Nothing or empty
    ''' name is treated as a cancel. DXFfile.Create returning False gives the error message. The
    ''' inner Try/Finally closes the file even if drawing throws, and the exception then reaches the
    ''' outer Catch, so the success message is skipped.
    ''' </summary>
    Private Sub DXFOut()
        Try
            Dim i As Short
            Dim DXFText As String
            SetPrintSpanDetails(False) 'G221

            Dim DXFform As DXFout

            Dim Att As CCTDetails
            Dim ThisPole As ProfileFunctions.PoleDetails
            Dim Orig As Point

            DXFform = New DXFout 'make current selections for DXF output

            DXFform.Icon = Me.Icon
            DXFform.ShowDialog() 'and import template

            If Not IsNothing(DXFFilename_) Then 'Run only if a DXF file was specified
                If DXFFilename_.Length > 0 Then 'Run only if a DXF file was specified
                    If DXFfile.Create(DXFFilename_) Then
                        Try

                        ' The origin returned by the grid drawing is kept so the circuit tables
                        ' can be placed relative to it after everything else is drawn.
                        Orig = DrawGrid_DXF()

                        DrawGnd_DXF()

                        ' CCTSegs and PolesDet are indexed from 1 to Count, and segments flagged
                        ' UpliftCheckonly are left out of the drawing.
                        For i = 1 To CCTSegs.Count
                            Att = CCTSegs.Item(i) 'G184
                            If Not Att.UpliftCheckonly Then Att.DrawCCT_DXF()
                        Next

                        For i = 1 To PolesDet.Count
                            ThisPole = PolesDet.Item(i)
                            ThisPole.DrawPole_DXF()

                        Next i
                        '5.0.11
                        For Each irow As DataRow In dt_remarks.Rows
                            ' Line breaks become underscores so each remark stays a single-line
                            ' text entity. X is written unchanged while y is multiplied by
                            ' Vs_DXF_, like every other vertical coordinate here; for example, y =
                            ' 12 with Vs_DXF_ = 5 is placed at 60.
                            DXFText = irow("text").ToString.Replace(vbCrLf, "_")
                            DXFfile.DXFText(irow("x").ToString, (irow("y") * Vs_DXF_).ToString, "0", "2", DXFText, "-1", "", "0", 0, 0, "0")
                        Next
                        '5.0.11 end
                        DrawCCTDetails_DXF(Orig.X, Orig.Y)

                        Finally
                            ' Runs whether or not drawing succeeded, so the file handle is always
                            ' released.
                            DXFfile.Close()
                        End Try
                        ' Reached only when nothing in the inner block threw.
                        MsgBox("DXF file created", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "DXF Export")
                    Else
                        MsgBox("Error creating DXF file", MsgBoxStyle.Critical, "Export")
                    End If
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "DXF OUT")
        End Try
    End Sub

    ''' <summary>
    ''' Draws two tables below (MinX, MinY*Vs_DXF_), with rows 4 units tall. The first table holds
    ''' the circuit report table in 15-unit columns, starting 16 units down. The second table holds
    ''' one row per strain section, with fixed column offsets, and sits 20 units below the first.
    ''' Any exception ends the drawing at that point and is only reported.
    ''' </summary>
    Private Sub DrawCCTDetails_DXF(ByVal MinX As Single, ByVal MinY As Single)
        Try
            Dim dt As New DataTable
            Dim row As DataRow
            Dim Col, Row_, rownum As Short
            Dim ColWid As Short
            Dim ColHdX() As Short

            Dim RowCorr As Single
            Dim TxtVal, TxtLab, DispVal, AttVal, SegEls, TempVals, conductor, size, altname, NCond As String
            Dim CondPrams As CondParameters
            Dim DispCol As Short             'display column
            Dim NumTemps As Short
            Dim ColHds() As String

            Dim FilSec As DataRow()
            Dim FilTemps As DataRow()
            Dim FilAtts As DataRow()
            Dim Cndrows() As DataRow
            Dim srow As DataRow
            Dim snum As Short
            Dim ConSegs As String
            Dim ConTiploads As String

            Dim RpData As CCTReportData
            ' The report's DataTable is copied, and its headings are copied into an array sized
            ' from RpData.Cnt, which also sets how many columns are drawn.
            RpData = CCTTableinReport()
            dt = RpData.dt.Copy
            ReDim ColHds(RpData.Cnt - 1)
            RpData.Heads.CopyTo(ColHds, 0)

            DispCol = RpData.Cnt

            'now draw the header

            RowCorr = 16
            ' Column Col's text sits at MinX + 15*Col and its left rule 1 unit before it. Each
            ' rule is (rows + 1)*4 long to cover the header and every data row. For example, with
            ' 3 rows and MinY*Vs_DXF_ = 0, the rules run from y = -16 to y = -32.
            For Col = 0 To DispCol - 1
                DXFfile.DXFText((MinX + Col * 15).ToString, (MinY * Vs_DXF_ - (RowCorr + 3)).ToString, "0", "2", ColHds(Col).ToString, "-1", "", "0", 0, 0, "0")
                DXFfile.DXFLine((MinX - 1 + Col * 15).ToString, (MinY * Vs_DXF_ - RowCorr).ToString, "0", (MinX - 1 + Col * 15).ToString, (MinY * Vs_DXF_ - RowCorr - (dt.Rows.Count + 1) * 4).ToString, "0", "-1", "0", "")
            Next
            ' Closes the right edge of the first table after the last column.
            DXFfile.DXFLine((MinX - 1 + DispCol * 15).ToString, (MinY * Vs_DXF_ - RowCorr).ToString, "0", (MinX - 1 + DispCol * 15).ToString, (MinY * Vs_DXF_ - RowCorr - (dt.Rows.Count + 1) * 4).ToString, "0", "-1", "0", "")


            For rownum = 0 To dt.Rows.Count - 1
                row = dt.Rows(rownum)

                For Col = 0 To DispCol - 1
                    ' Data text starts 7 below RowCorr, one 4-unit row under the header text at
                    ' RowCorr + 3, and moves down 4 per row.
                    DXFfile.DXFText((MinX + Col * 15).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", row(Col).ToString, "-1", "", "0", 0, 0, "0")
                Next

                ' The rule drawn for rownum 0 is the table's top edge. Each later rule sits above
                ' data row rownum - 1, so the two lines after the loop add the rule above the last
                ' row and the bottom edge.
                DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - rownum * 4).ToString, "0", (MinX - 1 + DispCol * 15).ToString, (MinY * Vs_DXF_ - RowCorr - rownum * 4).ToString, "0", "-1", "0", "")
            Next

            DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - dt.Rows.Count * 4).ToString, "0", (MinX - 1 + DispCol * 15).ToString, (MinY * Vs_DXF_ - RowCorr - (dt.Rows.Count) * 4).ToString, "0", "-1", "0", "")
            DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - (dt.Rows.Count + 1) * 4).ToString, "0", (MinX - 1 + DispCol * 15).ToString, (MinY * Vs_DXF_ - RowCorr - (dt.Rows.Count + 1) * 4).ToString, "0", "-1", "0", "")


            ' Moves the second table below the first by its height plus a 20-unit gap. For
            ' example, 3 rows give 16 + 16 + 20 = 52.
            RowCorr = RowCorr + (dt.Rows.Count + 1) * 4 + 20

            'now add attachments and cond info tables

            ColHds = {"ID", "Conductor", "RS", "Tension", "Temperatures", "Poles"}
            ' Seven x offsets for six headings: the extra value 270 is the right edge of the table
            ' and the end of each horizontal rule.
            ColHdX = {0, 20, 50, 70, 100, 170, 270}

            For Col = 0 To ColHds.Length - 1 'print out the headings
                Dim ColX As Short = ColHdX(Col)
                DXFfile.DXFText((MinX + ColX).ToString, (MinY * Vs_DXF_ - (RowCorr + 3)).ToString, "0", "2", ColHds(Col).ToString, "-1", "", "0", 0, 0, "0")
            Next

            For Col = 0 To ColHdX.Length - 1
                Dim ColX As Short = ColHdX(Col)
                ' The rule length uses dt_segments.Rows.Count, which matches the number of rows
                ' drawn because FilSec below selects every segment row.
                DXFfile.DXFLine((MinX - 1 + ColX).ToString, (MinY * Vs_DXF_ - RowCorr).ToString, "0", (MinX - 1 + ColX).ToString, (MinY * Vs_DXF_ - RowCorr - (dt_segments.Rows.Count + 1) * 4).ToString, "0", "-1", "0", "")
            Next

            ' No filter with the sort "strainsect" returns every segment, ordered by section ID.
            FilSec = dt_segments.Select(Nothing, "strainsect")
            For rownum = 0 To (FilSec.Count - 1)
                srow = FilSec(rownum)
                TxtVal = "" : conductor = "" : DispVal = "" : AttVal = " " : TempVals = " " : SegEls = ""
                TxtVal = srow.Item("strainsect")

                DXFfile.DXFText((MinX + ColHdX(0)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", TxtVal, "-1", "", "0", 0, 0, "0")

                conductor = srow.Item("conductor")
                ' Looks up the conductor's parameters by name, and Name1 is appended to the text
                ' only when it is non-empty.
                CondPrams = CondDB(conductor)
                ' With useconstr set, the conductor count is the number of ';'-separated entries
                ' in the first matching dt_constr row's attachht, so "a;b;c" gives 3. Otherwise
                ' the numconds column is used.
                If Not IsDBNull(srow.Item("useconstr")) AndAlso srow.Item("useconstr") Then
                    'get number of conds from the attach htms field in dt_constr
                    FilAtts = dt_constr.Select("segment='" & TxtVal & "'")
                    altname = FilAtts(0).Item("attachht")
                    snum = altname.Split(";").Count
                    NCond = snum.ToString
                Else
                    NCond = srow.Item("numconds")
                End If
                conductor = NCond & " x " & conductor
                If CondPrams.Name1.Length > 0 Then conductor = conductor & " - " & CondPrams.Name1
                DXFfile.DXFText((MinX + ColHdX(1)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", conductor, "-1", "", "0", 0, 0, "0")
                'add mes info
                If srow.Item("mes") = -2 Or srow.Item("mes") > 0 Then
                    DispVal = srow.Item("mes")
                Else
                    DispVal = "Independent spans"
                End If
                DXFfile.DXFText((MinX + ColHdX(2)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", DispVal, "-1", "", "0", 0, 0, "0")


                'add tension info
                AttVal = srow.Item("tension") & " (" & srow.Item("tensionunits") & ")"
                ' Shows the tension value followed by its units in brackets.
                DXFfile.DXFText((MinX + ColHdX(3)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", AttVal, "-1", "", "0", 0, 0, "0")


                'add temperatures
                FilTemps = Dt_seg_temps.Select("strsection='" & TxtVal & "'", "temp") 'G252 G258 'G269
                ' Builds a "label (temp); " list in ascending temperature order. The trailing "; "
                ' is cut only when rows exist, so with none the cell stays a single space. Because
                ' TempVals starts as a space, two rows give " L1 (5); L2 (75)" with a leading
                ' blank.
                For i As Int16 = 0 To FilTemps.Count - 1
                    TempVals = TempVals & FilTemps(i).Item("label") & " (" & FilTemps(i).Item("temp") & "); "
                Next
                If FilTemps.Count > 0 Then TempVals = TempVals.Substring(0, TempVals.Length - 2)
                DXFfile.DXFText((MinX + ColHdX(4)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", TempVals, "-1", "", "0", 0, 0, "0")


                'add poles
                FilAtts = dt_seg_attpt.Select("strsection='" & TxtVal & "'", "chain")
                SegEls = ""
                For Each arow As DataRow In FilAtts
                    SegEls = SegEls & arow.Item("id") & ", "
                Next
                ' Drops the trailing ", ". With no attachment rows SegEls is empty, Substring
                ' throws, and the Catch reports it, which ends the rest of the table.
                AttVal = SegEls.Substring(0, SegEls.Length - 2)
                DXFfile.DXFText((MinX + ColHdX(5)).ToString, (MinY * Vs_DXF_ - (RowCorr + 7) - rownum * 4).ToString, "0", "2", AttVal, "-1", "", "0", 0, 0, "0")

                ' Each row's top rule spans the full table width out to ColHdX(6).
                DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - rownum * 4).ToString, "0", (MinX - 1 + ColHdX(6)).ToString, (MinY * Vs_DXF_ - RowCorr - rownum * 4).ToString, "0", "-1", "0", "")

            Next

            ' The rule above the last row and the bottom edge, using the same FilSec count as the
            ' loop.
            DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - FilSec.Count * 4).ToString, "0", (MinX - 1 + ColHdX(6)).ToString, (MinY * Vs_DXF_ - RowCorr - FilSec.Count * 4).ToString, "0", "-1", "0", "")
            DXFfile.DXFLine((MinX - 1).ToString, (MinY * Vs_DXF_ - RowCorr - (FilSec.Count + 1) * 4).ToString, "0", (MinX - 1 + ColHdX(6)).ToString, (MinY * Vs_DXF_ - RowCorr - (FilSec.Count + 1) * 4).ToString, "0", "-1", "0", "")

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' Needs at least two ground rows. The view is sorted by chainage to get the horizontal extent
    ''' and then by level to get the lowest and highest ground. The top is raised to the highest
    ''' pole top (gndLevel + HtAG) if that is higher. For example, chainage 0–700 with levels 50–150
    ''' gives Vs = CShort(700 / 100 * 0.7) = 5. Zero height gives an infinite ratio that CShort
    ''' cannot convert, and the Catch reports it.
    ''' </summary>
    Private Sub ViewAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAllToolStripMenuItem.Click
        Try
            Dim ThisSize As Single
            Dim DispSize As Single, ViewSize As Single, MinLev As Single, MaxLev As Single, TotGndAtts As Single
            Dim MinChain As Single, MaxChain As Single, MaxThing As Single, MaxGnd As Single, MaxPole As Single
            Dim myview As DataView
            Dim Poleatt As ProfileFunctions.PoleDetails
            If dt_ground.Rows.Count > 1 Then
11:                 myview = New DataView
                myview.Table = dt_ground
                myview.Sort = "chainage"
                MinChain = myview.Item(0).Item("chainage") 'first chainage
                MaxChain = myview.Item(dt_ground.Rows.Count - 1).Item("chainage") 'last chainage
                TotGndAtts = MaxChain - MinChain 'Total chainage
                MaxPole = 0
                For Each Poleatt In PolesDet
                    If Poleatt.gndLevel + Poleatt.HtAG > MaxPole Then MaxPole = Poleatt.gndLevel + Poleatt.HtAG
                Next

                myview.Sort = "level"

                MinLev = myview.Item(0).Item("level") 'Lowest
                MaxGnd = myview.Item(dt_ground.Rows.Count - 1).Item("level") 'highest
                If MaxPole > MaxGnd Then MaxThing = MaxPole Else MaxThing = MaxGnd

                ViewSize = MaxThing - MinLev 'height scale
                Vs = CShort(TotGndAtts / ViewSize * 0.7) ' set the display scale

                Call DrawPic(Nothing, "")
                Lcad.WndExeCommand(HLcWnd, 403, 0)
            End If
        Catch ex As System.Exception
            MsgBox("Error in View all" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
        End Try

    End Sub

    Private Sub InsertPoleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertPoleToolStripMenuItem.Click
        ' Only sets the flag, and no pole is inserted by this handler.
        DropPole = True
    End Sub


    ''' <summary>
    ''' Printing is blocked in trial mode, and otherwise the wait cursor is shown while Printout
    ''' runs.
    ''' </summary>
    Private Sub PrintReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not TrialMode Then
            Cursor = Cursors.WaitCursor
            Call Printout(Me)
            Cursor = Cursors.Default
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Trial")
        End If
    End Sub


    Private Sub PlanViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PLanViewToolStripMenuItem1.Click
        ShowPlanView2()
    End Sub
    ''' <summary>
    ''' The plan view receives the profile's own DataTable objects and conductor collection and is
    ''' shown modally, so this method returns only after it closes. The background option defaults
    ''' to 1 when not set.
    ''' </summary>
    Private Sub ShowPlanView2()
        Try

            Dim bg As Short = clspnwmodel.GetPnWOpt("profiler", "background", 1)
            Dim PlanView As New clsPlanView.frmPlanView(bg, ApiModel) 'lat50

            PlanView.dt_gnd = GroundLine.GlTable
            PlanView.dt_poles = dt_profpoles
            PlanView.dt_Seg = dt_segments
            PlanView.dt_constructions = dt_constr
            PlanView.dt_seg_attpoints = dt_seg_attpt
            PlanView.ConductorsColl = CondsDB
            PlanView.ShowDialog()


        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub RealTimePanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RealTimePanToolStripMenuItem.Click
        Lcad.WndExeCommand(HLcWnd, 419, 0) 'Starts the real-time Pan command
    End Sub

    ''' <summary>
    ''' GetTempFileName creates a new uniquely named file on each call, so every tick saves to a
    ''' separate backup instead of overwriting the previous one.
    ''' </summary>
    Private Sub timBackup_Tick(sender As Object, e As EventArgs) Handles timBackup.Tick
        Try
            Dim backupFile As String = System.IO.Path.GetTempFileName()
            File.Delete(backupFile) 'delete it straight away leaving the filename
            backupFile = backupFile & ".pnwx" ' add pnwx so that it is recognised as a ProWip file
            SaveFile(backupFile)
        Catch ex As System.Exception
            MsgBox("Error in autosave" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
        End Try
    End Sub

    Private Sub ManualEntryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualEntryToolStripMenuItem.Click

        ManualEntry2()
    End Sub

    ''' <summary>
    ''' Only one ground window is kept. A new one is created only when none exists or the last one
    ''' was closed, so the RedrawNow handler is attached once per window and never twice to the same
    ''' instance.
    ''' </summary>
    Private Sub ManualEntry2()
        Try

            If IsNothing(GndFormWPF) OrElse GndFormWPF.HasBeenClosed Then
                GndFormWPF = New GroundForm.GroundForm
                AddHandler CType(GndFormWPF, GroundForm.GroundForm).RedrawNow, AddressOf GndRowChanged
                WPFWindow(GndFormWPF)
                GndFormWPF.Show()
            Else
                GndFormWPF.Activate()
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub PoleSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PoleSummaryToolStripMenuItem.Click
        Poles_winform()
    End Sub

    ''' <summary>
    ''' Reuses the existing poles form unless it was never created or has been disposed, in which
    ''' case a new one is opened.
    ''' </summary>
    Private Sub Poles_winform()
        If IsNothing(Polesform) OrElse Polesform.IsDisposed Then
            Polesform = New frmPoles
            Polesform.Show()
        Else
            Polesform.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' The WPF poles window is recreated when missing or closed. PolesClosed clears the field so
    ''' the next call builds a new window.
    ''' </summary>
    Private Sub Poles_WPFForm()
        If IsNothing(PolesWPF) OrElse PolesWPF.HasBeenClosed Then
            OpenApolesFormWPF()
        Else
            PolesWPF.Activate()
        End If
    End Sub

    Private Sub OpenApolesFormWPF()
        PolesWPF = New PolesSegmentsWPF.frmPoles(ApiModel)

        WPFWindow(PolesWPF)
        AddHandler CType(PolesWPF, PolesSegmentsWPF.frmPoles).RedrawNow, AddressOf GndRowChanged
        AddHandler CType(PolesWPF, PolesSegmentsWPF.frmPoles).PolesFormClosed, AddressOf PolesClosed

        ' The default working set is read from the options and trimmed. When it is blank the
        ' window receives an empty list, otherwise a one-item list.
        Dim DefaultSegWorkingset As String = clspnwmodel.GetPnWOpt("misc", "defworkingset", "").ToString.Trim
        Dim SetCollection As New List(Of String)
        If DefaultSegWorkingset <> "" Then
            SetCollection.Add(DefaultSegWorkingset)
        End If

        PolesWPF.WorkingSetsSelected = SetCollection 'lat51

        PolesWPF.Show()
    End Sub
    Private Sub PolesClosed()
        PolesWPF = Nothing
    End Sub

    ''' <summary>
    ''' The segment window opens only when the profile has poles, and an existing open instance is
    ''' brought to the front instead of duplicated.
    ''' </summary>
    Private Sub DetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.Click

        If dt_profpoles.Rows.Count > 0 Then
            If IsNothing(SegForm) OrElse SegForm.IsDisposed Then
                SegForm = New frmSegment

                SegForm.Show()
            Else
                SegForm.BringToFront()
            End If

        Else
            MsgBox("There are no poles in this profile", MsgBoxStyle.Information, "Profile")
        End If


    End Sub

    ''' <summary>
    ''' Lists one grid row per segment in strain-section order. Only attachment points marked
    ''' include, sorted by chain, give the first and last pole, and the span count is points minus
    ''' one, so 5 included poles give 4 spans. An mestype of -2 is computed with GetSegmentMES, -1
    ''' shows "Indep spans", and any other value is shown as stored. Tension units of "set" show
    ''' just "Set".
    ''' </summary>
    Private Sub SummaryTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryTableToolStripMenuItem.Click
        Dim startpole As String
        Dim endpole As String
        Dim mesinout As String
        Dim tension As String
        Dim TotLen As Single
        Dim SpLen As Single
        Dim strpoles As String
        Dim numsegs As Short = 0
        Dim MESvar As String
        If dt_segments.Rows.Count > 0 Then
            Dim frm As New tip_poles
            Dim strsec As String
            frm.Text = "Segment summary"
            Dim dg As DataGridView = frm.DataGridView1
            dg.Columns.Add("id", "ID")
            dg.Columns.Add("startpole", "First pole")
            dg.Columns.Add("endpole", "Last pole")
            dg.Columns.Add("cond", "Conductor")
            dg.Columns.Add("mes", "MES")
            dg.Columns.Add("tens", "Tension")
            dg.Columns.Add("totlen", "Total Length")
            dg.Columns.Add("numspans", "No. Spans")

            dg.ReadOnly = True
            dg.AllowUserToAddRows = False
            dg.AllowUserToDeleteRows = False
            Dim FilRows As DataRow() = dt_segments.Select(Nothing, "strainsect")
            For Each arow As DataRow In FilRows
                strsec = arow.Item("strainsect")
                Dim SegPoles As DataRow() = dt_seg_attpt.Select("strsection='" & strsec & "' AND include", "chain")
                startpole = SegPoles(0).Item("id")
                endpole = SegPoles(SegPoles.Length - 1).Item("id")
                Select Case arow.Item("mestype")
                    Case -2 'calculate the MES
                        mesinout = GetSegmentMES(arow.Item("strainsect"), 0).ToString '4.0.05
                    Case -1
                        mesinout = "Indep spans"
                    Case Else
                        mesinout = arow.Item("mestype").ToString
                End Select

                If arow.Item("tensionunits").ToString = "set" Then
                    tension = "Set"
                Else
                    tension = Join(New String() {arow.Item("tension").ToString, arow.Item("tensionunits").ToString}, " ")
                End If
                'G419
                numsegs = SegPoles.Count - 1

                dg.Rows.Add(strsec, startpole, endpole, arow.Item("conductor"), mesinout, tension, GetSegmentLength(arow.Item("strainsect")).ToString, numsegs)

            Next

            ' Only the local reference is cleared, and the grid stays on the form that is shown
            ' next.
            dg = Nothing

            frm.Show()
        Else
            MsgBox("There are no conductors in this profile", MsgBoxStyle.Information, "Profile")
        End If
    End Sub

    ''' <summary>
    ''' Opens a new tables window on every click, unlike the single-instance windows above.
    ''' </summary>
    Private Sub ShowTablesToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTablesToolStripMenuItem.Click
        Dim MyFrmTable As New frmTables
        MyFrmTable.Show()
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        ShowPoleProperties()
    End Sub
    Private Sub ShowPoleProperties()
        OpenaPole_winform()
    End Sub

End Class
