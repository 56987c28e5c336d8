' Holds the shared state and helpers for a line profile: module-level tables and collections, span
' and segment calculations, a circuit report table and an XML tip-load stream for one pole. Most
' table properties forward to modProfilerTables3, so reads and writes through either name reach
' the same objects. Replacing the pole, ground or attachment-point table rebuilds ProfileCommon
' from all three. GetSegmentLength sums the span lengths that ProfileCommon.GetSpanLen gives over
' included attachment points sorted by chain, and GetSegmentMES reduces the same spans to a ruling
' span. CCTTableinReport turns CCTsegs into a DataTable whose columns follow DetailstoPrint, and
' CreateAtiploadStream serializes a pole row plus the tip table into XML, with most routines
' showing exceptions in a message box and returning a default value.
Imports System.Drawing
Imports System.Math
Imports System.Windows.Media
Imports System.Xml
Imports Structures.modDBs
Imports Structures.modStructures
Imports TiploadModuleWPF
Imports clsProfileCommon
Imports PnWModel
Imports ProfilerTables3
''' <summary>
''' Members are Public module members, so every routine that uses this module reads and writes the
''' same instances.
''' </summary>
Public Module modCommonStuff
    Public sdv As String, ProjTitle As String = ""
    Public apiModel As clspnwmodel
    Public ImportFlag As Boolean, Line3rd As Single = 0.0#
    Public PDFreportFinished As Boolean, FormActive As Boolean, tTipTable As New DataTable
    Public Polea As PoleData
    Public Event RedrawNow()
    Private ccts() As String 'array of conductor names
    Public dictRes As New Dictionary(Of String, Object)
    Public frmGrid0Return As String
    Public Const NotOp As String = "This feature is not enabled in this version"
    Public dRemarks As New Dictionary(Of Integer, String)
    Public collEnt As New Dictionary(Of Integer, String)
    Public UndoCollection As New Collection
    Public ExternalTiploads As New Collection
    Public bDisplayUpliftIndicator As Boolean, UpliftThresh As Single
    Public DetailstoPrint As New List(Of String)
    Public ss3 As String
    Public collGLHt As New Collection, GndCollDone As Boolean, collTips As New Collection
    Public USConds As New Collection, SegXML As New Collection
    ''' <summary>
    ''' Built from the three tables it works on; the setters of dt_profpoles, dt_ground and
    ''' dt_seg_attpt replace it so it follows a swapped-in table, while the other table setters
    ''' leave it as it is.
    ''' </summary>
    Public ProfileCommon As New clsProfileCommon.ProfileCommon(dt_profpoles, dt_ground, dt_seg_attpt)
    Friend DatatablesChangedSinceLastSave As Boolean
    Public FileFirstSaved As String, SavedFileName As String = ""
    Public CondTableName As String
    Friend _GUI As GUI.clsGUI
    Public CCTsegs As New Collection, collCCTlabels As New Collection, Vs As Short = 10, TrialPoleChainage As Single
    Public ProfileModuleVersion As String
    ''' <summary>
    ''' Result of CCTTableinReport: dt holds one row per reported circuit, Heads the column titles
    ''' in order, and Cnt the number of those titles.
    ''' </summary>
    Public Structure CCTReportData
        Dim dt As DataTable
        Dim Heads() As String
        Dim Cnt As Short
    End Structure

    ''' <summary>
    ''' Forwards to modProfilerTables3, so both modules share one collection; the forwarding
    ''' properties below work the same way.
    ''' </summary>
    Public Property collImages As Collection
        Get
            Return modProfilerTables3.collImages
        End Get
        Set(value As Collection)
            modProfilerTables3.collImages = value
        End Set
    End Property
    Public Property PolesDet As Collection
        Get
            Return modProfilerTables3.PolesDet
        End Get
        Set(value As Collection)
            modProfilerTables3.PolesDet = value
        End Set
    End Property
    Public Property dt_seg_attpt As DataTable
        Get
            Return modProfilerTables3.dt_seg_attpt
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_seg_attpt = value
            ' Rebuilt because ProfileCommon was given the previous table objects when it was
            ' constructed.
            ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, dt_ground, dt_seg_attpt)
        End Set
    End Property
    Public Property ds_Prof As DataSet
        Get
            Return modProfilerTables3.ds_Prof
        End Get
        Set(value As DataSet)
            modProfilerTables3.ds_Prof = value
        End Set
    End Property
    Public Property dt_ground As DataTable
        Get
            Return modProfilerTables3.dt_ground
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_ground = value
            ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, dt_ground, dt_seg_attpt)
        End Set
    End Property
    ''' <summary>
    ''' Storage is CondDB_orig rather than a member of modProfilerTables3.
    ''' </summary>
    Public Property CondsDB As Collection
        Get
            Return CondDB_orig
        End Get
        Set(value As Collection)
            CondDB_orig = value
        End Set
    End Property
    Public Property Dt_seg_temps As DataTable
        Get
            Return modProfilerTables3.dt_seg_temps
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_seg_temps = value
        End Set
    End Property
    Public Property dt_profpoles As DataTable
        Get
            Return modProfilerTables3.dt_profpoles
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_profpoles = value
            ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, dt_ground, dt_seg_attpt)
        End Set
    End Property
    Public Property Dt_conds As DataTable
        Get
            Return modProfilerTables3.dt_conds
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_conds = value
        End Set
    End Property
    Public Property Dt_CCTs As DataTable
        Get
            Return modProfilerTables3.dt_CCTs
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_CCTs = value
        End Set
    End Property
    Public Property Dt_remarks As DataTable
        Get
            Return modProfilerTables3.dt_remarks
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_remarks = value
        End Set
    End Property
    Public Property Dt_cctLabels As DataTable
        Get
            Return modProfilerTables3.dt_cctLabels
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_cctLabels = value
        End Set
    End Property
    Public Property dt_segments As DataTable
        Get
            Return modProfilerTables3.dt_segments
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_segments = value
        End Set
    End Property
    Public Property dt_constr As DataTable
        Get
            Return modProfilerTables3.dt_constr
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_constr = value
        End Set
    End Property
    Public Property Dt_profobject As DataTable
        Get
            Return modProfilerTables3.dt_profobject
        End Get
        Set(value As DataTable)
            modProfilerTables3.dt_profobject = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the id of the first pole in table row order whose distance lies within 4 of X, or
    ''' Nothing if none does. Example: poles at 100 and 103 with X = 102 both qualify, so whichever
    ''' row comes first wins.
    ''' </summary>
    Public Function GetIDfromChainage(ByVal X As Single) As Object
        For Each dr As DataRow In dt_profpoles.Rows
            If Math.Abs((dr.Item("distance") - X)) <= 4 Then
                Return dr.Item("id")
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits a packed colour integer into an "R,G,B" string and ignores the alpha byte. Example:
    ''' 660510 gives "10,20,30".
    ''' </summary>
    Function GetRGB(ByVal col As Integer) As String
        Dim c = System.Drawing.Color.FromArgb(col)
        Return c.R.ToString & "," & c.G.ToString & "," & c.B.ToString
    End Function
    ''' <summary>
    ''' Packs red into bits 16-23, green into bits 8-15 and blue into bits 0-7, the same layout
    ''' GetRGB reads, and drops alpha. Example: R=10, G=20, B=30 gives 655360 + 5120 + 30 = 660510.
    ''' </summary>
    Function RGBtoInteger(col As Windows.Media.Color)
        Dim r As Short = col.R
        Dim g As Short = col.G
        Dim b As Short = col.B
        Dim I As Integer = (r * 65536 + g * 256 + b)

        Return I
    End Function
    ''' <summary>
    ''' Returns the span length used for a segment, chosen by its mestype: -2 computes a ruling span
    ''' from the segment's own spans, -1 returns the SpLen passed in, and any other value is itself
    ''' returned as the span. A segment name with no row raises an exception, which shows a message
    ''' and leaves the result at 0.
    ''' </summary>
    Public Function GetSegmentMES(ByVal seg As String, Optional ByVal SpLen As Single = 0) As Single
        Try
            Dim drs() As DataRow, r As Single, mest As Object, sumlenptd As Single
            drs = dt_segments.Select("strainsect='" & seg & "'")
            mest = drs(0).Item("mestype")
            ' Ruling span is sqrt(sum of span cubed / sum of spans) over consecutive included
            ' attachment points in chain order. Example: spans 100 and 200 give r = 9,000,000 and
            ' sumlenptd = 300, so sqrt(30,000) = 173.21. Fewer than two points leave sumlenptd at
            ' 0, and the result is 0.
            If mest = -2 Then
                Dim x As Short, dr2 As DataRow, pcs(1000) As Single
                Dim dvv As New DataView()
                dvv.Table = dt_seg_attpt()
                dvv.RowFilter = "strsection='" & seg & "' AND include"
                dvv.Sort = "chain"
                Dim dt5 = dvv.ToTable
                Dim cnt As Short = dt5.Rows.Count
                ' Starts at 1 so that each pass pairs row x with the row before it.
                For x = 1 To cnt - 1
                    dr2 = dt5.Rows(x)
                    pcs(x) = ProfileCommon.GetSpanLen(dt5.Rows(x - 1).Item("id"), dr2.Item("id"), False)
                    r += Math.Pow(pcs(x), 3)
                    sumlenptd += pcs(x)
                Next
                GetSegmentMES = If(sumlenptd > 0, Math.Round(Math.Sqrt(r / sumlenptd), 2), 0) 'already ft
                Exit Function
            End If
            If mest = -1 Then 'equivalent span required
                GetSegmentMES = SpLen
                Exit Function
            End If

            GetSegmentMES = drs(0).Item("mestype")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Sums the span lengths between consecutive included attachment points of the segment, ordered
    ''' by chain, and rounds the total to two places. A segment with fewer than two points gives 0,
    ''' as does any exception.
    ''' </summary>
    Friend Function GetSegmentLength(ByVal seg As String) As Single
        Try
            Dim r As Single = 0, dr2() As DataRow, x As Short
            dr2 = dt_seg_attpt.Select("strsection='" & seg & "' AND include", "chain")
            For x = 0 To dr2.Count - 2
                r += ProfileCommon.GetSpanLen(dr2(x).Item("id"), dr2(x + 1).Item("id"), False)
            Next
            GetSegmentLength = Math.Round(r, 2)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            GetSegmentLength = 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the distance of the pole with this id, or 0 when no row matches, so a 0 result does
    ''' not tell a missing pole from one at chainage zero.
    ''' </summary>
    Function GetPoleCh(ByVal ID As String) As Single
        Dim dr As DataRow() = dt_profpoles.Select("id='" & ID & "'")
        If dr.Length > 0 Then Return dr(0).Item("distance")
        Return 0
    End Function
    ''' <summary>
    ''' Inverse hyperbolic sine computed as ln(x + sqrt(x^2 + 1)); InvSinh(0) = 0.
    ''' </summary>
    Public Function InvSinh(ByVal X As Single) As Single
        Return Math.Log(X + Math.Sqrt(X * X + 1))
    End Function
    ''' <summary>
    ''' Takes degrees, not radians: Sin(30) = 0.5 and Cos(60) = 0.5.
    ''' </summary>
    Public Function Sin(ByVal deg As Single) As Single
        Return Math.Sin(deg * Math.PI / 180)
    End Function
    Public Function Cos(ByVal deg As Single) As Single
        Return Math.Cos(deg * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Builds the circuit report in two steps. First the sixteen headers are trimmed to the
    ''' optional ones the user kept in DetailstoPrint. Then one row is added for each circuit in
    ''' CCTsegs that is not uplift-check-only. The header trimming and the per-row field tests must
    ''' stay in step, because row values are placed by position, not by column name. On an exception
    ''' the caller gets a default CCTReportData whose dt is Nothing.
    ''' </summary>
    Public Function CCTTableinReport() As CCTReportData
        Try
            Dim dt As New DataTable, heads() As String = {"Circuit ID", "L pole", "L att ht", "R pole", "R att ht", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Tension Units", "Segment", "Actual no wind tens", "Min clearance @ Ch", "Blowout"}, x As Short
            Dim head As String, oldheads() As String = {"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS", "Tension", "Actual No Wind Tens"},
                NewHeads() As String = {"Circuit ID", "Conductor", "Sag", "Span", "Temperature", "MES/RS"}, usedheads() As String
            ' Chooses which headers may be removed. In stress-strain mode Tension and Actual no
            ' wind tens are not in the optional list, so they are always kept, matching the OrElse
            ' tests on the row side.
            If clspnwmodel.StressStrain Then
                ReDim usedheads(NewHeads.Length - 1)
                Array.Copy(NewHeads, usedheads, NewHeads.Length)
            Else
                ReDim usedheads(oldheads.Length - 1)
                Array.Copy(oldheads, usedheads, oldheads.Length)
            End If
            For Each head In usedheads
                If Not DetailstoPrint.Contains(head) Then
                    ' Walks backwards and removes a match by shifting later headers left and
                    ' shrinking the array by one, so the lower indices still to be visited stay
                    ' valid. Example: with StressStrain off and DetailstoPrint holding only
                    ' Circuit ID and Sag, six headers go and ten remain.
                    For q As Integer = heads.Length - 1 To 0 Step -1
                        ' Names match regardless of case: the details list holds "Actual No Wind Tens".
                        If String.Compare(heads(q), head, True) = 0 Then
                            For x = q To heads.Length - 2
                                heads(x) = heads(x + 1)
                            Next
                            ReDim Preserve heads(heads.Length - 2)
                        End If
                    Next
                End If
            Next
            ' Columns named here are typed Single; all other columns keep the default String type.
            For x = 0 To heads.Length - 1
                dt.Columns.Add(heads(x))
                Select Case heads(x)
                    Case "L att ht", "R att ht", "Sag", "Span", "Temperature", "MES/RS", "Actual no wind tens", "Blowout"
                        dt.Columns(heads(x)).DataType = GetType(Single)
                End Select
            Next
            Dim segdp As New CCTReportData With {.Cnt = heads.Length}
            For Each cctd As CCTDetails In (CCTsegs)
                If Not cctd.UpliftCheckonly Then
                    ' Holds up to 26 values; cnt counts the filled slots, and the array is trimmed
                    ' to that length before the row is added. In the example above each row fills
                    ' ten slots: circuit id, the four pole and height values, sag, tension units,
                    ' segment, clearance and blowout.
                    Dim aRow = New String(25) {}, cnt As Short = 0
                    Dim drs() As DataRow, cctr3 As String = cctd.Segment
                    drs = dt_segments.Select("strainsect='" & cctr3 & "'")
                    ' Attachment heights are rounded to two places on cctd before they are
                    ' written.
                    cctd.Latt = Round(cctd.Latt, 2)
                    cctd.Ratt = Round(cctd.Ratt, 2)

                    If DetailstoPrint.Contains("Circuit ID") Then
                        aRow(cnt) = cctd.Label.ToString
                        cnt += 1
                    End If
                    ' Poles and attachment heights are written for every row, since their headers
                    ' are in neither removable list.
                    For Each t As String In {cctd.LPole.ToString,
                             cctd.Latt.ToString,
                             cctd.RPole.ToString,
                             cctd.Ratt.ToString}
                        aRow(cnt) = t
                        cnt += 1
                    Next
                    If DetailstoPrint.Contains("Conductor") Then
                        aRow(cnt) = cctd.Cond.ToString
                        cnt += 1
                    End If
                    If DetailstoPrint.Contains("Sag") Then
                        aRow(cnt) = cctd.Sag.ToString
                        cnt += 1
                    End If
                    If DetailstoPrint.Contains("Span") Then
                        aRow(cnt) = cctd.SpanLength.ToString
                        cnt += 1
                    End If
                    If DetailstoPrint.Contains("Temperature") Then
                        aRow(cnt) = cctd.Temp.ToString
                        cnt += 1
                    End If
                    If DetailstoPrint.Contains("MES/RS") Then
                        aRow(cnt) = drs(0).Item("mes").ToString
                        cnt += 1
                    End If
                    If clspnwmodel.StressStrain OrElse DetailstoPrint.Contains("Tension") Then
                        aRow(cnt) = drs(0).Item("tension").ToString
                        cnt += 1
                    End If
                    ' Tension units and segment are written for every row.
                    For Each t As String In {drs(0).Item("tensionunits").ToString,
                                                               cctd.Segment.ToString}
                        aRow(cnt) = t
                        cnt += 1
                    Next
                    If clspnwmodel.StressStrain OrElse DetailstoPrint.Contains("Actual No Wind Tens") Then
                        aRow(cnt) = cctd.ActTens.ToString
                        cnt += 1
                    End If
                    ' Clearance is written as "Y @ X", or as an empty string when X formats as
                    ' empty. The slot is counted either way so later columns stay aligned.
                    If cctd.MinClearanceXY.X.ToString = "" Then
                        aRow(cnt) = ""
                    Else
                        aRow(cnt) = cctd.MinClearanceXY.Y.ToString & " @ " & cctd.MinClearanceXY.X.ToString
                    End If
                    cnt += 1
                    ' Blowout is left empty in stress-strain mode but still takes its slot.
                    If clspnwmodel.StressStrain Then aRow(cnt) = Nothing Else aRow(cnt) = cctd.Blowout.ToString
                    cnt += 1
                    ReDim Preserve aRow(cnt - 1)
                    dt.Rows.Add(aRow)
                End If
            Next
            ' The table is copied, and Heads is sized from Cnt, which equals the trimmed header
            ' count.
            With segdp
                .dt = dt.Copy
                ReDim .Heads(.Cnt - 1)
                heads.CopyTo(.Heads, 0)
            End With
            Return segdp
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    Public Function SetPrintSpanDetails(Optional ByVal bShow As Boolean = False) As Boolean
        MsgBox("SetPrintSpanDetails not functional", MsgBoxStyle.Information, "Profiler")
        Return False
        Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' In stress-strain mode LoadTipTable runs for this pole id before the XML is built. The stream
    ''' is then made from the pole row and the table PutCCTsinTipload returns.
    ''' </summary>
    Public Function CreateAtiploadStream(ByVal dr As DataRow) As IO.MemoryStream
        If clspnwmodel.StressStrain Then LoadTipTable(dr.Item("id"), -10000, True)
        Dim MS = SaveAsTiploadProjectStream(dr)
        Return MS
    End Function

    ''' <summary>
    ''' Writes one pole into a memory stream as a tipload_project XML document. Pole dimensions,
    ''' stays and plant become attributes of the root, and each tip-table row becomes a cct element.
    ''' Save leaves the stream positioned at its end, so a reader must seek to 0 first. Any
    ''' exception shows a message and returns Nothing.
    ''' </summary>
    Private Function SaveAsTiploadProjectStream(drThePole As DataRow) As IO.MemoryStream
        Dim doc As New XmlDocument()
        Try
            Dim pa As XmlElement, pb As XmlElement, sa As XmlElement, thing As XmlElement, i As Int16, dP As DataRow = drThePole
            'save project:
            Dim title As String = dP.Item("id")
            'create project element
            thing = doc.CreateElement("tipload_project")
            thing.SetAttribute("saved", Now)
            thing.SetAttribute("title", title)
            thing.SetAttribute("ht", dP.Item("heightag"))
            thing.SetAttribute("length", dP.Item("length"))
            thing.SetAttribute("sink", dP.Item("sunk"))
            ' A missing diameter, structure or orientation falls back to an empty string, User
            ' Defined or 0.
            If Not IsDBNull(dP.Item("diam")) Then thing.SetAttribute("diam", dP.Item("diam")) Else thing.SetAttribute("diam", "")
            If Not IsDBNull(dP.Item("structure")) Then thing.SetAttribute("poletype", dP.Item("structure")) Else thing.SetAttribute("poletype", "User Defined")
            If Not IsDBNull(dP.Item("strorient")) Then thing.SetAttribute("orient", dP.Item("strorient")) Else thing.SetAttribute("orient", "0")

            ' SaveElem writes "0" for null or empty values. The second stay is always written with
            ' fixed defaults and left unchecked.
            SaveElem(thing, "stay1_dir", dP.Item("staydir"))
            SaveElem(thing, "stay1_angle", dP.Item("stayangle"))
            SaveElem(thing, "stay1_att_ht", dP.Item("stayht"))
            SaveElem(thing, "stay1_wire", dP.Item("staycode"))
            SaveElem(thing, "stay1_checked", If(IsDBNull(dP.Item("stayed")), CStr(False), CStr(dP.Item("stayed"))))
            SaveElem(thing, "stay2_dir", "0")
            SaveElem(thing, "stay2_angle", "0")
            SaveElem(thing, "stay2_att_ht", "0")
            SaveElem(thing, "stay2_wire", "")
            SaveElem(thing, "stay2_checked", CStr(False))

            ' Plant attributes are written only when the pole has a non-empty poleMountPlant
            ' value.
            If Not IsDBNull(dP.Item("poleMountPlant")) AndAlso dP.Item("poleMountPlant").ToString.Length > 0 Then
                SaveElem(thing, "plant1", dP.Item("poleMountPlant"))
                SaveElem(thing, "plant_attht", dP.Item("plantAttachHt"))
                SaveElem(thing, "plant_dir", dP.Item("plantOrient"))
                SaveElem(thing, "plant_checked", CStr(True))
            End If

            Dim dtz As New DataTable
            dtz = PutCCTsinTipload()
            pa = doc.CreateElement("ccts")
            ' dP is reused here for tip-table rows, so after this loop it no longer refers to the
            ' pole row. Rows with an empty angle are skipped.
            For Each dP In dtz.Rows
                If dP.Item("angle").ToString = "" Then Continue For
                sa = doc.CreateElement("cct")
                For i = 0 To dtz.Columns.Count - 1
                    Dim ss As String
                    Try
                        ss = dtz.Columns(i).ColumnName
                        ' Spaces become underscores and percent signs are dropped so the column
                        ' name can serve as an element name. CreateElement throws on an invalid
                        ' name; that failure is shown and the column is left out.
                        ss = ss.Replace(" ", "_") : ss = ss.Replace("%", "")
                        pb = doc.CreateElement(ss)
                        ' Concatenating with an empty string turns DBNull into an empty string
                        ' instead of throwing.
                        pb.InnerText = dP(i) & ""
                        sa.AppendChild(pb)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                pa.AppendChild(sa)
            Next
            thing.AppendChild(pa)
            doc.AppendChild(thing)
            Dim ms2 As New IO.MemoryStream
            doc.Save(ms2)
            Return ms2
        Catch ex As Exception
            MsgBox("Error in Save" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Save")
        End Try
    End Function

    ''' <summary>
    ''' Sets an attribute on root, writing "0" when the value is DBNull or an empty string. Any
    ''' failure is shown with the key name, and the attribute is not set.
    ''' </summary>
    Friend Sub SaveElem(ByVal root As XmlElement, key As String, value As Object)
        Try
            Dim val As String
            If IsDBNull(value) OrElse value.ToString.Length = 0 Then
                val = "0"
            Else
                val = value.ToString
            End If
            root.SetAttribute(key, val)
        Catch ex As Exception
            MsgBox("error with " & key & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a copy of tTipTable rather than the shared table itself; on an exception the message
    ''' is shown and Nothing is returned.
    ''' </summary>
    Public Function PutCCTsinTipload() As DataTable
        Try
            Dim td As New DataTable
            td = apiModel.TipTable()
            td = tTipTable.Copy
            Return td
        Catch ex As Exception
            MsgBox(ex.Message, , "PutinStrings")
        End Try
    End Function

    ''' <summary>
    ''' Removes a pole from every segment by deleting its attachment points in dt_seg_attpt and its
    ''' construction rows in dt_constr. DataRow.Delete only marks existing rows Deleted until
    ''' AcceptChanges, while newly added rows are removed at once.
    ''' </summary>
    Public Sub DeleteaPoleFromSegs(ByVal ID As String)
        'delete segatttps and constr for the pole chosen
        Try
            Dim colPoles As New Collection, dr() As DataRow
            dr = dt_seg_attpt.Select("id='" & ID & "'")
            For x As Int16 = dr.Count - 1 To 0 Step -1
                dr(x).Delete()
            Next
            dr = dt_constr.Select("pole='" & ID & "'")
            For x As Int16 = dr.Count - 1 To 0 Step -1
                dr(x).Delete()
            Next
        Catch ex As Exception
            MsgBox(ex.Message, , "Delete pole")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the number of semicolon-separated entries in the construction's attachOutreach:
    ''' "a;b;c" gives 3 and an empty string gives 1. Any exception gives 0.
    ''' </summary>
    Friend Function NumWiresConstr(ByRef Constr As String) As Short
        Try
            Dim x As aConstr, y As Short
            x = clspnwmodel.ConstrDB(Constr)
            y = x.attachOutreach.Split(";"c).Count
            Return y
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Maps a colour to an index from 0 to 6 by testing each channel against 128, where a channel
    ''' counts as high only above 128. All channels high and all channels low both return 0.
    ''' Example: (200, 50, 50) has only the first channel high and returns 1.
    ''' </summary>
    Friend Function ACADcol(ByVal iRed As Integer, ByVal iGreen As Integer, ByVal iBlue As Integer) As Integer
        If iRed > 128 Then
            If iGreen > 128 Then
                If iBlue > 128 Then
                    Return 0
                Else
                    Return 2
                End If
            Else
                If iBlue > 128 Then
                    Return 6
                Else
                    Return 1
                End If
            End If
        Else
            If iGreen > 128 Then
                If iBlue > 128 Then
                    Return 4
                Else
                    Return 3
                End If
            Else
                If iBlue > 128 Then
                    Return 5
                Else
                    Return 0
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Describes one selected item; Type holds one of the kinds in its comment, and CCTDet is
    ''' filled for circuits.
    ''' </summary>
    Friend Structure SelItem
        Dim Type As String 'conductor, attpoint, polecentre,constr
        Dim X As Single
        Dim CCTDet As CCTDetails 'for ccts
    End Structure
    ''' <summary>
    ''' Holds three SelItem entries, at indices 0 to 2.
    ''' </summary>
    Friend LastSelected(2) As SelItem
    Public GroundLine As New GroundObject

    ''' <summary>
    ''' Return coords of point on GL, given chainage. Here the GLTable must be sorted by chainage and must contain every point
    ''' </summary>
    ''' <param name="_GLTable"></param>
    ''' <param name="Chainage">"Easting";"Northing"</param>
    ''' <returns></returns>
    Public Function GetENfromChainage(ByRef _GLTable As DataTable, ByVal Chainage As Single) As XY
        ' Finds the first ground point at or after Chainage and the last one before it, then
        ' interpolates easting and northing linearly between them. Example: points at chainage 0
        ' (E 1000, N 500) and 10 (E 1006, N 508) give E 1003, N 504 for chainage 5. Past either
        ' end, easting moves one for one with chainage and northing keeps the end point's value.
        ' An empty table or any exception returns X = chainage, Y = 0.
        Try
            If _GLTable.Rows.Count > 0 Then
                Dim LowE As Double, LowN As Double, dr As DataRow(), chi As Single, easting, northing As Double, lowch As Single, niwx As Double, niwy As Double
                ' Invariant culture keeps the decimal point valid in the filter expression
                ' whatever the user's locale.
                dr = _GLTable.Select("chainage>=" & Chainage.ToString(System.Globalization.CultureInfo.InvariantCulture), "chainage")
                If dr.Count = 0 Then 'chainage is after the end of the GL
                    dr = _GLTable.Select("chainage<" & Chainage.ToString(System.Globalization.CultureInfo.InvariantCulture), "chainage")
                    LowE = dr(dr.Count - 1).Item("easting")
                    LowN = dr(dr.Count - 1).Item("northing")
                    lowch = dr(dr.Count - 1).Item("chainage")
                    'fit new point
                    niwy = LowN
                    ' Past the last point: with the last point at chainage 10, E 1006, N 508,
                    ' chainage 15 gives E 1011, N 508.
                    niwx = LowE + (Chainage - lowch)
                Else
                    easting = dr(0).Item("easting") : northing = dr(0).Item("northing") : chi = dr(0).Item("chainage")
                    dr = _GLTable.Select("chainage<" & Chainage.ToString(System.Globalization.CultureInfo.InvariantCulture), "chainage") 'find point immediately before Chainage
                    If dr.Count > 0 Then
                        LowE = dr(dr.Count - 1).Item("easting")
                        LowN = dr(dr.Count - 1).Item("northing")
                        lowch = dr(dr.Count - 1).Item("chainage")
                        If chi = lowch Then 'same point
                            niwx = easting : niwy = northing
                        Else
                            niwx = LowE + (Chainage - lowch) / (chi - lowch) * (easting - LowE)
                            niwy = LowN + (Chainage - lowch) / (chi - lowch) * (northing - LowN)
                        End If
                    Else
                        ' Before the first point, easting is moved back by the distance to that
                        ' point and northing is kept.
                        niwy = northing : niwx = easting - (chi - Chainage)
                    End If
                End If
                ' Both coordinates are rounded to two decimal places.
                Return New XY With {.X = Math.Round(niwx, 2), .Y = Math.Round(niwy, 2)}
            Else
                Return New XY With {.X = Math.Round(CDbl(Chainage), 2), .Y = Math.Round(0.0R, 2)}
            End If
        Catch ex As Exception
            Dim x As Double = Chainage, Y As Double = 0
            Return New XY With {.X = Math.Round(x, 2), .Y = Math.Round(Y, 2)}
        End Try
    End Function
End Module
