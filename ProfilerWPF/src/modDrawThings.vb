' Draws the ground profile with up to three clearance lines above it, and starts the drawing of
' circuit segments. GroundObject.Draw walks the ground-level table in chainage order. It adds a
' vertex to the ground polyline and to each enabled clearance polyline, with heights scaled by Vs.
' If there are no ground rows but there are poles, it adds level rows reaching 5 past the farthest
' pole and jumps back to draw them. The module-level flags bDrawClearance1–3 and the handles
' hClear1–3 are shared by Draw, the colour step and the dash step, which must run in that order.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows
Imports clsProfileCommon
Imports GUI
Imports Microsoft.Win32
Imports PnWModel
Imports ProfileCalcs
Imports ProfileFunctions
Imports WPFProfileGUI


Module modDrawThings

    Public Class GroundObject
        Inherits ProfileFunctions.GroundObject
        Public Overrides Sub Draw()
            Try
                ' This is reset on every draw. The three bDrawClearance flags then decide, for
                ' each line, whether it is created, given vertices, coloured and dashed.
                bDrawClearance3 = False
                Dim objinst As Integer
                Dim dr1() As DataRow
                ' clear1 and clear2 are the default offsets above ground, used for any row whose
                ' own clearance is blank. An offset of 0 or less means that row gets no vertex on
                ' that line.
                Dim clear1 As Single = CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1", "0"))
                Dim clear2 As Single = CSng(PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2", 0.0))


                DoWeDrawClearanceLines()

                GUI.SetToLayer(GUIcommon.lgnd)
                If GlTable.Rows.Count > 0 Then
' The GoTo after the synthetic rows lands here and skips the row-count test. Control then carries
' on to the background worker below.
DrawGround:
                    objinst = GUI.PolylineAdd(0, False, False)
                    If bDrawClearance1 Then hClear1 = GUI.PolylineAdd(0, False, False)
                    If bDrawClearance2 Then hClear2 = GUI.PolylineAdd(0, False, False)
                    If bDrawClearance3 Then hClear3 = GUI.PolylineAdd(0, False, False)
                    dr1 = GlTable.Select(Nothing, "chainage")
                    ' For ground types 3 and 4, the ground starts at chainage 0, level 0. The
                    ' clearance lines start at the ground height found at chainage 0 plus their
                    ' offset.
                    If clsProfileCommon.ProfileCommon.gndType = 4 Or clsProfileCommon.ProfileCommon.gndType = 3 Then
                        GUI.PolylineVertex(objinst, 0, 0, 0)
                        If bDrawClearance1 AndAlso clear1 > 0 Then GUI.PolylineVertex(hClear1, 0, 0, (GroundHeightAtChainage(0) + clear1) * Vs)
                        If bDrawClearance2 AndAlso clear2 > 0 Then GUI.PolylineVertex(hClear2, 0, 0, (GroundHeightAtChainage(0) + clear2) * Vs)
                        If bDrawClearance3 Then GUI.PolylineVertex(hClear3, 0, 0, (GroundHeightAtChainage(0) + Line3rd) * Vs)
                    End If
                    Dim clr As Single
                    ' Rows with a blank chainage or level are skipped on every line, comments
                    ' included.
                    For i As Integer = 0 To dr1.Count - 1
                        If dr1(i)("chainage").ToString.Length > 0 AndAlso dr1(i)("level").ToString.Length > 0 Then
                            GUI.PolylineVertex(objinst, 0, CDbl(dr1(i)("chainage")), CDbl(dr1(i)("level") * Vs))
                            If dr1(i)("clearance1").ToString = "" Then
                                clr = clear1
                            Else
                                clr = CSng(dr1(i)("clearance1"))
                                ' If this row's clearance differs from the previous row's, an
                                ' extra vertex at the previous chainage makes a vertical step.
                                ' Example: level 10 at chainages 0 and 50, clearance 6 then 7. The
                                ' vertices are (0,16), (0,17), (50,17), times Vs. The step is
                                ' added only when the current row has its own value.
                                If i > 0 Then
                                    If clr <> If(dr1(i - 1)("clearance1").ToString = "", clear1, CSng(dr1(i - 1)("clearance1"))) Then
                                        If bDrawClearance1 Then
                                            GUI.PolylineVertex(hClear1, 0, CDbl(dr1(i - 1)("chainage")), CDbl((dr1(i - 1)("level") + clr) * Vs))
                                        End If
                                    End If
                                End If
                            End If
                            ' A zero or negative clearance leaves this row out of the line, so the
                            ' line runs straight between its neighbours.
                            If bDrawClearance1 AndAlso clr > 0 Then GUI.PolylineVertex(hClear1, 0, CDbl(dr1(i)("chainage")), CDbl((dr1(i)("level") + clr) * Vs))
                            If dr1(i)("clearance2").ToString = "" Then
                                clr = clear2
                            Else
                                clr = CSng(dr1(i)("clearance2"))
                                If i > 0 Then
                                    If clr <> If(dr1(i - 1)("clearance2").ToString = "", clear2, CSng(dr1(i - 1)("clearance2"))) Then
                                        If bDrawClearance2 Then
                                            GUI.PolylineVertex(hClear2, 0, CDbl(dr1(i - 1)("chainage")), CDbl((dr1(i - 1)("level") + clr) * Vs))
                                        End If
                                    End If
                                End If
                            End If
                            If bDrawClearance2 AndAlso clr > 0 Then GUI.PolylineVertex(hClear2, 0, CDbl(dr1(i)("chainage")), CDbl((dr1(i)("level") + clr) * Vs))
                            ' The third line uses the single Line3rd offset, with no per-row
                            ' override and no positive check.
                            If bDrawClearance3 Then GUI.PolylineVertex(hClear3, 0, CDbl(dr1(i)("chainage")), CDbl((dr1(i)("level") + Line3rd) * Vs))
                            ' Row comments are drawn as text at the row's chainage, one level unit
                            ' below the ground.
                            If Not IsDBNull(dr1(i)("comment")) AndAlso dr1(i)("comment").length > 0 Then
                                GUI.AddText2(dr1(i)("comment").ToString, CDbl(dr1(i)("chainage")), CDbl((dr1(i)("level") - 1) * Vs), 8, 2.2, 1, 45, 0)
                            End If
                        End If
                    Next
                    ' Colour and dash act on the handles just filled with vertices, so they must
                    ' follow the loop.
                    ChangeColourOfClearanceLines()
                    SetClearanceLinesDash()
                Else
                    ' With no ground rows, flat level-0 ground is made from the pole positions.
                    ' With no poles either, nothing is drawn.
                    If dt_profpoles.Rows.Count > 0 Then

                        Dim maxdist As Single
                        ' Poles are sorted by ascending distance, so the last row holds the
                        ' farthest one. For example, a farthest pole at 120 gives a ground end at
                        ' 125.
                        dr1 = dt_profpoles.Select("distance>=0", "distance")
                        maxdist = dr1(dr1.Length - 1)("distance")
                        Dim Dr As DataRow
                        ' Types 3 and 4 need only the end row, because their start vertex at 0 is
                        ' added at the drawing step. Other types get rows at both 0 and the end.
                        If (clsProfileCommon.ProfileCommon.gndType = 3 Or clsProfileCommon.ProfileCommon.gndType = 4) Then
                            Dr = GlTable.NewRow
                            With Dr
                                .Item("distance") = maxdist + 5
                                .Item("slope") = 0
                                .Item("chainage") = maxdist + 5
                                .Item("level") = 0
                                .Item("easting") = Math.Round(maxdist + 5, 2)
                                .Item("northing") = 0
                                .Item("clearance1") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1")
                                .Item("clearance2") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2")
                            End With
                            GlTable.Rows.Add(Dr)
                            GoTo DrawGround
                        Else
                            Dr = GlTable.NewRow
                            With Dr
                                .Item("chainage") = 0
                                .Item("level") = 0
                                .Item("easting") = 0
                                .Item("northing") = 0
                                .Item("clearance1") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1")
                                .Item("clearance2") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2")
                            End With
                            GlTable.Rows.Add(Dr)
                            Dr = GlTable.NewRow
                            With Dr
                                .Item("chainage") = maxdist + 5
                                .Item("level") = 0
                                .Item("easting") = Math.Round(maxdist + 5, 2)
                                .Item("northing") = 0
                                .Item("clearance1") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1")
                                .Item("clearance2") = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2")
                            End With
                            GlTable.Rows.Add(Dr)
                            GoTo DrawGround
                        End If
                    End If
                End If

                ' Height generation runs on a background worker once drawing is done. An exception
                ' earlier in Draw skips it.
                Dim tGLHtsGenerate As New BackgroundWorker
                AddHandler tGLHtsGenerate.DoWork, AddressOf GLHtsGenerate
                tGLHtsGenerate.RunWorkerAsync()

            Catch ex As Exception
                MsgBox("Error in drawgnd" & vbNewLine & ex.Message, vbInformation, "Profiler")
            End Try

        End Sub
        ''' <summary>
        ''' The background option picks the second line's colour: yellow when it is "1", red
        ''' otherwise. The first line is always green and the third always yellow.
        ''' </summary>
        Private Sub ChangeColourOfClearanceLines()
            Try
                If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
                    If bDrawClearance1 Then GUI.SetObjectColour(hClear1, "green")
                    If bDrawClearance2 Then GUI.SetObjectColour(hClear2, "yellow")
                    If bDrawClearance3 Then GUI.SetObjectColour(hClear3, "yellow")
                Else
                    If bDrawClearance1 Then GUI.SetObjectColour(hClear1, "green")
                    If bDrawClearance2 Then GUI.SetObjectColour(hClear2, "red")
                    If bDrawClearance3 Then GUI.SetObjectColour(hClear3, "yellow")
                End If


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
            End Try
        End Sub
        ''' <summary>
        ''' This applies the shared dash line type through the library's handle property. It relies
        ''' on the handles made in Draw.
        ''' </summary>
        Private Sub SetClearanceLinesDash()
            Dim dash As IntPtr = clsFontsInProfiler.ltDash
            If bDrawClearance1 Then GUI.PutHandle(hClear1, 5021, dash)
            If bDrawClearance2 Then GUI.PutHandle(hClear2, 5021, dash)
            If bDrawClearance3 Then GUI.PutHandle(hClear3, 5021, dash)

        End Sub
    End Class

    Friend Class DrawSegments
        Inherits ProfileFunctions.DrawSegments
        ''' <summary>
        ''' Standard and uplift temperatures are set before any segment is drawn. If the segment
        ''' list is Nothing, nothing is drawn and LoadInCCTInfo is not called. A row with a null
        ''' strain section is removed instead of drawn. Otherwise StrainSection is set first,
        ''' because DrawIfAValidSegment takes no argument. The error message shows that section, so
        ''' the failing segment can be identified.
        ''' </summary>
        Public Overrides Sub Segment_Draw()
            Try
                Dim lStorVoltsToDraw As New List(Of DataRow)
                stdtemp = clspnwmodel.StandardTemperature
                GUI.SetToLayer(GUIcommon.Lccts)
                UpliftTemperature = CSng(clspnwmodel.GetPnWOpt("profiler", "uplifttemp", 0.0F))

                'work out which segments/voltages to draw
                lStorVoltsToDraw = SegmentsStuff.WorkOutWhatSegmentsToInclude(SectToDraw)

                If IsNothing(lStorVoltsToDraw) Then
                Else

                    For Each dr_a_segment In lStorVoltsToDraw
                        If IsDBNull(dr_a_segment("strainsect")) Then
                            RemoveNullSegment()
                        Else

                            StrainSection = dr_a_segment("strainsect")

                            DrawIfAValidSegment()
                        End If
                    Next
                    LoadInCCTInfo()


                End If

            Catch ex As Exception
                MsgBox("segment " & StrainSection & vbNewLine & ex.Message, vbInformation, "Segment_Draw")
            End Try

        End Sub

    End Class


End Module
