' Finds spans whose lowest clearance falls below MinimumClearance, and pairs of spans in different
' segments that come closer than it, and returns each finding as a semicolon-joined string for
' display. The constructor reads the measurefilter option and builds cColl, a Collection keyed
' "<segment>_low" and "<segment>_high" that holds the coldest and hottest included temperature of
' each segment. When the filter is on, cColl limits which temperatures are reported.
' CheckAllClearances fills aList through FindAllSpansBelowMinimum and SaveIfHottestCCT, while
' CheckIntercct reads CCTSegs directly. MinimumClearance starts at 0, so callers set it before
' running either check.
Option Compare Text
Public Class ClearanceChecks
    Private bFilter As Boolean = False
    ''' <summary>
    ''' Built once in the constructor, so segments or temperatures added later have no keys here.
    ''' </summary>
    Private cColl As New Collection    'gets the hottest and coldest temp for each segment
    Private aList As New List(Of ClearanceInfo)   'list with all clearance info about spans below minimum

    Public MinimumClearance As Single

    Sub New()
        ' When true, only the hottest temperature of a segment is reported as a low span, and
        ' crossing checks keep only hot-against-cold pairings.
        bFilter = PnWModel.clspnwmodel.GetPnWOpt("profiler", "measurefilter", True)
        cColl = HottestAndColdestTempInEachSegment()
        MinimumClearance = 0
    End Sub

    ''' <summary>
    ''' checks clearance in all segments and saves it in aList
    ''' </summary>
    ''' <returns>list with segment/temp and clearance</returns>
    Public Function CheckAllClearances() As List(Of String)
        Try
            Dim aCol As New List(Of String)

            FindAllSpansBelowMinimum()

            'Send spans where issues where found to display in table
            Dim iIterator As Int16
            Dim aClear As ClearanceInfo
            For iIterator = 0 To aList.Count - 1
                aClear = aList.Item(iIterator)
                ' Row layout is LPole;RPole;Seg;Temp;clearance, with clearance rounded to two
                ' decimals, so 1.234 becomes 1.23.
                aCol.Add(Join({aClear.LPole, aClear.RPole, aClear.Seg, aClear.Temp, Math.Round(aClear.Clearance, 2)}, ";"))
            Next

            Return aCol
        Catch ex As Exception
            ' On error the message box is titled with the method name and Nothing is returned, so
            ' callers must test for Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    Private Sub FindAllSpansBelowMinimum()
        ' Iterate through all CCT to find spans that failed
        Dim iIterator As Integer
        Dim aCCT As CCTDetails
        Try
            ' CCTSegs is read as a 1-based collection, from 1 to Count.
            For iIterator = 1 To CCTSegs.Count
                aCCT = CCTSegs.Item(iIterator)
                ' Uplift-only entries are skipped here and in CheckIntercct.
                If aCCT.UpliftCheckonly Then Continue For
                ' The comparison is strict, so a clearance exactly equal to MinimumClearance
                ' passes.
                If aCCT.MinClearanceXY.Y < MinimumClearance Then SaveIfHottestCCT(aCCT) 'Save if it is the hottest CCT or no filter
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


    Private Sub SaveIfHottestCCT(ByVal aCCT As CCTDetails)
        Try
            ' With the filter on, the CCT is kept only if its Temp equals the segment's "_high"
            ' entry. For a segment at 5, 15 and 50, only the 50 row is saved. With the filter off,
            ' every failing temperature is saved.
            If (bFilter = True AndAlso aCCT.Temp = cColl.Item(aCCT.Segment & "_high")) OrElse (bFilter = False) Then
                Dim aClear As New ClearanceInfo
                aClear.Clearance = aCCT.MinClearanceXY.Y
                aClear.LPole = aCCT.LPole
                aClear.RPole = aCCT.RPole
                aClear.Seg = aCCT.Segment
                aClear.Temp = aCCT.Temp
                aClear.Done = False
                aList.Add(aClear)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' finds hotter and colder temps in each segment
    ''' </summary>
    ''' <returns>collection with segment temps </returns>
    Public Shared Function HottestAndColdestTempInEachSegment() As Collection
        Try
            Dim cColl As New Collection

            Dim aDataRow As DataRow
            Dim arrSegs As DataRow()
            For Each aDataRow In dt_segments.Rows()
                ' Takes the included temperature rows of this segment, sorted ascending by temp.
                ' If there are none, arrSegs(0) throws and the message box is shown.
                arrSegs = Dt_seg_temps.Select("strsection=" & "'" & aDataRow.Item("strainsect") & "' and include", "temp")
                cColl.Add(arrSegs(0).Item("temp"), aDataRow.Item("strainsect") & "_low")    'first temp is the lowest
                ' For temperatures 5, 15 and 50, "_low" gets 5 and "_high" gets 50.
                cColl.Add(arrSegs(arrSegs.Count - 1).Item("temp"), aDataRow.Item("strainsect") & "_high")    'last temp is the highest
            Next

            Return cColl
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' checks that clearance between segments that intersect is ok
    ''' </summary>
    ''' <returns>list with segment/temps that intersects and clearance</returns>
    Public Function CheckIntercct() As List(Of String)
        Try
            'find cct that are crossing tha don't meet minimum clearance
            Dim aCol As New List(Of String)

            Dim k1 As Int16
            Dim k2 As Int16
            Dim ichainage As Single
            Dim ptchainage As Single
            Dim Lcctseg1 As CCTDetails
            Dim Lcctseg2 As CCTDetails
            ' Each CCT is paired only with later ones, so each unordered pair is checked once.
            For k1 = 1 To CCTSegs.Count
                Lcctseg1 = CCTSegs.Item(k1)
                If Lcctseg1.UpliftCheckonly = True Then Continue For
                For k2 = k1 + 1 To CCTSegs.Count
                    Lcctseg2 = CCTSegs.Item(k2)
                    If Lcctseg2.UpliftCheckonly = True Then Continue For
                    ' Option Compare Text makes this name comparison case-insensitive.
                    If Lcctseg2.Segment <> Lcctseg1.Segment Then
                        ' The chainage ranges must overlap strictly, so spans that only touch at
                        ' an end are skipped. For example, 0–100 and 80–200 overlap on 80–100.
                        If Lcctseg2.Lch < Lcctseg1.Rch And Lcctseg2.Rch > Lcctseg1.Lch Then
                            'cct intersect
                            Dim minL As Single = Math.Max(Lcctseg1.Lch, Lcctseg2.Lch)
                            Dim maxR As Single = Math.Min(Lcctseg1.Rch, Lcctseg2.Rch)
                            ' This start value stays in place if no point qualifies, so a pair is
                            ' reported only if MinimumClearance is above 1000.
                            Dim Spanclearanceinblock As Single = 1000
                            Dim ptclearanceinblock As Single
                            ' Steps one chainage unit at a time from minL. A fractional maxR is
                            ' therefore not reached exactly.
                            For ichainage = minL To maxR
                                ' Each ProfilePoint is evaluated at the chainage's offset from its
                                ' own span's left end. The sign of the difference shows which
                                ' span's value is larger.
                                ptclearanceinblock = ProfileCommon.ProfilePoint(Lcctseg1.Lch, Lcctseg1.LattAbs, Lcctseg1.Rch, Lcctseg1.RattAbs, ichainage - Lcctseg1.Lch, Lcctseg1.Sag) -
                                                     ProfileCommon.ProfilePoint(Lcctseg2.Lch, Lcctseg2.LattAbs, Lcctseg2.Rch, Lcctseg2.RattAbs, ichainage - Lcctseg2.Lch, Lcctseg2.Sag)
                                If Math.Abs(ptclearanceinblock) < Spanclearanceinblock Then
                                    If bFilter Then
                                        ' A positive difference counts only when the first span is
                                        ' at its segment's hottest temperature and the second at
                                        ' its coldest. A non-positive difference needs the reverse
                                        ' pairing.
                                        If (ptclearanceinblock > 0 And cColl.Item(Lcctseg1.Segment & "_high") = Lcctseg1.Temp And cColl.Item(Lcctseg2.Segment & "_low") = Lcctseg2.Temp) Or
                                            (ptclearanceinblock <= 0 And cColl.Item(Lcctseg1.Segment & "_low") = Lcctseg1.Temp And cColl.Item(Lcctseg2.Segment & "_high") = Lcctseg2.Temp) Then
                                            Spanclearanceinblock = Math.Abs(ptclearanceinblock) 'an actual clearance
                                            ptchainage = ichainage
                                        End If
                                    Else
                                        Spanclearanceinblock = Math.Abs(ptclearanceinblock) 'an actual clearance
                                        ptchainage = ichainage
                                    End If
                                End If
                            Next

                            If Spanclearanceinblock < MinimumClearance Then
                                ' Row layout is Segment1;Temp1;Segment2;Temp2;chainage;clearance.
                                aCol.Add(Join({Lcctseg1.Segment, Lcctseg1.Temp, Lcctseg2.Segment, Lcctseg2.Temp, ptchainage, Math.Round(Spanclearanceinblock, 2)}, ";"))
                            End If
                        End If
                    End If
                Next
            Next

            Return aCol

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try

    End Function

End Class
