' Imports ground profile data (easting, northing, elevation), poles and conductor segments from an
' Excel workbook, a delimited text file or a DXF drawing, and returns the filled tables to the
' caller. GndImp chooses the reader by file extension, and each reader writes rows into the shared
' ground, pole and segment tables. The readers keep a running distance along the profile in class
' fields, measured from one point to the next. Option Compare Text makes the extension test and
' other VB string comparisons case-insensitive, but List.Contains and Dictionary lookups still use
' their own equality rules.
Option Compare Text
Imports CommonImports
Imports PnWModel

Imports System.Reflection
Imports PnWModel.Interfaces
Imports Structures

Public Class GroundImport
    Implements PnWModel.Interfaces.GroundImport
    ''' <summary>
    ''' When this is set to a non-empty path, GndImp uses it and does not show the file dialog.
    ''' </summary>
    Public FileName As String = ""
    Dim sEnt(2, 5000) As String 'Holds the dxf entities (CODE,ENT TYPE,DATA)
    Dim sGndLayer As String = "pnwground" 'dxf layer to find ground shots on

    Dim f1 As System.IO.StreamReader
    Dim sCode As String
    Dim sEntType As String
    Dim lnCnt As Integer 'Number of dxf entities

    ''' <summary>
    ''' Values of the row being read. Text_import and ReadGroundSheet share them, and so do
    ''' PutInGroundDataPoint and PutinPole, which receive them.
    ''' </summary>
    Dim Easting, Northing As Double
    Dim elevation As Single 'Holds ground shot data       

    ''' <summary>
    ''' Coordinates of the previous point. The distance for the next point is measured from here, so
    ''' they are updated after every point is written.
    ''' </summary>
    Dim lastEasting As Double
    Dim lastNorthing As Double

    Dim stuID As String
    Dim PoleHt As Single
    Dim PoleLength As Single
    Dim PoleSunk As Single
    ''' <summary>
    ''' Running distance along the profile. Each reader resets it to zero before its first point and
    ''' adds the straight-line distance between consecutive points.
    ''' </summary>
    Dim dDist As Single 'Distance from start of profile

    Dim clsCommonImports As New Common

    ''' <summary>
    ''' IDs of the poles read from the groundline sheet. OpenExcel checks every pole named in a
    ''' segment's span description against this list before it writes the segment.
    ''' </summary>
    Dim ProfPoles As New List(Of String)

    ''' <summary>
    ''' Creates empty tables, reads the clearance options, gets a file path from FileName or a
    ''' dialog, and sends the file to the reader for its extension. It returns a Collection with the
    ''' ground, pole, segment, attachment point and temperature tables in that order. It returns
    ''' Nothing for an unknown extension, which includes a cancelled dialog because the extension of
    ''' an empty name is empty. It also returns Nothing after any exception, once the error has been
    ''' shown.
    ''' </summary>
    Public Function GndImp() As Collection Implements PnWModel.Interfaces.GroundImport.GndImp
        Dim sFile As String
        Dim iRow As Integer

        Dim frm As New Form1
        Try
            ' CreateDB returns six tables, and only the first five are kept. They become the
            ' shared tables that the readers fill and that are returned below.
            Dim vartuple As (DataTable, DataTable, DataTable, DataTable, DataTable, DataTable) = clsCommonImports.CreateDB()
            dt_ground = vartuple.Item1
            dt_pole = vartuple.Item2
            dt_segs = vartuple.Item3
            dt_seg_attpt = vartuple.Item4
            dt_seg_temps = vartuple.Item5

            iRow = 0

            ' Both clearance values are read from the "profiler" options before any reader runs,
            ' so the readers can use them when rows are written.
            modPutDataIntoDB.Clear1 = CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1"))
            modPutDataIntoDB.Clear2 = CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2"))


            If FileName <> "" Then
                sFile = FileName
            Else
                With frm.OpenFileDialog1
                    .Filter = "Excel file (*.xls,*.xlsx)|*.xls;*.xlsx|Text file (*.txt,*.csv)|*.txt;*.csv|DXF file (*.dxf)|*.dxf"
                    .FileName = ""
                    .CheckFileExists = True
                    .ShowDialog()
                    sFile = .FileName
                End With
                frm.Close()
            End If

            ' Because of Option Compare Text, ".XLSX" and ".Csv" match these cases as well.
            Select Case IO.Path.GetExtension(sFile)
                Case ".xls", ".xlsx"
                    OpenExcel(sFile)
                Case ".txt", ".csv"
                    Text_import(sFile)
                Case ".dxf"
                    ' The DXF reader gets the shared ground table, so the points it finds there
                    ' reach the returned collection. Ground shots are read from the "pnwground"
                    ' layer and poles from the "pnwpoles" layer.
                    Dim obj As New clsProcessDXF
                    obj.dt_ground2 = dt_ground
                    obj.FileToProcess = sFile
                    obj.sGndLayer = "pnwground"
                    obj.PolesLayer = "pnwpoles"
                    obj.DoProcessing()
                Case Else
                    MsgBox("That is not a valid import file", MsgBoxStyle.Information, "Import")
                    Return Nothing
            End Select

            Dim coll1 As New Collection


            coll1.Add(modPutDataIntoDB.dt_ground)
            coll1.Add(modPutDataIntoDB.dt_pole)
            coll1.Add(modPutDataIntoDB.dt_segs)
            coll1.Add(modPutDataIntoDB.dt_seg_attpt)
            coll1.Add(modPutDataIntoDB.dt_seg_temps)
            Return coll1
        Catch ex As Exception
            MsgBox("Error loading groundline/profilepole data" & vbCrLf & "Error: " & ex.Message & vbCrLf & "Data being processed: row " & iRow, MsgBoxStyle.Critical, "Importing")
            Exit Try
        End Try
    End Function
    ''' <summary>
    ''' Reads a text file with one point per line after a header line. Each line holds easting,
    ''' northing and elevation, then an optional text code or pole data. Fields are split on tabs
    ''' when the line contains a tab, and on commas otherwise. An error ends the import at that
    ''' line, and the points already written are kept.
    ''' </summary>
    Private Sub Text_import(sFile As String)
        Dim iCnt As Integer = 0
        Try
            f1 = New System.IO.StreamReader(sFile)

            Dim sText As String = f1.ReadToEnd()
            f1.Close()

            Dim s_lines() As String
            Dim arr1() As String

            ' Converts CRLF to LF so that files with Windows or Unix line endings both split into
            ' one entry per line. Trim removes blank lines at the start and end.
            s_lines = Split(sText.Trim.Replace(vbCrLf, vbLf), vbLf)
            dDist = 0
            ' The loop starts at index 1, so the first line is treated as a header and skipped.
            ' Empty lines are passed over but still counted.
            For iRowNorm = 1 To s_lines.Length - 1
                iCnt += 1
                If s_lines(iRowNorm).Length > 0 Then
                    If s_lines(iRowNorm).Contains(vbTab) Then
                        arr1 = s_lines(iRowNorm).Split(vbTab)
                    Else
                        arr1 = s_lines(iRowNorm).Split(",")
                    End If

                    ' Implicit conversion from string to Double or Single. A line with fewer than
                    ' three fields, or a value that is not a number, throws and ends the whole
                    ' import.
                    Easting = arr1(0).Trim
                    Northing = arr1(1).Trim
                    elevation = arr1(2).Trim

                    Dim NewTextCode As String = ""

                    ' A fourth field counts as a text code for the ground point only when the line
                    ' has exactly four fields. Lines with more fields use that column as a pole ID
                    ' instead.
                    If arr1.Length = 4 Then
                        If arr1(3).Length > 0 Then
                            NewTextCode = arr1(3)
                        End If
                    End If

                    ' The first data line is at distance 0. Later lines add the planar distance
                    ' from the previous point. For example, (100,200) followed by (103,204) adds
                    ' 5.
                    If iRowNorm = 1 Then
                        PutInGroundDataPoint(dt_ground, 0, elevation, Easting, Northing, NewTextCode)
                    Else
                        dDist += Math.Sqrt((Easting - lastEasting) ^ 2 + (Northing - lastNorthing) ^ 2)
                        PutInGroundDataPoint(dt_ground, dDist, elevation, Easting, Northing, NewTextCode)
                    End If

                    lastEasting = Easting
                    lastNorthing = Northing

                    'Pole layer
                    If NewTextCode = "" Then
                        ' Pole data needs at least five fields: ID in field 3 and height in field
                        ' 4. Length comes from field 5, or equals the height when field 5 is
                        ' missing or empty. For example, "P7,9.5" with no length gives a pole 9.5
                        ' high and 9.5 long.
                        If arr1.Length > 3 Then
                            If arr1(3).Length > 0 Then
                                stuID = arr1(3)
                                If arr1.Length > 4 Then
                                    If arr1(4).Length > 0 Then
                                        PoleHt = arr1(4)

                                        If arr1.Length > 5 AndAlso arr1(5).Length > 0 Then
                                            PoleLength = arr1(5)
                                        Else
                                            PoleLength = PoleHt
                                        End If

                                        PutinPole(modPutDataIntoDB.dt_pole, dDist, Easting, Northing, stuID, PoleHt, PoleLength)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetCallingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Function Desc() As String Implements Interfaces.GroundImport.Desc
        Return "Import Easting/Northing/Elevation/Pole/Segments data"
    End Function
    ''' <summary>
    ''' Reads the workbook in this order: the "groundline" sheet (with pole data merged in from
    ''' "poles_EN"), then the "segments" sheet. Segments are checked against the pole IDs collected
    ''' from groundline, so the groundline sheet must be read first. Without a groundline sheet
    ''' nothing is imported.
    ''' </summary>
    Private Sub OpenExcel(sFile As String)
        'SEGMENTS
        Dim s_seg_GND As String
        Dim s_seg_POLEIDS As String
        Dim v_seg_CBL As Object
        Dim s_vFROM As String

        Dim s_CONDUCTOR_CODE As String
        Dim s_SPAN_DESC As String
        Dim s_CONDITIONS As String
        Dim i_NumOfStrucs_1_In_Seg As Short
        Dim s_SectionRemark As String


        'SEGMENTS

        Try
            ' Cleared here so that IDs from an earlier workbook cannot satisfy the segment checks
            ' for this one.
            ProfPoles = New List(Of String)

            Dim sObj1d As Object

            Dim ExcelDs As Data.DataSet
            Dim readDs1 As New ExcelWrapper.ExcelFile(sFile, False)
            Dim dt1 As DataTable
            Dim iRowCount As Short
            Dim iColCount As Integer
            Dim dr As DataRow
            Dim bOK1 As Boolean
            Dim ii As Long


            Dim sheetname = "groundline"
            dt1 = readDs1.GetSheet(sheetname, Nothing)

            If IsNothing(dt1) = False Then
                ' The four stay columns must exist before ReadPolesSheet copies poles_EN columns 3
                ' to 11 into the ground rows and before ReadGroundSheet reads indices 8 to 11.
                addExtraColumnsToGND(dt1)

                dDist = 0
                ReadPolesSheet(readDs1, dt1)


                ' Must run before the segments loop because it fills ProfPoles.
                ReadGroundSheet(dt1)

                'SEGMENTS

                sheetname = "segments"

                dt1 = readDs1.GetSheet(sheetname, Nothing)

                If IsNothing(dt1) = False Then
                    ExcelDs = New Data.DataSet
                    iRowCount = dt1.Rows.Count
                    iColCount = dt1.Columns.Count

                    For ii = 0 To iRowCount - 1
                        dr = dt1.Rows(ii)

                        ' A row with a conductor code in column 0 starts a new segment. A row with
                        ' an empty column 0 continues the current segment, adding one more span
                        ' entry and remark.
                        If dr(0) & "" <> "" Then
                            ' Reaching a new segment's first row means the previous segment is
                            ' complete, so it is checked and written here before its values are
                            ' overwritten below.
                            If ii > 0 Then
                                Dim iCnt As Integer = 0

                                ' Each failed check shows a message and skips only the write.
                                ' Execution continues at the label, so the new segment's values
                                ' are still loaded.
                                bOK1 = modDBs.CondDB.Contains(s_CONDUCTOR_CODE)
                                If bOK1 = False Then
                                    MsgBox("Couldn't locate a Conductor code matching: " & s_CONDUCTOR_CODE, MsgBoxStyle.Information, "Import")
                                    GoTo GoToNextSeg
                                End If

                                ' The pole count is raised only by continuation rows. A segment
                                ' written on a single row therefore fails this check even when its
                                ' span description lists several poles.
                                If i_NumOfStrucs_1_In_Seg = 0 Then
                                    MsgBox("Ensure all Segments contain at least 2 poles.", MsgBoxStyle.Information, "Import")
                                    GoTo GoToNextSeg
                                End If

                                sObj1d = Split(s_SPAN_DESC, ",")

                                ' The count is the upper bound of the split span list. For
                                ' example, "P1,P2,P3" gives 2, and indices 0 to 2 are each checked
                                ' against ProfPoles. List.Contains compares exactly, including
                                ' case.
                                For ii1 As Short = 0 To i_NumOfStrucs_1_In_Seg
                                    If (ProfPoles.Contains(sObj1d(ii1)) = False) Then
                                        MsgBox("Couldn't locate a Pole matching " & sObj1d(ii1), MsgBoxStyle.Information, "Import")
                                        GoTo GoToNextSeg
                                    End If
                                Next ii1

                                PutInSegment(s_CONDUCTOR_CODE, s_seg_GND, v_seg_CBL, s_vFROM, s_seg_POLEIDS, s_CONDITIONS, s_SPAN_DESC, i_NumOfStrucs_1_In_Seg, s_SectionRemark)

GoToNextSeg:
                            End If


                            s_CONDUCTOR_CODE = dr(0)
                            s_seg_GND = dr(1)
                            ' Chooses where the cable value comes from. Column 2 holds a
                            ' percentage, column 3 holds a tension, and otherwise the column 4
                            ' value is wrapped in single quotes and marked as a table reference.
                            If dr(2).ToString.Length > 0 Then
                                v_seg_CBL = dr(2)
                                s_vFROM = "%CBL"
                            ElseIf dr(3).ToString.Length > 0 Then
                                v_seg_CBL = dr(3)
                                s_vFROM = "Tension"
                            Else
                                v_seg_CBL = "'" & dr(4) & "'"
                                s_vFROM = "Table"
                            End If

                            s_seg_POLEIDS = dr(5) & ""
                            sObj1d = Split(s_seg_POLEIDS, ",")
                            ' Holds the upper bound of the pole ID list, which is the number of
                            ' IDs minus one, stored as a string.
                            s_CONDITIONS = UBound(sObj1d)


                            s_SPAN_DESC = dr(6) & ""

                            i_NumOfStrucs_1_In_Seg = 0
                            s_SectionRemark = dr(7) & ""


                        Else
                            ' Continuation rows build comma-separated span and remark lists. For
                            ' example, first row "P1" then "P2" gives "P1,P2" and a count of 1.
                            s_SPAN_DESC = s_SPAN_DESC & "," & dr(6) & ""

                            sObj1d = Split(s_SPAN_DESC, ",")
                            i_NumOfStrucs_1_In_Seg = UBound(sObj1d)

                            s_SectionRemark = s_SectionRemark & "," & dr(7) & ""

                        End If

                        ' The last row has no following segment row to trigger the write, so the
                        ' segment still open is checked and written here with the same rules.
                        ' Failures jump past the write to the end of the loop.
                        If ii = iRowCount - 1 Then

                            Dim iCnt As Integer = 0

                            bOK1 = modDBs.CondDB.Contains(s_CONDUCTOR_CODE)
                            If bOK1 = False Then
                                MsgBox("Couldn't locate a Conductor matching: " & s_CONDUCTOR_CODE)
                                GoTo GoToNextSegLast
                            End If

                            If i_NumOfStrucs_1_In_Seg = 0 Then
                                MsgBox("Please ensure all Segments contain at least 2 poles.")
                                GoTo GoToNextSegLast
                            End If

                            sObj1d = Split(s_SPAN_DESC, ",")

                            For iii As Short = 0 To i_NumOfStrucs_1_In_Seg
                                If (ProfPoles.Contains(sObj1d(iii)) = False) Then
                                    MsgBox("Couldn't locate a Pole matching: " & sObj1d(iii))
                                    GoTo GoToNextSegLast
                                End If
                            Next iii

                            PutInSegment(s_CONDUCTOR_CODE, s_seg_GND, v_seg_CBL, s_vFROM, s_seg_POLEIDS, s_CONDITIONS, s_SPAN_DESC, i_NumOfStrucs_1_In_Seg, s_SectionRemark)

                        End If
GoToNextSegLast:
                    Next ii


                End If


            Else
                MsgBox("A sheet named groundline cannot be" & vbCrLf & "found in this file.", MsgBoxStyle.Critical, "Open excel file")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Appends three Single stay columns and a String stay code column to the groundline table. The
    ''' new columns come after the sheet's own columns, so with eight sheet columns they sit at
    ''' indices 8 to 11. A second call throws on the duplicate names, and the error is shown.
    ''' </summary>
    Private Sub addExtraColumnsToGND(ByRef dt1 As DataTable)
        Try
            Dim dc1 As DataColumn

            For Each s1 In {"stay att ht", "stay dirn", "stay angle to gnd"}
                dc1 = New DataColumn
                With dc1
                    .ColumnName = s1
                    .DataType = GetType(System.Single)
                End With
                dt1.Columns.Add(dc1)
            Next
            dc1 = New DataColumn
            With dc1
                .ColumnName = "stay code"
                .DataType = GetType(System.String)
            End With
            dt1.Columns.Add(dc1)

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
    ''' <summary>
    ''' Reads poles_EN directly into the pole table at distance 0. When the row's structure code in
    ''' column 4 is found in StructuresDB_orig, default length, height and sunk come from there.
    ''' Otherwise only the height is taken from column 6.
    ''' </summary>
    Private Sub ReadPolesSheet0(ex1 As ExcelWrapper.ExcelFile)
        Dim dt1 As DataTable
        Dim iColumnCount As Integer


        Dim dr1 As DataRow

        Dim iNumOfRows As Short
        Dim ii As Integer

        Dim sCode1 As String
        Dim fDist As Single = 0
        Dim fHt1, fLength1, fSunk1 As Single


        Try
            dt1 = ex1.GetSheet("poles_EN", Nothing)
            If IsNothing(dt1) = False Then
                iNumOfRows = dt1.Rows.Count
                iColumnCount = dt1.Columns.Count

                For ii = 0 To iNumOfRows - 1
                    dr1 = dt1.Rows(ii)

                    If dr1(0) & "" <> "" Then
                        sCode1 = ""
                        Dim oTut1 As New Structures.modStructures.StructParameters
                        ' Height, length and sunk are declared outside the loop. A row whose code
                        ' is not found in the database keeps the values from the previous row.
                        If IsDBNull(dr1(4)) = False Then

                            sCode1 = dr1(4)
                            If modDBs.StructuresDB_orig.Contains(sCode1) = True Then
                                oTut1 = modDBs.StructuresDB_orig(sCode1)
                                fLength1 = oTut1.defLength
                                fHt1 = oTut1.defHeight
                                fSunk1 = oTut1.defSunk1
                            End If
                        Else
                            fHt1 = dr1(6)
                        End If

                        clsCommonImports.PutinPole(modPutDataIntoDB.dt_pole, fDist, dr1(1), dr1(2), dr1(0), fSunk1, sCode1, fHt1, fLength1, Nothing)
                    End If

                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
    ''' <summary>
    ''' Merges pole attributes from poles_EN into the ground rows so that ReadGroundSheet sees each
    ''' pole at its ground point. Poles whose position matches no ground row are not imported by
    ''' this step.
    ''' </summary>
    Private Sub ReadPolesSheet(ex1 As ExcelWrapper.ExcelFile, dtgnd As DataTable)
        Dim dt1 As DataTable
        Dim dr1 As DataRow

        Try
            ' Column index to type map passed to GetSheet for the poles_EN columns: the ID column
            ' as String, the dimension and stay columns as Single, and column 2 as Double.
            Dim dict As New Dictionary(Of Short, Type) From {
                {3, GetType(System.String)},
                {4, GetType(System.Single)},
                {5, GetType(System.Single)},
                {6, GetType(System.Single)},
                {8, GetType(System.Single)},
                {9, GetType(System.Single)},
                {10, GetType(System.Single)},
                {2, GetType(System.Double)}
            }

            dt1 = ex1.GetSheet("poles_EN", dict)
            If IsNothing(dt1) = False Then
                For i = 0 To dt1.Rows.Count - 1
                    dr1 = dt1.Rows(i)

                    ' A pole matches a ground row when both easting and northing differ by less
                    ' than 0.1. Only the first matching row is used. Rows with non-numeric
                    ' coordinates are skipped.
                    For j = 0 To dtgnd.Rows.Count - 1
                        If IsNumeric(dtgnd.Rows(j)(0)) AndAlso IsNumeric(dtgnd.Rows(j)(1)) AndAlso IsNumeric(dr1(0)) AndAlso IsNumeric(dr1(1)) AndAlso (Math.Abs(dtgnd.Rows(j)(0) - dr1(0)) < 0.1) AndAlso (Math.Abs(dtgnd.Rows(j)(1) - dr1(1)) < 0.1) Then
                            'Add values
                            With dtgnd.Rows(j)
                                ' Copies columns 3 to 11, which cover pole ID, height, length,
                                ' sunk, code and the stay values. This overwrites any values the
                                ' groundline sheet already had in those columns of the matched
                                ' row.
                                For k As Short = 3 To 11
                                    .Item(k) = dr1(k)
                                Next
                            End With
                            Exit For
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
''' <summary>
''' Adds the pole ID, height, length, sunk and pole type columns, each only when a column of that
''' name is missing. Calling it again leaves the table unchanged.
''' </summary>
Private Sub SetGndTableAsNeeded(dtgnd As DataTable)
        Try
            Dim dc1 As DataColumn

            If dtgnd.Columns.Contains("pole id") = False Then

                dc1 = New DataColumn
                With dc1
                    .ColumnName = "pole id"
                    .DataType = GetType(System.String)
                End With
                dtgnd.Columns.Add(dc1)
            End If

            For Each s1 In {"height", "length", "sunk"}
                If dtgnd.Columns.Contains(s1) = False Then
                    Dim dcSingle = New DataColumn
                    With dcSingle
                        .ColumnName = s1
                        .DataType = GetType(System.Single)
                    End With
                    dtgnd.Columns.Add(dcSingle)
                End If
            Next

            If dtgnd.Columns.Contains("pole type") = False Then
                dc1 = New DataColumn
                With dc1
                    .ColumnName = "pole type"
                    .DataType = GetType(System.String)
                End With
                dtgnd.Columns.Add(dc1)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
    ''' <summary>
    ''' Returns the field value, or Nothing when the field is DBNull.
    ''' </summary>
    Private Function OK(dr As DataRow, fld As Short)
        If IsDBNull(dr(fld)) = False Then
            Return dr.ItemArray(fld)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Writes one ground point per row whose column 0 is filled, and a pole for rows that carry a
    ''' pole ID with a height or code. Each row has its own error handler, so a bad row is reported
    ''' by its one-based number, skipped, and the rows after it are still read.
    ''' </summary>
    Private Sub ReadGroundSheet(dt As DataTable)
        Dim dr As DataRow
        Dim i As Long

        Dim sNewTextCode As String, NewTextCode As Short

        Try
            For i = 0 To dt.Rows.Count - 1
                Try
                    dr = dt.Rows(i)

                    If IsDBNull(dr(0)) = False Then
                        If dr(0).ToString.Length > 0 Then

                            ' NewTextCode holds the column count here. The guards below compare
                            ' against it before reading the higher column indices.
                            NewTextCode = dr.Table.Columns.Count
                            sNewTextCode = ""

                            Easting = dr(0)
                            Northing = dr(1)
                            elevation = dr(2)
                            Dim PoleText As String = ""

                            ' Column 3 becomes the ground point's text code only when columns 4 to
                            ' 7 are all empty. A row with any pole dimension or code is treated as
                            ' a pole instead.
                            If NewTextCode > 4 Then
                                If IsDBNull(dr(3)) = False Then
                                    If (dr(4) & "").ToString.Length = 0 And (dr(5) & "").ToString.Length = 0 And (dr(6) & "").ToString.Length = 0 And (dr(7) & "").ToString.Length = 0 Then
                                        PoleText = dr(3)
                                    End If
                                End If
                            End If

                            If i = 0 Then
                                PutInGroundDataPoint(dt_ground, 0, elevation, Easting, Northing, PoleText)
                            Else
                                ' Same planar distance as the text reader, rounded to Single. For
                                ' example, (0,0) then (6,8) adds 10.
                                dDist += CSng(Math.Pow((Math.Pow((Easting - lastEasting), 2) + Math.Pow((Northing - lastNorthing), 2)), 0.5))
                                PutInGroundDataPoint(dt_ground, dDist, elevation, Easting, Northing, PoleText)
                            End If

                            lastEasting = Easting
                            lastNorthing = Northing

                            ' Pole handling runs only when the row did not become a text code.
                            If PoleText = "" Then
                                'no pole on this row of DXF GND data so pull from Excel if avaialable.
                                If NewTextCode > 3 Then

                                    ' Reset for each row, so an empty cell reads as 0 and no
                                    ' values carry over from the previous row.
                                    PoleHt = 0
                                    PoleLength = 0
                                    PoleSunk = 0

                                    If NewTextCode > 4 Then
                                        If IsDBNull(dr(4)) = False Then _
                                            If (dr(4).ToString = "") = False Then PoleHt = dr(4)
                                    End If
                                    If NewTextCode > 5 Then
                                        If IsDBNull(dr(5)) = False Then _
                                            If (dr(5).ToString = "") = False Then PoleLength = dr(5)
                                    End If
                                    If NewTextCode > 6 Then
                                        If IsDBNull(dr(6)) = False Then _
                                            If (dr(6).ToString = "") = False Then PoleSunk = dr(6)
                                    End If
                                    If NewTextCode > 7 Then
                                        If IsDBNull(dr(7)) = False Then _
                                            If (dr(7).ToString = "") = False Then sNewTextCode = dr(7)
                                    End If
                                    ' Fills in whichever of length and sunk is missing. Height 10
                                    ' with length 12 gives sunk 2. Height 10 with sunk 1.5 gives
                                    ' length 11.5. With neither given, length equals height and
                                    ' sunk stays 0.
                                    If PoleLength <> 0 And PoleSunk = 0 Then
                                        PoleSunk = PoleLength - PoleHt
                                    ElseIf PoleSunk <> 0 And PoleLength = 0 Then
                                        PoleLength = PoleHt + PoleSunk
                                    ElseIf PoleLength = 0 And PoleSunk = 0 Then
                                        PoleLength = PoleHt
                                    End If

                                    ' The stay tuple stays Nothing unless column 8 exists and is
                                    ' filled. In that case columns 9 and 10 are read with it, and
                                    ' the code in column 11 is added when it is not null.
                                    Dim st1 As (Single, Single, Single, String) = Nothing
                                    If NewTextCode > 8 Then
                                        If IsDBNull(dr(8)) = False Then
                                            If (dr(8).ToString = "") = False Then
                                                st1.Item1 = dr(8)
                                                st1.Item2 = dr(9)
                                                st1.Item3 = dr(10)
                                            End If
                                            If IsDBNull(dr(11)) = False Then
                                                st1.Item4 = dr(11)
                                            End If
                                        End If
                                    End If

                                    ' A pole is written only when it has a positive height or a
                                    ' code, but its ID is added to ProfPoles whenever column 3 is
                                    ' filled. Segments can therefore name an ID that was not
                                    ' written to the pole table.
                                    If IsDBNull(dr(3)) = False Then
                                        If CStr(dr(3)) <> "" Then
                                            stuID = dr(3)
                                            If PoleHt > 0 Or sNewTextCode <> "" Then
                                                'code to put in pole
                                                clsCommonImports.PutinPole(dt_pole, dDist, Easting, Northing, stuID, PoleSunk, sNewTextCode, PoleHt, PoleLength, st1)
                                            End If
                                            ProfPoles.Add(stuID)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("An error has occurred reading row " & (i + 1).ToString & vbCrLf & "This row has been ignored." & vbCrLf & ex.Message, vbInformation, "Importing")
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Assembly.GetExecutingAssembly().GetName().Name & ":" & MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub


End Class
