' Keeps a profile's strain-section segments consistent across three DataTables: dt_segments holds
' one row per segment under "strainsect", and dt_seg_attpt (per-pole attachment rows) and
' Dt_seg_temps (per-condition rows) link to it through "strsection". The add, copy, split,
' combine, rename and remove routines each have to touch those tables together so no child rows
' are left pointing at a missing or renamed segment. Segment IDs come from two generators: "SS<n>"
' for brand-new segments and "<base>_copy<n>" for duplicates. Two helpers read the tables without
' changing them: one builds a per-pole CCT load table, and one flags uneven adjacent spans.
Imports PnWModel
Imports PNWCommon

Public Module modSegmentStuff
    ''' <summary>
    ''' Backing storage for the DefAttHt tuple property: Item1 of the tuple is kept here.
    ''' </summary>
    Friend DefAttHtType As Short
    ''' <summary>
    ''' Backing storage for Item2 of the DefAttHt tuple.
    ''' </summary>
    Friend DefAttHeight As Single
    Public DefAttHt2 As Single ' for the higher end (can slope)
    Public CurrentSegmentID As String
    ''' <summary>
    ''' Lives for the whole session and only ever grows, so GetNewSegmentID() starts each search
    ''' after the last number it handed out instead of rescanning from SS1.
    ''' </summary>
    Private iSegCnt As Short = 0

    ''' <summary>
    ''' Packs the two default-attachment fields into one tuple; the setter writes both fields from
    ''' the incoming tuple.
    ''' </summary>
    Public Property DefAttHt As (Short, Single)
        Get
            Return (DefAttHtType, DefAttHeight)
        End Get
        Set(value As (Short, Single))
            If Not IsNothing(value.Item1) Then
                DefAttHtType = value.Item1
            End If
            DefAttHeight = value.Item2
        End Set
    End Property

    ''' <summary>
    ''' Moves every attachment-point and temperature row from one segment ID to another; the
    ''' dt_segments row itself is not renamed here.
    ''' </summary>
    Public Sub UpdateTablesWithNewSegID(CurrentSegID As String, newSegmentID As String)
        Try
            Dim TableArray() As DataTable = {dt_seg_attpt, Dt_seg_temps}
            Dim ds() As DataRow
            For Each DT As DataTable In TableArray
                ' Select returns an array snapshot, so rewriting strsection inside the loop does
                ' not disturb the rows still to be visited.
                ds = DT.Select("strsection='" & CurrentSegID & "'")
                For Each dd As DataRow In ds
                    dd.BeginEdit()
                    dd("strsection") = newSegmentID
                    dd.EndEdit()
                Next
            Next
            ' In stress-strain mode the stored XML is re-keyed too: a copy is added under the new
            ' key before the old key is removed, so the contents are never out of the collection.
            If clspnwmodel.StressStrain Then
                If SegXML.Contains("segment_" & CurrentSegID) Then
                    'if xml file exists, rename to match new segment id
                    Dim SegXMLStruct As New PNWCommon.modVarious.XMLfilecontents
                    SegXMLStruct.ID = "segment_" & newSegmentID
                    SegXMLStruct.filecontents = SegXML("segment_" & CurrentSegID).filecontents
                    SegXML.Add(SegXMLStruct)
                    SegXML.Remove("segment_" & CurrentSegID)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The ID is generated and the child rows are created before the segment row joins dt_segments;
    ''' on any exception the caller gets Nothing and may be left with orphan child rows.
    ''' </summary>
    Public Function SegmentAddNew() As String
        ' Adds a new segment row and attach pt rows
        ' returns the new segment id
        Try
            Dim dr As DataRow
            Dim sNewSegID As String
            dr = dt_segments.NewRow

            sNewSegID = GetNewSegmentID()
            dr("strainsect") = sNewSegID
            NewSegmentDefaults(dr)
            NewSegAttPts(sNewSegID)
            NewSegTemps(sNewSegID)

            dt_segments.Rows.Add(dr)
            Return sNewSegID
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates up to four temperature rows for segment ss, and only the first is marked included;
    ''' itemp is shared across iterations so that in stress-strain mode each row takes a different
    ''' loading.
    ''' </summary>
    Private Sub NewSegTemps(ss As String)
        Try
            Dim dr As DataRow
            Dim condition As String
            Dim TempVal As Single
            Dim iColor As Integer
            Dim itemp As Short = 0
            Dim i As Short
            Dim loadnamestring As String

            For i = 1 To 4
                ' Once stress-strain scanning has reached loading7, itemp is 7 and every remaining
                ' iteration is skipped.
                If itemp < 7 Then
                    TempVal = clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & i.ToString, 0!)
                    iColor = clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & i.ToString, 0)

                    dr = Dt_seg_temps.NewRow
                    If i = 1 Then
                        dr("include") = True
                    Else
                        dr("include") = False
                    End If
                    If Not clspnwmodel.StressStrain Then
                        condition = clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & i.ToString, "")
                    Else
                        ' get the next loading name (unless it is already the last loading)
                        Do
                            ' Skips unnamed loadings. Example: only loading1 and loading3 are
                            ' named, so row 1 gets loading1 (itemp=1) and row 2 gets loading3
                            ' (itemp=3); row 3 scans 4 to 7, finds nothing and leaves the loop.
                            itemp += 1
                            loadnamestring = clspnwmodel.GetPnWOpt("loading" & itemp.ToString, "name", "")
                        Loop Until loadnamestring.Length > 0 Or itemp = 7
                        If loadnamestring.Length = 0 Then
                            'there are no more loadings - just exit
                            Exit For
                        Else
                            condition = loadnamestring
                        End If
                    End If
                    ' The colour still comes from the profilerccttemp colour setting in both
                    ' modes; in stress-strain mode the temp column is never set here.
                    dr("colour") = iColor
                    dr("label") = condition
                    If Not clspnwmodel.StressStrain Then
                        ' only do aerial and blanket temps if not stress strain
                        dr("temp") = TempVal
                        ' In the non-stress-strain case row 4 is overridden by the loading7 name
                        ' and temperature, but only when loading7 has a name.
                        If i = 4 Then 'tempvals 4 and 7 are the same: 4 is for the uplifts, and 7 is the loadstress
                            loadnamestring = clspnwmodel.GetPnWOpt("loading7", "name", "")
                            If loadnamestring.Length > 0 Then
                                dr("label") = loadnamestring
                                dr("temp") = clspnwmodel.GetPnWOpt("loading7", "temp", 0!)
                            Else
                            End If
                        End If
                    End If
                    dr("strsection") = ss
                    Dt_seg_temps.Rows.Add(dr)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the new segment one included attachment row per pole currently in dt_profpoles, each
    ''' with the height returned by GetNewAttHt for that pole.
    ''' </summary>
    Private Sub NewSegAttPts(ss As String)
        ' add attachment point rows
        Try
            Dim dr0 As DataRow, dr1 As DataRow
            For Each dr0 In dt_profpoles.Rows
                dr1 = dt_seg_attpt.NewRow
                dr1("strsection") = ss
                dr1("include") = True
                dr1("id") = dr0("id")
                dr1("attht") = PoleStuffMore.GetNewAttHt(dr0("id"), Nothing)
                ' need the dropdown and comboboxes to initially be inactive
                dr1("useconstr") = False
                dt_seg_attpt.Rows.Add(dr1)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the remaining segment columns from stored options; the row has not yet been added to
    ''' dt_segments when this runs.
    ''' </summary>
    Private Sub NewSegmentDefaults(ByRef _dr As DataRow)
        ' set the new segment defaults
        ' they are not anymore have been entered from the "Enter Profile Data" form
        Try
            _dr("mestype") = -2
            _dr("tensionunits") = clspnwmodel.GetPnWOpt("sagten", "tensiontype", "%CBL")
            _dr("tension") = clspnwmodel.GetPnWOpt("sagten", "deftension", 10)
            _dr("conductor") = clspnwmodel.GetPnWOpt("misc", "defcond", "")
            _dr("numconds") = clspnwmodel.GetPnWOpt("tiploads", "numconds", 3)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Counts upward from the persistent counter until "SS&lt;n&gt;" is unused. Example: the
    ''' counter is 0 and SS1 and SS2 exist, so the loop tries SS1 and SS2, returns SS3 and leaves
    ''' the counter at 3. CShort throws on passing 32767.
    ''' </summary>
    Private Function GetNewSegmentID() As String
        ' find a new strainsect (segment)
        Dim drs() As DataRow
        Do
            iSegCnt = CShort(iSegCnt + 1)
            drs = dt_segments.Select("strainsect='SS" & iSegCnt.ToString & "'")
        Loop Until drs.Count = 0
        Return "SS" & iSegCnt.ToString
    End Function

    ''' <summary>
    ''' Builds a copy name from an existing ID. "SS3" becomes "SS3_copy1", "SS3_copy1" becomes
    ''' "SS3_copy2", and a non-numeric suffix such as "SS3_copyA" becomes "SS3_copyA_copy2". The
    ''' name is not checked against the table here, and Nothing is returned after an exception.
    ''' </summary>
    Public Function GetNewSegmentID(sSeg As String) As String
        ' find a new strainsect (segment)
        Dim newSegNum As Short
        Try
            If sSeg.Contains("_copy") Then
                ' CompareMethod.Text makes the split case-insensitive, while the Contains test
                ' above is case-sensitive.
                Dim ss() As String = Split(sSeg, "_copy", -1, CompareMethod.Text)
                Dim baseSegID As String = ss(0)
                Dim prevSegNumString As String = ss(1).Replace("_copy", "")
                If Short.TryParse(prevSegNumString, newSegNum) Then
                    newSegNum = CShort(newSegNum + 1)
                    Return baseSegID & "_copy" & newSegNum.ToString
                Else
                    Return sSeg & "_copy2"
                End If
            Else
                ' if not found, then it's the base segment name - add "_copy1"
                Return sSeg & "_copy1"
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Duplicates a segment together with all of its attachment and temperature rows under a fresh
    ''' copy ID, and returns that ID, or Nothing after an exception.
    ''' </summary>
    Public Function CopyCurrentSeg(CurrentSeg As DataRowView) As String
        'add a new segment based on currently selected drop down value
        'return the new segment name
        Try
            Dim drCurSeg As DataRow = CurrentSeg.Row
            Dim drNewSeg As DataRow
            Dim CurrentSegID As String
            Dim NewSegID As String
            Dim drAttpt As DataRow
            Dim dsTemps() As DataRow

            drNewSeg = dt_segments.NewRow
            drNewSeg.ItemArray = drCurSeg.ItemArray.Clone
            CurrentSegID = drNewSeg("strainsect")
            NewSegID = GetNewSegmentID(CurrentSegID)
            ' Repeats until the name is free. Example: SS3_copy1 already exists, so the loop moves
            ' on to SS3_copy2.
            Do While dt_segments.Select("strainsect='" & NewSegID & "'").Length > 0
                NewSegID = GetNewSegmentID(NewSegID)
            Loop
            drNewSeg("strainsect") = NewSegID

            dt_segments.Rows.Add(drNewSeg)

            Dim dsAttpts() As DataRow = dt_seg_attpt.Select("strsection='" & CurrentSegID & "'")
            For Each dr As DataRow In dsAttpts
                drAttpt = dt_seg_attpt.NewRow
                ' ItemArray is copied and then strsection is retargeted, so each copied row keeps
                ' all its other values, such as include, attht and label.
                drAttpt.ItemArray = dr.ItemArray.Clone
                drAttpt.BeginEdit()
                drAttpt("strsection") = NewSegID
                drAttpt.EndEdit()
                dt_seg_attpt.Rows.Add(drAttpt)
            Next

            dsTemps = Dt_seg_temps.Select("strsection='" & CurrentSegID & "'")
            For Each dr As DataRow In dsTemps
                drAttpt = Dt_seg_temps.NewRow
                drAttpt.ItemArray = dr.ItemArray.Clone
                drAttpt.BeginEdit()
                drAttpt("strsection") = NewSegID
                drAttpt.EndEdit()
                Dt_seg_temps.Rows.Add(drAttpt)
            Next
            Return NewSegID
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Splits one segment into two that share the chosen pole. Example: with included poles P1 to
    ''' P5 in chain order and P3 chosen, the original keeps P1 to P3 and the copy keeps P3 to P5.
    ''' </summary>
    Public Sub SplitSegment(CurrentSeg As DataRowView)
        'split the current segment at the selected pole

        Dim SplitPole As String = ""
        Try
            Dim drCurSeg As DataRow = CurrentSeg.Row
            Dim CurrentSegID As String
            CurrentSegID = drCurSeg("strainsect")

            'first get the pole to split at
            Dim ds() As DataRow
            Dim i As Short, ii As Short
            Dim poleslist As New List(Of String)
            'get a list of poles in this segment (from dt_seg_attpt)
            ds = dt_seg_attpt.Select("strsection='" & CurrentSegID & "' AND include", "chain")
            For Each dr As DataRow In ds
                poleslist.Add(dr("id"))
            Next

            Dim PoleSelectFrm As New SelectPole.frmPoleList(poleslist)

            PoleSelectFrm.ShowDialog()
            If PoleSelectFrm.Selection <> "" Then
                SplitPole = PoleSelectFrm.Selection

                ' now copy the segment
                Dim NewSegID As String
                ' The copy is made first, so both segments start with the same full set of rows
                ' before each one is trimmed from opposite ends.
                NewSegID = CopyCurrentSeg(CurrentSeg)
                If NewSegID Is Nothing Then Exit Sub

                'now make sure they both have the poles in common and split at the selected pole
                ds = dt_seg_attpt.Select("strsection='" & CurrentSegID & "'", "chain")
                Dim iRowCnt As Short = CShort(ds.Count - 1)
                For i = 0 To iRowCnt
                    If ds(i)("id") = SplitPole Then
                        ' now start at the end of the ds and remove rows until the selected pole row is reached
                        For ii = CShort(ds.Count - 1) To CShort(i + 1) Step -1
                            ' Delete on a row added this session removes it outright; on an
                            ' existing row it marks the row Deleted, and later Select calls no
                            ' longer return it.
                            ds(ii).Delete()
                        Next
                        Exit For
                    End If
                Next
                ' The copy drops the rows before the split pole, so the shared pole stays in both
                ' segments.
                ds = dt_seg_attpt.Select("strsection='" & NewSegID & "'", "chain")
                For i = 0 To CShort(ds.Count - 1)
                    If ds(i)("id") = SplitPole Then
                        'now remove all rows before the selected pole
                        For ii = CShort(i - 1) To 0 Step -1
                            ds(ii).Delete()
                        Next
                        Exit For
                    End If
                Next
            End If
            PoleSelectFrm = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the current segment with a neighbour that shares an end pole at the same attachment
    ''' height and has the same conductor and tension. The partner's dt_segments row and temperature
    ''' rows are removed, and its attachment rows are handed over to the current segment.
    ''' </summary>
    Public Sub CombineSegments(CurrentSeg As DataRowView)
        'remove a segment
        'need to check if there is another segment with the same sag tension that can be combined
        Dim ds() As DataRow
        Dim FirstPole As String
        Dim FirstPoleAttPt As Single
        Dim LastPole As String
        Dim LastPoleAttPt As Single
        Try
            Dim drCurSeg As DataRow = CurrentSeg.Row
            Dim CurrentSegID As String
            CurrentSegID = drCurSeg("strainsect")
            ds = dt_seg_attpt.Select("strsection='" & CurrentSegID & "'", "Chain")
            ' Ends are taken by chain order; a segment with no attachment rows makes ds(0) throw,
            ' and the message box is shown instead.
            FirstPole = ds(0)("id")
            FirstPoleAttPt = ds(0)("attht")
            LastPole = ds(ds.Length - 1)("id")
            LastPoleAttPt = ds(ds.Length - 1)("attht")
            ' find poles with the same IDs as the first or last pole in the current segment with the selected attachment point height
            ds = dt_seg_attpt.Select("strsection<>'" & CurrentSegID & "' AND ((attht=" & FirstPoleAttPt.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND id='" & FirstPole & "') OR (attht=" & LastPoleAttPt.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND id='" & LastPole & "'))")
            Dim PartnerSegsList As New List(Of String)
            If ds.Count > 0 Then
                Dim sSag, sTension As String
                Dim drAttPts() As DataRow
                For Each dr As DataRow In ds
                    sSag = dr("strsection")
                    drAttPts = dt_segments.Select("strainsect='" & sSag & "'")
                    sTension = drAttPts(0)("conductor")
                    ' Conductor and tension are compared through string conversion; a segment that
                    ' matches at both ends appears twice in the list.
                    If sTension = drCurSeg("conductor") Then
                        sTension = drAttPts(0)("tension")
                        If sTension = drCurSeg("tension") Then
                            PartnerSegsList.Add(sSag)
                        End If
                    End If
                Next
            End If
            Dim SelectSegFrm As New SelectPole.frmPoleList(PartnerSegsList)
            Dim OtherSegment As String
            SelectSegFrm.Title = "Select a Segment"
            SelectSegFrm.ShowDialog()
            If SelectSegFrm.Selection <> "" Then
                OtherSegment = SelectSegFrm.Selection
                ds = dt_seg_attpt.Select("strsection='" & OtherSegment & "'", "chain")
                Dim drs() As DataRow, dr As DataRow

                'remove right most attpt from 2nd segment
                drs = dt_seg_attpt.Select("strsection='" & CurrentSegID & "' AND id='" & ds(0)("id") & "'")
                If drs.Count > 0 Then
                    dt_seg_attpt.Rows.Remove(drs(0))
                Else
                    'remove the right most attpt from the 1st segment
                    drs = dt_seg_attpt.Select("strsection='" & CurrentSegID & "' AND id='" & ds(ds.Count - 1)("id") & "'")
                    dt_seg_attpt.Rows.Remove(drs(0))
                End If
                'Now remove the other segment (can call the normal remove segment function)
                RemoveSegment(OtherSegment)
                'and fix the dt_seg_attpt strsection
                For Each dr In dt_seg_attpt.Rows
                    ' Rows marked Deleted, for example by SplitSegment, are skipped because
                    ' reading their fields would throw.
                    If dr.RowState <> DataRowState.Deleted AndAlso dr("strsection") = OtherSegment Then
                        dr.BeginEdit()
                        dr("strsection") = CurrentSegID
                        dr.EndEdit()
                    End If
                Next

                drs = Dt_seg_temps.Select("strsection='" & OtherSegment & "'")
                For Each dr In drs
                    Dt_seg_temps.Rows.Remove(dr)
                Next
            End If

            SelectSegFrm = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Public Sub RemoveSegment(SegmentID As String)
        'remove the seg record from the database

        Try
            ' Removes only the first dt_segments row with this ID; child rows in the other tables
            ' are left alone.
            For Each r In dt_segments.Rows
                If r.item("strainsect") = SegmentID Then
                    'remove the seg record
                    dt_segments.Rows.Remove(CType(r, DataRow))
                    ' Exit For is required because the loop cannot continue enumerating the
                    ' collection after it has been modified.
                    Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passing a row that is not in dt_segments makes Rows.Remove throw, and that is reported
    ''' through the message box.
    ''' </summary>
    Public Sub RemoveSegment(DataRow0 As DataRow)
        'remove the seg record from the database
        Try
            dt_segments.Rows.Remove(DataRow0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the dt_cctloads table with cct loads for when both spans are at the tempval
    ''' </summary>
    ''' <param name="ThisPole">Pole ID that this CCT load applies to</param>
    Public Function CreateCCTLoadsTable(ThisPole As String) As DataTable
        Try
            ' Columns are added by name only, so every column has type String and the values are
            ' stored as text.
            Dim dt1 As DataTable = New DataTable
            dt1.TableName = "cctloads"
            With dt1.Columns
                .Add("Segment")
                .Add("L or R")
                .Add("value")
                .Add("ht")
            End With

            Dim drow As DataRow
            drow = Nothing

            For Each cctrec In CCTsegs
                ' Only records with SameTempAsUplift are used. A pole matching LPole gets a
                ' "Right" row with VtL and Latt, and a pole matching RPole gets a "Left" row with
                ' VtR and Ratt; because of ElseIf, a record matching both produces only the first.
                If CBool(cctrec.SameTempAsUplift AndAlso cctrec.LPole = ThisPole) Then
                    drow = dt1.NewRow
                    drow("segment") = cctrec.Segment
                    drow("L or R") = "Right"
                    drow("value") = Math.Round(cctrec.VtL, 3)
                    drow("ht") = cctrec.Latt
                    dt1.Rows.Add(drow)
                ElseIf CBool(cctrec.SameTempAsUplift AndAlso cctrec.RPole = ThisPole) Then
                    drow = dt1.NewRow
                    drow("segment") = cctrec.Segment
                    drow("L or R") = "Left"
                    drow("value") = Math.Round(cctrec.VtR, 3)
                    drow("ht") = cctrec.Ratt
                    dt1.Rows.Add(drow)
                End If
            Next
            Return dt1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Walks included poles in chain order and compares each pair of adjacent spans. Example: with
    ''' a ratio of 2 and spans of 50 and 120, 120 &gt; 100, so the middle pole is returned with 2.4.
    ''' Fewer than three poles or an empty ID gives an empty list, and an exception gives Nothing.
    ''' </summary>
    Public Function CheckSegmentForUnevenSpans(StrSection As String) As List(Of (SpanID As String, Ratio As Single))
        Try
            Dim dsList As New List(Of (String, Single))
            Dim dt As New List(Of DataRow)
            Dim LeftSpan As Single, RightSpan As Single, minspan As Single, MaxSpan As Single
            ' The threshold is read from the "unevenratio" option under "profiler", with 2.0
            ' passed as the fallback.
            Dim UnEvenRatio As Single = clspnwmodel.GetPnWOpt("profiler", "unevenratio", 2.0!)
            If StrSection <> "" Then
                dt = (From record In dt_seg_attpt Where record.Field(Of String)("strsection") = StrSection And record.Field(Of Boolean)("include") Order By record.Field(Of Single)("chain") Select record).ToList()
                If dt.Count > 2 Then
                    For i As Short = 0 To CShort(dt.Count - 3)
                        LeftSpan = modCommonStuff.ProfileCommon.GetSpanLen(dt(i)("Id"), dt(i + 1)("id"), False)
                        RightSpan = modCommonStuff.ProfileCommon.GetSpanLen(dt(i + 1)("Id"), dt(i + 2)("id"), False)
                        minspan = Math.Min(LeftSpan, RightSpan)
                        MaxSpan = Math.Max(LeftSpan, RightSpan)
                        ' A zero-length span next to a non-zero one passes this test, and its
                        ' Single ratio becomes Infinity.
                        If MaxSpan > minspan * UnEvenRatio Then
                            dsList.Add((dt(i + 1)("Id"), MaxSpan / minspan))
                        End If
                    Next
                Else
                    'not enough poles
                End If
            Else
                'No current segment!!
            End If
            Return dsList
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

End Module
