' Measures clearances between circuits, poles, objects and the ground on a line profile, and
' retensions a strain section so that a circuit reaches a chosen sag or clearance. Each pick on
' the profile goes through SaveSel into a two-slot history: slot 0 holds the older pick and slot 1
' the newest. Measure and the retension routines read that pair to decide what to do. Retensioning
' converts a target sag into a tension and writes it back into the segment's row of dt_segments,
' in that segment's own tension units. Option Compare Text makes the type-tag tests such as Type =
' "cct" case-insensitive.
Option Compare Text
Imports System.Windows.Input
Imports Structures
Imports PnWModel
Imports ProfileFunctions
Imports PNWReports
Imports PnWCommon
Imports Profile.modProfile
Imports MelsatixAcceptableSpan
Module modProfileCalcs
    ''' <summary>
    ''' One profile pick: a type tag ("cct", "pole", "object", "ground" or "grid" as tested below),
    ''' the picked chainage, and the circuit span details when a circuit was picked.
    ''' </summary>
    Friend Structure SelItem
        Public [Type] As String
        Public X As Single
        Public CCTDet As CCTDetails
    End Structure

#Region "Fields Last Selected"
    'for operations involving two selections
    Friend LastSelected(2) As SelItem

    ''' <summary>
    ''' Shifts the history before storing the new pick, so the previous newest pick moves to slot 0
    ''' and whatever was in slot 0 is lost. For example, picking a circuit and then a pole leaves
    ''' slot 0 as "cct" and slot 1 as "pole", which Measure then routes to ClearanceCCT2Pole.
    ''' </summary>
    Friend Sub SaveSel(sType As String, Optional X As Single = 0, Optional CCTDetail As CCTDetails = Nothing)
        LastSelected(0).Type = LastSelected(1).Type
        LastSelected(0).X = LastSelected(1).X
        LastSelected(0).CCTDet = LastSelected(1).CCTDet

        LastSelected(1).Type = sType
        LastSelected(1).X = X
        LastSelected(1).CCTDet = CCTDetail
    End Sub
#End Region
#Region "Measure process"


    ''' <summary>
    ''' Finds the object nearest the object pick and the conductor height of the picked circuit at
    ''' that object's chainage. It then adds a double envelope verdict based on the hottest matching
    ''' circuit.
    ''' </summary>
    Private Function ClearanceCCT2Object() As String
        Try


            Dim X As Single
            Dim CCTDet As New CCTDetails
            Dim DRSel As DataRow
            ' Either pick order is allowed: the slot tagged "object" supplies the chainage to
            ' search from, and the other slot supplies the circuit.
            If LastSelected(0).Type = "object" Then
                DRSel = FindNearestPoleOrObject(LastSelected(0).X, True)
                CCTDet = LastSelected(1).CCTDet
            Else
                DRSel = FindNearestPoleOrObject(LastSelected(1).X, True)
                CCTDet = LastSelected(0).CCTDet
            End If
            ' The clearance is taken at the object's recorded chainage, not at the clicked point,
            ' and only when that chainage lies inside the circuit's span.
            X = DRSel("distance")
            If X >= CCTDet.Lch AndAlso X <= CCTDet.Rch Then
                Dim Ret, Ret1 As String
                Dim ObjH As Single
                Dim CCTHot As CCTDetails

                If Not IsNothing(DRSel) Then
                    ' Absolute object height is its height above ground plus the ground level at
                    ' its chainage, so it can be compared with the absolute conductor height.
                    ObjH = DRSel("heightag") + GroundLine.GroundHeightAtChainage(DRSel("distance"))
                    ' ProfilePoint takes the distance from the span's left chainage, hence X -
                    ' Lch, and returns the absolute conductor height there.
                    Dim pp1 As Single = ProfileCommon.ProfilePoint(CCTDet.Lch, CCTDet.LattAbs, CCTDet.Rch, CCTDet.RattAbs, X - CCTDet.Lch, CCTDet.Sag)
                    ' A positive value means the conductor is above the object; the message shows
                    ' only the magnitude.
                    Dim Cl1 As Single = Math.Round(pp1 - ObjH, 2)
                    Ret = "Vertical spacing of " & vbCrLf & Math.Abs(Cl1) & " @ chainage " & DRSel("distance") & vbCrLf & "to " & DRSel("id")
                Else
                    Return ""
                End If
                CCTHot = GetHotCCT(CCTDet) 'The cct with the lowest catenary at min clearance
                If DoubleEnvelopeOK(CCTHot, ObjH, X) = True Then
                    Ret1 = Ret & vbCrLf & "Double Envelope Test PASS"
                Else
                    Ret1 = Ret & vbCrLf & "Double Envelope Test FAIL"
                End If
                Return Ret1

            Else
                Return ("Selections are not in the same span")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Passes only when the object height exceeds the hot catenary height at that chainage plus
    ''' twice the sag. For example, a catenary at 10 with sag 1.5 passes only for an object higher
    ''' than 13.
    ''' </summary>
    Private Function DoubleEnvelopeOK(cctHot As CCTDetails, objectHt As Single, ch As Single) As Boolean
        Try
            Dim currcat As Single = ProfileCommon.ProfilePoint(cctHot.Lch, cctHot.LattAbs, cctHot.Rch, cctHot.RattAbs, ch - cctHot.Lch, cctHot.Sag)
            If objectHt > currcat + 2 * cctHot.Sag Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Scans the 1-based CCTSegs collection for entries with the same left pole, right pole and
    ''' segment, and keeps the one with the highest Temp. If none is hotter, the input circuit is
    ''' returned; on a tie, the earlier entry stays.
    ''' </summary>
    Private Function GetHotCCT(cct1 As CCTDetails) As CCTDetails
        Try
            Dim HotCCT As New CCTDetails
            Dim cct2 As New CCTDetails
            HotCCT = cct1
            For i As Int16 = 1 To CCTSegs.Count
                cct2 = CCTSegs(i)
                If cct1.LPole = cct2.LPole AndAlso cct1.RPole = cct2.RPole AndAlso cct2.Segment = cct1.Segment Then
                    If cct2.Temp > HotCCT.Temp Then
                        HotCCT = cct2
                    End If
                End If
            Next
            Return HotCCT
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gives the signed vertical distance from the circuit down to the top of the pole nearest the
    ''' pole pick. The circuit is evaluated at that pole's chainage.
    ''' </summary>
    Private Function ClearanceCCT2Pole() As String
        Try

            Dim CCTDet As New CCTDetails
            Dim DRSel As DataRow
            If LastSelected(0).Type = "pole" Then
                DRSel = FindNearestPoleOrObject(LastSelected(0).X, False)
                CCTDet = LastSelected(1).CCTDet
            Else
                ' The default bObject of False searches the pole table, the same table used by the
                ' other branch.
                DRSel = FindNearestPoleOrObject(LastSelected(1).X)
                CCTDet = LastSelected(0).CCTDet
            End If
            If Not IsNothing(DRSel) Then
                Dim polehtr As Single = DRSel("heightag") + GroundLine.GroundHeightAtChainage(DRSel("distance"))
                Dim pp1 As Single = ProfileCommon.ProfilePoint(CCTDet.Lch, CCTDet.LattAbs, CCTDet.Rch, CCTDet.RattAbs, DRSel("distance") - CCTDet.Lch, CCTDet.Sag)
                ' The sign is kept here, so a negative result means the conductor is below the
                ' pole top.
                Dim Cl1 As Single = Math.Round(pp1 - polehtr, 2)
                Return "Vertical spacing of " & vbCrLf & Cl1 & " @ chainage " & DRSel("distance") & vbCrLf & "above pole " & DRSel("id")
            Else
                Return ""
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Splits the rows into those at or left of Ch (sorted descending) and those strictly right of
    ''' it (sorted ascending), so index 0 on each side is the nearest neighbour. The chainage is
    ''' formatted with the invariant culture so the filter always uses a decimal point.
    ''' </summary>
    Private Function FindNearestPoleOrObject(Ch As Single, Optional bObject As Boolean = False) As DataRow
        Try
            Dim drsLeft(), drsRight() As DataRow
            If bObject = True Then
                drsLeft = Dt_profobject.Select("distance<=" & Ch.ToString(Globalization.CultureInfo.InvariantCulture), "distance DESC")
                drsRight = Dt_profobject.Select("distance>" & Ch.ToString(Globalization.CultureInfo.InvariantCulture), "distance")
            Else
                drsLeft = dt_profpoles.Select("distance<=" & Ch.ToString(Globalization.CultureInfo.InvariantCulture), "distance DESC")
                drsRight = dt_profpoles.Select("distance>" & Ch.ToString(Globalization.CultureInfo.InvariantCulture), "distance")
            End If

            ' With nothing on one side, the nearest row on the other side is returned; with no
            ' rows at all, the handler returns Nothing.
            If drsLeft.Count <= 0 Then
                Return drsRight(0)
            End If
            If drsRight.Count <= 0 Then
                Return drsLeft(0)
            End If
            Dim dsSel0 As Single = Ch - drsLeft(0)("distance")
            Dim dsSel1 As Single = drsRight(0)("distance") - Ch
            ' Ties go to the right-hand row. For example, Ch = 50 with rows at 40 and 60 gives
            ' distances of 10 and 10, so the row at 60 is returned.
            If dsSel0 < dsSel1 Then
                Return drsLeft(0)
            Else
                Return drsRight(0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function
    'The Measurecommand
    Friend Function Measure() As String
        Try


            Dim Ch, Ch0 As Single
            Dim s1 As String = ""
            Dim chok As Boolean
            ' Holding Ctrl while measuring asks for a chainage that replaces the clicked one. Text
            ' that Convert.ToSingle cannot parse raises an exception, which the handler reports
            ' before returning "".
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Dim sCh0 As String = InputBox("Enter chainage to use", "Measure")
                Ch0 = Convert.ToSingle(sCh0)
                chok = True
            Else
                chok = False
            End If
            ' Between two circuits, the spacing is measured at one chainage, and then the closest
            ' approach is found across the chainages both spans share.
            If LastSelected(0).Type = "cct" And LastSelected(1).Type = "cct" Then
                'measure between two circuits
                Dim CCTDet1, CCTDet2 As New CCTDetails
                CCTDet1 = LastSelected(0).CCTDet
                CCTDet2 = LastSelected(1).CCTDet
                If chok = True Then
                    Ch = Ch0
                Else
                    ' Without an override, the newest pick's chainage is used.
                    Ch = LastSelected(1).X
                End If

                ' Both circuits' spans are checked against Ch.
                If CCTDet1.Lch <= Ch And CCTDet1.Rch >= Ch And CCTDet2.Lch <= Ch And CCTDet2.Rch >= Ch Then
                    Dim pp1, pp2 As Single
                    'vertical offset at mouse ch
                    pp1 = ProfileCommon.ProfilePoint(CCTDet1.Lch, CCTDet1.LattAbs, CCTDet1.Rch, CCTDet1.RattAbs, Ch - CCTDet1.Lch, CCTDet1.Sag)
                    pp2 = ProfileCommon.ProfilePoint(CCTDet2.Lch, CCTDet2.LattAbs, CCTDet2.Rch, CCTDet2.RattAbs, Ch - CCTDet2.Lch, CCTDet2.Sag)

                    Dim X1, X2, Cy, Cx, Cabs As Single
                    ' The horizontal position is interpolated linearly from LX to RX across the
                    ' span. For example, LX = 0, RX = 2, Lch = 100, Rch = 200 and Ch = 150 give X1
                    ' = 1.
                    X1 = CCTDet1.LX + (Ch - CCTDet1.Lch) / (CCTDet1.Rch - CCTDet1.Lch) * (CCTDet1.RX - CCTDet1.LX)
                    X2 = CCTDet2.LX + (Ch - CCTDet2.Lch) / (CCTDet2.Rch - CCTDet2.Lch) * (CCTDet2.RX - CCTDet2.LX)
                    Cy = Math.Abs(pp2 - pp1)
                    ' The absolute spacing is the straight-line distance combining the vertical
                    ' and horizontal offsets.
                    Cabs = Math.Sqrt((pp2 - pp1) ^ 2 + (X1 - X2) ^ 2)
                    Cx = Math.Abs(X2 - X1)

                    Dim SearchRangeFrom, SearchRangeTo As Single

                    ' The shared range runs from the larger left chainage to the smaller right
                    ' chainage of the two spans.
                    If CCTDet1.Lch < CCTDet2.Lch Then
                        SearchRangeFrom = CCTDet2.Lch
                    Else
                        SearchRangeFrom = CCTDet1.Lch
                    End If
                    If CCTDet1.Rch > CCTDet2.Rch Then
                        SearchRangeTo = CCTDet2.Rch
                    Else
                        SearchRangeTo = CCTDet1.Rch
                    End If
                    Dim MinDist, Ch_mindist As Single
                    ' The search starts from 100, so if every sampled distance is 100 or more, the
                    ' report shows 100 and a chainage of 0.
                    MinDist = 100
                    Dim Xcc1, Xcc2, dsq As Single
                    ' Samples in steps of one chainage unit from the range start. The end is
                    ' included only when it lies a whole number of steps away; for example, 10.5
                    ' to 13.2 samples 10.5, 11.5 and 12.5. Reusing pp1 and pp2 here is harmless
                    ' because Cy and Cabs are already computed.
                    For ch_s As Single = SearchRangeFrom To SearchRangeTo
                        pp1 = ProfileCommon.ProfilePoint(CCTDet1.Lch, CCTDet1.LattAbs, CCTDet1.Rch, CCTDet1.RattAbs, ch_s - CCTDet1.Lch, CCTDet1.Sag)
                        pp2 = ProfileCommon.ProfilePoint(CCTDet2.Lch, CCTDet2.LattAbs, CCTDet2.Rch, CCTDet2.RattAbs, ch_s - CCTDet2.Lch, CCTDet2.Sag)
                        Xcc1 = CCTDet1.LX + (ch_s - CCTDet1.Lch) / (CCTDet1.Rch - CCTDet1.Lch) * (CCTDet1.RX - CCTDet1.LX)
                        Xcc2 = CCTDet2.LX + (ch_s - CCTDet2.Lch) / (CCTDet2.Rch - CCTDet2.Lch) * (CCTDet2.RX - CCTDet2.LX)
                        dsq = Math.Sqrt((pp2 - pp1) ^ 2 + (Xcc2 - Xcc1) ^ 2)
                        If dsq < MinDist Then
                            MinDist = dsq
                            Ch_mindist = ch_s
                        End If
                    Next

                    MinDist = Math.Round(MinDist, 2)
                    s1 = "Vertical spacing " & Math.Round(Cy, 2) & " @ chainage " & Math.Round(Ch, 1) & vbCrLf & "[Horizontal spacing " & Math.Round(Cx, 2) & "]" & vbCrLf & "[Absolute spacing " & Math.Round(Cabs, 2) & "]" & vbCrLf & "Closest " & MinDist & " @ chainage " & Ch_mindist
                    Return s1
                Else
                    MsgBox("Selected circuits do not overlap", MsgBoxStyle.Information, "Measure")
                    Return ""
                End If
            ElseIf (LastSelected(0).Type = "cct" And LastSelected(1).Type = "pole") Or (LastSelected(1).Type = "cct" And LastSelected(0).Type = "pole") Then
                Return ClearanceCCT2Pole()
            ElseIf (LastSelected(0).Type = "cct" And LastSelected(1).Type = "object") Or (LastSelected(1).Type = "cct" And LastSelected(0).Type = "object") Then
                Return ClearanceCCT2Object()
            ElseIf (LastSelected(0).Type = "ground" And LastSelected(1).Type = "cct") Or (LastSelected(1).Type = "ground" And LastSelected(0).Type = "cct") Then
                Dim newCH As Single
                Dim CCTDet As CCTDetails
                If LastSelected(0).Type = "cct" Then
                    newCH = LastSelected(0).X
                    CCTDet = LastSelected(0).CCTDet
                Else
                    newCH = LastSelected(1).X
                    CCTDet = LastSelected(1).CCTDet
                End If
                If chok = True Then
                    newCH = Ch0
                End If
                Dim groundh As Single = GroundLine.GroundHeightAtChainage(newCH)
                Dim y As Single = ProfileCommon.ProfilePoint(CCTDet.Lch, CCTDet.LattAbs, CCTDet.Rch, CCTDet.RattAbs, newCH - CCTDet.Lch, CCTDet.Sag)
                Dim clearanceto As Structures.modStructures.XYs = CCTDet.MinClearanceXY
                Dim clch As Single = clearanceto.Y
                Dim clToch As Single = clearanceto.X
                Dim ret As String = "Vertical spacing of " & Math.Round(Math.Abs(y - groundh), 2) & " @ chainage " & Math.Round(newCH, 1) & vbCrLf & "Closest " & clch & " @ chainage " & clToch
                Return ret
            ElseIf (LastSelected(0).Type = "grid" And LastSelected(1).Type = "cct") Or (LastSelected(1).Type = "grid" And LastSelected(0).Type = "cct") Then
                MsgBox("Select ground and circuit to measure clearance", MsgBoxStyle.Information, "Measure")
                Return ""
            Else
                ' Any other combination, including a single pick, yields an empty result.
                Return ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function
#End Region
#Region "Retension one cct to equal sag of another"
    ''' <summary>
    ''' Pick order matters: the circuit in slot 0 is the reference whose sag is copied, and the
    ''' segment of the circuit in slot 1 is retensioned to match it.
    ''' </summary>
    Friend Sub ReTensionToMatchSag()
        Try
            Dim CCTDet As CCTDetails
            Dim CCTDet2 As CCTDetails
            'pick up the 2 circuits
            CCTDet = LastSelected(0).CCTDet
            CCTDet2 = LastSelected(1).CCTDet

            If ProcessRetentionedTension(CCTDet2, CCTDet.Sag) Then
                MsgBox("Match to existing Sag successful", MsgBoxStyle.Information, "Match Sag")
            Else
                MsgBox("Match to existing Sag not successful", MsgBoxStyle.Information, "Match Sag")
            End If
            ' The selection is cleared whether or not the match succeeded, so the next operation
            ' starts from fresh picks.
            LastSelected(0) = Nothing
            LastSelected(1) = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
#End Region
    Friend Sub RetensionSpan()
        Try

            ' The newest circuit pick is preferred; if neither slot holds a circuit, CCTDet is
            ' Nothing and the user is told so.
            Dim selTup As (X As Single, cctdet As CCTDetails) = PickUpLastSelectedCCT()
            Dim X As Single = selTup.X
            Dim CCTDet As CCTDetails = selTup.cctdet
            If Not (IsNothing(CCTDet)) Then
                ' The current ground clearance at the clicked chainage is the conductor height
                ' minus the ground level there.
                Dim pp1 As Single = ProfileCommon.ProfilePoint(CCTDet.Lch, CCTDet.LattAbs, CCTDet.Rch, CCTDet.RattAbs, X - CCTDet.Lch, CCTDet.Sag) - GroundLine.GroundHeightAtChainage(X)
                ' The dialog returns the wanted clearance and the chainage where it must hold.
                Dim ClChTup As (cl As Single, ch As Single) = GetClCh(X, CCTDet, pp1)
                Dim newCl As Single = ClChTup.cl
                Dim AtChainage As Single = ClChTup.ch
                ' A clearance below -9998 skips retensioning without any message.
                If newCl >= -9998 Then
                    Dim newSagnull As Single? = GetNewSag(newCl, pp1, CCTDet, AtChainage)
                    If Not newSagnull.HasValue Then
                        MsgBox("Can't calculate", MsgBoxStyle.Information, "Retension span")
                        Exit Sub
                    End If
                    ' The selection is cleared only when the new tension was written.
                    If ProcessRetentionedTension(CCTDet, newSagnull) Then
                        LastSelected(0) = Nothing
                        LastSelected(1) = Nothing
                        MsgBox("Retensioned", MsgBoxStyle.Information, "Retension")
                    End If
                End If
            Else
                MsgBox("Nothing selected", MsgBoxStyle.Information, "Retension span")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)


        End Try
    End Sub

    ''' <summary>
    ''' Slot 1 is checked first, so the most recent circuit pick wins; (0, Nothing) means no circuit
    ''' is selected.
    ''' </summary>
    Private Function PickUpLastSelectedCCT() As (x As Single, cctdet As CCTDetails)
        If LastSelected(1).Type = "cct" Then
            Return (LastSelected(1).X, LastSelected(1).CCTDet)
        ElseIf LastSelected(0).Type = "cct" Then
            Return (LastSelected(0).X, LastSelected(0).CCTDet)
        End If
        Return (0, Nothing)
    End Function

    ''' <summary>
    ''' Converts the target sag into a tension for the circuit's temperature, span length,
    ''' conductor, segment MES and end-height difference. It then stores that tension in the
    ''' segment's row in whichever units the row uses.
    ''' </summary>
    Private Function ProcessRetentionedTension(cctDet As CCTDetails, newSag As Single?) As Boolean
        Try
            Dim newtension As Single = clspnwmodel.StrTensfromSag(newSag.Value, cctDet.Temp, cctDet.SpanLength, cctDet.Cond, GetSegmentMES(cctDet.Segment, cctDet.SpanLength), cctDet.RattAbs - cctDet.LattAbs)

            ' Single quotes in the segment name are doubled for the row filter. If no row matches,
            ' drseg(0) throws, and the handler returns False.
            Dim drseg() As DataRow = dt_segments.Select("strainsect='" & Replace(cctDet.Segment, "'", "''") & "'")

            Select Case drseg(0)("tensionunits")
                Case "tension"
                    drseg(0)("tension") = Math.Round(newtension, 3)
                ' Percent of breaking load: for example, 20 kN on a conductor with a CBL of 100 is
                ' stored as 20.0.
                Case "%cbl"
                    Dim condpars As Structures.modStructures.CondParameters = CType(CondsDB(cctDet.Cond), Structures.modStructures.CondParameters)
                    drseg(0)("tension") = Math.Round((newtension / condpars.CBL) * 100, 1)
                Case "table"
                    drseg(0)("tension") = ApiModel.kN2Table(newtension, cctDet.Cond)
                ' This case stores the sag as a percentage of span length rounded to a whole
                ' number, using banker's rounding. For example, a sag of 2.5 on a span of 100
                ' gives 2.5, which is stored as 2.
                Case "%span length"
                    drseg(0)("tension") = Math.Round(newSag.Value / cctDet.SpanLength * 100)
            End Select
            ' Units not listed above leave the row unchanged but still report success.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Opens the retension dialog modally, seeded with the circuit, the chainage and the current
    ''' clearance, then reads back the wanted clearance and chainage. The dialog's Ch starts from
    ''' slot 1 while the text box shows X, which can come from slot 0. If an exception occurs, the
    ''' function falls through and returns the default tuple (0, 0).
    ''' </summary>
    Private Function GetClCh(X As Single, cctDet As CCTDetails, pp1 As Single) As (cl As Single, ch As Single)
        Try
            Dim newFrm As New frmRetension
            newFrm.aCCT = cctDet
            newFrm.Ch = LastSelected(1).X
            newFrm.txtCh.Text = Math.Round(X, 2)
            newFrm.lblCl.Text = Math.Round(pp1, 2)
            newFrm.ShowDialog()
            Return (newFrm.newCl, newFrm.Ch)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)


        End Try
    End Function

    ''' <summary>
    ''' Searches sag values in steps of 0.01 from the current sag and returns the first one whose
    ''' ground clearance at AtChainage is within 0.02 of the wanted value.
    ''' </summary>
    Private Function GetNewSag(WantedClearance As Single, pp1 As Single, cctDet As CCTDetails, AtChainage As Single) As Single?
        Try

            Dim clearance, newsag As Single
            ' A lower wanted clearance means more sag, so the search goes up to 100; otherwise it
            ' goes down to 0. For example, a wanted clearance of 5 against a current 6 searches
            ' upward from the present sag.
            If WantedClearance < pp1 Then
                For newsag = cctDet.Sag To 100 Step 0.01
                    clearance = ProfileCommon.ProfilePoint(cctDet.Lch, cctDet.LattAbs, cctDet.Rch, cctDet.RattAbs, AtChainage - cctDet.Lch, newsag) - GroundLine.GroundHeightAtChainage(AtChainage)
                    If Math.Abs(clearance - WantedClearance) < 0.02 Then
                        Return newsag
                    End If
                Next
            Else
                For newsag = cctDet.Sag To 0 Step -0.01
                    clearance = ProfileCommon.ProfilePoint(cctDet.Lch, cctDet.LattAbs, cctDet.Rch, cctDet.RattAbs, AtChainage - cctDet.Lch, newsag) - GroundLine.GroundHeightAtChainage(AtChainage)
                    If Math.Abs(clearance - WantedClearance) < 0.02 Then
                        Return newsag
                    End If
                Next
            End If
            ' When no sag in the range matches, Nothing gives an empty Single?, which the caller
            ' reports as "Can't calculate".
            Return Nothing


        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Moves the pole to the nearest ground-profile chainage strictly left or right of its current
    ''' position. It refuses the move when another pole already stands exactly there.
    ''' </summary>
    Friend Function SnapPole(sID As String, bLeft As Boolean) As Boolean
        Try

            Dim drs() As DataRow
            Dim newCh, newchl As Single
            Dim drspoles() As DataRow = dt_profpoles.Select("id='" & Replace(sID, "'", "''") & "'")
            If bLeft = True Then
                ' The ground rows are sorted ascending, so the last row below the pole is the
                ' nearest one on the left.
                drs = dt_ground.Select("chainage<" & Convert.ToString(drspoles(0)("distance"), System.Globalization.CultureInfo.InvariantCulture), "chainage")
                newchl = drs(drs.Count - 1)("chainage")
            Else
                drs = dt_ground.Select("chainage>" & Convert.ToString(drspoles(0)("distance"), System.Globalization.CultureInfo.InvariantCulture), "chainage")
                ' The first row above the pole is the nearest one on the right. If there is no
                ' ground point on that side, indexing throws and the handler returns False.
                newchl = drs(0)("chainage")
            End If

            drspoles = dt_profpoles.Select("distance=" & newchl.ToString(System.Globalization.CultureInfo.InvariantCulture))
            If drspoles.Count > 0 Then
                MsgBox("Pole cannot be moved to that position", MsgBoxStyle.Information, "Snap pole")
                Return False
            End If
            newCh = newchl
            MoveaPole(sID, newCh)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks for a minimum clearance, defaulting to the stored profiler option or 0.5, and lists
    ''' every intercircuit clearance below it in a grid window. Cancelling the prompt returns an
    ''' empty string, so nothing happens.
    ''' </summary>
    Friend Sub CheckInterCCTclearances()
        Try
            Dim w As Single = CType(PnWModel.clspnwmodel.GetPnWOpt("profiler", "defIntercctClear", 0.5), Single)
            Dim sclear As String = InputBox("Enter minimum clearance", "Check intercircuit clearances", w.ToString)
            If sclear.Length > 0 Then
                Dim CCls As New ClearanceChecks
                ' Text that cannot be converted to Single throws, and the handler reports it.
                CCls.MinimumClearance = CType(sclear, Single)
                Dim ls As Generic.List(Of String) = CCls.CheckIntercct
                Dim newfrm As New frmGrid0
                Dim dg As DataGridView = newfrm.DataGridView1

                dg.RowHeadersVisible = False
                dg.AllowUserToAddRows = False
                dg.AllowUserToDeleteRows = False
                dg.Columns.Add("1", "Segment 1")
                dg.Columns.Add("2", "Temperature")
                dg.Columns.Add("3", "Segment 2")
                dg.Columns.Add("4", "Temperature")
                dg.Columns.Add("5", "Chainage")
                dg.Columns.Add("6", "Clearance")
                newfrm.Width = dg.Columns(0).Width + dg.Columns(1).Width + dg.Columns(2).Width + dg.Columns(3).Width + dg.Columns(4).Width + dg.Columns(5).Width + 3
                dg.Columns(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Dim vals() As String
                ' Each result string is split on semicolons into six columns: segment,
                ' temperature, segment, temperature, chainage and clearance.
                For Each s As String In ls
                    vals = s.Split(";")
                    dg.Rows.Add(vals(0), vals(1), vals(2), vals(3), vals(4), vals(5))

                Next
                dg.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                ' Only the local reference is dropped here; the form still owns the grid.
                dg = Nothing
                Dim str_unitType As String
                ' The unit suffix follows the model's metric setting.
                If clspnwmodel.Metric = True Then str_unitType = "m" Else str_unitType = "ft"
                newfrm.lblText.Text = "Intercircuit clearances below the minimum clearance of " & sclear & str_unitType
                newfrm.Text = "Clearances"
                newfrm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
                ' The form is shown modelessly, so the user can keep working on the profile with
                ' the list open.
                newfrm.Show()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "cct_Clearances_click")
        End Try
    End Sub


End Module
