' Handles the profile window's menu commands. These commands open pole and segment editors on the
' selected item, send pan and zoom commands to the drawing window, and show conductor and
' clearance summaries in grids. They also copy the window to a PNG, keep undo snapshots of six
' data tables, and start PDF, DXF and Excel output. Undo depends on CreateUndoData appending a
' snapshot after each change, so that the newest entry always mirrors the current tables and
' DoUndo can step back to the entry before it. The PDF report runs on a separate thread and
' reports completion only through the PDFreportFinished flag. Option Compare Text makes every
' string comparison here case-insensitive, including the pole id lookup and the undo value
' comparison.
Option Compare Text

Imports ProfileFunctions.clsCommon.eGrndStrtgy
Imports ProfileFunctions.clsCommon.eClrRefWire
Imports ProfileFunctions.modProfile
Imports ProfileFunctions.modProfileCalcs
Imports iniReader.cls_LoadDesignsFromDB
Imports System.Threading
Imports PnWModel.clspnwmodel
Imports clsLog
Imports APICommon.BririRex2
Imports ProfileFunctions
Imports PNWCommon.modVarious

Imports Markup = System.Windows.Markup
Imports ProfilerWPFwindows.Profilerwindows
Imports Wnd = ProfilerWPFwindows
Imports System.IO

Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting


#Disable Warning BC42376 ' Wijzig bovenliggend naar methode in plaats van onderlijn om de ontbrekende XML-opmerking te onderdrukken.
Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' GDI raster operation for BitBlt that copies the source rectangle straight onto the
    ''' destination.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020


#Region "Context menus"

    ''' <summary>
    ''' Reuses the open WPF poles window if there is one, otherwise creates it, and then shows the
    ''' details of ChosenPole in it.
    ''' </summary>
    Private Sub OpenaPoleWPF()
        Try
            If Not IsNothing(PolesWPF) Then
                PolesWPF.Activate()
            Else
                OpenApolesFormWPF()
            End If
            PolesWPF.Show()

            PolesWPF.TbPoles.SelectedIndex = 1

            ' Finds the pole row whose id equals ChosenPole; under Option Compare Text the match
            ' ignores case.
            Dim fil = dt_profpoles.AsEnumerable.Where(Function(record) record.Field(Of String)("id") = ChosenPole)
            Dim results = fil.Select(Function(record) record)
            ' The list entry text is built as id, two spaces and the rounded distance in
            ' parentheses, so pole "P12" at distance 153.6 gives "P12  (154)". It must match the
            ' list's item text exactly for the selection to change. If no row matches,
            ' ElementAtOrDefault yields Nothing, the indexing throws, and the Catch shows the
            ' message.
            Dim sPole = ChosenPole & "  (" & Math.Round(results.ElementAtOrDefault(0)("distance"), 0).ToString & ")"
            PolesWPF.LstPoles.SelectedItem = sPole
            ' The summary id is set before UpdateGUIforCurrentPole so that the refresh reads the
            ' chosen pole.
            PolesWPF.TheUIcls.ID_polesummary = ChosenPole
            PolesWPF.UpdateGUIforCurrentPole()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try




    End Sub

    ''' <summary>
    ''' WinForms alternative that opens a new poles form, moves its binding to the row whose id is
    ''' ChosenPole, and switches to the second tab.
    ''' </summary>
    Private Sub OpenaPole_winform()
        Try
            Dim x As New frmPoles
            x.Show()
            x.BindS1.Position = x.BindS1.Find("id", ChosenPole)
            x.TabControl1.SelectTab("tabpage2")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub CondPropertiesToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CondPropertiesToolStripMenuItem1.Click
        ShowCondProperties()
    End Sub

    ''' <summary>
    ''' Opens a new segment form and positions its binding on the row whose strainsect column equals
    ''' ChosenSeg.
    ''' </summary>
    Private Sub ShowCondProperties()
        Try
            Dim x As New frmSegment
            x.Show()
            x.BindS1.Position = x.BindS1.Find("strainsect", ChosenSeg)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region

#Region "Pan and zoom"

    ''' <summary>
    ''' Pan and zoom are passed entirely to the drawing control through WndExeCommand on HLcWnd; the
    ''' form itself keeps no view state.
    ''' </summary>
    Private Sub RealTimePanToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RealTimePanToolStripMenuItem1.Click
        Lcad.WndExeCommand(HLcWnd, 419, 0)
    End Sub

    Private Sub ZoomWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomWindowToolStripMenuItem.Click
        Lcad.WndExeCommand(HLcWnd, 421, 0)
    End Sub

    Private Sub ZoomExtentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomExtentsToolStripMenuItem.Click
        Lcad.WndExeCommand(HLcWnd, 403, 0)
    End Sub

#End Region

#Region "Conductors summary"

    ''' <summary>
    ''' Builds a read-only grid with one row per entry of CCTSegs, a collection indexed from 1.
    ''' Segments flagged upliftcheckonly are left out.
    ''' </summary>
    Private Sub SpansSummaryTableToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpansSummaryTableToolStripMenuItem.Click
        If CCTSegs.Count > 0 Then
            Dim Frm As New tip_poles : Dim k As Short
            Dim acttens As String
            Frm.Text = "Circuits summary"
            With Frm.DataGridView1
                .Columns.Add("startpole", "Left pole")
                .Columns.Add("endpole", "Right pole")
                .Columns.Add("cond", "Conductor")
                .Columns.Add("seg", "Segment")
                .Columns.Add("span", "Span length")
                .Columns.Add("sag", "Sag")
                ' The same temp field is shown under a different header when the stress-strain
                ' module is in use.
                If Not UsingStressStrainModule Then
                    .Columns.Add("temp", "Temperature")
                Else
                    .Columns.Add("temp", "Tension")
                End If
                .Columns.Add("acttens", "Actual Tension")
                .ReadOnly = True : .AllowUserToAddRows = False : .AllowUserToDeleteRows = False
                For k = 1 To CCTSegs.Count
                    If Not CCTSegs.Item(k).upliftcheckonly Then
                        acttens = CCTSegs.Item(k).acttens.ToString
                        ' A zero actual tension, whose text is exactly "0", is shown as N/A
                        ' instead of a number.
                        If acttens = "0" Then acttens = "N/A"
                        ' Span length is not stored on the segment; it is worked out from the left
                        ' and right pole ids through GetSpanLen.
                        .Rows.Add(CCTSegs.Item(k).lpole, CCTSegs.Item(k).rpole, CCTSegs.Item(k).cond, CCTSegs.Item(k).segment,
                                  ProfileCommon.GetSpanLen(CCTSegs.Item(k).lpole, CCTSegs.Item(k).rpole, False), CCTSegs.Item(k).sag,
                                  CCTSegs.Item(k).temp, acttens)
                    End If
                Next
                ' The actual tension column is still filled but is hidden under the stress-strain
                ' module.
                If UsingStressStrainModule Then .Columns.Item("acttens").Visible = False
            End With
            Frm.Show()
        Else : MsgBox("There are no conductors in this profile", MsgBoxStyle.Information, "Profile")
        End If
    End Sub

#End Region

#Region "Insert pole array"

    Private Sub InsertPoleArrayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertPoleArrayToolStripMenuItem.Click
        Dim x As New frmPoleArray
        x.ShowDialog(Me)
        ' The profile is refreshed only when the array dialog was not cancelled.
        If Not x.bCancelled Then RefreshProfile("")
    End Sub

#End Region

#Region "Move profile right"

    Private Sub MoveProfileRightToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveProfileRightToolStripMenuItem.Click

        Try
            ' The InputBox text is converted to Single implicitly. Cancel returns an empty string,
            ' which, like any non-numeric entry, throws; the Catch then shows the message and
            ' nothing is moved.
            Dim Lup As Single = InputBox("Enter distance to move profile to the right", "Move profile right")
            MoveProfileRight(Lup)
            RefreshProfile("")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Sub

#End Region

#Region "Intercircuit clearances"

    Private Sub CheckAllClearancesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckAllClearancesToolStripMenuItem.Click

        Try

            Dim DefMinClear As Single
            ' The suggested clearance comes from the stored options, with 6.5 as the fallback.
            DefMinClear = GetPnWOpt("profiler", "defClear", 6.5)

            Dim sMinClear = InputBox("Enter minimum clearance", "Check clearances", DefMinClear.ToString)
            ' Cancel or an empty entry returns an empty string, so no check runs.
            If sMinClear.Length > 0 Then
                Dim chk As New ClearanceChecks
                ' The text is converted implicitly to the property's type; a non-numeric entry
                ' throws and is reported by the Catch below.
                chk.MinimumClearance = sMinClear
                ' Each returned string holds one failing span as semicolon-separated fields: left
                ' pole, right pole, strain section, temperature and clearance.
                Dim Lst_badtext As List(Of String) = chk.CheckAllClearances

                Dim frm As New frmGrid0
                With frm.DataGridView1
                    .RowHeadersVisible = False : .AllowUserToAddRows = False : .AllowUserToDeleteRows = False
                    .Columns.Add("leftpole", "Left Pole")
                    .Columns.Add("rightpole", "Right Pole")
                    .Columns.Add("seg", "Strain Section")
                    .Columns.Add("temp", "Temperature")
                    .Columns.Add("clear", "Clearance")
                    ' The form width is set to the sum of the five initial column widths plus 3,
                    ' before the last column is switched to Fill.
                    frm.Width = .Columns(0).Width + .Columns(1).Width + .Columns(2).Width + .Columns(3).Width + .Columns(4).Width + 3
                    .Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    Dim sub_string() As String
                    For Each line In Lst_badtext
                        ' A line with fewer than five fields throws an index error here, which
                        ' ends the report through the Catch.
                        sub_string = line.Split(";")
                        .Rows.Add(sub_string(0), sub_string(1), sub_string(2), sub_string(3), sub_string(4))
                    Next
                    ' Copying from the grid includes the header row.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                End With
                Dim sUnit As String
                If Metric Then sUnit = "m" Else sUnit = "ft"
                frm.lblText.Text = "Spans below the minimum clearance of " & sMinClear & sUnit
                frm.Text = "Clearances"
                frm.FormBorderStyle = FormBorderStyle.SizableToolWindow
                frm.Show()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Clearances_click")
        End Try

    End Sub

    Private Sub CheckIntercircuitClearancesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckIntercircuitClearancesToolStripMenuItem.Click
        CheckInterCCTclearances()
    End Sub

#End Region

#Region "Project name"

    Private Sub ProjectNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectNameToolStripMenuItem.Click
        Dim ProjectName As String = ProjTitle
        ProjectName = InputBox("Enter project name", "Project name", ProjTitle)
        ' An empty answer, which Cancel also gives, leaves the project title unchanged.
        If ProjectName.Length > 0 Then ProjTitle = ProjectName
    End Sub

#End Region

#Region "Menu File > Close"

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

#End Region


#Region "Remark"

    Private Sub TextCommentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TextCommentToolStripMenuItem.Click
        ' Only raises DropRemark; the remark itself is placed by the code that reads this flag.
        DropRemark = True
    End Sub

#End Region

#Region "Copy screen"

    Private Sub CopyScreenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyScreenToolStripMenuItem.Click
        Dim Filename As String
        Dim bm As Bitmap = GetFormImage()
        ' GetTempFileName also creates an empty .tmp file, which is deleted once the PNG is saved.
        ' The PNG is written to that name with ".png" added, and the default viewer opens it.
        Dim TmpName As String = Path.GetTempFileName
        Filename = TmpName + ".png"
        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Png)
        bm.Dispose()
        File.Delete(TmpName)
        System.Diagnostics.Process.Start(Filename)
    End Sub

    ''' <summary>
    ''' Copies the form's client area, pixel for pixel, from the window's device context into a new
    ''' bitmap of the same size.
    ''' </summary>
    Private Function GetFormImage() As Bitmap
        'http://vb.net-informations.com/communications/vb-print-screen.htm
        Try
            ' Create Graphics Variable
            Using MyGraphic As Graphics = Me.CreateGraphics()
                ' Create bitmap
                Dim MyImage As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, MyGraphic)
                ' Create graphic from the bitmap
                Using gr As Graphics = Graphics.FromImage(MyImage)
                    ' Take the screen shot from the upper left corner to the right bottom corner
                    Dim dc1 As IntPtr = gr.GetHdc
                    ' Each device context handle is released in its own Finally, so both are freed
                    ' even if BitBlt or the second GetHdc fails; a Graphics cannot be used while
                    ' its HDC is held.
                    Try
                        ' Get the handle
                        Dim dc2 As IntPtr = MyGraphic.GetHdc
                        Try
                            BitBlt(dc1, 0, _
                            0, Me.ClientSize.Width, _
                            Me.ClientSize.Height, dc2, _
                            0, 0, SRCCOPY)
                        Finally
                            MyGraphic.ReleaseHdc(dc2)
                        End Try
                    Finally
                        gr.ReleaseHdc(dc1)
                    End Try
                End Using

                ' The bitmap outlives both Using blocks, because only the Graphics objects are
                ' disposed; the caller owns it and must dispose it.
                Return MyImage
            End Using
        Catch ex As Exception
            ' Any failure returns Nothing instead of raising.
            Return Nothing
        End Try

    End Function

#End Region

#Region "Undo"

    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        DoUndo()
    End Sub

    ''' <summary>
    ''' Removes the newest snapshot, which matches the current state, and restores the one before
    ''' it. With snapshots S1, S2 and S3, an undo removes S3 and loads S2. The check for more than
    ''' one entry means the first snapshot is never removed.
    ''' </summary>
    Private Sub DoUndo()

        Dim ColUndo As New Collection
        Try
            If UndoCollection.Count > 1 Then
                UndoCollection.Remove(UndoCollection.Count)
                ColUndo = UndoCollection(UndoCollection.Count)
                ' Copies are restored rather than the stored tables themselves, so later edits
                ' leave S2 intact, and it remains the newest entry that matches the restored
                ' state.
                dt_profpoles = ColUndo.Item(1).copy
                dt_ground = ColUndo.Item(2).copy
                Dt_remarks = ColUndo.Item(3).copy
                dt_seg_attpt = ColUndo.Item(4).copy
                Dt_seg_temps = ColUndo.Item(5).copy
                dt_segments = ColUndo.Item(6).copy
                ' Redraws the profile from the restored tables.
                DrawPic(Nothing, "")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Undo")
        End Try

    End Sub

    ''' <summary>
    ''' Snapshots the six profile tables, in the order that DoUndo and CompareTables index them (1
    ''' to 6), unless they are unchanged since the newest snapshot.
    ''' </summary>
    Private Sub CreateUndoData()

        Try
            Dim ColUndo As New Collection

            If Not CompareTables() Then
                With ColUndo
                    .Add(dt_profpoles.Copy)
                    .Add(dt_ground.Copy)
                    .Add(Dt_remarks.Copy)
                    .Add(dt_seg_attpt.Copy)
                    .Add(Dt_seg_temps.Copy)
                    .Add(dt_segments.Copy)
                End With
                UndoCollection.Add(ColUndo)
                ' Holds at most 20 snapshots by dropping the oldest.
                If UndoCollection.Count > 20 Then UndoCollection.Remove(1)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Create Undo")
        End Try

    End Sub

    ''' <summary>
    ''' True means the six tables match the newest undo snapshot, so CreateUndoData adds nothing. It
    ''' also returns True when every table is empty. If a table's row count differs from its
    ''' snapshot, or the compare throws, for example because UndoCollection is empty, it returns
    ''' False, so a new snapshot is taken.
    ''' </summary>
    Private Function CompareTables() As Boolean

        Try
            Dim ColUndo As New Collection, i, ii, iii As Short
            ' The array order matches the snapshot order, so ColUndo(i + 1) pairs with tt(i).
            Dim tt() As DataTable = {dt_profpoles, dt_ground, Dt_remarks, dt_seg_attpt, Dt_seg_temps, dt_segments}
            Dim HasData As Boolean = False
            ' Any non-empty table counts as data; when all six are empty, the result is True
            ' without reading UndoCollection.
            For Each t In tt
                If t.Rows.Count > 0 Then HasData = True : Exit For
            Next

            If HasData Then
                ' Reading the newest snapshot throws when UndoCollection is empty, and the Catch
                ' then returns False.
                ColUndo = UndoCollection(UndoCollection.Count)

                For i = 0 To tt.Count - 1
                    ' A differing row count is enough to report a change without comparing values.
                    If tt(i).Rows.Count <> ColUndo(i + 1).rows.count Then Return False
                    For ii = 0 To tt(i).Rows.Count - 1
                        For iii = 0 To tt(i).Columns.Count - 1

                            Select Case tt(i).Columns(iii).ColumnName
                                ' Changes to dwghdl alone are ignored, so they never create a
                                ' snapshot.
                                Case "dwghdl" : Continue For
                            End Select
                            ' b marks two non-null values that differ, a marks a current null
                            ' against a snapshot value, and c marks a current value against a
                            ' snapshot null; two nulls count as equal.
                            Dim a, b, c As Boolean
                            If Not IsDBNull(tt(i).Rows(ii).Item(iii)) Then
                                If IsDBNull(ColUndo(i + 1).rows(ii).item(iii)) Then
                                    b = False
                                Else
                                    ' Under Option Compare Text, string values that differ only in
                                    ' case compare equal, so "P1" against "p1" does not count as a
                                    ' change.
                                    b = (tt(i).Rows(ii).Item(iii) <> ColUndo(i + 1).rows(ii).item(iii))
                                End If
                            Else
                                b = False
                            End If
                            If IsDBNull(tt(i).Rows(ii).Item(iii)) Then
                                a = Not IsDBNull(ColUndo(i + 1).rows(ii).item(iii))
                            Else
                                a = False
                            End If
                            If Not IsDBNull(tt(i).Rows(ii).Item(iii)) Then
                                c = IsDBNull(ColUndo(i + 1).rows(ii).item(iii))
                            Else
                                c = False
                            End If

                            If b Or a Or c Then Return False
                        Next
                    Next
                Next
                Return True

            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Retension span"

    Private Sub RetensionSpanToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RetensionSpanToolStripMenuItem.Click
        ' Redraws after retensioning so that the new tensions and sags appear.
        RetensionSpan()
        DrawPic(Nothing, "")
    End Sub

#End Region

#Region "PDF report"
    Private Sub PDFReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PDFReportToolStripMenuItem.Click
        Try
            ' The cursor returns to default as soon as the worker thread has started, not when the
            ' report is done.
            Cursor = Cursors.WaitCursor
            MakePDFreport()
            Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Private Sub MakePDFreport()

        Try
            If Not TrialMode Then
                ' Output goes ahead only when SetPrintSpanDetails returns True.
                If SetPrintSpanDetails(False) Then
                    PDFReportIsGeneratingToolStripMenuItem.Visible = True
                    tmrPDF.Interval = 800
                    tmrPDF.Start()
                    ' The flag is cleared before the thread starts, so a True left over from an
                    ' earlier run cannot be read as this run's completion.
                    PDFreportFinished = False
                    Dim t As New ThreadStart(AddressOf doPDFPrint)
                    Dim x As New Thread(t)
                    ' Printout runs on a new single-threaded-apartment thread that is never
                    ' joined, so the UI thread is not blocked and completion is known only through
                    ' PDFreportFinished.
                    x.SetApartmentState(ApartmentState.STA)
                    x.Start()
                End If
            Else
                MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; it sets the flag only after Printout returns, and an exception in
    ''' Printout leaves the flag False.
    ''' </summary>
    Private Sub doPDFPrint()
        Printout(Me)
        PDFreportFinished = True
    End Sub

#End Region

#Region "DXF"

    Private Sub ExportToDXFToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ExportToDXFToolStripMenuItem1.Click
        ' The DXF export is blocked in trial mode.
        If Not TrialMode Then DXFOut() Else MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
    End Sub

#End Region

#Region "Poles 2 excel"

    Private Sub PoleScheduleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PoleScheduleToolStripMenuItem.Click
        ' The pole schedule export to Excel is blocked in trial mode.
        If Not TrialMode Then Poles2Excel() Else MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
    End Sub

#End Region


#Region "Show attachment points/temps"

#End Region
End Class
#Enable Warning BC42376 ' Wijzig bovenliggend naar methode in plaats van onderlijn om de ontbrekende XML-opmerking te onderdrukken.
