Option Compare Text
Imports Structures
Imports Structures1

Public Class clsCalcWorstMWL
    'these first two are class-level vars needed for access by all procedures in this class
    'for passing the details of the pole around
    Private aPole As modStructures.PoleData
    'wind dir is defined here as integer in keeping with the loop in old code
    Private WindDir As Integer
    Dim MWLx As Single
    Dim MWLy As Single
    Dim Mwl As Single
    Dim StayForce As Single
    Dim StayWorstLoadSingle As Single
    Dim outf As New TiploadReportFile
    Dim sUnits As String
    Dim WindonPoleMWL As Single
    Dim WindPoleCentroid As Single
    Dim EndDir As Short
    Dim TiploadMagnitude As Single
    Dim Only1StayOutOf2WasUsed As Boolean = False
    Friend PoleID As String = ""
    ''' <summary>
    ''' Compute must run in this order: the wind loop fills loadVec1 and the worst values, stay
    ''' reporting reads them, then face/side loads use the final tip load. On any exception a
    ''' message is shown and Nothing is returned.
    ''' </summary>
    Friend Function Compute(_aPole As modStructures.PoleData, Optional DebugFilename As String = "") As loadsByWindAngle()
        Try

            'this proc begins by making sure everything is as it should be
            'then the first part is to go thru the winds calculating internally for each pole
            DoTheLoadCalcs(_aPole, DebugFilename)

            'resolving the per-stay loads
            Dim aStaySrf As Single = Convert.ToSingle(clspnwmodel.GetPnWOpt("tiploads", "staysrf", "0.8"))
            ' After ExtractStayDetails this is only 0, 1 or 2.
            If mNumstays = 1 Then
                ReportLoadOn1Stay(aStaySrf)
            ElseIf mNumstays = 2 Then
                Assess2Stays(aStaySrf, _aPole, DebugFilename)
            ElseIf mNumstays = 0 Then
                MWLStayLoads = ""
            End If

            ResolveResultantsForRectPole()

            outf.Close()

            If clspnwmodel.Metric Then
                Return loadVec1
            Else
                Return loadVec1
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub DoTheLoadCalcs(_aPole As modStructures.PoleData, outfile As String)
        'This now does the initial part of tiploads report
        'It builds the winds and resolves the resultants on the pole, attachments and conds
        'Basically all the part of the tiploads reports that we dont need to revisit
        Try

            InitialiseForCalcs(_aPole, outfile)

            HeadersForTiploadLogFile()

            mNumstays = ExtractStayDetails(mNumstays)

            LoopThroughWindAngles()

            GetMaxLoads()

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub Assess2Stays(StaySRF As Single, _aPole As modStructures.PoleData, Optional outfile As String = "")
        Try

            ' Either value above zero means one stay worked alone at some direction in the loop.
            ' In that case the per-stay worsts from the loop are reported instead of solving the
            ' two-stay case.
            If WorstLoadStay1whenByItself > 0 Or WorstLoadStay2whenByItself > 0 Then
                'the stays have already been processed
                ReportWorstLoadOnOnly1Stay(_aPole, outfile)

            Else

                If UsingApseudoStay.Used Then

                    'cal.direction is differnet here because numstays=1 here
                    Dim stayDir As Short = UsingApseudoStay.Direction + 180
                    ' This flips the pseudo-stay direction to the load side and wraps it into
                    ' 0-359. For example, 300 becomes 480 and then 120.
                    If stayDir >= 360 Then stayDir -= 360

                    'here, fake load
                    Dim load As Single = loadVec1(MWLworstCase_WindDir).StayLoad

                    Dim r As (dir1Load As Single, dir2Load As Single, vertLoad As Single, valid As Boolean)
                    r = mAPICommon.Calc_Twostays(load, aPole.LeverArm, stayDir, aStays(1), aStays(2), aPole.GndDiam, aPole._Class, aPole.Type, aPole.ID)
                    If r.valid Then
                        Report2Stays(StaySRF, r)
                    Else
                        MWLStayLoads = "Stay loads cannot be calculated."
                        MsgBox("For load case '" & LoadName & "' stay loads cannot" & vbCrLf & "be calculated. Stays have been excluded.", vbCritical + vbOKOnly, "Stays loads")
                    End If

                Else

                    'otherwise, if not pseudo

                    Dim r = mAPICommon.Calc_Twostays(MWLunstayed, aPole.LeverArm, MWLunstayedDir, aStays(1), aStays(2), aPole.GndDiam, aPole._Class, aPole.Type, aPole.ID)
                    If r.valid Then

                        'give this precedence in case there is a worst idx that was set previously
                        xWorstMWL = 0.0!
                        yWorstMWL = 0.0!
                        TiploadMagnitude = 0.0!

                        Report2Stays(StaySRF, r)
                    Else
                        'this gets done if stay loadings cannot be calculated
                        MWLStayLoads = "Stay loads cannot be calculated."
                        MsgBox("For load case '" & LoadName & "' stay loads cannot" & vbCrLf & "be calculated. Stays have been excluded.", vbCritical + vbOKOnly, "Stays loads")

                        ' The unstayed worst is used only when the loop left no stayed worst, i.e.
                        ' every direction had both stays sharing.
                        If xWorstMWL = 0.0 AndAlso yWorstMWL = 0.0 Then
                            xWorstMWL = xWorstMWL_unstayed
                            yWorstMWL = yWorstMWL_unstayed
                            TiploadMagnitude = MWLunstayed
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub Report2Stays(StaySRF As Single, Res As (dir1Load As Single, dir2Load As Single, vertLoad As Single, valid As Boolean))
        Try

            ' The kN-to-lbs conversion is for display only. The percentage uses the unconverted
            ' load.
            MWLStayLoads = "Stay @ " & aStays(1).Direction & "°: " & Math.Round(Conv_kN2lbs(Res.dir1Load), 2) & sUnits
            ' The stay database is looked up only when a model code is present; ExtractStayDetails
            ' stores "" in place of Nothing.
            If aStays(1).StayModelCode.Length > 0 Then
                Dim aStayItem As modStructures.aStayItemFromDB
                aStayItem = clspnwmodel.StaysDB.Item(aStays(1).StayModelCode)
                MWLStayLoads = MWLStayLoads & " (" & Math.Round(Res.dir1Load / (StaySRF * aStayItem.strength) * 100, 0) & "% loaded)"
            End If
            MWLStayLoads = MWLStayLoads & vbCrLf
            MWLStayLoads = MWLStayLoads & "Stay @ " & aStays(2).Direction & "°: " & Math.Round(Conv_kN2lbs(Res.dir2Load), 2) & sUnits
            If aStays(2).StayModelCode.Length > 0 Then
                Dim aStayItem As modStructures.aStayItemFromDB
                aStayItem = clspnwmodel.StaysDB.Item(aStays(2).StayModelCode)
                MWLStayLoads = MWLStayLoads & " (" & Math.Round(Res.dir2Load / (StaySRF * aStayItem.strength) * 100, 0) & "% loaded)"
            End If

            ' Adds onto MWLVert built by GetMaxLoads, so this must run after DoTheLoadCalcs.
            MWLVert += Res.vertLoad

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub ReportWorstLoadOnOnly1Stay(_aPole As modStructures.PoleData, Optional outfile As String = "")

        'This code shuld only be run if the stay worstloads have already been calced
        Try

            Dim formattedValue1 As String
            Dim formattedValue2 As String
            formattedValue1 = Math.Round(WorstLoadStay1whenByItself, 2).ToString
            formattedValue2 = Math.Round(WorstLoadStay2whenByItself, 2).ToString


            If WorstLoadStay1whenByItself > 0 Then
                MWLStayLoads = MWLStayLoads & "Worst load in stay @" & aStays(1).Direction & "°: " & formattedValue1 & sUnits & vbCrLf

                ' The direction line is left out when the load case is not a wind load.
                If clsMisc.NotaWindLoad(LoadName) = False Then
                    MWLStayLoads = MWLStayLoads & "when wind from " & WorstLoadStay1Dir & "°" & vbCrLf
                End If

            End If
            If WorstLoadStay2whenByItself > 0 Then

                MWLStayLoads = MWLStayLoads & "Worst load in stay @" & aStays(2).Direction & "°: " & formattedValue2 & sUnits & vbCrLf

                If clsMisc.NotaWindLoad(LoadName) = False Then
                    MWLStayLoads = MWLStayLoads & "when wind from " & WorstLoadStay2Dir & "°" & vbCrLf
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub ResolveResultantsForRectPole()
        Try

            If aPole.Round = False Then
                ' Splits the worst tip load across the pole axes. For example, 10 kN at 30° from
                ' the orientation gives face 8.66 and side 5.
                faceWorst = TiploadMagnitude * TrigFunctions.Cosd(MWLangle - aPole.Orient)
                sideWorst = TiploadMagnitude * TrigFunctions.Sind(MWLangle - aPole.Orient)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub ReportLoadOn1Stay(StaySRF As Single)
        Try

            MWLStayLoads = "Stay @ " & aStays(1).Direction & "°: " & Math.Round(Conv_kN2lbs(StayWorstLoadSingle), 2) & sUnits
            If aStays(1).StayModelCode.Length > 0 Then
                Dim aStayItem As modStructures.aStayItemFromDB
                aStayItem = clspnwmodel.StaysDB.Item(aStays(1).StayModelCode)
                MWLStayLoads = MWLStayLoads & " (" & Math.Round(StayWorstLoadSingle / (StaySRF * aStayItem.strength) * 100, 0) & "% loaded)"
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub GetMaxLoads()
        Try

            MWLangle = mReturnResultAngle(xWorstMWL, yWorstMWL)

            ' For example, components 3 and 4 give 5.
            TiploadMagnitude = Math.Sqrt((xWorstMWL ^ 2) + (yWorstMWL ^ 2))

            'this is the magnitude & XY of the loads at worst load angle only.
            MWLVert = CalcGs_(aPole) * mGsfactor + CalcGc() * mGcfactor

            'take the loads from loadVec1 at the worst case wind dir
            MWLVert += loadVec1(MWLworstCase_WindDir).downloadCond_MWL * mFtfactor
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub LoopThroughWindAngles()
        Dim maxMWL As Single = 0.0
        Try

            ' loadVec1 is indexed by wind direction in degrees, so it needs entries up to EndDir.
            ' WindDir is a class field because the helper methods index with it.
            For WindDir = 0 To EndDir Step clspnwmodel.iStep

                CurrentWindDirection = WindDir

                'calc of wind on pole, conds and attachments
                WindLoadOnPole()

                WindOnCondAndPlant()

                ' The wind factor is applied only to pole, span and plant wind accumulated so far.
                ' It must come before attachment loads (mFtfactor) and the unfactored fixed load
                ' are added.
                MWLx = MWLx * mWnfactor
                MWLy = MWLy * mWnfactor
                'add the factored pole attachments
                MWLx += loadVec1(WindDir).xFtMWL * mFtfactor
                MWLy += loadVec1(WindDir).yFtMWL * mFtfactor
                outf.Write(Join({";", loadVec1(WindDir).xFtMWL, loadVec1(WindDir).yFtMWL}, ";"))

                AddFixedLoad()

                outf.Write(";" & Math.Round(Math.Sqrt(MWLx ^ 2 + MWLy ^ 2), 2).ToString)
                outf.Write(";" & mReturnResultAngle(MWLx, MWLy))

                'stick these in for checking before stay loads added in unstayed MWL code
                loadVec1(WindDir).xMWL_unstayed = MWLx
                loadVec1(WindDir).yMWL_unstayed = MWLy
                'add EVERYTHING (inc plant and ftatts) (not stay load obviously becuase they havent been added yet) to the unstayed MWL
                'remember stay loads havent been added to anything yet. This bit isnt affected by stay validity

                Dim tmpMWL As Single = Math.Sqrt((MWLx ^ 2) + (MWLy ^ 2))
                If tmpMWL > MWLunstayed Then
                    MWLunstayed = tmpMWL
                    MWLunstayedDir = mReturnResultAngle(MWLx, MWLy)
                    xWorstMWL_unstayed = MWLx
                    yWorstMWL_unstayed = MWLy
                End If
                ' Cleared every direction; Nothing marks that no stay step ran.
                loadVec1(WindDir).WorkingStays = Nothing
                If mNumstays > 0 Then
                    'this proc should calc the stay loads if the stay is ok, otherwise treat the pole 
                    'as though it was unstayed
                    CheckForAndProcessOneStay()
                End If

                loadVec1(WindDir).xMWL = MWLx
                loadVec1(WindDir).yMWL = MWLy
                Mwl = Math.Sqrt((MWLx ^ 2) + (MWLy ^ 2))

                outf.Write(";" & Mwl & ";" & mReturnResultAngle(MWLx, MWLy))

                ' Directions where both stays share the load ("+" in WorkingStays) never set the
                ' worst stayed tip load. If every direction is shared, xWorstMWL and yWorstMWL
                ' stay 0, which Assess2Stays checks.
                If If(loadVec1(WindDir).WorkingStays, "").Contains("+") = False Then
                    If Mwl > maxMWL Then
                        maxMWL = Mwl
                        xWorstMWL = MWLx
                        yWorstMWL = MWLy
                        'set the global windangle var (it exists still)
                        MWLworstCase_WindDir = WindDir

                        If IsNothing(loadVec1(WindDir).WorkingStays) = False Then
                            ' WorkingStays holds a single number here, because shared cases were
                            ' filtered out above. "-1" (neither stay valid) and Nothing (no stays)
                            ' both give -1.
                            EffectiveStay = Convert.ToSingle(loadVec1(WindDir).WorkingStays)
                        Else
                            EffectiveStay = -1
                        End If

                    End If
                End If

                If Not IsNothing(loadVec1(WindDir).WorkingStays) Then
                    outf.Write(";" & loadVec1(WindDir).WorkingStays)
                Else
                    outf.Write(";")
                End If
                outf.WriteLine("")

                'resolve the worst load on a rect pole for the 2ndary event of face or side capctiy fail.
                RectPoleWorstLoad()

            Next WindDir

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub AddFixedLoad()
        'add the misc fixed load - affects horiz and vert but no distinction made here.
        If clspnwmodel.Plant1FixedLoad > 0 Then
            ' Converts the fixed load at the plant height to an equivalent tip load. For example,
            ' 2 kN at 5 m with lever arm 10 gives 1 kN toward PlantDir.
            MWLx += clspnwmodel.Plant1FixedLoad * TrigFunctions.Cosd(clspnwmodel.PlantDir) * clspnwmodel.PlantAttHt / aPole.LeverArm
            MWLy += clspnwmodel.Plant1FixedLoad * TrigFunctions.Sind(clspnwmodel.PlantDir) * clspnwmodel.PlantAttHt / aPole.LeverArm
        End If
    End Sub
    Private Sub WindOnCondAndPlant()
        MWLx += loadVec1(WindDir).xWindSpan_MWL
        MWLy += loadVec1(WindDir).yWindSpan_MWL
        outf.Write(Join({";", loadVec1(WindDir).xWindSpan_MWL, loadVec1(WindDir).yWindSpan_MWL}, ";"))
        'add plant load
        MWLx += loadVec1(WindDir).xPlantLoad_MWL
        MWLy += loadVec1(WindDir).yPlantLoad_MWL

    End Sub
    Private Sub WindLoadOnPole()
        Try
            'calc topog mult for point on structure
            Dim topm As Single = modCommonAPI_model.TopographicMultEX()

            If aPole.Round Then

                ' The diameter is converted from mm, and dividing by LeverArm turns the moment
                ' into an equivalent tip load. Both terrain and topographic multipliers are
                ' squared, matching pressure scaling with the square of wind speed.
                WindonPoleMWL = aPole.HtAG * (aPole.AveDiam / 1000) * mWindPressOnPole * WindPoleCentroid / 1000 * mPoleTop * clspnwmodel.TerrainFactor ^ 2 / aPole.LeverArm

            Else

                ' Effective width blends face and side widths by cos² and sin² of the angle from
                ' the pole orientation. At 0° only the face width counts, at 90° only the side
                ' width, and at 45° the average of the two.
                Dim fdif As Single = WindDir - aPole.Orient
                WindonPoleMWL = mWindPressOnPole * (aPole.WidthFaceAve * TrigFunctions.Cosd(fdif) ^ 2 + aPole.WidthSideAve * (TrigFunctions.Sind(fdif) ^ 2)) * aPole.HtAG * WindPoleCentroid / 1000 ^ 2 * mPoleTop * clspnwmodel.TerrainFactor ^ 2 / aPole.LeverArm

            End If
            WindonPoleMWL *= topm ^ 2

            ' WindDir is the direction the wind comes from, so the load pushes toward WindDir +
            ' 180. This assigns rather than adds, so each direction starts fresh.
            MWLx = WindonPoleMWL * TrigFunctions.Cosd(WindDir + 180)
            MWLy = WindonPoleMWL * TrigFunctions.Sind(WindDir + 180)

            loadVec1(WindDir).xWindOnStructure = WindonPoleMWL * TrigFunctions.Cosd(WindDir + 180)
            loadVec1(WindDir).yWindOnStructure = WindonPoleMWL * TrigFunctions.Sind(WindDir + 180)

            'since loadvec1 has been built for pole winds only, it only stores pole winds
            'note there is no facility to add fixed load here

            outf.Write(Join({WindDir, MWLx, MWLy}, ";"))
            Exit Sub

        Catch ex As Exception
        End Try
    End Sub
    Private Sub HeadersForTiploadLogFile()
        Try
            outf.WriteLine("pole ," & aPole.ID)
            outf.WriteLine("Load name," & LoadName)
            outf.WriteLine("")
            outf.WriteLine("height," & aPole.TipHt)
            outf.WriteLine("wind on pole,-")
            ' Column order must match the writes made in each pass of LoopThroughWindAngles.
            outf.WriteLine("wind dir;wind load x pole only;wind load y pole only;;wind span x;wind span y;;ft x;ft y;unstayed mwl;unstayed MWL dir;stay1 valid;stay2 valid;mwl;dir tipload;eff. stays")
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub InitialiseForCalcs(_aPole As modStructures.PoleData, outfile As String)
        Try

            aPole = _aPole

            If clspnwmodel.Metric Then sUnits = " kN" Else sUnits = " lbs"

            'get the wind on pole centroid
            Dim windptpwr As Short = clspnwmodel.GetPnWOpt("tiploads", "polewindpt", CShort(1))
            WindPoleCentroid = mAPICommon.GetCentroid(aPole, windptpwr)

            ' These worst-value accumulators start at zero because the loop only ever raises them.
            xWorstMWL = 0.0
            yWorstMWL = 0.0
            MWLworstCase_WindDir = 0.0 'to hold the winddir at the worst load
            MWLStayLoads = ""
            faceWorstLoad = 0.0
            sideWorstLoad = 0.0
            StayForce = 0.0
            WorstLoadStay1whenByItself = 0.0
            WorstLoadStay2whenByItself = 0.0
            MWLunstayed = 0.0
            MWLunstayedDir = 0.0

            Randomize()
            If outfile <> "" Then
                ' WriteOut is switched on only when a trace name is given. The file is created
                ' either way.
                outf.WriteOut = True
            End If
            outf.Create(System.IO.Path.GetTempPath() & "\" & outfile & ".csv")
            ' With no wind pressure on conductors, only direction 0 is evaluated.
            If mWindPressOnConds = 0.0 Then
                EndDir = 0 'do only once as there are no wind on conds for this loading
                mAPICommon.bNoWindLoad = True
            Else
                EndDir = 359
                mAPICommon.bNoWindLoad = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Runs once per wind direction, after the unstayed load is recorded. A stay counts as valid
    ''' only when its direction is more than 90° from the load angle, so it sits on the far side of
    ''' the pole from the load. For example, a load at 0° with a stay at 180° gives a difference of
    ''' 180 (valid); a stay at 60° gives 60 (invalid).
    ''' </summary>
    Private Sub CheckForAndProcessOneStay()
        'the whole MWL proc is performed for stayed poles
        'and unstayed poles simultaneously in a single loop

        Dim resultLoad As Single = 0
        Dim StayDowload As Single
        Dim verticalComponent As Single
        Dim applicableStay1 As Boolean = False
        Dim applicableStay2 As Boolean = False
        Dim stay1_isValid As Boolean = True
        Dim stay2_isValid As Boolean = True
        Dim applicableStay As modStructures.aStay = Nothing
        Dim localnumstays As Short = mNumstays

        Try

            MWLangle = mReturnResultAngle(MWLx, MWLy)
            'magnitude should always be recalculated
            resultLoad = Math.Sqrt((MWLx ^ 2) + (MWLy ^ 2))


            ' Stays close enough together are replaced by one pseudo-stay midway between them, and
            ' the rest of this step runs as a single-stay case.
            If mNumstays = 2 AndAlso APICommon.clsAPICommon.ThisIsReallyAsingleStayCase(aStays(1).Direction, aStays(2).Direction) Then

                'attention - note - dont use localnumstays in this case because it has to use 1 stay code
                applicableStay = ChangeTwoStayToSingleStayThenProcess()
                'when numstays changes, everything proceeds as if numstays =1. 
                localnumstays = 1
                outf.Write(";using pseudo-stay;dir:" & applicableStay.Direction.ToString)


            Else
                'stays 1 or 2 are ok

                If mNumstays = 2 Then If mAPICommon.GetDiff(MWLangle, aStays(1).Direction) <= 90.0! Then stay1_isValid = False
                If mNumstays = 2 Then If mAPICommon.GetDiff(MWLangle, aStays(2).Direction) <= 90.0! Then stay2_isValid = False

                outf.Write(";" & stay1_isValid.ToString & ";" & stay2_isValid.ToString)

                '1 stay - aStays(1) is the load stay
                If mNumstays = 1 Then
                    applicableStay.Direction = aStays(1).Direction
                    applicableStay.AttHt = aStays(1).AttHt
                    applicableStay.AngletoGnd = aStays(1).AngletoGnd

                ElseIf mNumstays = 2 Then
                    'For 2 stays, first validate the load against both stays. 
                    If stay1_isValid And stay2_isValid Then

                        loadVec1(WindDir).WorkingStays = aStays(1).Direction.ToString & "+" & aStays(2).Direction.ToString

                        'pass both stays if valid for both (it calculates the loads)
                        Dim r As (dir1Load As Single, dir2Load As Single, vertLoad As Single, valid As Boolean)
                        r = mAPICommon.Calc_Twostays(resultLoad, aPole.LeverArm, MWLangle, aStays(1), aStays(2), aPole.GndDiam, aPole._Class, aPole.Type, PoleID)
                        If r.valid Then
                            ' A zero or negative share means one stay carries nothing, so the full
                            ' load moves onto the stay chosen by BalancedStays and is treated as
                            ' single.
                            If r.dir1Load > 0.0! AndAlso r.dir2Load > 0.0! Then

                                loadVec1(WindDir).WorkingStays = aStays(1).Direction.ToString & "+" & aStays(2).Direction.ToString
                                If r.dir1Load > WorstLoadStay1 Then WorstLoadStay1 = r.dir1Load
                                If r.dir2Load > WorstLoadStay2 Then WorstLoadStay2 = r.dir2Load

                            Else
                                'shift load to appropt stay as stay1 or stay2 was shifted to 0.0 by calcstays

                                Dim aIdx As Short = APICommon.clsAPICommon.BalancedStays(aStays(1).Direction, aStays(2).Direction, MWLangle).Item2
                                localnumstays = 1

                                applicableStay.Direction = aStays(aIdx).Direction
                                applicableStay.AttHt = aStays(aIdx).AttHt
                                applicableStay.AngletoGnd = aStays(aIdx).AngletoGnd

                                loadVec1(WindDir).WorkingStays = aStays(aIdx).Direction.ToString

                                If aIdx = 1 Then
                                    applicableStay1 = True
                                Else
                                    applicableStay2 = True
                                End If

                            End If
                        Else
                            'if 2 stays with wind dir as equal diff from both stays, then c90proc detects invalid condition at even wind spacing either side of stays
                            'neither stay is valid and no stay load.
                        End If

                    ElseIf stay1_isValid And stay2_isValid = False Then
                        'code to run if only 1 stay is declared valid
                        localnumstays = 1
                        applicableStay.Direction = aStays(1).Direction
                        applicableStay.AttHt = aStays(1).AttHt
                        applicableStay.AngletoGnd = aStays(1).AngletoGnd

                        applicableStay1 = True

                        loadVec1(WindDir).WorkingStays = aStays(1).Direction.ToString

                    ElseIf stay1_isValid = False And stay2_isValid Then
                        localnumstays = 1
                        applicableStay.Direction = aStays(2).Direction
                        applicableStay.AttHt = aStays(2).AttHt
                        applicableStay.AngletoGnd = aStays(2).AngletoGnd

                        applicableStay2 = True

                        loadVec1(WindDir).WorkingStays = aStays(2).Direction.ToString

                    Else
                        ' No valid stay, so no stay force is applied and the pole acts unstayed at
                        ' this direction.
                        localnumstays = 0

                        loadVec1(WindDir).WorkingStays = "-1"

                    End If
                End If

            End If


            If localnumstays = 1 Then

                Dim Staydir As Single = applicableStay.Direction
                Dim diff As Single = mAPICommon.GetDiff(Staydir, MWLangle)

                'STORE LOAD ALSO
                If diff > 90.0! Then
                    'a parallel can be formed - this is only true for diff >90
                    StayForce = resultLoad * TrigFunctions.Cosd(180.0! - diff)
                    loadVec1(WindDir).StayLoad = StayForce
                    ' Adding the stay force along the stay direction cancels part of the load, so
                    ' MWLx/MWLy become the stayed tip load from here on.
                    MWLx += StayForce * TrigFunctions.Cosd(Staydir)
                    MWLy += StayForce * TrigFunctions.Sind(Staydir)
                    ' Moment balance moves the horizontal stay force from tip height to the stay
                    ' attachment. Dividing by cos of the ground angle then gives the tension in
                    ' the stay. For example, 8 kN with lever arm 10, attachment 8 and no flex
                    ' gives 10; at 45° that becomes 14.14 tension and 10 vertical.
                    StayDowload = StayForce * aPole.LeverArm / (applicableStay.AttHt + aPole.Flex)
                    'build up the sum of stay downloads in the loadvec
                    If applicableStay.AngletoGnd >= 0.0! AndAlso applicableStay.AngletoGnd < 90.0! Then
                        StayDowload /= TrigFunctions.Cosd(applicableStay.AngletoGnd)
                        verticalComponent = StayDowload * TrigFunctions.Sind(applicableStay.AngletoGnd)
                    End If
                    ' Accumulates into the entry for this direction. GetMaxLoads later reads it
                    ' only at the worst direction.
                    loadVec1(WindDir).downloadCond_MWL += verticalComponent

                Else
                    'its a stay perp to the load so must be ignored
                    StayDowload = 0.0
                End If

                ' This branches on mNumstays, not localnumstays. In the pseudo-stay case neither
                ' applicableStay flag is set, so no per-stay worst is kept.
                If mNumstays = 1 Then
                    'single
                    If StayDowload > StayWorstLoadSingle Then StayWorstLoadSingle = StayDowload
                ElseIf mNumstays = 2 Then
                    'double (one of 2 stays is active at this winddir)
                    If applicableStay1 Then
                        If StayDowload > WorstLoadStay1whenByItself Then
                            WorstLoadStay1whenByItself = StayDowload
                            WorstLoadStay1Dir = WindDir
                        End If
                    ElseIf applicableStay2 Then
                        If StayDowload > WorstLoadStay2whenByItself Then
                            WorstLoadStay2whenByItself = StayDowload
                            WorstLoadStay2Dir = WindDir
                        End If
                    End If
                End If

            ElseIf localnumstays = 2 Then
                'not tangible

            End If


        Catch ex As Exception

            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Midpoint of the two stay directions, including across 0°. For example, 350 and 10 give diff
    ''' 20 and 350 + 10 = 360, which wraps to 0; 80 and 100 give 100 - 10 = 90. The pseudo-stay
    ''' takes stay 1's height and ground angle.
    ''' </summary>
    Private Function ChangeTwoStayToSingleStayThenProcess() As modStructures.aStay
        Try

            'to convert the two stays to a single stay,
            'find the average stay direction

            Dim diff As Single = mAPICommon.GetDiff(aStays(1).Direction, aStays(2).Direction)

            Dim pseudoStayDir As Short
            Dim maxDiff As Single = Math.Max(aStays(1).Direction, aStays(2).Direction)
            If Math.Abs(aStays(1).Direction - aStays(2).Direction) > 180.0! Then
                pseudoStayDir = maxDiff + diff / 2.0!
            Else
                'here instead of adding the big angle to the stay, subtract it from the small angle to get the pseudo stay angle
                pseudoStayDir = maxDiff - diff / 2.0!
            End If
            If pseudoStayDir >= 360 Then
                pseudoStayDir -= 360
            End If

            Dim aPseudoStay As modStructures.aStay
            aPseudoStay.Direction = pseudoStayDir
            aPseudoStay.AttHt = aStays(1).AttHt
            aPseudoStay.AngletoGnd = aStays(1).AngletoGnd
            UsingApseudoStay.Used = True
            UsingApseudoStay.Direction = pseudoStayDir
            UsingApseudoStay.Stay = aPseudoStay

            Return aPseudoStay

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub RectPoleWorstLoad()
        Try
            If aPole.Round = False Then
                Dim xmwld, xmwld2 As Single
                xmwld = mReturnResultAngle(MWLx, MWLy)
                xmwld2 = Mwl * TrigFunctions.Cosd(xmwld - aPole.Orient)
                ' Compared by absolute value, but the signed value is kept.
                If Math.Abs(xmwld2) > Math.Abs(faceWorstLoad) Then
                    faceWorstLoad = xmwld2
                    faceWorstLoad_windangle = WindDir
                End If
                'Side of pole
                xmwld2 = Mwl * TrigFunctions.Sind(xmwld - aPole.Orient)
                If Math.Abs(xmwld2) > Math.Abs(sideWorstLoad) Then
                    sideWorstLoad = xmwld2
                    sideWorstLoad_windangle = WindDir
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "RectPoleWorstLoad")
        End Try
    End Sub
    Private Function ExtractStayDetails(numStays As Short) As Short
        Try

            Dim stayCount As Short = 0
            If mNumstays > 0 Then
                ' Stays are counted only when their attachment height is above zero, so stay 2's
                ' data lands in slot 1 when stay 1 is absent. aStays is used from index 1.
                If mStay1_attht > 0 Then
                    stayCount += 1
                    aStays(stayCount).Direction = mStay1_dir
                    aStays(stayCount).AttHt = mStay1_attht
                    aStays(stayCount).AngletoGnd = mStay1_angle
                    '01.03.2016 following ln appears to be crazy- zeros replaced with ones
                    If aStays(stayCount).AngletoGnd = 0 Then aStays(stayCount).AngletoGnd = 1
                    aStays(stayCount).StayModelCode = If(mStayCode1, "")
                End If
                If mStay2_attht > 0 Then
                    stayCount += 1
                    aStays(stayCount).Direction = mStay2_dir
                    aStays(stayCount).AttHt = mStay2_attht
                    aStays(stayCount).AngletoGnd = mStay2_angle
                    If aStays(stayCount).AngletoGnd = 0 Then aStays(stayCount).AngletoGnd = 1
                    aStays(stayCount).StayModelCode = If(mStayCode2, "")
                End If
            End If

            Return stayCount

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Function CalcGs_(ThePole1 As modStructures.PoleData) As Single
        Return mAPICommon.CalcGs(clspnwmodel.Plant1Include, clspnwmodel.Plant, clspnwmodel.Plant2Include, clspnwmodel.Plant2, ThePole1)
    End Function
    Private Function CalcGc() As Single
        Try
            Dim ConductorName As String
            Dim NumCond As Integer
            Dim cndLoad1 As Single
            Dim ST8 As Single
            Dim Cc As Single
            Dim newA As Single
            Dim Bb As Single
            Dim TR8 As Single
            Dim xLow As Single
            Dim vertLen As Single
            Dim totalGc As Single = 0.0
            ' Returns 0 so this weight is not counted twice.
            If mAPICommon.StressStrain Then
                'its already been done
                Return 0
            End If
            Dim xVertConductortension As Single
            Dim kk As Single
            Dim xVertCondMWL As Single
            ' Only rows with conductors and marked include add weight.
            For k As Integer = 0 To dt_Tip.Rows.Count - 1
                With dt_Tip.Rows(k)
                    NumCond = CInt(.Item("num conductors"))
                    If NumCond > 0 And .Item("include") Then
                        ConductorName = CStr(.Item("conductor"))
                        Dim CondParams As modStructures.CondParameters
                        CondParams = mCondParams(ConductorName)
                        cndLoad1 = CondParams.Mass
                        Bb = CSng(.Item("span length"))
                        newA = CSng(.Item("vertical"))

                        xVertConductortension = mActTensCalc(CSng(.Item("std tens")), CSng(.Item("mes")), mTemp, ConductorName, 0.0!, CSng(.Item("sectlen")), 0.0!)
                        kk = mCondLoad(CStr(.Item("conductor")), 0.0!, CSng(.Item("sectlen")), 0.0!)
                        TR8 = mSagCalc(xVertConductortension, kk, Bb, newA)

                        ST8 = Math.Sqrt(Bb ^ 2 + newA ^ 2)
                        'catenary constant from the sag, then the low point and the vertical length of conductor carried by the pole
                        Cc = mCalcCatConst(TR8, newA, Bb)
                        xLow = Cc * mAPICommon.InvSinh(newA / (2 * Cc * Math.Sinh(Bb / (2 * Cc)))) - Bb / 2
                        vertLen = -1 * Cc * Math.Sinh(xLow / Cc)

                        ' This is the weight of one conductor. The total is multiplied by NumCond,
                        ' but the crossarm rows get the per-conductor value.
                        xVertCondMWL = cndLoad1 * vertLen * mAPICommon.G_Metric / 1000           'kN

                        totalGc += xVertCondMWL * NumCond

                        'add gc to 'xarm loads
                        AddGcToXarmLoads(xVertCondMWL, CInt(.Item("unique")))
                    End If

                End With
            Next k


            Return totalGc

        Catch
            MsgBox(Err.Description, vbInformation, "calcGc")
        End Try
    End Function
    Private Sub AddGcToXarmLoads(Gc As Single, uniq As Integer)
        Try
            Dim dv As New DataView
            dv.Table = XarmLoads
            ' Every crossarm row sharing the conductor row's unique value gets the same addition.
            dv.RowFilter = "unique=" & uniq
            Dim c As DataRow
            For i As Int16 = 0 To dv.Count - 1
                c = dv(i).Row
                c("verttension") += Gc
            Next i
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
