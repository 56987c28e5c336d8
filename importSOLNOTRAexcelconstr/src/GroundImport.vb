' Imports a line profile from an Excel workbook picked by the user into six DataTables: ground
' points, poles, strain sections, per-section attachment points, per-section temperatures and pole
' constructions. GndImp drives the whole path: it loads the caller's conductor and construction
' catalogues, gets empty tables from the shared Common helper, reads the "groundline" sheet into
' ground points, poles and constructions, then reads the "segments" sheet and hands each completed
' strain section to PutInSegment. PutInSegment and AddSegAttPt select poles and constructions
' already written to the tables, so the groundline sheet must be fully processed first. The stuID
' and segCnt fields carry the current pole and the section counter between helper calls.
Option Compare Text
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

Imports CommonImports
Imports Structures
Imports ExcelWrapper
Imports System.Data

Public Class GroundImport
    ''' <summary>
    ''' Clearance values written into every ground row; the constructor sets 7.5 and 5.5, and GndImp
    ''' replaces them with the third and fourth entries of its argument array.
    ''' </summary>
    Private _Clearance1 As Single  'between ground datapoints
    Private _Clearance2 As Single
    Public Property Clearance1 As Single
        Get
            Return _Clearance1
        End Get
        Set(value As Single)
            _Clearance1 = value
        End Set
    End Property
    Public Property Clearance2 As Single
        Get
            Return _Clearance2
        End Get
        Set(value As Single)
            _Clearance2 = value
        End Set
    End Property

    'local scope variables
    Private _CondDB As New Collection   'dictionary
    ''' <summary>
    ''' Conductor catalogue keyed by each item's code; conductor codes from the segments sheet are
    ''' checked against these keys, and Collection keys match without regard to case.
    ''' </summary>
    Private Property CondDB As Collection
        Get
            Return _CondDB
        End Get
        Set(value As Collection)
            _CondDB = value
        End Set
    End Property
    Private _ConstrDB As New Collection  'dictionary
    ''' <summary>
    ''' Construction catalogue keyed by code; PutinConstructionAttPt copies attach height, outreach
    ''' and line voltage from the aConstr stored under a code.
    ''' </summary>
    Private Property ConstrDB As Collection
        Get
            Return _ConstrDB
        End Get
        Set(value As Collection)
            _ConstrDB = value
        End Set
    End Property

    ''' <summary>
    ''' CreateDB replaces these initial instances with the Common helper's tables, and GndImp
    ''' returns them in this same order.
    ''' </summary>
    Private dt_ground As New DataTable
    Private dt_pole As New DataTable
    Private dt_segs As New DataTable
    Private dt_seg_attpt As New DataTable
    Private dt_seg_temps As New DataTable
    Private dt_constr As New DataTable
    Private iCnt As Integer
    Private f1 As StreamReader
    Private sValue As String
    Private sCode As String
    Private sEntType As String
    Private lnCnt As Integer
    ''' <summary>
    ''' Counter behind the SS1, SS2 section IDs; as a field it is not reset, so numbering carries on
    ''' across calls on the same instance.
    ''' </summary>
    Private segCnt As Short = 0
    ''' <summary>
    ''' ID of the most recent pole read from the groundline sheet; construction rows, including
    ''' those with a blank first column, attach to this pole, and before any pole it is still
    ''' Nothing.
    ''' </summary>
    Private stuID As String
    ''' <summary>
    ''' Shared helper that supplies the table schemas and the pole row writer.
    ''' </summary>
    Private CI As New CommonImports.Common

    Public Sub New()
        Clearance1 = 7.5
        Clearance2 = 5.5
    End Sub

    ''' <summary>
    ''' Expects oo(0) and oo(1) as collections of items exposing code, and oo(2), oo(3) as
    ''' clearances. Returns a 1-based Collection of the six tables, or Nothing after a message when
    ''' the dialog is cancelled, the file is not Excel, or an exception reaches the outer handler.
    ''' </summary>
    Public Function GndImp(ByVal oo As Object) As Collection
        Dim i As Integer
        Try
            Dim CondDB_p As Collection = oo(0)
            Dim ConstrDB_p As Collection = oo(1)
            ' Collection.Add throws on a code already present, including one loaded by an earlier
            ' call on this instance; the outer handler then reports it and the function returns
            ' Nothing.
            For Each ss As Object In CondDB_p
                CondDB.Add(ss, ss.code)
            Next
            For Each ss As Object In ConstrDB_p
                ConstrDB.Add(ss, ss.code)
            Next
            Clearance1 = oo(2)
            Clearance2 = oo(3)
            Dim Poles As New List(Of String)
            Dim FileSelectDlg As New OpenFileDialog
            Dim sFileName As String

            ' The tables must exist before any Putin helper writes rows.
            CreateDB()
            Dim iRowStartPolesData As Integer = 0
            Dim iColEas As Double = 0, iColNor As Double = 0
            Dim chxx As Double, lvxx As Double, chxy As Double, lvxy As Double  'ground line node coordinates (chainage,level)xx, and (chainage,and)xy
            With FileSelectDlg
                .Filter = "Excel file (*.xls,*.xlsx)|*.xls;*.xlsx"
                .FileName = ""
                .CheckFileExists = True
                .ShowDialog()
                sFileName = .FileName
            End With
            ' Under Option Compare Text this comparison ignores case, so .XLSX passes; a cancelled
            ' dialog leaves an empty name whose empty extension fails and ends the import.
            If Path.GetExtension(sFileName) = ".xls" OrElse Path.GetExtension(sFileName) = ".xlsx" Then
                Dim ch_totalPrev As Single = 0
                Dim ch_partial As Single
                Dim EE As New ExcelFile(sFileName, False)
                Dim sections As DataTable
                Dim tblH As String
                ' Groundline columns as read here: 0 and 1 form the point pair used for distances,
                ' 2 a per-row value, 3 pole ID, 4 structure, 5 and 6 adjustments, 7 orientation, 8
                ' construction code, 9 its attachment height.
                sections = EE.GetSheet("groundline", Nothing)
                For i = 0 To sections.Rows.Count - 1
                    Dim row As DataRow = sections.Rows(i)
                    ' A row with a blank first column adds no ground point or pole, only a
                    ' construction for the current pole.
                    If Not IsDBNull(row(0)) AndAlso row(0).ToString.Trim <> "" Then
                        'groundline chain, level, Easting, northing, polenum
                        Dim noOfCols As Integer = row.Table.Columns.Count
                        Dim chainage As Double = row(0)
                        Dim level As Double = row(1)
                        Dim clr1 As Single = row(2)
                        ' The row at sheet index 0 starts the running distance at 0.
                        If i = 0 Then 'first one
                            PutinGroundDataPoint(dt_ground, 0, clr1, chainage, level)
                        Else
                            ' Running distance is the cumulative straight-line length between
                            ' consecutive point pairs: previous (10, 100) and current (13, 104)
                            ' give a step of 5, so a total of 20 becomes 25.
                            ch_partial = Math.Pow((chainage - chxy) ^ 2 + (level - lvxy) ^ 2, 0.5)
                            ch_totalPrev += ch_partial
                            PutinGroundDataPoint(dt_ground, ch_totalPrev, clr1, chainage, level)
                        End If
                        ' Kept for the next row's step length.
                        chxy = chainage
                        lvxy = level
                        If noOfCols > 3 Then
                            'Pole attach pt adjustments
                            Dim adjEasting, adjNorthing, adjStrOrient, adjNumConstr As Single
                            Dim adjConstrs As String
                            Dim plnumStr As String
                            Try
                                ' Blank adjustment cells count as 0; a non-numeric one throws and
                                ' is swallowed by the empty Catch.
                                adjEasting = If(row(5).ToString.Trim = "", 0, CType(row(5), Single))
                                adjNorthing = If(row(6).ToString.Trim = "", 0, CType(row(6), Single))
                                adjStrOrient = CType(row(7), Single)
                            Catch ex As Exception
                            End Try
                            ' Reset on each row so a structure value from a previous pole never
                            ' carries over.
                            plnumStr = ""
                            If noOfCols > 4 Then
                                If Not row(4) Is DBNull.Value Then
                                    If Len(row(4).ToString.Trim) > 0 Then
                                        plnumStr = row(4).ToString.Trim
                                    End If
                                End If
                            End If
                            ' Read again outside the Try, so an orientation that is present still
                            ' applies when an earlier cast in the Try failed.
                            If Not row(7) Is DBNull.Value Then
                                If Len(row(7).ToString.Trim) > 0 Then
                                    adjStrOrient = CType(row(7), Single)
                                End If
                            End If

                            ' Only rows with a structure value create a pole; its column 3 ID
                            ' becomes the current pole for later construction rows and is recorded
                            ' so segment pole lists can be validated.
                            If plnumStr.Length > 0 Then
                                stuID = row(3)
                                ' By position, the running distance goes in as ch, the two point
                                ' columns as E and N, the orientation value as Sinking, the
                                ' structure text as Struct, and the two adjustments as PoleHt and
                                ' PoleLength.
                                PutinPole(dt_pole, ch_totalPrev, chainage, level, stuID, adjStrOrient, plnumStr, adjEasting, adjNorthing)
                                Poles.Add(stuID)
                            End If
                            ' A construction on a row without its own structure value attaches to
                            ' the pole set on an earlier row.
                            If Not IsDBNull(row(8)) AndAlso row(8).ToString.Trim <> "" Then  'adding construction, if present
                                PutinConstructionAttPt(row)
                            End If
                        End If   'end If noofCols > 3
                    Else 'not a new line string
                        'first col don't have a value, but if constructions are listed in row, add the constructions to the attpts
                        If Not IsDBNull(row(8)) AndAlso row(8).ToString.Trim <> "" Then  'adding construction, if present
                            PutinConstructionAttPt(row)
                        End If
                    End If
                Next

                ' Segments columns: 0 conductor code (non-blank starts a section), 1 conductor
                ' count, 2 to 4 tension in one of three forms, 5 temperature list, 6 pole ID list,
                ' 7 and 8 lists paired with those poles; continuation rows with blank column 0
                ' extend columns 6 to 8.
                sections = EE.GetSheet("segments", Nothing)
                If Not IsNothing(sections) Then
                    Dim Conductor1 As String = ""
                    Dim ConditionsList As String, J As Integer
                    Dim attachDetails As String = ""
                    Dim Tens As Object
                    Dim CondCnt As String
                    Dim TensType As String
                    Dim PoleStrA As Object
                    Dim constrsList, descrList As String
                    ' c holds the upper bound of the pole list, one less than the pole count, so c
                    ' = 0 means a single pole.
                    Dim MaxPoleNdx As Integer, s As Short, c As Single, NumCond As String
                    Dim ds As DataSet = New DataSet
                    Dim numconds As Short
                    numconds = sections.Rows.Count
                    MaxPoleNdx = sections.Columns.Count
                    For i = 0 To numconds - 1
                        Dim _newRow As DataRow = sections.Rows(i)
                        If Not _newRow(0).ToString.Trim = "" Then  ' New Strain Section
                            ' A new header row flushes the section collected so far; at row 0
                            ' nothing is pending yet.
                            If i > 0 Then
                                J = 0
                                'first add details of previous segment
                                If Not CondDB.Contains(Conductor1) Then
                                    MsgBox("Couldn't locate a Conductor code matching: " & Conductor1, MsgBoxStyle.Information, "Import")
                                    GoTo skipped1
                                Else
                                    If c = 0 Then
                                        MsgBox("Ensure all Segments contain at least 2 poles.", MsgBoxStyle.Information, "Import")
                                        GoTo skipped1
                                    End If
                                    Dim PoleSplitxx As Object = Split(attachDetails, ",")
                                    ' Every listed pole must have come from the groundline sheet,
                                    ' since PutInSegment and AddSegAttPt select them from dt_pole.
                                    For s = 0 To CShort(c)
                                        'chek if all poles have been defined
                                        If Not Poles.Contains(PoleSplitxx(s)) Then
                                            MsgBox("Couldn't locate a Pole matching " & PoleSplitxx(s), MsgBoxStyle.Information, "Import")
                                            GoTo skipped1
                                        End If
                                    Next
                                    ' By position, column 8's list goes in as attachHtStr and
                                    ' column 7's list as ConstructStr.
                                    PutInSegment(Conductor1, NumCond, Tens, TensType, ConditionsList, CondCnt, attachDetails, c, constrsList, descrList)
                                End If
                            End If
skipped1:
                            Conductor1 = _newRow(0).ToString.Trim
                            NumCond = _newRow(1)

                            ' Tension precedence: column 2 as a percentage of CBL, else column 3
                            ' as tension, else column 4 as a table name wrapped in single quotes,
                            ' which PutInSegment strips again; a table name T1 is held as 'T1'.
                            If _newRow(2).ToString.Length > 0 Then
                                Tens = _newRow(2)
                                TensType = "%CBL"
                            Else
                                If _newRow(3).ToString.Length > 0 Then
                                    Tens = _newRow(3)
                                    TensType = "tension"
                                Else
                                    Tens = "'" & _newRow(4) & "'"
                                    TensType = "table"
                                End If
                            End If
                            ConditionsList = _newRow(5) & ""
                            PoleStrA = Split(ConditionsList, ",")
                            ' Upper bound as text, one less than the number of temperatures;
                            ' "5,15,50" gives 2.
                            CondCnt = UBound(PoleStrA)
                            attachDetails = _newRow(6) & ""
                            c = UBound(Split(attachDetails, ","))
                            descrList = (_newRow(7) & "").ToString.Trim
                            constrsList = _newRow(8) & ""
                        Else  ' part of strainsect
                            ' Continuation rows only count when column 6 lists poles; their column
                            ' 7 and 8 entries are appended with matching commas so list positions
                            ' stay aligned with the poles.
                            If (_newRow(6) & "").ToString.Trim.Length > 0 Then
                                attachDetails &= "," & _newRow(6).ToString & ""
                                PoleStrA = Split(attachDetails, ",")
                                c = UBound(PoleStrA)  ' c = # poles for this strain section
                                descrList &= "," & _newRow(7).ToString & ""
                                constrsList &= "," & _newRow(8).ToString & ""
                            End If
                        End If

                        ' The last sheet row flushes the open section after that row has been
                        ' appended. If the last row is a header, its section holds only the poles
                        ' listed in that row's column 6.
                        If i = numconds - 1 Then ''===add last one to DB
                            J = 0
                            'first add details of previous segment
                            If Not CondDB.Contains(Conductor1) Then
                                MsgBox("Couldn't locate a Conductor matching: " & Conductor1, MsgBoxStyle.OkOnly)
                            Else
                                If c = 0 Then
                                    MsgBox("Please ensure all Segments contain at least 2 poles.", MsgBoxStyle.OkOnly)
                                Else
                                    Dim PoleSplitXX As Object = Split(attachDetails, ",")
                                    ' Unlike the header flush, a failure here only shows a
                                    ' message; skip1 is simply the loop's end.
                                    For s = 0 To CShort(c)
                                        'chek if all poles have been defined
                                        If Not Poles.Contains(PoleSplitXX(s)) Then
                                            MsgBox("Couldn't locate a Pole matching: " & PoleSplitXX(s), , attachDetails)
                                            GoTo skip1
                                        End If
                                    Next
                                    PutInSegment(Conductor1, NumCond, Tens, TensType, ConditionsList, CondCnt, attachDetails, c, constrsList, descrList)
                                End If
                            End If
                        End If
skip1:
                    Next
                End If
            Else
                MsgBox("That is not a valid import file", MsgBoxStyle.Information, "Import")
                Exit Function
            End If
            ' Callers read the tables by position in this 1-based Collection: ground, poles,
            ' sections, attachment points, temperatures, constructions.
            Dim xx As New Collection
            xx.Add(dt_ground)
            xx.Add(dt_pole)
            xx.Add(dt_segs)
            xx.Add(dt_seg_attpt)
            xx.Add(dt_seg_temps)
            xx.Add(dt_constr)
            Return xx

        Catch ex As Exception
            ' i is whichever loop index was last set, so the row number refers to the groundline
            ' or segments sheet depending on where the error arose.
            MsgBox("Error loading groundline/profilepole data" & vbCrLf & "Error: " & ex.Message & vbCrLf & "Data being processed: row " & i, MsgBoxStyle.Critical, "Importing")
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Adds a construction for the current pole: code from column 8, attachment height from column
    ''' 9, and attach height, outreach and voltage from the catalogue entry. An unknown code gives a
    ''' message and no row, so the later lookup for it in AddSegAttPt finds nothing.
    ''' </summary>
    Private Sub PutinConstructionAttPt(drow As DataRow)
        Try
            Dim dr As DataRow
            Dim code As String = drow(8).ToString.Trim
            dr = dt_constr.NewRow
            dr("pole") = stuID
            dr("code") = code
            dr("attht") = drow(9)
            ' descr uses the value the new row already holds in its unique column, so entries with
            ' the same code are told apart only by that value; AddSegAttPt and
            ' InsertStrSect2Constr locate rows by this text.
            dr("descr") = code & " (" & dr("unique").ToString & ")"
            If ConstrDB.Contains(code) Then
                Dim constr As aConstr = ConstrDB(code)
                dr("attachht") = constr.attachHt
                dr("attachoutreach") = constr.attachOutreach
                dr("voltage") = constr.nomVoltLL
                dt_constr.Rows.Add(dr)
            Else
                MsgBox(code & " is not a valid construction", MsgBoxStyle.Information, "Import")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Chainage and the two coordinate arguments are rounded to 2 decimals, level is stored as
    ''' given, and both clearance columns take the instance-wide properties, not a per-row value.
    ''' </summary>
    Private Sub PutinGroundDataPoint(ByRef dt_gnd As DataTable, Ch As Single, level As Single, E As Double, N As Double)
        Dim dr As DataRow = dt_gnd.NewRow
        dr("chainage") = Math.Round(Ch, 2)
        dr("level") = level
        dr("easting") = Math.Round(E, 2)
        dr("northing") = Math.Round(N, 2)
        dr("clearance1") = Clearance1
        dr("clearance2") = Clearance2
        dt_gnd.Rows.Add(dr)
    End Sub

    Private Sub PutInStID(ch As Single, elevation As Single, stuID As String)

    End Sub

    ''' <summary>
    ''' Forwards to the Common helper with Nothing for its final argument.
    ''' </summary>
    Private Sub PutinPole(ByRef dt_p As DataTable, ch As Single, E As Double, N As Double, stuID As String, Sinking As Single, Struct As String, PoleHt As String, PoleLength As String)
        CI.PutinPole(dt_p, ch, E, N, stuID, Sinking, Struct, PoleHt, PoleLength, Nothing)
    End Sub

    ''' <summary>
    ''' For a known structure its default length is used and, when Sinking is positive, height above
    ''' ground is length minus sinking (length 11, sinking 1.8 gives 9.2); otherwise its default
    ''' height and sunk depth apply. For an unknown structure PoleHt and PoleLength are used as
    ''' given, with sunk depth 0 unless Sinking is positive.
    ''' </summary>
    Private Sub PutinPole0(ByRef dt_p As DataTable, ch As Single, E As Double, N As Double, stuID As String, Sinking As Single, Struct As String, PoleHt As String, PoleLength As String)
        Dim dr As DataRow = Nothing
        Try
            dr = dt_p.NewRow
            dr("ID") = stuID
            dr("Distance") = Math.Round(ch, 2)
            If StructuresDB_orig.Contains(Struct) Then
                Dim stdbPP As StructParameters = StructuresDB_orig(Struct)
                dr("Length") = stdbPP.defLength
                If Sinking > 0 Then
                    dr("HeightAG") = stdbPP.defLength - Sinking
                    dr("Sunk") = Sinking
                Else
                    dr("HeightAG") = stdbPP.defHeight
                    dr("Sunk") = stdbPP.defSunk1
                End If
            Else
                If Sinking > 0 Then
                    dr("HeightAG") = CDbl(PoleHt) - Sinking
                    dr("Sunk") = Sinking
                Else
                    dr("HeightAG") = PoleHt
                    dr("Sunk") = 0
                End If
                dr("Length") = PoleLength
            End If
            dr("Easting") = Math.Round(E, 2)
            dr("Northing") = Math.Round(N, 2)
            dr("structure") = Struct

            dt_p.Rows.Add(dr)
        Catch ex As Exception
            MsgBox("There was a problem importing pole " & dr("ID") & vbCrLf & ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one strain-section row, then its attachment points through AddSegAttPt and one
    ''' temperature row per condition. Every pole ID in polesStr must already be in dt_pole; an
    ''' exception after dt_segs.Rows.Add leaves the section row in place.
    ''' </summary>
    Private Sub PutInSegment(Conductor As String, numConductors As Short, Tens As String, TensStr As String, Conditions As String, NumConditions As Short,
               polesStr As String, numPoles As Short, attachHtStr As String, ConstructStr As String) 'only the last DB needed is the ss thing
        Dim dr As DataRow
        Dim ssID As String = ""
        Dim ps() As String = Nothing
        Try
            dr = dt_segs.NewRow
            ' The counter rises before any check, so a section that fails later still consumes its
            ' number.
            segCnt += 1
            ssID = "SS" & segCnt.ToString
            dr("strainsect") = ssID
            dr("conductor") = Conductor
            dr("numconds") = numConductors
            dr("tension") = Tens.Replace("'", "")
            dr("tensionunits") = TensStr
            dr("useconstr") = True
            dr("mestype") = MEStype.std
            ' Spans fill from index 0 and the rest stay 0; pole distances 0, 85 and 190 give spans
            ' 85 and 105. The 501 slots cover sections of up to 502 poles.
            Dim splens(500) As Single
            ps = polesStr.Split(",")
            Dim P() As DataRow
            Dim p1, p2 As String
            Dim i As Short
            Dim chx1, chx2, splen As Single

            For i = 0 To ps.Length - 2
                p1 = ps(i)
                p2 = ps(i + 1)
                P = dt_pole.Select("id='" & p1 & "'")
                ' The first row matching the pole ID supplies its distance.
                chx1 = CType(P(0)("distance"), Single)
                P = dt_pole.Select("id='" & p2 & "'")
                chx2 = CType(P(0)("distance"), Single)
                splens(i) = chx2 - chx1
            Next
            ' MES is computed from the pole-to-pole spans before AddSegAttPt, which takes splens
            ' ByRef, overwrites the leading entries; swapping the two calls would change the MES
            ' value.
            dr("mes") = modFnsFromAPI.mCalcMES(splens)
            dt_segs.Rows.Add(dr)
            ' After the loop chx2 is the last pole's distance, the reference for distances to the
            ' section end; with one pole the loop does not run and it stays 0.
            AddSegAttPt(attachHtStr, ConstructStr, ssID, ps, splens, chx2)
            ' Each temperature becomes a row labelled Temp1, Temp2 and so on with palette colour
            ' i; "5,15,50" yields three rows. A non-numeric entry throws and stops the loop,
            ' keeping earlier rows.
            Dim conditions1() As String = Conditions.Split(",")
            For i = 0 To conditions1.Length - 1
                dr = dt_seg_temps.NewRow
                dr("label") = "Temp" & (i + 1).ToString
                dr("strsection") = ssID
                dr("include") = True
                dr("temp") = CSng(conditions1(i))
                dr("colour") = modFnsFromAPI.colours(i).ToString
                dt_seg_temps.Rows.Add(dr)
            Next
        Catch ex As Exception
            MsgBox("There was a problem importing segment " & ssID & vbCrLf & "(Starting pole " & ps(0) & ")" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Put in segment")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds one attachment-point row per pole, the i-th entries of attachHtStr and ConstructStr
    ''' belonging to the i-th pole. Each pole needs a construction row with the same pole, code and
    ''' height from the groundline sheet; a missing match or a shorter list throws, and the message
    ''' ends the loop with earlier rows kept.
    ''' </summary>
    Private Sub AddSegAttPt(attachHtStr As String, ConstructStr As String, strsect As String, pls() As String, ByRef splens() As Single, Rch As Single)
        Try
            Dim attachHts() As String = attachHtStr.Split(",")
            Dim constrs() As String = ConstructStr.Split(",")
            Dim i As Short
            Dim dd() As DataRow, dr As DataRow
            Dim plid As String
            Dim poleDist As Single
            For i = 0 To pls.Length - 1
                dr = dt_seg_attpt.NewRow
                plid = pls(i)
                'splen1 lengths has already been calculated
                dd = dt_pole.Select("id='" & plid & "'")
                poleDist = CType(dd(0)("distance"), Single)
                ' Replaces the span with the distance from this pole to the section's last pole;
                ' poles at 0, 85 and 190 with Rch 190 give 190, 105 and 0.
                splens(i) = Rch - poleDist
                dr("id") = pls(i)
                dr("strsection") = strsect
                dr("include") = True
                dr("chain") = poleDist
                dr("useconstr") = True
                dr("attht") = attachHts(i)
                ' The height is converted to a number in the filter, so text such as 9.50 matches
                ' a stored 9.5.
                dd = dt_constr.Select("pole='" & plid & "' AND code='" & constrs(i) & "' AND attht=" & CType(attachHts(i), Single))
                dr("constr") = dd(0)("descr")
                dt_seg_attpt.Rows.Add(dr)
                ' Tags the chosen construction with this section's ID.
                InsertStrSect2Constr(dr("constr"), strsect)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the segment of the first construction whose descr matches, so a construction used by a
    ''' later section is reassigned to it; no match throws and only shows a message.
    ''' </summary>
    Private Sub InsertStrSect2Constr(descr As String, strsect As String)
        Try
            Dim dr() As DataRow = dt_constr.Select("descr='" & descr & "'")
            dr(0)("segment") = strsect
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Short description of what this importer reads.
    ''' </summary>
    Public Function Desc() As String
        Desc = "Import Easting/Northing/Elevation, Poles with Constructions"
    End Function

    ''' <summary>
    ''' Takes the six empty tables from the Common helper's tuple, in the same order GndImp returns
    ''' them.
    ''' </summary>
    Private Sub CreateDB()
        With CI.CreateDB()
            dt_ground = .Item1
            dt_pole = .Item2
            dt_segs = .Item3
            dt_seg_attpt = .Item4
            dt_seg_temps = .Item5
            dt_constr = .Item6
        End With
    End Sub
    ''' <summary>
    ''' Builds the same six tables locally: ground, pole and section tables, the two per-section
    ''' tables through CreateSegTables, then constructions.
    ''' </summary>
    Private Sub _CreateDB()
        Try
            Dim dtargs() As DataColumn
            dtargs = {New DataColumn("Distance", GetType(Single)),
                     New DataColumn("Slope", GetType(Single)),
                     New DataColumn("Chainage", GetType(Single)),
                     New DataColumn("Level", GetType(Single)),
                     New DataColumn("Clearance1", GetType(Single)),
                     New DataColumn("Clearance2", GetType(Single)),
                     New DataColumn("Easting", GetType(Double)),
                     New DataColumn("Northing", GetType(Double)),
                     New DataColumn("Comment", GetType(String))}
            dt_ground = New DataTable
            For Each dcol As DataColumn In dtargs
                dt_ground.Columns.Add(dcol)
            Next
            dtargs = {New DataColumn("ID", GetType(String)),
                     New DataColumn("Distance", GetType(Single)),
                     New DataColumn("HeightAG", GetType(Single)),
                     New DataColumn("Length", GetType(Single)),
                     New DataColumn("Sunk", GetType(Single)),
                     New DataColumn("Easting", GetType(Double)),
                     New DataColumn("Northing", GetType(Double)),
                     New DataColumn("structure", GetType(String)),
                     New DataColumn("strOrient", GetType(Single)),
                     New DataColumn("foundationCode", GetType(String)),
                     New DataColumn("soilCode", GetType(String)),
                     New DataColumn("glDiameter", GetType(Single)),
                     New DataColumn("poleMountPlant", GetType(String)),
                     New DataColumn("numConstructions", GetType(Long)),
                     New DataColumn("constrCode", GetType(String)),
                     New DataColumn("attachHt", GetType(String)),
                     New DataColumn("constrOrient", GetType(String)),
                     New DataColumn("constrVoltage", GetType(String)),
                     New DataColumn("remarks", GetType(String)),
                     New DataColumn("plantAttachHt", GetType(Single)),
                     New DataColumn("plantOrient", GetType(Single)),
                     New DataColumn("colour", GetType(Long)),
                     New DataColumn("dwghdl", GetType(Integer)),
                     New DataColumn("photo", GetType(String)),
                     New DataColumn("stayed", GetType(Boolean)),
                     New DataColumn("staydir", GetType(Single)),
                     New DataColumn("stayht", GetType(Single)),
                     New DataColumn("stayangle", GetType(Single)),
                     New DataColumn("diam", GetType(Single))
                     }
            dt_pole = New DataTable
            For Each dcol As DataColumn In dtargs
                ' Select Case follows Option Compare Text, so "id" matches the column named "ID"
                ' and makes pole IDs unique; the stay columns default to 0 and False.
                Select Case dcol.ColumnName
                    Case "stayht", "stayangle", "staydir"
                        dcol.DefaultValue = 0
                    Case "stayed"
                        dcol.DefaultValue = False
                    Case "id"
                        dcol.Unique = True
                End Select
                dt_pole.Columns.Add(dcol)
            Next
            dtargs = {New DataColumn("ID", GetType(System.Int32)),
                     New DataColumn("poles", GetType(System.String)),
                     New DataColumn("NumPoles", GetType(System.Int32)),
                     New DataColumn("StrainType", GetType(System.Int32)),
                     New DataColumn("MES", GetType(Single)),
                     New DataColumn("StrainSect", GetType(System.String)),
                     New DataColumn("Conductor", GetType(System.String)),
                     New DataColumn("CBL", GetType(Single)),
                     New DataColumn("kN", GetType(Single)),
                     New DataColumn("Table", GetType(System.String)),
                     New DataColumn("Conditions", GetType(System.String)),
                     New DataColumn("NumConditions", GetType(System.Int16)),
                     New DataColumn("AttachDetails", GetType(System.String)),
                     New DataColumn("Attach1", GetType(Single)),
                     New DataColumn("Attach2", GetType(Single)),
                     New DataColumn("Wind1", GetType(Single)),
                     New DataColumn("Wind2", GetType(Single)),
                     New DataColumn("Modify", GetType(Single)),
                     New DataColumn("SagType", GetType(Single)),
                     New DataColumn("SagValue", GetType(Single)),
                     New DataColumn("numconds", GetType(Single)),
                     New DataColumn("useConstr", GetType(Boolean)),
                     New DataColumn("condMappings", GetType(String)),
                     New DataColumn("Wind3", GetType(Single)),
                     New DataColumn("atthts", GetType(String)),
                     New DataColumn("Tension", GetType(String)),
                     New DataColumn("TensionUnits", GetType(String)),
                     New DataColumn("MEStype", GetType(Short))}
            dt_segs = New DataTable
            For Each dcol As DataColumn In dtargs
                dt_segs.Columns.Add(dcol)
            Next
            ' Section IDs such as SS1 must be unique in this table.
            dt_segs.Columns("strainsect").Unique = True
            CreateSegTables()
            dtargs = {New DataColumn("unique", GetType(Short)),
                     New DataColumn("code", GetType(String)),
                     New DataColumn("attht", GetType(Single)),
                     New DataColumn("pole", GetType(String)),
                     New DataColumn("segment", GetType(String)),
                     New DataColumn("label", GetType(String)),
                     New DataColumn("voltage", GetType(Single)),
                     New DataColumn("descr", GetType(String)),
                     New DataColumn("attachHt", GetType(String)),
                     New DataColumn("attachOutreach", GetType(String))}
            dt_constr = New DataTable
            For Each dcol As DataColumn In dtargs
                dt_constr.Columns.Add(dcol)
            Next
            ' Auto-increment gives each construction row a distinct unique value, which
            ' PutinConstructionAttPt appends to descr.
            dt_constr.Columns("unique").AutoIncrement = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the attachment-point and temperature tables whose columns AddSegAttPt and
    ''' PutInSegment fill.
    ''' </summary>
    Private Sub CreateSegTables()
        Try
            Dim dtsargs() As DataColumn
            dtsargs = {New DataColumn("strsection", GetType(String)),
                                             New DataColumn("include", GetType(Boolean)),
                                             New DataColumn("id", GetType(String)),
                                             New DataColumn("chain", GetType(Single)),
                                             New DataColumn("attht", GetType(Single)),
                                             New DataColumn("constr", GetType(String)),
                                             New DataColumn("useconstr", GetType(Boolean))}
            dt_seg_attpt = New DataTable
            For Each dcol As DataColumn In dtsargs
                dt_seg_attpt.Columns.Add(dcol)
            Next
            dtsargs = {New DataColumn("strsection", GetType(String)),
                           New DataColumn("include", GetType(Boolean)),
                           New DataColumn("label", GetType(String)),
                           New DataColumn("temp", GetType(Single)),
                           New DataColumn("colour", GetType(Int32))}
            dt_seg_temps = New DataTable
            For Each dcol As DataColumn In dtsargs
                dt_seg_temps.Columns.Add(dcol)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
End Class
