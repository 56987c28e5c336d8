' Draws a strain section's conductor profile span by span at each included temperature. A derived
' class sets dr_a_segment, StrainSection and UpliftTemperature, then calls DrawIfAValidSegment.
' That method gathers the section's included attachment points and temperatures, resolves the MES
' and standard tension, and walks every span, drawing one CCTDetails per temperature and, in
' construction mode, per construction attachment. Span state sits in private fields that
' GetHeights, GetMES and UpdatePoleDetails fill before the sag and drawing calls read them, so
' their order matters. Once JustDrawing clears, LoadInCCTInfo appends minimum clearances to entity
' annotations on a background worker.
Option Explicit On
Imports clsProfileCommon
Imports Structures
Imports ProfileDataCalcs
Imports PNWCommon
Imports PnWModel

Partial Public MustInherit Class DrawSegments
    ''' <summary>
    ''' Index of the current span's right end in drAttpts; the span runs from drAttpts(SpanPtr - 1)
    ''' to drAttpts(SpanPtr), and GetHeights reads it directly rather than taking a parameter.
    ''' </summary>
    Private SpanPtr As Short
    Private SpanCount As Short
    ''' <summary>
    ''' Count of drTemps entries, kept equal to its length after AddUpliftTemperature appends a row,
    ''' and used as the loop bound over temperatures.
    ''' </summary>
    Private tempcnt As Short
    ''' <summary>
    ''' sMES holds the section MES, where -1 means each span uses its own length; stdten is the
    ''' tension resolved by WorkOutStdTension for the section's conductor.
    ''' </summary>
    Private sMES, spLen, stdten As Single
    Private ConductorCode As String
    ''' <summary>
    ''' Attachment heights above ground, ground levels and chainages for the current span's left and
    ''' right poles, all refreshed by GetHeights each span.
    ''' </summary>
    Private lAtt, rAtt, lPolegnd, rPolegnd, lPolech, rPolech As Single
    Private ShowUplCCT As Boolean = False
    Private MEStouse As Single
    Private drAttpts() As DataRow
    Private LeftPole, RightPole As String
    Private drTemps() As DataRow
    Private UsesConstru As Boolean
    Protected dr_a_segment As DataRow
    Protected stdtemp, UpliftTemperature As Single
    Protected StrainSection As String
    Private _SectToDraw As String = ""
    Property SectToDraw As String
        Get
            Return _SectToDraw
        End Get
        Set(value As String)
            _SectToDraw = value
        End Set
    End Property
    Private _TrialChainage As Single
    Property TrialChainage As Single
        Get
            Return _TrialChainage
        End Get
        Set(value As Single)
            _TrialChainage = value
        End Set
    End Property
    ''' <summary>
    ''' Reads dr_a_segment, StrainSection and UpliftTemperature, so the caller must set them first;
    ''' each step below feeds fields used by the later ones.
    ''' </summary>
    Protected Sub DrawIfAValidSegment()
        Try
            ' Segments with zero or negative tension are skipped entirely, with no message.
            If dr_a_segment.Item("tension") > 0 Then
                drAttpts = dt_seg_attpt.[Select]("strsection='" & StrainSection & "'", "chain")
                RemoveIfIncludeFalse()
                ' N included attachment points give N - 1 spans; with one or none the span loop
                ' does not run.
                SpanCount = CShort(drAttpts.Count - 1)
                drTemps = Dt_seg_temps.[Select]("strsection='" & StrainSection & "'")
                tempcnt = CShort(drTemps.Count)
                ' Must come after tempcnt is set, since the check loops to tempcnt;
                ' AddUpliftTemperature then depends on the flag it returns.
                ShowUplCCT = CheckForShowUpliftCCT()
                AddUpliftTemperature()
                ConductorCode = CStr(dr_a_segment.Item("conductor"))
                ' An unknown conductor skips only this segment, because MES, tension and sag all
                ' need its parameters.
                If CondsDB.Contains(ConductorCode) Then
                    WorkOutMES()
                    WorkOutStdTension()
                    SetFlagForConstructions()
                    RunThroughEachSpan()
                Else
                    Dim s As String = ConductorCode & " is not in the database. Segment will be skipped"
                    MsgBox(s, MsgBoxStyle.Information, "Draw circuits")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub RunThroughEachSpan()
        Dim VertDiff As Single
        Try
            For SpanPtr = 1 To SpanCount
                LeftPole = CStr(drAttpts(SpanPtr - 1).Item("id"))
                RightPole = CStr(drAttpts(SpanPtr).Item("id"))
                ' Span length comes from the pole pair rather than from the chainage difference
                ' read in GetHeights.
                spLen = ProfileCommon.GetSpanLen(LeftPole, RightPole, False)
                GetMES()
                GetHeights()
                ' The left pole is annotated on every span and the right pole only on the last, so
                ' each pole in the section gets exactly one line.
                UpdatePoleDetails(LeftPole)
                If SpanPtr = SpanCount Then UpdatePoleDetails(RightPole, True)
                If UsesConstru Then
                    DrawCCTonConstructions()
                Else
                    ' Difference of absolute attachment levels, for example ground 100 plus 10 on
                    ' the left and ground 95 plus 12 on the right gives 110 - 107 = 3.
                    VertDiff = lPolegnd + lAtt - (rPolegnd + rAtt)
                    OneSpanAllTemps(CStr(lAtt), CStr(rAtt), VertDiff, 0, 0)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub UpdatePoleDetails(aPoleID As String, Optional RightPole As Boolean = False)
        Try
            Dim Pole As PoleDetails = Nothing
            Dim Vals As String = ""
            If PolesDet.Contains(aPoleID) Then
                ' The entry is copied, removed and re-added under the same pole ID, because items
                ' in this keyed collection are replaced rather than edited in place.
                Pole = CType(PolesDet.Item(aPoleID), PoleDetails).Copy
                PolesDet.Remove(aPoleID)
            End If
            Vals = Pole.Details
            Dim AttPtLevel As Single = 0
            If RightPole Then AttPtLevel = rAtt Else AttPtLevel = lAtt
            ' Appends a line such as "section @ 12.3" per strain section attached, so a pole
            ' shared by several sections lists each one.
            Vals &= vbCrLf & StrainSection & " @ " & AttPtLevel.ToString("0.0")
            Pole.Details = Vals
            PolesDet.Add(Pole, aPoleID)
            ' The entity's annotation in collEnt is keyed by its drawing handle and is replaced
            ' with the updated text.
            Dim hnde As Integer = CInt(_GUI.GetEntbyID(Pole.EntityID))
            collEnt.Remove(hnde)
            collEnt.Add(hnde, Vals)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub GetHeights()
        Try
            lPolech = CSng(drAttpts(SpanPtr - 1).Item("chain"))
            ' Ground levels come from the ground profile at each pole's chainage and are added to
            ' the attachment heights to get absolute levels.
            lPolegnd = GroundLine.GroundHeightAtChainage(lPolech)
            rPolech = CSng(drAttpts(SpanPtr).Item("chain"))
            rPolegnd = GroundLine.GroundHeightAtChainage(rPolech)
            lAtt = CSng(drAttpts(SpanPtr - 1).Item("attht"))
            rAtt = CSng(drAttpts(SpanPtr).Item("attht"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub GetMES()
        Try
            ' A negative sMES (the -1 case) makes the span's own length the MES, so each span uses
            ' a different value.
            If sMES < 0 Then
                MEStouse = spLen
            Else
                MEStouse = sMES
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub SetFlagForConstructions()
        Try
            ' With no attachment points the flag is cleared and nothing else is read.
            If drAttpts.Count = 0 Then UsesConstru = False : Exit Sub

            'if the flag for using construction is set on the first attachment point
            If Not IsDBNull(drAttpts(0).Item("useconstr")) AndAlso CBool(drAttpts(0).Item("useconstr")) Then
                UsesConstru = True
            Else
                UsesConstru = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub WorkOutStdTension()
        Try
            ' Units are lower-cased before matching; an unmatched unit leaves stdten at whatever
            ' the previous segment set.
            Select Case CStr(dr_a_segment.Item("Tensionunits").tolower)
                Case "%cbl"
                    Dim cp As CondParameters = CType(CondsDB.Item(ConductorCode), CondParameters)
                    ' Percentage of the conductor's CBL, for example 20 with a CBL of 50 gives 10.
                    stdten = CSng(dr_a_segment("tension") / 100 * cp.CBL)
                Case "tension"
                    stdten = CSng(dr_a_segment("tension"))
                Case "table"
                    stdten = clspnwmodel.TabletokN(CStr(dr_a_segment("tension")), ConductorCode)
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub WorkOutMES()
        Try
            ' -2 takes the section MES from GetSegmentMES, -1 flags per-span MES, and zero or more
            ' is used as given; any other negative value leaves sMES from the previous segment.
            Select Case dr_a_segment.Item("mestype")
                Case -2
                    sMES = GetSegmentMES(StrainSection, 0)
                Case -1
                    sMES = -1
                Case Is >= 0
                    sMES = CSng(dr_a_segment("mestype"))
            End Select
            ' The resolved value is written back to the segment row.
            dr_a_segment("mes") = sMES
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub AddUpliftTemperature()
        Try
            ' Runs only when no included temperature already equals UpliftTemperature, so the
            ' uplift check is always evaluated.
            If ShowUplCCT = False And Not clspnwmodel.StressStrain Then
                ReDim Preserve drTemps(drTemps.Length)
                ' NewRow gives a detached row, so Dt_seg_temps itself is not changed; the row
                ' lives only in drTemps for this segment.
                Dim dr As DataRow = Dt_seg_temps.NewRow
                dr("label") = "uplift-check"
                dr("temp") = UpliftTemperature
                dr("include") = True
                dr("colour") = 255
                drTemps(drTemps.Length - 1) = dr
                ' Keeps tempcnt in step with the enlarged array so the new row is looped over.
                tempcnt += CShort(1)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Function CheckForShowUpliftCCT() As Boolean
        Try
            ' Returns True on the first included temperature equal to UpliftTemperature; otherwise
            ' it falls through to the Boolean default False.
            If Not clspnwmodel.StressStrain Then
                For j As Short = 0 To tempcnt - CShort(1)
                    If CBool(drTemps(j).Item("include")) AndAlso drTemps(j).Item("temp") = UpliftTemperature Then
                        Return True
                    End If
                Next
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    Private Sub RemoveIfIncludeFalse()
        Try
            ' Walks backwards so shifting later rows down never skips an unchecked one.
            Dim x As Short = CShort(drAttpts.Count - 1)
            For i As Short = x To 0 Step -1
                If Not drAttpts(i).Item("include") Then
                    ' Closes the gap, for example removing index 1 of 4 moves rows 2 and 3 to 1
                    ' and 2, then the array is cut to 3 entries.
                    For j As Short = i To CShort(drAttpts.Count - 2)
                        drAttpts(j) = drAttpts(j + 1)
                    Next
                    ReDim Preserve drAttpts(drAttpts.Length - 2)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub DrawCCTonConstructions()
        Try
            Dim dr As DataRow = GetConstructionProperties(LeftPole)
            Dim lAttach As String = dr.Item("attachht").ToString
            ' Heights and outreaches are ";"-separated lists paired by position, so "0;-1.5" gives
            ' two circuits on the span.
            Dim lsAttach() As String = lAttach.Split(";"c)
            Dim lOutReach As String = dr.Item("attachoutreach").ToString
            Dim lOutreachArr() As String = lOutReach.Split(";"c)
            dr = GetConstructionProperties(RightPole)
            Dim rAttach As String = dr.Item("attachht").ToString
            Dim rsAttach() As String = rAttach.Split(";"c)
            Dim ROutReach As String = dr.Item("attachoutreach").ToString
            Dim rOutreachArr() As String = ROutReach.Split(";"c)

            Dim laoffset As Single
            Dim raoffset As Single
            ' Pairs only work when both poles have the same number of attachments; otherwise the
            ' span is reported and not drawn.
            If lsAttach.Length = rsAttach.Length Then
                Dim VertDiff As Single
                For a As Short = 0 To lsAttach.Length - 1
                    laoffset = CSng(lsAttach(a))
                    raoffset = CSng(rsAttach(a))
                    ' Each attachment's offset is added to the pole's attachment height on both
                    ' ends before taking the level difference.
                    VertDiff = lPolegnd + lAtt + laoffset - (rPolegnd + rAtt + raoffset)
                    OneSpanAllTemps(CStr(lAtt + laoffset), CStr(rAtt + raoffset), VertDiff, CSng(lOutreachArr(a)), CSng(rOutreachArr(a)))
                Next
            Else
                Dim msg As String = "The constructions on poles " & LeftPole & " and " & RightPole & " have" & vbCrLf & _
                    "different numbers of attachment points." & vbCrLf & _
                    "This span has been omitted, Segment: " & StrainSection
                MsgBox(msg, MsgBoxStyle.Information, "Profile")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Function GetConstructionProperties(aPoleID As Object) As DataRow
        Try
            Dim drarr() As DataRow = dt_seg_attpt.[Select]("strsection='" & StrainSection & "' AND id='" & aPoleID & "'")
            Dim b As String = drarr(0).Item("constr").ToString
            ' Takes the text after the last "(" and drops ")", so "Name (42)" gives "42"; with no
            ' "(" the whole string is used.
            b = b.Substring(b.LastIndexOf("(") + 1)
            b = b.Replace(")", "").Trim
            drarr = dt_constr.[Select]("unique=" & b)
            Return drarr(0)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    Protected Sub RemoveNullSegment()
        Try
            ' Removes the current segment, then any attachment-point and temperature rows left
            ' without a matching segment.
            dt_segments.Rows.Remove(dr_a_segment)
            For Each dt As DataTable In New DataTable() {dt_seg_attpt, Dt_seg_temps}
                ' Backward loop so row removal does not shift unvisited rows.
                For i As Short = CShort(dt.Rows.Count - 1) To 0 Step -1
                    Dim drr As DataRow = dt.Rows(i)
                    Dim str As String = CStr(drr.Item("strsection"))
                    ' Segments key the section in "strainsect", while the child tables use
                    ' "strsection".
                    Dim segPtr() As DataRow = dt_segments.[Select]("strainsect='" & str & "'")
                    If segPtr.Count = 0 Then dt.Rows.Remove(drr)
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Held by GetCCTInfo while it fills in clearances, and by the profiler's DrawPic while it
    ''' redraws, so a redraw waits for the previous draw's worker and the two never share the
    ''' collections.
    ''' </summary>
    Public Shared ReadOnly CCTInfoLock As New Object

    Protected Sub LoadInCCTInfo()
        ' The worker runs GetCCTInfo off the calling thread; no completion handler is attached.
        Dim worker As New System.ComponentModel.BackgroundWorker()
        AddHandler worker.DoWork, AddressOf GetCCTInfo
        worker.RunWorkerAsync()
    End Sub
    Private Sub GetCCTInfo()
        Try
            Do
                ' Polls every 200 ms and waits while JustDrawing is set, so clearances are read
                ' only after drawing has finished.
                System.Threading.Thread.Sleep(200)
            Loop While JustDrawing
            SyncLock CCTInfoLock
                Dim CCT As CCTDetails
                ' CCTsegs is indexed from 1, and each item sits in its own Try so one failure does
                ' not stop the rest.
                For i As Short = 1 To CShort(CCTsegs.Count)
                    Try
                    CCT = CType(CCTsegs.Item(i), CCTDetails)
                    If CCT.UpliftCheckonly = False Then
                        Dim Hnde As Integer = CCT.Handle
                        Dim Annotation As String = collEnt.Item(Hnde)
                        ' The "Min Clearance: " marker stops the text being appended twice on
                        ' repeated runs.
                        If Annotation.Contains("Min Clearance: ") = False Then
                            ' The annotation is removed and re-added under the same handle because
                            ' the collection entry cannot be edited in place.
                            collEnt.Remove(Hnde)
                            CCT.GetMinimumClearance()
                            Dim XY As XYs = CCT.MinClearanceXY
                            Annotation &= vbCrLf & "Min Clearance: " & XY.Y.ToString
                            ' A failed re-add is ignored silently, leaving that handle without an
                            ' annotation.
                            Try
                                collEnt.Add(Hnde, Annotation)
                            Catch
                            End Try
                        End If
                    End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub OneSpanAllTemps(lAtt As String, rAtt As String, VertDiff As Single, Loutr As Single, Routr As Single)
        Try
            Dim sngSag As Single
            Dim aCCT As CCTDetails
            Dim acttemp As Single
            Dim Upl_L As Boolean = False
            Dim Upl_R As Boolean = False
            Dim CCT_prev As New CCTDetails
            ' In trial mode only spans whose right pole lies at or before TrialChainage are drawn.
            If GlobalProperties.Trialmode = False Or (GlobalProperties.Trialmode = True And rPolech <= TrialChainage) Then
                For i As Short = 0 To tempcnt - CShort(1)
                    If CBool(drTemps(i).Item("include")) Then
                        acttemp = CSng(drTemps(i).Item("temp"))
                        aCCT = SetSomeCCTProperties(lAtt, rAtt, Loutr, Routr, acttemp, i)
                        ' Compares the stored unit text directly, so "% span length" and "set"
                        ' choose fixed-sag and set-tension cases; all other units use the tension
                        ' model.
                        Select Case dr_a_segment.Item("Tensionunits")
                            Case "% span length"
                                ' Sag as a percentage of span length, for example 2.5 on an 80
                                ' span gives 2.0, rounded to two decimals.
                                aCCT.Sag = CSng(Math.Round(dr_a_segment.Item("tension") / 100 * spLen, 2))
                            Case "set"
                                aCCT.Usestress = True
                                sngSag = GetSagForSetTension(VertDiff, i)
                                aCCT.Sag = CSng(Math.Round(CDbl(sngSag), 2))
                            Case Else
                                sngSag = CalculateSagForNormalCase(VertDiff, aCCT, acttemp, i)
                                aCCT.Sag = CSng(Math.Round(CDbl(sngSag), 2))
                        End Select
                        ' The uplift temperature draws as a check-only circuit unless the user
                        ' already included that temperature.
                        If clspnwmodel.StressStrain = False AndAlso acttemp = UpliftTemperature Then
                            If ShowUplCCT Then
                                aCCT.UpliftCheckonly = False
                            Else
                                aCCT.UpliftCheckonly = True
                            End If
                        Else
                            aCCT.UpliftCheckonly = False
                        End If
                        aCCT.DrawaCCT(UpliftTemperature)
                        Upl_L = Upl_L Or aCCT.UpliftL
                        Upl_R = Upl_R Or aCCT.UpliftR
                        ' CCT_prev takes the first circuit drawn, which then carries the uplift
                        ' flags OR-ed across all temperatures of this span.
                        If IsNothing(CCT_prev.Cond) Then
                            CCT_prev = aCCT
                        End If
                    End If
                Next
                ' Set after DrawaCCT, so the combined flags do not affect the drawing just done.
                CCT_prev.UpliftL = Upl_L
                CCT_prev.UpliftR = Upl_R
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "OneSpanAllTemps")
        End Try
    End Sub

    Friend Function CalculateSagForNormalCase(VertDiff As Single, aCCT As CCTDetails, acttemp As Single, j As Short) As Single
        Dim RetVal As Single
        Dim sag As Single
        Dim acttens As Single
        Dim strLoading7 As String = CStr(clspnwmodel.GetPnWOpt("loading7", "name", ""))
        Try
            ' The ice case applies only when the loading7 option has a name and it equals this
            ' temperature row's label.
            If strLoading7 <> "" Then
                If drTemps(j).Item("label") = strLoading7 Then
                    apiModel.Loading = CStr(clspnwmodel.GetPnWOpt("loading7", "ice"))
                    ' Ice loading is set on the shared model for this one calculation and cleared
                    ' right after, so later temperatures use bare conductor.
                    apiModel.PartialIce = 1
                    Dim ws As Single = 0
                    Dim wa As Single = 0
                    acttens = apiModel.ActTensCalc(stdten, MEStouse, acttemp, ConductorCode, ws, spLen, wa)
                    aCCT.ActTens = acttens
                    sag = apiModel.SagCalc(acttens, apiModel.CondLoad(ConductorCode, ws, spLen, wa), spLen, VertDiff)
                    apiModel.Loading = ""
                Else
                    acttens = apiModel.ActTensCalc(stdten, MEStouse, acttemp, ConductorCode, 0, spLen, 0)
                    aCCT.ActTens = acttens
                    sag = apiModel.SagCalc(acttens, apiModel.CondLoad(ConductorCode, 0, spLen, 0), spLen, VertDiff)
                End If
            Else
                acttens = apiModel.ActTensCalc(stdten, MEStouse, acttemp, ConductorCode, 0, spLen, 0)
                aCCT.ActTens = acttens
                sag = apiModel.SagCalc(acttens, apiModel.CondLoad(ConductorCode, 0, spLen, 0), spLen, VertDiff)
            End If
            RetVal = sag
            Return RetVal
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            ' Also cleared on failure so the ice loading cannot leak into later calculations; the
            ' function then returns 0.
            apiModel.Loading = ""
        End Try
    End Function
    ''' <summary>
    ''' The lAtt and rAtt parameters are strings that shadow the fields of the same name and carry
    ''' any construction offset already added.
    ''' </summary>
    Private Function SetSomeCCTProperties(lAtt As String, rAtt As String, Loutr As Single, Routr As Single, acttemp As Single, j As Short) As CCTDetails
        Try
            Dim RetVal As New CCTDetails
            RetVal.TempColour = CInt(drTemps(j).Item("colour"))
            RetVal.Temp = acttemp
            RetVal.Segment = StrainSection
            RetVal.Label = CStr(drTemps(j).Item("label"))
            RetVal.NumConds = CShort(dr_a_segment("numconds"))
            RetVal.Cond = ConductorCode
            RetVal.LX = Loutr
            RetVal.RX = Routr
            RetVal.MES = MEStouse
            RetVal.LPole = LeftPole
            ' Absolute attachment level is the pole's ground level plus the string height,
            ' converted to a number by the addition.
            RetVal.LattAbs = CSng(lPolegnd + lAtt)
            RetVal.Latt = CSng(lAtt)
            RetVal.Lch = lPolech
            RetVal.RPole = RightPole
            RetVal.RattAbs = CSng(rPolegnd + rAtt)
            RetVal.Ratt = CSng(rAtt)
            RetVal.Rch = rPolech
            ' Defaults to off; OneSpanAllTemps turns it on for the "set" tension case.
            RetVal.Usestress = False
            RetVal.StdTens = stdten
            Return RetVal
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Each derived class supplies the drawing entry point that prepares the protected fields
    ''' before DrawIfAValidSegment runs.
    ''' </summary>
    Public MustOverride Sub Segment_Draw()

End Class
