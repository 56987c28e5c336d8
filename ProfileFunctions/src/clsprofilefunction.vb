' Sizes profile labels against a length threshold, and offers profile operations: renaming poles
' in chainage order, clearing project state, raising a plot maximum above pole tops, and measuring
' clearances between the two last-selected items. clsFontsInProfiler reads the shared MaxLength,
' which must be set before its properties are read. clsProfileFunctions works on module-level
' state such as dt_profpoles, LastSelected, CCTsegs, ProfileCommon and GroundLine. Measure picks a
' case from the types of the two selections and hands the pole and object cases to helpers. Those
' helpers find the nearest table row and compute wire heights with ProfileCommon.ProfilePoint.
' Each method catches its own errors, shows them in a message box and returns an empty string,
' Nothing or False.
Option Explicit On

Imports PnWModel
Imports PnWModel.clspnwmodel
Imports GUI
Imports GUI.clsGUI
Imports Structures.modStructures
Imports System.ComponentModel
Imports ProfilerWPFwindows
Imports System.Windows
Imports System.Windows.Input

Public Class clsFontsInProfiler
    ''' <summary>
    ''' Shared by every caller, and re-read on each property access below, so changing it changes
    ''' the returned sizes straight away.
    ''' </summary>
    Public Shared MaxLength As Single              'MaxLength is set from the modCommonStuff.MaxLength  variable in clsProfile

    Public Shared ReadOnly Property CCTLabel As Single
        Get
            ' The threshold here is a fixed 100, not the "lengthforscaling" option: MaxLength 80
            ' gives 1, while exactly 100 gives 2 because the test is strictly less than.
            Select Case clsFontsInProfiler.MaxLength
                Case Is < 100
                    Return 1
                Case Else
                    Return 2
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property Spans As Single
        Get
            Select Case clsFontsInProfiler.MaxLength
                ' The option is read and converted with CSng on every access, with "100" as the
                ' default; a non-numeric option value makes CSng throw, and nothing here catches
                ' it. With the option at 150, a MaxLength of 120 gives 1.5.
                Case Is < CSng(GetPnWOpt("profiler", "lengthforscaling", "100"))
                    Return 1.5
                Case Else
                    Return 3
            End Select
        End Get
    End Property
    Public Shared ReadOnly Property IDlabels As Single
        Get
            Select Case clsFontsInProfiler.MaxLength
                Case Is < CSng(GetPnWOpt("profiler", "lengthforscaling", "100"))
                    Return 2
                Case Else
                    ' At or above the threshold the size comes from the "poletextht" option,
                    ' defaulting to 3, rather than a fixed value.
                    Return CSng(GetPnWOpt("profiler", "poletextht", "3"))
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Written only through the write-only property below, and zero until it is set.
    ''' </summary>
    Private Shared _ltDash1 As Integer
    Public Shared WriteOnly Property ltDash1 As Integer
        Set(value As Integer)

            _ltDash1 = value
        End Set
    End Property
    Private Shared _ltDash12 As Integer
    Public Shared WriteOnly Property ltDash12 As Integer
        Set(value As Integer)

            _ltDash12 = value
        End Set
    End Property
    ''' <summary>
    ''' Short profiles (below the scaling threshold) get the _ltDash12 value and longer ones get
    ''' _ltDash1, with the Integer widened to Single.
    ''' </summary>
    Public Shared ReadOnly Property ltDash As Single
        Get

            Select Case clsFontsInProfiler.MaxLength
                Case Is < CSng(GetPnWOpt("profiler", "lengthforscaling", "100"))
                    Return _ltDash12
                Case Else
                    Return _ltDash1
            End Select

        End Get
    End Property
End Class


Public Class clsProfileFunctions
    ''' <summary>
    ''' Stores the model and GUI in shared state, so code reading modCommonStuff._GUI sees the GUI
    ''' from the most recent construction.
    ''' </summary>
    Public Sub New(_apimodel As clspnwmodel, _GUI As clsGUI)
        apiModel = _apimodel
        modCommonStuff._GUI = _GUI
    End Sub
    Friend Sub RenamePolesInSequence() 'rename the poles at selected points

        Try
            'change names
            Dim allnames(0 To -1) As String
            Dim frmPolesInOForder As New frmPolesInOrder
            ' Closing the window without OK renames nothing.
            If frmPolesInOForder.ShowDialog() = False Then Exit Sub
            Dim polefrst As String = frmPolesInOForder.Prefix
            Dim polesequence As Long = frmPolesInOForder.StartNumber

            'offset chainage(change distance selection)
            Dim Row As DataRow
            Dim id As String
            Dim newid As String
            Dim tmpdat As DataView

            Dim nxtn As Long = polesequence


            ' A distance-sorted view makes index _i follow chainage order whatever the table's row
            ' order; editing "id" does not move rows, because the sort key is distance.
            tmpdat = New DataView
            tmpdat.Table = dt_profpoles
            tmpdat.Sort = "distance ASC"

            For _i As Short = 0 To tmpdat.Count - 1

                Row = tmpdat(_i).Row
                id = Row.Item("id")
                ' Names are prefix plus start number plus position. With prefix "P" and start 10,
                ' poles at distances 50, 0 and 120 become P11, P10 and P12.
                newid = polefrst & (nxtn + _i).ToString
                Row.Item("id") = newid

                ' The row already holds the new id; RenamePole receives the new id first and the
                ' old one second.
                RenamePole(newid, id)
            Next
            MsgBox("Rename completed", MsgBoxStyle.Information, "Rename Poles")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Public Sub ClearTheLotEX()
        ResetDatasetProfile()
        ProjTitle = ""
        FileFirstSaved = ""
        SavedFileName = ""
        ClearCollections()
        FileInfoDict.Clear()
        ' The flag is reset last-in-effect so that the emptied project is not reported as having
        ' unsaved changes.
        DatatablesChangedSinceLastSave = False
        ProjRemarks = ""
    End Sub

    Private Sub ResetDatasetProfile()
        Try
            ds_Prof.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Public Function MaxPoleLine(ByVal maxY As Single) As Single
        Try

            ' Begins at the caller's maximum and only ever rises.
            Dim maxLine As Single = maxY

            For Each pole As PoleDetails In PolesDet
                ' Each pole top is gndLevel plus HtAG, and it is compared with the running
                ' maximum, which already includes the 0.5 margin. With maxY 20 and tops 18, 22 and
                ' 22.3, the result is 22.5: 22 lifts it to 22.5, and 22.3 is below that. After an
                ' exception the function returns Single's default of 0.
                If pole.gndLevel + pole.HtAG > maxLine Then
                    maxLine = pole.gndLevel + pole.HtAG + 0.5
                End If
            Next
            Return maxLine
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    Public Sub UpdateclsProfileCommon()

        Try
            With ProfileCommon
                ' Copies the current ground-line table and pole table references into
                ' ProfileCommon, so it works from the tables in use now.
                .dt_gnd = GroundLine.GlTable
                .dt_poles = modCommonStuff.dt_profpoles
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub ClearCollections()

        Try
            PolesDet.Clear()
            CCTsegs.Clear()

            UndoCollection.Clear()
            collCCTlabels.Clear()
            ExternalTiploads.Clear()
            collImages.Clear()
            SegXML.Clear()


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Public Function Measure() As String     'return string representation of overhead powerline clearance at selected circuits
        Try
            Dim selBrushSpacing As Single
            Dim ch As Single
            Dim ans As String = ""
            Dim ch_used As Boolean
            ' Holding either Ctrl key replaces the selection's chainage with a typed one.
            ' Non-numeric input makes Convert.ToSingle throw, which lands in the catch and returns
            ' "".
            If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
                Dim strInput As String = InputBox("Enter chainage to use", "Measure")
                ch = Convert.ToSingle(strInput)
                ch_used = True
            Else
                ch_used = False
            End If

            If LastSelected(0).Type = "cct" And
                LastSelected(1).Type = "cct" Then 'handle clearance between 2 circuits

                Dim cct01 As New CCTDetails
                Dim cct02 As New CCTDetails
                cct01 = LastSelected(0).CCTDet
                cct02 = LastSelected(1).CCTDet

                If ch_used Then
                    selBrushSpacing = ch
                Else
                    ' Without the override, the chainage is the X of the second selection.
                    selBrushSpacing = LastSelected(1).X
                End If
                ' Both circuits' spans are tested against the chosen chainage.
                If cct01.Lch <= selBrushSpacing And cct01.Rch >= selBrushSpacing And
                    cct02.Lch <= selBrushSpacing And cct02.Rch >= selBrushSpacing Then
                    'same span

                    Dim g_lcct As Single
                    Dim g_rcct As Single
                    Dim h_dist, v_dist As Single

                    ' Each circuit's wire height at the chainage comes from its sag curve, given
                    ' the offset from that circuit's left chainage.
                    Dim cctHt01 As Single = ProfileCommon.ProfilePoint(cct01.Lch, cct01.LattAbs, cct01.Rch, cct01.RattAbs, selBrushSpacing - cct01.Lch, cct01.Sag)
                    Dim cctHt02 As Single = ProfileCommon.ProfilePoint(cct02.Lch, cct02.LattAbs, cct02.Rch, cct02.RattAbs, selBrushSpacing - cct02.Lch, cct02.Sag)
                    ' Interpolates each circuit's lateral X between its LX and RX. With Lch 0, Rch
                    ' 100, LX 1, RX 3 and chainage 25, the value is 1 + 0.25 × 2 = 1.5.
                    g_rcct = cct01.LX + ((selBrushSpacing - cct01.Lch) / (cct01.Rch - cct01.Lch)) * (cct01.RX - cct01.LX)
                    g_lcct = cct02.LX + ((selBrushSpacing - cct02.Lch) / (cct02.Rch - cct02.Lch)) * (cct02.RX - cct02.LX)
                    v_dist = Math.Abs(cctHt02 - cctHt01)
                    ' h_dist is the straight-line distance combining the height and lateral
                    ' differences, and is reported as the direct spacing. horizSpacing is the
                    ' lateral part alone.
                    h_dist = Math.Sqrt((cctHt02 - cctHt01) ^ 2 + (g_rcct - g_lcct) ^ 2)
                    Dim horizSpacing As Single = Math.Abs(g_rcct - g_lcct)

                    Dim ch1 As Single
                    Dim ch2 As Single
                    ' The shared stretch runs from the larger left chainage to the smaller right
                    ' chainage. Circuits over 0–100 and 40–150 share 40–100.
                    If cct01.Lch < cct02.Lch Then
                        ch1 = cct02.Lch
                    Else
                        ch1 = cct01.Lch
                    End If
                    If cct01.Rch > cct02.Rch Then
                        ch2 = cct02.Rch
                    Else
                        ch2 = cct01.Rch
                    End If

                    Dim dist As Single
                    ' Only separations under 100 are recorded. If every sample is 100 or more
                    ' apart, the report shows 100 at chainage 0.
                    Dim mindist As Single = 100
                    Dim min_ch As Single = 0
                    Dim distmin As String
                    ' Samples start at ch1 and step by one chainage unit while they do not pass
                    ' ch2. Ends of 40.5 and 43 give samples at 40.5, 41.5 and 42.5.
                    For _j As Single = ch1 To ch2
                        Dim a As Single = ProfileCommon.ProfilePoint(cct01.Lch, cct01.LattAbs, cct01.Rch, cct01.RattAbs, _j - cct01.Lch, cct01.Sag)
                        Dim b As Single = ProfileCommon.ProfilePoint(cct02.Lch, cct02.LattAbs, cct02.Rch, cct02.RattAbs, _j - cct02.Lch, cct02.Sag)
                        g_rcct = cct01.LX + ((_j - cct01.Lch) / (cct01.Rch - cct01.Lch)) * (cct01.RX - cct01.LX)
                        g_lcct = cct02.LX + ((_j - cct02.Lch) / (cct02.Rch - cct02.Lch)) * (cct02.RX - cct02.LX)

                        dist = Math.Sqrt((b - a) ^ 2 + (g_lcct - g_rcct) ^ 2)
                        If dist < mindist Then
                            mindist = dist
                            min_ch = _j
                        End If
                    Next
                    mindist = Math.Round(mindist, 2)
                    distmin = "Vertical spacing " & Math.Round(v_dist, 2) & " @ chainage " & Math.Round(selBrushSpacing, 1) & vbCrLf & "[Direct spacing " & Math.Round(h_dist, 2) & "]" & vbCrLf & "[Horozontal spacing " & Math.Round(horizSpacing, 2) & "]" & vbCrLf & "Closest " & mindist & " @ chainage " & min_ch
                    Return distmin
                Else

                    MsgBox("Selected circuits do not overlap", MsgBoxStyle.Information, "Measure")
                    Return ""
                End If
            ElseIf (LastSelected(0).Type = "cct" And LastSelected(1).Type = "pole") Or
                (LastSelected(1).Type = "cct" And LastSelected(0).Type = "pole") Then
                'vertical clearance between closest pole to selected brushing and selected cct
                Return ClearanceCCT2Pole() 'handle clearance between cct and pole
            ElseIf (LastSelected(0).Type = "cct" And LastSelected(1).Type = "object") Or
                (LastSelected(1).Type = "cct" And LastSelected(0).Type = "object") Then
                'vertical clearance between selected object and selected cct
                Return ClearanceCCT2Object() 'handle clearance between cct and object
            ElseIf (LastSelected(0).Type = "ground" And LastSelected(1).Type = "cct") Or
                (LastSelected(1).Type = "ground" And LastSelected(0).Type = "cct") Then
                Dim brushSpacing As Single
                Dim cct As CCTDetails
                If LastSelected(0).Type = "cct" Then
                    ' The chainage comes from whichever selection is the circuit, unless Ctrl
                    ' supplied one.
                    brushSpacing = LastSelected(0).X
                    cct = LastSelected(0).CCTDet
                Else
                    brushSpacing = LastSelected(1).X
                    cct = LastSelected(1).CCTDet
                End If

                If ch_used Then
                    brushSpacing = ch
                End If

                Dim groundHt As Single = GroundLine.GroundHeightAtChainage(brushSpacing)

                Dim cctht As Single = ProfileCommon.ProfilePoint(cct.Lch, cct.LattAbs, cct.Rch, cct.RattAbs, brushSpacing - cct.Lch, cct.Sag)
                Dim clearance As Single

                Dim XYs As XYs

                ' The closest point is the circuit's stored MinClearanceXY (X chainage, Y
                ' clearance), not a search around the chosen chainage.
                XYs = cct.MinClearanceXY
                clearance = XYs.Y
                Dim ch_ As Single = XYs.X

                ' The spacing at the chosen chainage is the absolute difference between wire
                ' height and ground height.
                Dim Brushing As String = "Vertical spacing of " & Math.Round(Math.Abs(cctht - groundHt), 2) & " @ chainage " & Math.Round(brushSpacing, 1) & vbCrLf
                Dim brushingClosestPoint As String = "Closest " & clearance & " @ chainage " & ch_

                Return Brushing & brushingClosestPoint

            ElseIf (LastSelected(0).Type = "grid" And LastSelected(1).Type = "cct") Or
                (LastSelected(1).Type = "grid" And LastSelected(0).Type = "cct") Then
                ' A grid hit paired with a circuit gets a hint instead of a measurement.
                MsgBox("Select ground and circuit to measure clearance", MsgBoxStyle.Information, "Measure")
                Return ""
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return ""
        End Try

    End Function

    Private Function ClearanceCCT2Pole() As String 'handle clearance between cct and pole
        Try
            Dim ProfPole As DataRow

            Dim cct As New CCTDetails


            If LastSelected(0).Type = "pole" Then
                ' The pole used is the nearest pole row to the selection's X, which may not be the
                ' exact pole clicked.
                ProfPole = FindNearestPoleOrObject(LastSelected(0).X, False)
                cct = LastSelected(1).CCTDet

            Else
                ProfPole = FindNearestPoleOrObject(LastSelected(1).X, False)
                cct = LastSelected(0).CCTDet
            End If

            Dim clearance_Pole2CCT As Single
            Dim GroundHt As Single
            Dim BrushingHt As Single
            ' When no pole row is found, the function falls through and returns "".
            If Not IsNothing(ProfPole) Then

                ' The pole top is its height above ground plus the ground height at the pole's
                ' distance.
                GroundHt = ProfPole("heightag") + GroundLine.GroundHeightAtChainage(CType(ProfPole("distance"), Single))


                Dim bs As Single = ProfileCommon.ProfilePoint(cct.Lch, cct.LattAbs, cct.Rch, cct.RattAbs, ProfPole("distance") - cct.Lch, cct.Sag)

                BrushingHt = bs
                ' The difference is signed, circuit minus pole top, so it is negative when the
                ' wire is below the top.
                clearance_Pole2CCT = Math.Round(BrushingHt - GroundHt, 2)

                Return "Vertical spacing of " & vbCrLf &
                clearance_Pole2CCT & " @ chainage " & ProfPole("distance") & vbCrLf & "above pole " & ProfPole("id")

            End If
            Return ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return ""
        End Try
    End Function
    ''' <returns>Return profile pole or pole</returns>
    Private Function FindNearestPoleOrObject(ByVal Ch As Single, Optional ByVal bObject As Boolean = False) As DataRow
        ' Rows at or before Ch are sorted descending and rows after it ascending, so the first
        ' entry of each list is the closest one on that side. Formatting Ch with InvariantCulture
        ' keeps a decimal point in the filter whatever the locale.
        Try
            Dim poleRowsNearest() As DataRow
            Dim poleRowsFurthest() As DataRow
            Dim furthestDistance As Single
            Dim nearestDistance As Single

            If bObject Then 'bobject
                poleRowsNearest = Dt_profobject.Select("distance<=" & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance DESC")
                poleRowsFurthest = Dt_profobject.Select("distance>" & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")

            Else    'not object - just poles
                poleRowsNearest = dt_profpoles.Select("distance<=" & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance DESC")
                poleRowsFurthest = dt_profpoles.Select("distance>" & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")
            End If
            If poleRowsNearest.Count > 0 Then
                If poleRowsFurthest.Count > 0 Then
                    nearestDistance = Ch - poleRowsNearest(0)("distance")
                    furthestDistance = poleRowsFurthest(0)("distance") - Ch
                    ' Ties go to the row ahead: with Ch 50 and rows at 40 and 60, both gaps are
                    ' 10, and 60 is returned.
                    If nearestDistance < furthestDistance Then
                        Return poleRowsNearest(0)

                    Else
                        Return poleRowsFurthest(0)

                    End If
                Else
                    Return poleRowsNearest(0)
                End If
            Else
                ' With no rows before Ch, the first row ahead is used. With no rows at all,
                ' indexing the empty array throws, the catch shows it, and Nothing is returned.
                Return poleRowsFurthest(0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try

    End Function

    Private Function ClearanceCCT2Object() As String 'handle clearance between cct and object
        Try

            Dim objectHt As Single
            Dim cct As New CCTDetails
            Dim profObject As DataRow

            If LastSelected(0).Type = "object" Then
                profObject = FindNearestPoleOrObject(LastSelected(0).X, True)
                cct = LastSelected(1).CCTDet
            Else
                profObject = FindNearestPoleOrObject(LastSelected(1).X, True)
                cct = LastSelected(0).CCTDet
            End If

            ' objectHt holds the object's distance (its chainage), which is then used for the span
            ' test and as the chainage for the wire height.
            objectHt = profObject("distance")
            If cct.Lch <= objectHt AndAlso cct.Rch >= objectHt Then
                'objects and cct  in same span


                Dim BrushingHt As Single
                Dim cctht As Single
                Dim brushingVertSpacing As Single
                Dim BrushingStat As String

                If IsNothing(profObject) = False Then

                    ' BrushingHt is the object's top: heightag plus the ground height at its
                    ' distance.
                    BrushingHt = profObject("heightag") + GroundLine.GroundHeightAtChainage(CType(profObject("distance"), Single))

                    cctht = ProfileCommon.ProfilePoint(cct.Lch, cct.LattAbs, cct.Rch, cct.RattAbs, objectHt - cct.Lch, cct.Sag)
                    brushingVertSpacing = Math.Round(cctht - BrushingHt, 2)

                    ' The reported spacing is the absolute value, so it does not show whether the
                    ' object is above or below the wire.
                    BrushingStat = "Vertical spacing of " & vbCrLf &
                        Math.Abs(brushingVertSpacing) & " @ chainage " & profObject("distance") & vbCrLf &
                        "to " & profObject("id")


                Else
                    Return ""
                End If
                ' The envelope test uses the hottest circuit sharing the same poles and segment,
                ' not the selected one, with the object top and the object's chainage as
                ' arguments.
                cct = GetHotCCT(cct)
                If DoubleEnvelopeOK(cct, BrushingHt, objectHt) Then
                    Return BrushingStat & vbCrLf & "Double Envelope Test PASS"

                Else
                    Return BrushingStat & vbCrLf & "Double Envelope Test FAIL"

                End If

            End If
            Return "Selections are not in the same span"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return ""
        End Try

    End Function
    Private Function DoubleEnvelopeOK(ByVal cctHot As CCTDetails, ByVal objectHt As Single, ByVal ch As Single) As Boolean
        'return true or false based on double envelope of write ht of lowest wire
        Try
            ' Wire height of the hot circuit at the chainage, taken from its sag curve.
            Dim lwyire As Single = profilecommon.ProfilePoint(cctHot.Lch, cctHot.LattAbs, cctHot.Rch, cctHot.RattAbs, ch - cctHot.Lch, cctHot.Sag)
            ' Passes only when the object top is strictly above the wire height plus twice the
            ' sag. With wire 12 and sag 1.5, an object at 15.5 passes, while one at exactly 15
            ' fails.
            If objectHt > lwyire + 2 * cctHot.Sag Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    Private Function GetHotCCT(ByVal cct1 As CCTDetails) As CCTDetails
        'return cct details for highest temp segment to cct1 argument
        Try
            ' Starts from the given circuit, so it is returned unchanged when no hotter match
            ' exists.
            Dim cct As New CCTDetails
            Dim cct_max_temp As New CCTDetails
            cct_max_temp = cct1

            ' CCTsegs is indexed from 1 to Count. A segment replaces the current choice only when
            ' LPole, RPole and Segment all match and its Temp is strictly higher, so among equal
            ' temperatures the earlier choice stays.
            For _i As Int16 = 1 To CCTsegs.Count     'loop thru each cct filtering for matching colour and select the one with the right/left pole
                cct = CCTsegs(_i)
                ' Part 7.4.2.3.1.a states that circuits shall be considered to be on the same structure if:
                '     i.	at both ends of the span the circuits are connected to the same structure, and
                '     ii.	the circuits are routed along the same side of the structure.
                If cct1.LPole = cct.LPole Then
                    If cct.RPole = cct1.RPole Then
                        If cct.Segment = cct1.Segment Then
                            If cct.Temp > cct_max_temp.Temp Then
                                'found a higher temp ccct for this span
                                cct_max_temp = cct
                            End If
                        End If
                    End If
                End If
            Next
            Return cct_max_temp
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function
End Class
