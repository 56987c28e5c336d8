' Exports overhead line design data to Excel workbooks: each public method asks for an .xlsx path,
' and most of them flatten source tables into a purpose-built DataTable that is then written row
' by row through ExcelWrapper's ExcelFile and WBSheet. The constructor stores the pole,
' attachment-point and ground tables and builds a clsProfileCommon.ProfileCommon over them for
' segment and span lengths. Conds2Excel sets the segment-temperature table and the circuit-segment
' collection before its helpers InsertASpan and InsertTempsForThisSpan run, because those helpers
' read them from fields. Each method apart from the constructor catches its own exceptions and
' shows them in a message box titled with the method name, so failures never reach the caller.
Imports System.Drawing
Imports System.Windows.Forms
Imports ExcelWrapper

Public Class Reporting
    ''' <summary>
    ''' Attachment points per strain section; the selects rely on its strsection, include, chain and
    ''' id columns.
    ''' </summary>
    Private dt_seg_attpt As DataTable
    ''' <summary>
    ''' Profile poles, read for id, heightag, length, sunk, structure, distance, strorient, easting
    ''' and northing.
    ''' </summary>
    Private dt_profpoles As DataTable
    ''' <summary>
    ''' Set only by Conds2Excel, so InsertTempsForThisSpan depends on Conds2Excel having run first
    ''' in the same call.
    ''' </summary>
    Private dt_seg_temps As DataTable

    ''' <summary>
    ''' Circuit segments held as late-bound objects; their Segment, LPole, RPole, Temp, Sag and
    ''' UpliftCheckonly members are resolved at run time.
    ''' </summary>
    Private mCCTsegs As Collection
    ''' <summary>
    ''' Late-bound, so any object exposing GroundHeightAtChainage for a chainage value serves here.
    ''' </summary>
    Private Groundline As Object
    Private dt_gnd As DataTable
    Private ProfileCommon As clsProfileCommon.ProfileCommon

    Public Property Serialno As String
    Public Property Projtitle As String

    Public Sub New(_dt_seg_attpt As DataTable,
                   _dt_profpoles As DataTable,
                   _Groundline As Object,
                   _dt_gnd As DataTable,
                   _serialno As String,
                   _Projtitle As String)
        dt_profpoles = _dt_profpoles
        dt_seg_attpt = _dt_seg_attpt
        Groundline = _Groundline
        dt_gnd = _dt_gnd
        Serialno = _serialno
        Projtitle = _Projtitle
        ' ProfileCommon is built from the same tables stored above, so its segment and span
        ' lengths describe the same poles and attachment points that the exports list.
        ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, dt_gnd, dt_seg_attpt)
    End Sub
    Friend Structure CCTReportData
        Public dt As DataTable
        Public Heads() As String
        Public Cnt As Short
    End Structure
    Public Sub Conds2Excel(dt_segments As DataTable, _dt_seg_temps As DataTable, _CCTsegs As Collection)

        ' Any exception in this method ends the export before Save and shows only a message box.
        Try

            dt_seg_temps = _dt_seg_temps
            mCCTsegs = _CCTsegs
            Dim sFilepath As String
            Dim saveFileDialog1 As New SaveFileDialog()
            With saveFileDialog1
                .Filter = "Excel file (*.xlsx)|*.xlsx"
                .FileName = ""
                Dim Res As DialogResult = .ShowDialog
                If Res = DialogResult.Cancel Then
                    Exit Sub
                End If
                sFilepath = .FileName
            End With
            ' A cleared file name is treated like a cancel, and nothing is written.
            If sFilepath <> "" Then

                ' Each segment contributes three kinds of row to this table: one with polefrom set
                ' carrying the segment details and its first span and temperature, span rows with
                ' only span fields and a first temperature, and temperature-only rows. The write
                ' loop below tells these kinds apart by which columns are DBNull.
                Dim dt_constr As DataTable = New DataTable()
                With dt_constr
                    dt_constr.Columns.Add("polefrom", GetType(System.String))
                    dt_constr.Columns.Add("poleto", GetType(System.String))
                    dt_constr.Columns.Add("strsection", GetType(System.String))
                    dt_constr.Columns.Add("numwires", GetType(System.Single))
                    dt_constr.Columns.Add("cond", GetType(System.String))
                    dt_constr.Columns.Add("numspans", GetType(System.Single))
                    dt_constr.Columns.Add("distance", GetType(System.Single))
                    dt_constr.Columns.Add("MES", GetType(System.Single))
                    dt_constr.Columns.Add("tension", GetType(System.String))
                    dt_constr.Columns.Add("tensiontype", GetType(System.String))
                    dt_constr.Columns.Add("span", GetType(System.String))
                    dt_constr.Columns.Add("spanlen", GetType(System.Single))
                    dt_constr.Columns.Add("temp", GetType(System.Single))
                    dt_constr.Columns.Add("sag", GetType(System.Single))
                    dt_constr.TableName = "Segments"
                End With
                Dim dr As DataRow
                Dim drowTP As DataRow
                Dim drows() As DataRow
                For i As Int16 = 0 To dt_segments.Rows.Count - 1
                    dr = dt_segments.Rows(i)
                    drowTP = dt_constr.NewRow
                    ' Only included attachment points of the section are taken, sorted by chain,
                    ' so drows(0) is the start pole and the last element is the end pole. A
                    ' section with no included points makes drows(0) throw, which aborts the whole
                    ' export.
                    drows = dt_seg_attpt.Select("strsection='" & dr("strainsect") & "' AND include", "chain")
                    drowTP("polefrom") = drows(0)("id")
                    drowTP("poleto") = drows(drows.Count - 1)("id")
                    drowTP("strsection") = dr("strainsect")
                    drowTP("numwires") = dr("numconds")
                    drowTP("cond") = dr("conductor")
                    ' Spans lie between consecutive points, so 4 attachment points give 3 spans.
                    drowTP("numspans") = drows.Count - 1
                    drowTP("distance") = ProfileCommon.GetSegmentLength(CStr(dr("strainsect")))
                    drowTP("MES") = dr("mes")
                    drowTP("tension") = dr("tension")
                    drowTP("tensiontype") = dr("tensionunits")
                    ' Iteration j covers the span from point j to point j+1. The segment row
                    ' drowTP is only added to the table inside the helpers, so a section with a
                    ' single included point adds no row and does not appear in the sheet.
                    For j As Int16 = 0 To drows.Count - 2
                        InsertASpan(j, dt_constr, drowTP, drows)
                    Next
                Next

                Dim wb As New ExcelFile(sFilepath, False)
                Dim wbsheet3 As New WBSheet("Segments")
                Dim rowcnt As Int16
                With wb
                    .AddSheet(wbsheet3)
                    wbsheet3.HeaderBackColour = Color.Lavender
                    wbsheet3.AddRow(0, {"Pole from", "Pole to", "Segment ID", "Number wires", "Conductor", "Number spans", "Length", "MES", "Tension", "Tension type", "Span", "Span length", "Temperature", "Sag"}, True,
                               ExcelCell.ExcelAlignment.AlignCenter)
                    rowcnt = 0
                    Dim drow As DataRow
                    For k As Int16 = 0 To dt_constr.Rows.Count - 1
                        drow = dt_constr.Rows(k)
                        ' Only segment rows carry polefrom, so this branch writes the full line.
                        ' For points A, B, C and temperatures 5 and 15, the rows are: A–C segment
                        ' with span A - B at 5, then 15 only, then span B - C at 5, then 15 only.
                        If IsDBNull(drow.Item("polefrom")) = False Then
                            Dim adrow() As Object = CreateFullRowArray(drow)
                            rowcnt += 1
                            wbsheet3.AddRow(rowcnt, adrow, False, ExcelCell.ExcelAlignment.AlignLeft)
                        ElseIf IsDBNull(drow("span")) = False Then
                            rowcnt += 1
                            wbsheet3.AddRow(rowcnt, {"", "", "", "", "", "", "", "", "", "", drow.Item("span"), Math.Round(drow.Item("spanlen"), 2),
                                            drow.Item("temp"), If(IsDBNull(drow("sag")), "", Math.Round(drow("sag"), 2))}, False, ExcelCell.ExcelAlignment.AlignLeft)
                        Else
                            rowcnt += 1
                            wbsheet3.AddRow(rowcnt, {"", "", "", "", "", "", "", "", "", "", "", "", drow.Item("temp"), If(IsDBNull(drow("sag")), "", Math.Round(drow("sag"), 2))}, False, ExcelCell.ExcelAlignment.AlignLeft)
                        End If
                    Next
                    ' The two increments leave one empty row between the data and the footer
                    ' lines.
                    rowcnt += 1
                    rowcnt += 1
                    wbsheet3.AddRow(rowcnt, {"Conductor schedule for project: " & Projtitle}, False, ExcelCell.ExcelAlignment.AlignLeft)
                    rowcnt += 1
                    ' Now is converted with the current culture's date format.
                    wbsheet3.AddRow(rowcnt, {"Created by Poles n Wires. " & Now & ". Serial No. " & Serialno}, False, ExcelCell.ExcelAlignment.AlignLeft)
                    .Save()
                End With

                MsgBox("Exported OK", vbInformation, "Export poles")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' When attptcnt is 0 the span is written onto the segment's own row drow, which keeps the
    ''' first span on the same line as the segment details. Later spans get fresh rows that carry
    ''' only span fields, while the strain section is still taken from drow.
    ''' </summary>
    Private Sub InsertASpan(attptcnt As Int16, Tbl As DataTable, drow As DataRow, dr_s() As DataRow)
        Try
            If attptcnt = 0 Then
                drow("span") = dr_s(0)("id") & " - " & dr_s(1)("id")
                drow("spanlen") = ProfileCommon.GetSpanLen(dr_s(0)("id"), dr_s(1)("id"), False)
                ' InsertTempsForThisSpan adds the row to Tbl, so this method never adds rows
                ' itself.
                InsertTempsForThisSpan(drow, Tbl, dr_s(0)("id"), dr_s(1)("id"), drow("strsection"))
            Else
                Dim drow2 As DataRow
                drow2 = Tbl.NewRow
                drow2("span") = dr_s(attptcnt)("id") & " - " & dr_s(attptcnt + 1)("id")
                drow2("spanlen") = ProfileCommon.GetSpanLen(dr_s(attptcnt)("id"), dr_s(attptcnt + 1)("id"), False)
                InsertTempsForThisSpan(drow2, Tbl, dr_s(attptcnt)("id"), dr_s(attptcnt + 1)("id"), drow("strsection"))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub InsertTempsForThisSpan(adatarw As DataRow, tbl As DataTable, Lpole As String, Rpole As String, SS As String)
        Try
            ' With no included temperature for the section, adatarw is added with temperature
            ' and sag left blank.
            Dim dr_temps() As DataRow = dt_seg_temps.Select("strsection='" & SS & "' AND include", "temp")
            If dr_temps.Count = 0 Then
                tbl.Rows.Add(adatarw)
                Exit Sub
            End If
            adatarw("temp") = dr_temps(0)("temp")
            ' Collection indexes are 1-based. The first circuit segment matching section, both
            ' poles and the exact temperature supplies the sag, and rows with UpliftCheckonly set
            ' are skipped. With no match the sag stays DBNull and is written as an empty cell.
            For l As Int16 = 1 To mCCTsegs.Count
                Dim aCCTseg As Object = mCCTsegs.Item(l)
                If Not aCCTseg.UpliftCheckonly AndAlso aCCTseg.Segment = SS AndAlso aCCTseg.LPole = Lpole AndAlso aCCTseg.RPole = Rpole AndAlso aCCTseg.Temp = dr_temps(0)("temp") Then
                    adatarw("sag") = Math.Round(aCCTseg.Sag, 2)
                    Exit For
                End If
            Next
            tbl.Rows.Add(adatarw)
            ' Starts at 1 because index 0 was already placed on adatarw. These rows set only temp
            ' and sag, which routes them to the temperature-only branch of the write loop.
            For i As Int16 = 1 To dr_temps.Count - 1
                Dim drow2 As DataRow
                drow2 = tbl.NewRow
                drow2("temp") = dr_temps(i)("temp")
                For l As Int16 = 1 To mCCTsegs.Count
                    Dim aCCTseg As Object = mCCTsegs.Item(l)
                    ' The same match as above, applied to the current temperature dr_temps(i).
                    If Not aCCTseg.UpliftCheckonly AndAlso aCCTseg.Segment = SS Then
                        If aCCTseg.LPole = Lpole AndAlso aCCTseg.RPole = Rpole AndAlso
                            aCCTseg.Temp = dr_temps(i)("temp") Then
                            drow2("sag") = Math.Round(aCCTseg.Sag, 2)
                            Exit For
                        End If
                    End If
                Next
                tbl.Rows.Add(drow2)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the fourteen values of a segment row in header-column order, rounding MES, span
    ''' length and sag to two decimals and writing an empty string where MES or sag is DBNull. If an
    ''' exception is caught, the function shows it and returns Nothing.
    ''' </summary>
    Private Function CreateFullRowArray(ByVal dr7 As DataRow) As Object()
        Try
            Dim aRow() As Object = {dr7.Item("polefrom"), dr7.Item("poleto"), dr7.Item("strsection"),
                                    dr7.Item("numwires"), dr7.Item("cond"), dr7.Item("numspans"),
                                    dr7.Item("distance"), If(IsDBNull(dr7.Item("MES")), "", Math.Round(dr7.Item("MES"), 2)), dr7.Item("tension"),
                                    dr7.Item("tensiontype"), dr7.Item("span"), Math.Round(dr7.Item("spanlen"), 2),
                                    dr7.Item("temp"), If(IsDBNull(dr7.Item("sag")), "", Math.Round(dr7.Item("sag"), 2))}
            CreateFullRowArray = aRow
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' dt_constr here is the attachment construction table, read for its pole, code and attht
    ''' columns, not the segment table built in Conds2Excel.
    ''' </summary>
    Public Sub Poles2Excel(dt_constr As DataTable)
        Try
            'Create the save to dialog
            Dim saveFileDialog1 As New SaveFileDialog()
            With saveFileDialog1
                .Filter = "Excel file (*.xlsx)|*.xlsx"
                .FileName = ""
                Dim Res As DialogResult = .ShowDialog
                If Res = DialogResult.Cancel Then
                    Exit Sub
                End If
                Dim sFilepath As String = .FileName
            End With
            ' An empty file name ends the export in the same way as a cancel.
            If saveFileDialog1.FileName = "" Then
                Exit Sub
            End If

            'Create a poles datatable
            Dim dt_poles As DataTable = New DataTable()
            With dt_poles
                dt_poles.Columns.Add("id", GetType(System.String))
                dt_poles.Columns.Add("ht", GetType(System.Single))
                dt_poles.Columns.Add("len", GetType(System.Single))
                dt_poles.Columns.Add("sunk", GetType(System.Single))
                dt_poles.Columns.Add("poletype", GetType(System.String))
                dt_poles.Columns.Add("chainage", GetType(System.Single))
                dt_poles.Columns.Add("orientation", GetType(System.Single))
                dt_poles.Columns.Add("construction", GetType(System.String))
                dt_poles.Columns.Add("attht", GetType(System.Single))
                dt_poles.Columns.Add("disttip", GetType(System.Single))
                dt_poles.Columns.Add("easting", GetType(System.Double))
                dt_poles.Columns.Add("northing", GetType(System.Double))
                dt_poles.Columns.Add("elevation", GetType(System.Single))
                dt_poles.TableName = "poles"
            End With

            Dim drowORG As DataRow
            Dim drowTP As DataRow
            For i As Int16 = 0 To dt_profpoles.Rows.Count - 1
                drowORG = dt_profpoles.Rows(i)
                drowTP = dt_poles.NewRow
                drowTP("id") = drowORG("id")
                drowTP("ht") = drowORG("heightag")
                drowTP("len") = drowORG("length")
                drowTP("sunk") = drowORG("sunk")
                drowTP("poletype") = drowORG("structure")
                drowTP("chainage") = drowORG("distance")
                drowTP("orientation") = drowORG("strorient")
                drowTP("easting") = drowORG("easting")
                drowTP("northing") = drowORG("northing")
                ' The elevation is the ground height at the pole's chainage taken from the ground
                ' line, not a stored value.
                drowTP("elevation") = Groundline.GroundHeightAtChainage(drowORG("distance"))

                'attachment cons at each pole
                Dim drowcons() As DataRow = dt_constr.Select("pole='" & drowORG("id") & "'", "attht DESC")
                If drowcons.Count > 0 Then
                    drowTP("construction") = drowcons(0)("code")
                    drowTP("attht") = drowcons(0)("attht")
                    ' The distance from the tip is the height above ground minus the attachment
                    ' height, for example 11.0 − 10.35 = 0.65.
                    drowTP("disttip") = Math.Round(drowORG("heightag") - drowcons(0)("attht"), 2)
                    dt_poles.Rows.Add(drowTP)

                    ' These extra rows leave id DBNull, which the write loop uses to print them
                    ' with only the construction columns filled.
                    For j As Int16 = 1 To drowcons.Count - 1
                        drowTP = dt_poles.NewRow
                        drowTP("construction") = drowcons(j)("code")
                        drowTP("attht") = drowcons(j)("attht")
                        drowTP("disttip") = Math.Round(drowORG("heightag") - drowcons(j)("attht"), 2)
                        dt_poles.Rows.Add(drowTP)
                    Next
                Else
                    ' An empty construction, rather than DBNull, marks a pole with no attachments
                    ' so that the write loop blanks those three columns.
                    drowTP("construction") = ""
                    dt_poles.Rows.Add(drowTP)
                End If
            Next

            'there I've build a table
            'and it's ready to be done into a spreadsheet

            Dim wb As New ExcelFile(saveFileDialog1.FileName, False)
            Dim wbsheet As New WBSheet("Poles")
            With wb
                .AddSheet(wbsheet)

                'add a nice backround colour for the header row

                Dim bckcolour As Color = Color.Lavender
                wbsheet.HeaderBackColour = Color.Lavender

                'create the header row
                wbsheet.AddRow(0, {"ID", "Pole Type", "Chainage", "Height", "Length", "Sunk", "Construction", "Attach Ht", "Distance from Tip",
                                   "Easting", "Northing", "Elevation"},
                                True, ExcelCell.ExcelAlignment.AlignCenter)
                Dim rowcnt As Int16 = 0
                Dim drow As DataRow
                For j As Int16 = 0 To dt_poles.Rows.Count - 1
                    drow = dt_poles.Rows(j)


                    ' A non-null id marks a pole's main row. The construction text then decides
                    ' between a full row and one with blank construction columns. Rows without an
                    ' id continue the pole above.
                    If IsDBNull(drow.Item("id")) = False Then
                        ' DBNull.ToString gives an empty string, so a pole whose highest
                        ' construction has a null code is also written with blank construction
                        ' columns.
                        If drow.Item("construction").ToString.Length > 0 Then
                            rowcnt += 1
                            wbsheet.AddRow(rowcnt, {drow("id"), drow("poletype"), drow("chainage"), drow("ht"), drow("len"), drow("sunk"),
                                           drow("construction"), drow("attht"), drow("disttip"),
                                           drow("easting"), drow("northing"), drow("elevation")}, False, ExcelCell.ExcelAlignment.AlignLeft)
                        Else
                            rowcnt += 1
                            wbsheet.AddRow(rowcnt, {drow("id"), drow("poletype"), drow("chainage"), drow("ht"), drow("len"), drow("sunk"),
                                           "", "", "",
                                           drow("easting"), drow("northing"), drow("elevation")}, False, ExcelCell.ExcelAlignment.AlignLeft)
                        End If

                    Else
                        rowcnt += 1
                        ' A continuation row for a lower construction on the same pole, filled
                        ' only in the construction, attachment height and tip distance columns.
                        wbsheet.AddRow(rowcnt, {"", "", "", "", "", "", drow.Item("construction"), drow.Item("attht"), drow.Item("disttip"), "", "", ""}, False, ExcelCell.ExcelAlignment.AlignLeft)
                    End If
                Next
                ' This leaves one blank row before the project title and creator lines, as in the
                ' other exports.
                rowcnt += 1
                rowcnt += 1
                wbsheet.AddRow(rowcnt, {"Pole schedule for project: " & Projtitle}, False, ExcelCell.ExcelAlignment.AlignLeft)
                rowcnt += 1
                wbsheet.AddRow(rowcnt, {"Created by Poles n Wires. " & Now & ". Serial No. " & Serialno}, False, ExcelCell.ExcelAlignment.AlignLeft)
                .Save()
            End With
            MsgBox("Exported OK", vbInformation, "Export poles")
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Public Sub PolesPositions2Excel()
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            With saveFileDialog1
                .Filter = "Excel file (*.xlsx)|*.xlsx"
                .FileName = ""
                Dim Res As DialogResult = .ShowDialog
                If Res = DialogResult.Cancel Then
                    Exit Sub
                End If
                Dim sFilepath As String = .FileName
            End With
            If saveFileDialog1.FileName = "" Then
                Exit Sub
            End If


            'Create a poles datatable
            Dim dt_poles As DataTable = New DataTable()
            With dt_poles
                dt_poles.Columns.Add("id", GetType(System.String))
                dt_poles.Columns.Add("easting", GetType(System.Double))
                dt_poles.Columns.Add("northing", GetType(System.Double))
                dt_poles.Columns.Add("elevation", GetType(System.Single))
                dt_poles.TableName = "Poles"
            End With

            Dim drowORG As DataRow
            Dim drowTP As DataRow
            For i As Int16 = 0 To dt_profpoles.Rows.Count - 1
                drowORG = dt_profpoles.Rows(i)
                drowTP = dt_poles.NewRow
                drowTP("id") = drowORG("id")
                drowTP("easting") = drowORG("easting")
                drowTP("northing") = drowORG("northing")
                ' The elevation comes from the ground line at the pole's chainage and is rounded
                ' to two decimals only when written.
                drowTP("elevation") = Groundline.GroundHeightAtChainage(drowORG("distance"))
                dt_poles.Rows.Add(drowTP)
            Next

            Dim wb As New ExcelFile(saveFileDialog1.FileName, False)
            Dim wbsheet1 As New WBSheet("Poles")
            With wb
                .AddSheet(wbsheet1)

                'add a nice backround colour for the header row

                Dim bckcolour As Color = Color.Lavender
                wbsheet1.HeaderBackColour = Color.Lavender

                wbsheet1.AddRow(0, {"ID", "Easting", "Northing", "Elevation"},
                                True, ExcelCell.ExcelAlignment.AlignCenter)
                Dim rowcnt As Int16 = 0
                Dim drow As DataRow
                ' Each profile pole gives exactly one data row in the sheet, in table order.
                For j As Int16 = 0 To dt_poles.Rows.Count - 1
                    drow = dt_poles.Rows(j)
                    rowcnt += 1
                    wbsheet1.AddRow(rowcnt, {drow("id"), drow("easting"), drow("northing"), Math.Round(drow("elevation"), 2)}, False, ExcelCell.ExcelAlignment.AlignLeft)
                Next
                rowcnt += 1
                rowcnt += 1
                wbsheet1.AddRow(rowcnt, {"Pole positions schedule for project: " & Projtitle}, False, ExcelCell.ExcelAlignment.AlignLeft)
                rowcnt += 1
                wbsheet1.AddRow(rowcnt, {"Created by Poles n Wires. " & Now & ". Serial No. " & Serialno}, False, ExcelCell.ExcelAlignment.AlignLeft)
                .Save()
            End With
            MsgBox("Exported OK", vbInformation, "Export pole positions")
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Public Sub GenerateCCTdetailsExcel(ByVal dtCCTs As DataTable)
        Try

            Dim saveFileDialog1 As New SaveFileDialog()
            With saveFileDialog1
                ' CheckPathExists makes the dialog reject a folder that does not exist before
                ' returning.
                .Filter = "Excel file|*.xlsx"
                .CheckPathExists = True
                Dim res As DialogResult = .ShowDialog()
                If Not res = DialogResult.Cancel Then
                    If Not .FileName = "" Then
                        Dim xlWb As New ExcelFile(.FileName, False)
                        Dim xlSht As New WBSheet("Circuits")
                        xlWb.AddSheet(xlSht)
                        xlSht.HeaderBackColour = Color.Lavender
                        ' The table is handed over whole to AddDataTable, so its columns and rows
                        ' appear as given, with no footer lines added.
                        xlSht.AddDataTable(dtCCTs)
                        xlWb.Save()
                        MsgBox("Finished", vbInformation, "Circuits")
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
