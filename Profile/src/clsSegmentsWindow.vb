Option Compare Text

Imports PNWCommon
Imports ProfileFunctions

Public Class clsSegmentsWindow

    Public Property bUserChanged As Boolean

    Public Property CondSource() As AutoCompleteStringCollection = New AutoCompleteStringCollection

    Public Property DvTemps As DataView

    ''' <summary>
    ''' This is seeded from the row count when the object is created. GetNewSegmentID increments it
    ''' and never resets it, so the IDs it hands out only ever increase.
    ''' </summary>
    Public Property IsegCnt As Short = dt_segments.Rows.Count

    Private _FirstPoleID As String = ""
    Private _LastPoleID As String = ""
    Private _FirstPoleIDChainage As String = ""
    Private _LastPoleIDChainage As String = ""
    Private _MakingNew As Boolean

    Public Sub New()
        MakingNew = False
    End Sub

    ''' <summary>
    ''' true if the segment is being created using SegmentsCreateNew or CopyCurSegmnt
    ''' The last segment creates a new one and is not in the segments table
    ''' </summary>
    Public Property MakingNew As Boolean
        Get
            Return _MakingNew
        End Get
        Set(value As Boolean)
            _MakingNew = value
            Debug.Print("makingnew {0}", _MakingNew)
        End Set
    End Property

    ''' <summary>
    ''' Setting the combo text also resets FirstPoleID. Text without a brace clears the ID.
    ''' </summary>
    Public Property FirstPoleIDChainage As String ' the chainage is for display in the combo boxes
        Get
            Return _FirstPoleIDChainage
        End Get
        Set(value As String)
            _FirstPoleIDChainage = value
            FirstPoleID = ExtractID(FirstPoleIDChainage)
        End Set
    End Property

    Public Property LastPoleIDChainage As String
        Get
            Return _LastPoleIDChainage
        End Get
        Set(value As String)
            _LastPoleIDChainage = value
            LastPoleID = ExtractID(LastPoleIDChainage)
        End Set
    End Property

    ''' <summary>
    ''' The text is expected in the CmbString form "ID  {chainage}". Everything before the brace is
    ''' kept, the character just before the brace is dropped, and the rest is trimmed. For example,
    ''' "P12  {34.5}" has the brace at index 5, giving "P12 " and then "P12". With no brace, or a
    ''' brace at index 0, the result is "", which LoadIntermA treats as no selection.
    ''' </summary>
    Private Function ExtractID(s1 As String) As String
        Dim bracePos As Short = s1.IndexOf("{")
        If bracePos > 0 Then
            Return s1.Substring(0, bracePos - 1).Trim
        Else
            Return ""
        End If
    End Function

    Public Property FirstPoleID As String
        Get
            Return _FirstPoleID
        End Get
        Set(value As String)
            _FirstPoleID = value
        End Set
    End Property

    Public Property LastPoleID As String
        Get
            Return _LastPoleID
        End Get
        Set(value As String)
            _LastPoleID = value
        End Set
    End Property

    Public Property Binds1JustMoving As Boolean
    Public Property StrainSection As String = "SS1"

    Public Property OptBelow0 As Boolean
    Public Property OptBelow1 As Boolean
    Public Property OptBelow2 As Boolean
    Public Property OptBelow3 As Boolean
    Public Property OptBelow4 As Boolean
    Public Property TxtOptBelow0 As String
    Public Property TxtOptBelow1 As String
    Public Property TxtOptBelow2 As String
    Public Property TxtOptBelow3 As String
    Public Property Knlb As String
    Public Property Conductor As String
    Public Property Mestype As Single
    Public Property TensionType As String
    Public Property Tension As String
    Public Property NumConds As Short
    Public Property IsNew As Boolean
    Public Property IsSuspension As Boolean


    ''' <summary>
    ''' Two spaces go before the brace so that ExtractID can cut the ID back out of the combo text.
    ''' </summary>
    Friend Function CmbString(id As String, ch As Single) As String

        Return id & "  {" & ch & "}"

    End Function

    Friend Sub GetCondsintoList()
        'get the available conds in the most complicated circumstance
        'if a cond set is specified and that set has one or more poorly specified conds, include the default(s)
        Try
            Dim csset As String = PnWModel.clspnwmodel.GetPnWOpt("misc", "defworkingset", "")
            Dim i As Short 'i = the number of conds of type <csset> in condsdb
            If csset = "" Then
                LoadAllConds()
            Else
                i = 0
                For Each acond In CondsDB
                    ' This first pass only checks that the set has at least one conductor. If it
                    ' has none, every conductor is listed instead.
                    If acond.setname = csset Then
                        i += 1
                        Exit For
                    End If
                Next
                If i > 0 Then
                    For Each acond In CondsDB
                        If acond.setname = csset Then
                            CondSource.Add(acond.Code)
                        End If
                    Next
                Else
                    LoadAllConds()
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub LoadAllConds()
        Try
            For Each acond In CondsDB
                CondSource.Add(acond.Code)
            Next

            ' The extra stress-strain conductors are offered only when that module is in use.
            If UsingStressStrainModule Then
                For Each s As String In USConds
                    CondSource.Add(s)
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Friend Sub LoadIntermA()
        Try
            Dim Rws() As DataRow
            Dim Feature As DataRow
            Dim CheckRow() As DataRow
            Dim chStart, chEnd As Single
            Dim id() As String = New String(1000) {}
            Dim dfromstart() As String = New String(1000) {}  'distance from start of profile (FirstPole)
            Dim AttViewI As New DataView ' attpt dataView for attpts in current display set of segments, in the segment module, between the selected first and last pole

            ' Both poles must be chosen before any attachment points are built or removed.
            If ((FirstPoleIDChainage.Length > 0) And (LastPoleIDChainage.Length > 0)) Then
                chStart = GetPoleCh(FirstPoleID) ' this is for strain section ID so should use the ID fields
                chEnd = GetPoleCh(LastPoleID)
                ' The range is inclusive, so the first and last poles themselves become attachment
                ' points.
                Rws = dt_profpoles.Select("distance>=" & chStart.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and distance <=" & chEnd.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")

                'the attpt dlg only shows attpts in the current segment, so it is not possible to delete one outside of the original values 
                'so attpts not between the first and last pole are removed

                If Not Binds1JustMoving Then  ' if the binding is 1 just moving and CurSegmnt is false then the 1st pole is changing and the current attpts must be enhanced, not replaced
                    'remove existing rows from attViewI for points outside the new (or current) range - these will be removed from the main table
                    AttViewI.Table = dt_seg_attpt
                    AttViewI.RowFilter = "strsection='" & StrainSection & "' AND (chain<" & chStart.ToString(System.Globalization.CultureInfo.InvariantCulture) & " OR chain >" & chEnd.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                    AttViewI.Sort = "chain"
                    ' Rows are deleted from the end backwards because each Delete shrinks the view
                    ' and shifts the later indices. The deletes are marked in dt_seg_attpt itself.
                    For i As Short = AttViewI.Count - 1 To 0 Step -1
                        AttViewI.Delete(i)
                    Next
                    'add new rows from main table into attViewI
                    For G As Short = 0 To Rws.Count - 1
                        ' Poles that already have an attpt in this section are left untouched.
                        ' This keeps their include flag and edited height, and only the missing
                        ' poles are added.
                        CheckRow = dt_seg_attpt.Select("id='" & Rws(G)("id") & "' AND strsection='" & StrainSection & "'")
                        If CheckRow.Count = 0 Then
                            Feature = dt_seg_attpt.NewRow
                            Feature("id") = Rws(G)("id")
                            Feature("chain") = Rws(G)("distance")
                            Feature("strsection") = StrainSection
                            ' When the section uses constraints, new poles start excluded until
                            ' the constraints are run again.
                            Feature("include") = DoWeIncludeNewPole() ' if there is no constraint on this pole then include = True
                            Feature("attht") = Rws(G)("heightag")
                            dt_seg_attpt.Rows.Add(Feature)
                        End If 'end of poles list loop
                    Next
                End If 'end of Not Binds1JustMoving

            End If 'end of if length >0
        Catch ex As Exception
            MsgBox("Error in LoadInterm" & vbNewLine & ex.Message, vbInformation, "Segments")
        End Try
    End Sub

    Private Function DoWeIncludeNewPole() As Boolean ' if there is no constraint on this pole then include = True, else it is excluded pending the execution of constraints
        Try
            Dim seg() As DataRow = dt_segments.Select("strainsect='" & StrainSection & "'")  'see if we already have a record of this segment in dt_segments
            If seg.Count > 0 Then
                If seg(0)("useconstr") Then
                    Return False
                End If
                Return True
            Else
                Return True ' Else, if there are no constraints currently then include it at least until constraints are applied - if more are added then constraints must be re-applied then
            End If

        Catch ex As Exception
            ' If the lookup fails, the pole is treated as excluded.
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try

    End Function

    Friend Sub SetupTempsForNewSegment(Optional SegmentID As String = "") ' loads the default temps or the loadings from the current model into the temps table 
        Try
            Dim segtempsr As DataRow, Cond As String, aTemp As Single
            Dim curcolour As Integer
            Dim dummy As String ' blank unless the loading is from USC
            Dim i As Short = 0
            If SegmentID = "" Then SegmentID = StrainSection
            For Var As Short = 1 To 4
                ' Once loading7 has been reached, the remaining rows are skipped rather than
                ' reusing a loading.
                If i < 7 Then
                    aTemp = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & Var.ToString, "0")
                    curcolour = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & Var.ToString, "0")
                    segtempsr = Dt_seg_temps.NewRow
                    If Var = 1 Then ' only the first row is included by default
                        segtempsr("include") = True
                    Else
                        segtempsr("include") = False
                    End If
                    If Not UsingStressStrainModule Then
                        Cond = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & Var.ToString, "")
                    Else ' if using Stress-strain get a loading condition from the XML list
                        ' The counter i carries over between rows, so each row takes the next
                        ' named loading1..loading7. Suppose only loading1 and loading3 are named.
                        ' Row 1 gets loading1 and row 2 gets loading3. Row 3 then finds nothing up
                        ' to loading7 and ends the loop, so only two rows are made.
                        Do
                            i += 1
                            dummy = PnWModel.clspnwmodel.GetPnWOpt("loading" & i.ToString, "name", "")
                        Loop Until dummy.Length > 0 Or i = 7
                        If dummy.Length = 0 Then GoTo Gowhere
                        Cond = dummy
                    End If
                    segtempsr("colour") = curcolour
                    segtempsr("label") = Cond
                    If Not UsingStressStrainModule Then
                        segtempsr("temp") = aTemp
                        ' Without stress-strain, a named loading7 replaces the fourth default
                        ' row's label and temperature.
                        If Var = 4 Then ' only for the last cond we check if using cond 7, else must be set separately by user to be used
                            dummy = PnWModel.clspnwmodel.GetPnWOpt("loading7", "name", "")
                            If dummy.Length > 0 Then
                                segtempsr("label") = dummy
                                segtempsr("temp") = CSng(PnWModel.clspnwmodel.GetPnWOpt("loading7", "temp", "0"))
                            Else

                            End If
                        End If
                    End If
                    segtempsr("strsection") = SegmentID
                    Dt_seg_temps.Rows.Add(segtempsr)
                    Continue For
Gowhere:            Exit For

                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Friend Sub HtsSetup()
        Try
            Dim SegPts As DataRow()
            Dim BarepoleDt As DataRow()
            Dim pole As DataRow
            Dim id, seg As String
            Dim ht, Lht As Single
            Dim barepoleht As Single ' profpole ht
            Dim hts As New Collection
            With Me
                Lht = 100
                SegPts = dt_seg_attpt.Select("strsection='" & StrainSection & "'")
                For Each Pole In SegPts
                    id = Pole("id")
                    seg = StrainSection
                    ht = 1000

                    BarepoleDt = dt_profpoles.Select("id='" & id & "'")
                    barepoleht = BarepoleDt(0)("heightag")
                    Pole.BeginEdit()
                    If (_OptBelow0) Then
                        ' Prefixing "0" lets an empty box convert to 0 instead of failing. It
                        ' keeps the value otherwise ("0" & "1.5" is 1.5). For example, a 12.0 pole
                        ' with 1.5 below gives 10.5.
                        Pole("attht") = Math.Round(barepoleht - Convert.ToSingle("0" & _txtOptBelow0), 2)
                    ElseIf _OptBelow1 Then ' strainsection - use the height from the other seg hts table if it exists
                        ' Sorting by attht means the lowest height used by any other section on
                        ' this pole is taken as the reference.
                        BarepoleDt = dt_seg_attpt.Select("id='" & id & "' and strsection <> '" & seg & "'", "attht")
                        If BarepoleDt.Count > 0 Then
                            ht = BarepoleDt(0)("attht")
                            Pole("attht") = Math.Round(ht - CSng(_txtOptBelow1), 2)
                        Else
                            ' When no other section uses this pole, the fallback is the bare pole
                            ' height minus the third offset.
                            Pole("attht") = Math.Round(barepoleht - CSng(_txtOptBelow3), 2)
                        End If
                    ElseIf _OptBelow2 Then ' an entry 
                        Pole("attht") = Math.Round(CSng(_txtOptBelow2), 2)
                    ElseIf _OptBelow4 Then
                        ' This option only fills blank heights and leaves heights already entered
                        ' as they are.
                        If (IsDBNull(Pole("attht")) OrElse Pole("attht").ToString.Length = 0) Then
                            Pole("attht") = Math.Round(barepoleht - CSng("0" & _txtOptBelow0), 2)
                        Else

                        End If
                    Else

                    End If
                    Pole.EndEdit()

                Next

            End With
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Friend Sub SaveCurrentSegmentDetails()
        Try
            Dim segr As DataRow
            Dim segrs As DataRow() = dt_segments.Select("strainsect='" & StrainSection & "'") 'see if we already have a record of this segment in dt_segments
            If segrs.Count > 0 Then
                segr = segrs(0)

            Else 'no record of it - create a new row in dt_segments
                segr = dt_segments.NewRow
                segr("strainsect") = StrainSection
                dt_segments.Rows.Add(segr)
            End If 'was there a row in dt_segments - we may not have saved it yet

            segr("conductor") = Conductor
            segr("TensionUnits") = TensionType
            segr("tension") = Tension
            segr("numconds") = NumConds
            segr("new") = IsNew
            segr("suspension") = IsSuspension
            segr("mestype") = Mestype
            ' AcceptChanges leaves this row Unchanged in the DataSet, so its edits do not show as
            ' pending changes.
            segr.AcceptChanges()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Friend Sub UpdateTablesWithNewSegID(CurrentSegID As String, newSegmentID As String)
        Try
            Dim rws As DataRow()
            ' Both child tables are keyed by strsection, so both must be renamed for the section's
            ' points and temperatures to follow it.
            For Each tab As DataTable In New DataTable() {dt_seg_attpt, Dt_seg_temps}
                rws = tab.Select("strsection='" & CurrentSegID & "'")
                For Each rw In rws
                    rw.BeginEdit()
                    rw("strsection") = newSegmentID
                    rw.EndEdit()
                Next

            Next
            ' The temps view is re-filtered to the new ID, otherwise it would show the old, now
            ' empty, ID.
            DvTemps.RowFilter = "strsection='" & newSegmentID & "'"

            If Not UsingStressStrainModule Then Exit Sub ' following is for UScontrols
            If SegXML.Contains("segment_" & CurrentSegID) Then
                Dim XMLr As New XMLfilecontents
                XMLr.ID = "segment_" & newSegmentID
                XMLr.filecontents = SegXML("segment_" & CurrentSegID).filecontents
                ' The new key is added before the old one is removed. If the new key is already
                ' present, Collection.Add throws, the old entry stays, and the message box reports
                ' it.
                SegXML.Add(XMLr, XMLr.ID)
                SegXML.Remove("segment_" & CurrentSegID)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Friend Sub DeleteCurrentSegmentAttptsTemps()
        ' get rid of any attpts and temps for the current segment
        Try

            Dim rws As DataRow() = dt_seg_attpt.Select("strsection='" & StrainSection & "'")
            For Each Afeature In rws
                dt_seg_attpt.Rows.Remove(Afeature)
            Next

            rws = Dt_seg_temps.Select("strsection='" & StrainSection & "'")
            For Each Tr In rws
                Dt_seg_temps.Rows.Remove(Tr)
            Next

            ' Constraints are detached from the deleted section by blanking their segment, not
            ' deleted, so they can be applied elsewhere.
            rws = dt_constr.Select("segment='" & StrainSection & "'") 'reset the constraints, if any, to apply to this segment 
            For Each R2 In rws
                R2("segment") = ""
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Friend Function GetNewSegmentID() As String
        'return a unique segment ID for a new segment
        Dim segrs As DataRow()
        Do
            ' The counter is probed upward until no segment has the name. For example, with 3 rows
            ' and SS4 already used, SS4 is skipped and SS5 is returned.
            IsegCnt += 1
            segrs = dt_segments.Select("strainsect='SS" & IsegCnt.ToString & "'")
        Loop Until segrs.Count = 0
        Return "SS" & IsegCnt.ToString
    End Function

    Friend Function GetnewMES(tTab As Object) As Single

        Try
            Dim tab As DataTable
            If TypeOf tTab Is DataView Then
                ' ToTable keeps the view's filter and sort, so the spans follow the view's row
                ' order.
                tab = tTab.totable
            Else
                tab = tTab
            End If

            'now calculate the new mes
            Const maxpoles As Short = 500
            ' This holds at most 501 spans, and it is trimmed to the count actually filled before
            ' CalcMES.
            Dim spans(maxpoles) As Single
            Dim row2 As DataRow
            Dim id1, id2 As String
            Dim pt1, pt2 As Structures.modStructures.XY
            Dim rws() As DataRow
            Dim i As Short = 0
            Dim j As Short
            ' Row 0 only serves as the start of the first span. Each later included row is paired
            ' with the nearest earlier included row, so excluded poles are bridged by one longer
            ' span.
            For j = 1 To tab.Rows.Count - 1
                row2 = tab.Rows(j)
                If row2("include") Then
                    id1 = row2("id")
                    Dim k As Short = 0
                    ' This walks back past the excluded rows to the previous included row.
                    Do
                        k += 1
                    Loop Until ((j - k) <= 0) OrElse tab.Rows((j - k))("include")
                    id2 = tab.Rows(j - k)("id")
                    ' now calc the distance between polei and poleii
                    ' polei = the one selected in the list above
                    ' poleii is the previous one in the list that has a check in the 'include' box

                    rws = dt_profpoles.Select("id='" & id1 & "'") 'Current_Pole polei located, now do poleii
                    pt1.X = rws(0)("easting")
                    pt1.Y = rws(0)("northing")
                    rws = dt_profpoles.Select("id='" & id2 & "'")
                    pt2.X = rws(0)("easting")
                    pt2.Y = rws(0)("northing")
                    ' This is the plan distance from easting and northing, not the chainage
                    ' difference. For example, (0,0) to (30,40) gives 50.
                    spans(i) = Math.Sqrt(((pt1.X - pt2.X) ^ 2) + ((pt1.Y - pt2.Y) ^ 2)) 'calculate dist from prev pole
                    i += 1
                End If
            Next
            ReDim Preserve spans(i - 1)
            Return ApiModel.CalcMES(spans)

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try

    End Function
End Class
