Option Compare Text
Imports Profile.ProfileFunctions
Imports Profile.ProfileFunctions.DrawCircuits
Imports Profile.ProfileFunctions.GeneralProfileStuff
Imports Profile.ProfileFunctions.modCommonStuff
Imports Profile.ProfileFunctions.modSegmentStuff
Imports PNWCommon
Imports Structures
Partial Class DrawSegments

  ''' <summary>
  ''' Segment and span state lives in these fields, set in turn by DrawIfAValidSegment and
  ''' RunThroughEachSpan. The helpers read them, so they depend on being called in that order.
  ''' </summary>
  Dim SpanPtr As Short
  Dim SpanCount As Short
  Dim dr_a_segment As DataRow
  Dim tempcnt As Short
  Dim sMES As Single
  Dim spLen As Single
  Dim stdtemp As Single
  Dim stdtens As Single
  Dim ConductorCode As String
  Dim OffsetDistance As Single
  Dim lAtt As Single
  Dim rAtt As Single
  Dim lPolegnd As Single
  Dim rPolegnd As Single
  Dim lPolech As Single
  Dim rPolech As Single
  Dim UpliftTemperature As Single
  Dim ShowUplCCT As Boolean = False
  Dim MEStouse As Single
  Dim drAttpts() As DataRow
  Dim LeftPole As String
  Dim RightPole As String
  Dim drTemps() As DataRow
  Dim UsesConstru As Boolean

  Property SectToDraw As String = ""
  Property TrialChainage As Single
  Dim StrainSection As String
  Dim collHighLowTemps As Collection


  Sub Segment_Draw()

    Try
      Dim SegmentsToDraw As New List(Of DataRow)

      ' The hottest and coldest temperatures are fetched once, before any segment is drawn.
      ' SetSomeCCTProperties looks them up with the keys StrainSection & "_low" and StrainSection
      ' & "_high".
      collHighLowTemps = ClearanceChecks.HottestAndColdestTempInEachSegment()


      'find out what standard temperature is.
      stdtemp = PnWModel.clspnwmodel.StandardTemperature

      Lcad.PropPutHandle(HLcDrw, 511, modLCADdwgVariables.Lccts)


      'And get uplift temperature for segment
      UpliftTemperature = PnWModel.clspnwmodel.GetPnWOpt("profiler", "uplifttemp")


      SegmentsToDraw = SegmentsStuff.WorkOutWhatSegmentsToInclude(SectToDraw)

      ' When there is nothing to draw, LoadInCCTInfo is not run either.
      If IsNothing(SegmentsToDraw) Then Exit Sub

      For Each dr_a_segment In SegmentsToDraw

        ' Segments whose strainsect is null are deleted, not drawn.
        If IsDBNull(dr_a_segment("strainsect")) Then
          RemoveNullSegment()
        Else

          StrainSection = dr_a_segment("strainsect")

          DrawIfAValidSegment()

        End If
      Next

      LoadInCCTInfo()

    Catch ex As Exception
      MsgBox("segment " & StrainSection & Chr(13) & Chr(10) & ex.Message, MsgBoxStyle.Information, "Segment_Draw")
    End Try

  End Sub

  Private Sub DrawIfAValidSegment()

    Try

      ' Segments with zero or negative tension are not drawn at all.
      If dr_a_segment("tension") > 0 Then

        ' Points are sorted by chainage, so each neighbouring pair forms one span.
        drAttpts = dt_seg_attpt.Select("strsection='" & StrainSection & "'", "chain")
        ' This must run before SpanCount is worked out, so excluded poles never start or end a
        ' span.
        RemoveIfIncludeFalse()

        'using the attachment points the info in the attpts is drawn (with constructions)
        SpanCount = drAttpts.Count - 1

        'get temperatures to use
        drTemps = Dt_seg_temps.Select("strsection='" & StrainSection & "'")
        tempcnt = drTemps.Count


        'must now remember values once added to dt. Else it adds a new value every time it is drawn!
        ShowUplCCT = CheckForShowUpliftCCT()
        ' CheckForShowUpliftCCT must run first. It scans only the original tempcnt rows, before
        ' the uplift row is appended.
        AddUpliftTemperature()

        ConductorCode = dr_a_segment("conductor")
        OffsetDistance = dr_a_segment("offsetdistance")

        If CondsDB.Contains(ConductorCode) Then

          WorkOutMES()

          WorkOutStdTension()

          SetFlagForConstructions()

          RunThroughEachSpan()

          Dim temp As New List(Of (String, Single))

          temp = CheckSegmentForUnevenSpans(StrainSection)
          If temp.Count > 0 Then
            For Each Item In temp
              PolesDet(Item.Item1).markunevenSpans(Item.Item2)
            Next
          End If

        Else
          MsgBox(ConductorCode & " is not in the database. Segment will be skipped", MsgBoxStyle.Information, "Draw circuits")
        End If

      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Sub

  Private Sub RunThroughEachSpan()
    Try

      Dim cct_Span_Horz_Diff As Single

      For SpanPtr = 1 To SpanCount

        'get attpts in order. And parts needed for sag calculation.

        LeftPole = drAttpts(SpanPtr - 1)("id")
        RightPole = drAttpts(SpanPtr)("id")

        spLen = ProfileCommon.GetSpanLen(LeftPole, RightPole, False)

        GetMES()
        ' GetHeights must come before UpdatePoleDetails, which labels the pole with lAtt or rAtt.
        GetHeights()
        UpdatePoleDetails(LeftPole)
        ' Every other pole is the left pole of the next span. Only the last right pole needs its
        ' own update, so each pole gets one line per segment.
        If SpanPtr = SpanCount Then UpdatePoleDetails(RightPole, True)

        'we now have points to draw between!
        'if there is no construction then draw the cct instead of the normal cable code
        'and use the attacht and the distance from pole and the attachment of the one on the next pole

        If UsesConstru = False Then

          ' Left absolute attachment height minus right, positive when the left end is higher.
          ' Ground 100 plus attachment 10, against ground 95 plus attachment 12, gives 110 - 107 =
          ' 3.
          cct_Span_Horz_Diff = lPolegnd + lAtt - (rPolegnd + rAtt)
          OneSpanAllTemps(lAtt, rAtt, cct_Span_Horz_Diff, 0, 0)

        Else

          DrawCCTonConstructions()

        End If

      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try

  End Sub

  Private Sub UpdatePoleDetails(ByVal aPoleID As String, Optional ByVal RightPole As Boolean = False)

    Try
      Dim PoleDets As PoleDetails
      Dim d As String = ""
      If PolesDet.Contains(aPoleID) Then

        ' A Collection item cannot be replaced in place. The copy is taken, the entry removed, and
        ' then re-added under the same key.
        PoleDets = CType(PolesDet(aPoleID), PoleDetails).Copy
        'remove whole so can add back with more details
        PolesDet.Remove(aPoleID)

      End If

      d = PoleDets.Details
      Dim EntId As Integer
      Dim chain As Single = 0

      If RightPole Then
        chain = rAtt
      Else
        chain = lAtt
      End If

      ' The figure shown is the attachment height: rAtt for the right pole, lAtt otherwise. For
      ' example, "S1 @ 9.5".
      d &= vbCrLf & StrainSection & " @ " & chain.ToString("0.0")
      PoleDets.Details = d

      PolesDet.Add(PoleDets, aPoleID)

      EntId = Lcad.DrwGetEntByID(HLcDrw, PoleDets.EntityID)
      collEnt.Remove(EntId)
      collEnt.Add(EntId, d)

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Sub

  Private Sub GetHeights()
    Try
      lPolech = drAttpts(SpanPtr - 1)("chain")
      lPolegnd = GroundLine.GroundHeightAtChainage(lPolech)
      rPolech = drAttpts(SpanPtr)("chain")
      rPolegnd = GroundLine.GroundHeightAtChainage(rPolech)

      lAtt = drAttpts(SpanPtr - 1)("attht")
      rAtt = drAttpts(SpanPtr)("attht")
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Sub

  Private Sub GetMES()

    Try
      If sMES < 0 Then
        ' A negative sMES (theoretical max sag) means each span uses its own length as the MES. An
        ' 85 m span gets an MES of 85.
        MEStouse = spLen
      Else
        MEStouse = sMES
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try

  End Sub

  Private Sub SetFlagForConstructions()
    Try
      ' With no attachment points there are no constructions. Otherwise the first point's
      ' useconstr flag decides for the whole segment.
      If drAttpts.Count = 0 Then
        Me.UsesConstru = False
        Exit Sub
      End If

      If IsDBNull(drAttpts(0)("useconstr")) = False AndAlso
      drAttpts(0)("useconstr") Then
        Me.UsesConstru = True
      Else
        Me.UsesConstru = False
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Sub

  Private Sub WorkOutStdTension()
    Try

      ' Option Compare Text makes these string cases case-insensitive, so "%cbl" also matches. "%
      ' span length" and "set" match no case here and leave stdtens as it was. Those units get
      ' their sag directly in OneSpanAllTemps.
      Select Case dr_a_segment("Tensionunits")

        Case Is = "%CBL"
          Dim dbCondDet = CondsDB(ConductorCode)
          Dim CD As CondParameters
          If dbCondDet Is Nothing Then
            Dim c As New CondParameters
            CD = c
          Else
            CD = CType(dbCondDet, Structures.modStructures.CondParameters)
          End If

          ' A tension of 20 with a CBL of 100 kN gives 20 kN.
          stdtens = (dr_a_segment("tension") / 100) * CD.CBL
        Case Is = "tension"
          stdtens = dr_a_segment("tension")
        Case Is = "table"
          stdtens = PnWModel.clspnwmodel.TabletokN(dr_a_segment("tension"), ConductorCode)
      End Select
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

    End Try

  End Sub

  Private Sub WorkOutMES()
    Try
      Select Case dr_a_segment("mestype")

        Case Is = -2  'minimum span less tension
          sMES = GetSegmentMES(StrainSection, 0)
        Case Is = -1 'theoretical max sag
          sMES = -1
        Case Is >= 0  'Field measured value (set to total span length)
          sMES = dr_a_segment("mestype")
      End Select

      ' The resolved MES is written back to the segment row, so -2 is stored as the computed
      ' value.
      dr_a_segment("mes") = sMES
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try

  End Sub

  Private Sub AddUpliftTemperature()
    Try
      ' The uplift temperature is appended only when it is not already an included temperature.
      ' This way the uplift check always runs once for the segment.
      If Not ShowUplCCT And Not UsingStressStrainModule Then

        Dim RowPtr As DataRow
        ReDim Preserve drTemps(UBound(drTemps) + 1)
        ' The row comes from NewRow but goes only into the local array. Dt_seg_temps itself never
        ' gains it, so repeated draws do not pile up uplift rows.
        RowPtr = Dt_seg_temps.NewRow
        RowPtr("label") = "uplift-check"
        RowPtr("temp") = UpliftTemperature
        RowPtr("include") = True
        RowPtr("colour") = 255  'so draw will use the same colour as seen when setting up conds or the MES's
        drTemps(UBound(drTemps)) = RowPtr
        tempcnt += 1
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Sub

  Private Function CheckForShowUpliftCCT() As Boolean
    Try
      If UsingStressStrainModule Then
        Return False
      End If
      Dim I As Short
      'Also seeing if uplift temperature should be drawn.
      For I = 0 To tempcnt - 1
        ' Exact Single comparison. The temperature must equal UpliftTemperature exactly to count.
        If CBool(drTemps(I)("include")) AndAlso drTemps(I)("temp") = UpliftTemperature Then
          Return True
        End If
      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

    End Try
  End Function

  Private Sub RemoveIfIncludeFalse()
    Try
      'remove poles which are part of segments but have been flagged obsolete
      For I As Short = drAttpts.Count - 1 To 0 Step -1
        If Not drAttpts(I)("include") Then  'remove include false poles
          For J As Short = I To drAttpts.Count - 2
            drAttpts(J) = drAttpts(J + 1)
          Next
          ReDim Preserve drAttpts(drAttpts.Length - 2)
        End If
      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

    End Try
  End Sub

  Private Sub DrawCCTonConstructions()
    Try

      'where no construction with an outreach arm, draw the cctes at the attpt rather than the set outreach

      Dim R As DataRow
      R = GetConstructionProperties(LeftPole) 'find properties of constr+ if only one, Goes to the db and gets it. Had problems if was done in the loop with 2 oher same constrs.
      ' Heights and outreaches are ";" separated lists. Entry n on the left pole pairs with entry
      ' n on the right.
      Dim LeftConstruHts() As String = R("attachht").ToString.Split(";")
      Dim LeftConstruOutreach() As String = R("attachoutreach").ToString.Split(";")

      R = GetConstructionProperties(RightPole)

      Dim RightConstruHts() As String = R("attachht").ToString.Split(";")
      Dim RightConstruOutreach() As String = R("attachoutreach").ToString.Split(";")
      Dim lconstru As Single
      Dim rconstru As Single
      Dim Loutr As Single
      Dim Routr As Single
      ' Both poles must have the same number of attachment points. Otherwise this span is skipped
      ' and the loop moves to the next span.
      If LeftConstruHts.Length = RightConstruHts.Length Then
        'now draw the spans to the first attpt
        For Item As Short = 0 To LeftConstruHts.Length - 1
          lconstru = LeftConstruHts(Item)
          rconstru = RightConstruHts(Item)
          ' Each attachment level adds its construction height to the pole attachment before the
          ' vertical difference is taken.
          Dim Cct_Span_Horz_Diff As Single = lPolegnd + lAtt + lconstru - (rPolegnd + rAtt + rconstru)
          Loutr = LeftConstruOutreach(Item)
          Routr = RightConstruOutreach(Item)
          OneSpanAllTemps(lAtt + lconstru, rAtt + rconstru, Cct_Span_Horz_Diff, Loutr, Routr)
        Next
      Else
        MsgBox("The constructions on poles " & LeftPole & " and " & RightPole & " have" & Chr(13) & Chr(10) & "different numbers of attachment points." & Chr(13) & Chr(10) &
               "This span has been omitted, Segment: " & StrainSection, vbInformation, "Profile")
      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try

  End Sub

  Private Function GetConstructionProperties(ByVal aPoleID) As DataRow
    Try
      ' Only the first matching attachment point, and then the first matching construction, is
      ' used.
      Dim drSegAttPts() = dt_seg_attpt.Select("strsection='" & StrainSection & "' AND " & "id='" & aPoleID & "'")
      Dim constr = drSegAttPts(0)("constr").ToString
      constr = constr.Substring(constr.LastIndexOf("(") + 1) 'c45.1
      constr = constr.Replace(")", "").Trim ' 45.1
      ' unique is compared as a number, so the value is not quoted.
      drSegAttPts = dt_constr.Select("unique=" & constr)
      Return drSegAttPts(0)

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Function

  Private Sub RemoveNullSegment()
    'a segment with null property. Remove, and also remove any properties using it. May have been left from failed imports or when segment was deleted in stringing spare.
    Try
      dt_segments.Rows.Remove(dr_a_segment)

      Dim RowPtr As DataRow
      Dim dr() As DataRow
      Dim RowPtrIndex As Short
      Dim sectName As String
      Dim arrayTabletoRemoveFrom = {dt_seg_attpt, Dt_seg_temps}

      ' Every attachment point or temperature row whose strsection no longer has a segment is
      ' removed, not just this segment's rows.
      For Each dt In arrayTabletoRemoveFrom
        For RowPtrIndex = dt.Rows.Count - 1 To 0 Step -1
          RowPtr = dt.Rows(RowPtrIndex)
          sectName = RowPtr("strsection")
          dr = dt_segments.Select("strainsect='" & sectName & "'")
          If dr.Count = 0 Then dt.Rows.Remove(RowPtr)

        Next
      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

    End Try

  End Sub

  ''' <summary>
  ''' Held by GetCCTInfo while it fills in clearances, and by frmProfile.DrawPic while it redraws,
  ''' so a redraw waits for the previous draw's worker and the two never share the collections.
  ''' </summary>
  Friend Shared ReadOnly CCTInfoLock As New Object

  Private Sub LoadInCCTInfo()
    Dim BW As New System.ComponentModel.BackgroundWorker
    AddHandler BW.DoWork, AddressOf GetCCTInfo
    ' Runs GetCCTInfo on a worker thread and returns at once. Clearances are filled in after
    ' Segment_Draw has finished.
    BW.RunWorkerAsync()

  End Sub

  Private Sub GetCCTInfo()
    Try
      SyncLock CCTInfoLock
        Dim Seg As CCTDetails
        Dim a As Short
        ' CCTSegs is indexed from 1.
        For a = 1 To CCTSegs.Count
          Seg = CCTSegs(a)
          ' Circuits drawn only for the uplift check get no clearance.
          If Not Seg.UpliftCheckonly Then
            Dim Handle As Integer = Seg.Handle
            Dim msg As String = collEnt.Item(Handle)
            ' This skips entries already given a clearance, so running again does not append the
            ' line twice.
            If Not msg.Contains("Min Clearance: ") Then
              Try
                Seg.GetMinimumClearance()
                Dim XY = Seg.MinClearanceXY
                collEnt.Remove(Handle)
                Try
                  collEnt.Add(Handle, msg & vbCrLf & "Min Clearance: " & XY.Y.ToString)
                Catch
                  collEnt.Add(Handle, msg)
                  Throw
                End Try
              Catch ex As Exception

              End Try
            End If
          End If
        Next
      End SyncLock
    Catch ex As Exception

    End Try
  End Sub

  Private Sub OneSpanAllTemps(ByVal lAtt As String, ByVal rAtt As String, ByVal VertDiff As Single, ByVal Loutr As Single, ByVal Routr As Single)
    Try
      Dim sagval As Single
      Dim CCT As CCTDetails
      Dim t As Single
      Dim UpliftL As Boolean = False
      Dim UpliftR As Boolean = False
      Dim j As Short
      Dim CCTWithUpliftChecking As New CCTDetails

      'this part draws the CCTes, which show the sags at different temps

      If TrialMode = False Or (TrialMode = True And rPolech <= TrialChainage) Then

        For j = 0 To tempcnt - 1

          If drTemps(j)("include") Then
            t = drTemps(j)("temp")
            'going through each temperature, first the temp is setup....

            CCT = SetSomeCCTProperties(lAtt, rAtt, Loutr, Routr, t, j)

            'now we use test by test calcs to work out the sag at each temperature
            'first setting up the variables which are needed for the calcs...
            CCT.StdTens = stdtens
            Select Case dr_a_segment("Tensionunits")
              Case Is = "% span length"
                ' The tension value is a percentage of span length. A value of 2 on an 80 m span
                ' gives a 1.6 m sag.
                CCT.Sag = Math.Round(dr_a_segment("tension") / 100 * spLen, 2)
              Case Is = "set"
                CCT.Usestress = True
                sagval = GetSagForSetTension(VertDiff, j)
                CCT.Sag = Math.Round(sagval, 2)
              Case Else  'for %cbl, tension, tension/cable length
                sagval = CalculateSagForNormalCase(VertDiff, CCT, t, j)
                CCT.Sag = Math.Round(sagval, 2)
            End Select

            ' With ShowUplCCT false, the uplift temperature was added only for checking. Its
            ' circuit is still drawn and checked, but flagged UpliftCheckonly.
            If Not UsingStressStrainModule AndAlso t = UpliftTemperature Then    'if it is the uplifttemp check without adding to collection of temps
              'to be shown
              If ShowUplCCT Then
                CCT.UpliftCheckonly = False
              Else
                CCT.UpliftCheckonly = True
              End If
            Else
              CCT.UpliftCheckonly = False
            End If

            'now draw the cct in
            CCT.DrawaCCT(UpliftTemperature)

            ' Uplift at either end is ORed over all temperatures of the span.
            UpliftL = UpliftL Or CCT.UpliftL
            UpliftR = UpliftR Or CCT.UpliftR

            ' The first circuit drawn carries the combined uplift flags. If no temperature is
            ' included, the flags land on the unused new object.
            If IsNothing(CCTWithUpliftChecking.Cond) Then
              CCTWithUpliftChecking = CCT
            End If
          End If
        Next

        CCTWithUpliftChecking.UpliftL = UpliftL
        CCTWithUpliftChecking.UpliftR = UpliftR
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "OneSpanAllTemps")
    End Try
  End Sub

  Friend Function CalculateSagForNormalCase(ByVal VertDiff As Single, ByVal aCCT As CCTDetails, ByVal acttemp As Single, ByVal j As Short) As Single
    Dim sag As Single
    Dim ati As Single
    Dim ats As Single
    Dim LoadingProfileName As String = PnWModel.clspnwmodel.GetPnWOpt("loading7", "name", "")
    Try
      ' Only the temperature whose label matches the loading7 profile name is calculated with ice
      ' loading.
      If LoadingProfileName <> "" AndAlso drTemps(j)("label") = LoadingProfileName Then
        ApiModel.Loading = PnWModel.clspnwmodel.GetPnWOpt("loading7", "ice")
        ApiModel.PartialIce = 1
        Dim defWind As Single = 0
        Dim defIce As Single = 0
        ats = ApiModel.ActTensCalc(stdtens, MEStouse, acttemp, ConductorCode, defWind, spLen, defIce)
        aCCT.ActTens = ats
        sag = ApiModel.SagCalc(ats, ApiModel.CondLoad(ConductorCode, defWind, spLen, defIce), spLen, VertDiff)
        ' Loading is cleared here and in the Catch, so later temperatures are calculated without
        ' ice. On an exception the function returns 0.
        ApiModel.Loading = ""
      Else
        'the case which is used nearly all the time.

        ats = ApiModel.ActTensCalc(stdtens, MEStouse, acttemp, ConductorCode, 0, spLen, 0)
        aCCT.ActTens = ats
        sag = ApiModel.SagCalc(ats, ApiModel.CondLoad(ConductorCode, 0, spLen, 0), spLen, VertDiff)
      End If
      Return sag
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
      ApiModel.Loading = ""
    End Try
  End Function

  Private Function SetSomeCCTProperties(ByVal lAtt As String, ByVal rAtt As String, ByVal Loutr As Single, ByVal Routr As Single,
                                        ByVal acttemp As Single, ByVal j As Short) As CCTDetails
    Try
      'going through each temperature, first the temp is setup....
      Dim CCT As New CCTDetails

      'setup colour of drawing CCT, graph and display listbox
      CCT.TempColour = drTemps(j)("colour")
      'start to put in some properties of the cct, starting with the temp.
      CCT.Temp = acttemp
      CCT.Segment = StrainSection

      'And put in label of the temp. Special if is uplift temp.
      CCT.Label = drTemps(j)("label")

      'put in properties of the cct object
      CCT.NumConds = dr_a_segment("numconds")
      CCT.Cond = ConductorCode
      CCT.LX = Loutr
      CCT.RX = Routr

      'put in the properties of the MES the conductor is on
      CCT.MES = MEStouse

      'now set up the poles at the left and right end of the span going to draw the cct in
      CCT.LPole = LeftPole
      CCT.LattAbs = lPolegnd + lAtt
      CCT.Latt = lAtt
      CCT.Lch = lPolech
      CCT.RPole = RightPole
      CCT.RattAbs = rPolegnd + rAtt
      CCT.Ratt = rAtt
      CCT.Rch = rPolech
      CCT.Usestress = False

      'making sure that the offset clearance line is displayed at the correct place
      If acttemp = collHighLowTemps(StrainSection & "_low") AndAlso OffsetDistance < 0 Then CCT.OffsetClearanceLine = OffsetDistance
      If acttemp = collHighLowTemps(StrainSection & "_high") AndAlso OffsetDistance > 0 Then CCT.OffsetClearanceLine = OffsetDistance
      Return CCT
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
    End Try
  End Function

End Class
