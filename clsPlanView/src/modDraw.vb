Imports Structures
Imports System.Windows.Forms
Imports PnWModel

Module modDraw
    Friend dt_constr As DataTable

    Friend DXFout As New SavetoDXF
    Friend dictEnt As New Dictionary(Of Integer, String)
    Friend PolesConstr As New Collection
    Friend Structure PlCon
        Dim E1 As Double
        Dim N1 As Double
        Dim E2 As Double
        Dim N2 As Double
    End Structure

    Friend ProfilerBackground As Short
    Friend hLcWnd2, hLcDrw2, hBlock2, lgnd2, Lpole2, lPts2, LGrid2, lNotes2, Lccts2 As Integer

    ''' <summary>
    ''' Draws a circle, a label and a hover note for each pole in dt_profpoles, plus a two-sided
    ''' cross-arm for poles that have construction rows and a neighbouring pole. dt_constr must be loaded first.
    ''' </summary>
    Friend Sub DrawPoles()
        Try
            'Add the poles to the plan view
            Call Lcad.PropPutHandle(hLcDrw2, 511, Lpole2)


            If dt_profpoles.Rows.Count > 0 Then

                Dim pl As clsProfileCommon.PoleDetails

                Dim NPtch, EPtch, Ch, gndLevel As Single
                Dim east_pole, north_pole As Double
                Dim ent As Integer
                Dim info As String
                Dim stFilter As String
                Dim ConnPole As DataRow()

                ' Each pass sets the pole layer again before the circle, because the label step
                ' leaves the notes layer active.
                For i = 0 To dt_profpoles.Rows.Count - 1
                    pl = New clsProfileCommon.PoleDetails
                    pl.PoleID = dt_profpoles.Rows(i).Item("id")

                    ' Rows with a blank ID are skipped before anything is drawn.
                    If IsNothing(pl.PoleID) OrElse pl.PoleID.Length = 0 Then Continue For

                    Ch = dt_profpoles.Rows(i).Item("distance")

                    pl.Ch = Ch

                    gndLevel = groundline_planview.GroundHeightAtChainage(Ch)

                    pl.gndLevel = gndLevel

                    pl.HtAG = dt_profpoles.Rows(i).Item("heightag")

                    pl.Stayed = dt_profpoles.Rows(i).Item("stayed")

                    'find the setout values for the selected line
                    east_pole = dt_profpoles.Rows(i).Item("easting")

                    north_pole = dt_profpoles.Rows(i).Item("northing")

                    'draw circle on plan view at approx. pole location
                    If DXFout.DoDXF Then
                        DXFout.DXFCircle(east_pole.ToString, north_pole.ToString, "0", "2", "-1", "0")
                        DXFout.DXFText((east_pole + 3).ToString, north_pole.ToString, "0", "3", pl.PoleID, "-1", clspnwmodel.GetPnWOpt("dxf", "font", "ISOCP"), "0", 0, 0, "0")
                    End If
                    'define layer to add circle on
                    Call Lcad.PropPutHandle(hLcDrw2, 511, Lpole2)

                    'add to the plan view ( with 2m dia.)
                    ent = Lcad.BlockAddCircle(hBlock2, east_pole, north_pole, 2, -1)
                    info = "Pole ID: " & pl.PoleID & vbCrLf & "Chainage: " & pl.Ch & vbCrLf & "Ht above ground: " & pl.HtAG & vbCrLf & "Easting: " & Math.Round(east_pole, 2) & vbCrLf & "Northing: " & Math.Round(north_pole, 2)

                    ' The same note is stored for the circle here and for the label below, so
                    ' hovering either shows it. A repeated entity key raises an error.
                    dictEnt.Add(ent, info)

                    'Add the constuctions to screen
                    stFilter = "pole='" + pl.PoleID + "'"


                    ConnPole = dt_constr.Select(stFilter)

                    If ConnPole.Count > 0 AndAlso dt_profpoles.Rows.Count > 1 Then
                        Dim r As Integer
                        ' The direction comes from the next pole, or from the previous one for the
                        ' last row.
                        If i < dt_profpoles.Rows.Count - 1 Then
                            r = i + 1
                        Else
                            r = i - 1

                        End If
                        Dim P2, R2 As Double

                        P2 = dt_profpoles.Rows(r).Item("easting")

                        R2 = dt_profpoles.Rows(r).Item("northing")

                        Dim constr As PlCon

                        Dim slg0 As Single


                        ' Adding pi/2 turns the line direction into its perpendicular. Example: a
                        ' neighbour 10 east and 10 north gives atan(1)+pi/2 = 135 degrees, so the
                        ' arm ends sit about 2.83 west and 2.83 north.
                        slg0 = Math.Atan((R2 - north_pole) / (P2 - east_pole)) + Math.PI / 2


                        Dim easting, northing As Double

                        'Set the arm as long as the text string on screen(4m)
                        easting = east_pole + 4 * Math.Cos(slg0)

                        northing = north_pole + 4 * Math.Sin(slg0)

                        'store the vector end coords for later usage placing the anchor circles
                        ent = Lcad.BlockAddLine(hBlock2, east_pole, north_pole, easting, northing)


                        constr.E1 = easting

                        constr.N1 = northing

                        ' Adding pi points the second arm the opposite way. Because both sides are
                        ' drawn, the half-turn ambiguity of Atan does not matter.
                        easting = east_pole + 4 * Math.Cos(Math.PI + slg0)

                        northing = north_pole + 4 * Math.Sin(Math.PI + slg0)


                        ent = Lcad.BlockAddLine(hBlock2, east_pole, north_pole, easting, northing)


                        constr.E2 = easting
                        constr.N2 = northing

                        ' Keyed by pole ID, so a repeated ID raises an error.
                        PolesConstr.Add(constr, pl.PoleID)

                    End If

                    'Add the pole number
                    'define layer to add text on   
                    Call Lcad.PropPutHandle(hLcDrw2, 511, lNotes2)
                    'add text at top of the pole circle on the plan view
                    ent = Lcad.BlockAddText2(hBlock2, pl.PoleID, east_pole, north_pole + 3, 1, 3, 1, 0, 0)
                    ' Only background value 2 gives blue labels.
                    If ProfilerBackground = 2 Then
                        Lcad.PropPutStr(ent, 3003, "blue")
                    Else
                        Lcad.PropPutStr(ent, 3003, "yellow")
                    End If

                    dictEnt.Add(ent, info)
                Next

            End If
        Catch ex As Exception
            ' Any error ends the loop, so the remaining poles are not drawn.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Module
