' Runs the conductor sag-tension calculation for one conductor and span, then fills three result
' tables: the initial stringing chart, the after-load list and the worst wind/ice final list.
' MainCalculationCallex sets the order of calls. It reads the defaults, builds the whole
' helper.CalcParamsOrig input tree and calls helper.controller.performCalc. It then names the
' governing load case and, on a first run, may search the IceLoad PcntRTS to meet a final tension
' limit or a creep sag condition. Every search step writes a new PcntRTS into the shared parameter
' object and runs performCalc again. The module-level lists hold whichever run came last, and the
' table builders read those lists.
Imports System.Reflection
Imports JalriMex
Public Module modMainCalc

    ''' <summary>
    ''' Rows of conductorPopertyDataTable whose concatenated name matches helper.condctrName.
    ''' SetupHelperVariables reads only dr(0).
    ''' </summary>
    Private dr As DataRow()
    ''' <summary>
    ''' Span length set by SetSomeDefaults from the RSLEn argument, with a floor of 50. It is copied
    ''' into InstallCondition.Sspan.
    ''' </summary>
    Private spantft As Double
    Private inclinedft As Double = 0
    Private tim As DateTime = Now
    Private creepA As Double
    Private creepb As Double
    ''' <summary>
    ''' Worst wind/ice final results from the latest performCalc. MainCalculationCallex,
    ''' DoIfThereIsAfinalLimit and DoThisNotSecondRun replace it, and SEtUpAfterIceWind turns it
    ''' into table rows.
    ''' </summary>
    Private finalColumnList As JalriMex.AllCalculationType()
    ''' <summary>
    ''' Stringing chart output from the latest relevant performCalc. SetUpInitialTable reads it.
    ''' </summary>
    Private initialColumnList As AllCalculationType()
    ''' <summary>
    ''' FinalCalc entry of the wind/ice result. Its currentPcentRTS is the fraction of RTS that the
    ''' final-limit search compares with FinalLimit.
    ''' </summary>
    Private Final_line As AllCalculationType
    ''' <summary>
    ''' Returns True once all three tables are filled. Each helper sub catches and reports its own
    ''' exceptions, so a failure inside one of them still ends in True. Only errors raised on this
    ''' method's own lines, such as a failed CType, return False. Pass secondRun = True to skip both
    ''' PcntRTS searches and keep the configured IceLoad value.
    ''' </summary>
    Friend Function MainCalculationCallex(aCond As String, RSLEn As Single, Optional secondRun As Boolean = False) As Boolean
        Try

            initUTSetc(aCond)

            ' Doubling each single quote keeps the filter valid when the name holds one. A name
            ' such as 12'ABC becomes '12''ABC' inside the expression.
            dr = conductorPopertyDataTable.Select("ConcantenatedConductorName='" & Replace(helper.condctrName, "'", "''") & "'")
            Call SetSomeDefaults(RSLEn) 'Initialization
            Call SetupHelperVariables()
            tim = Now

            ' First calculation with the freshly built inputs. AssignWorstCaseString depends on
            ' the IsControlling flags it returns, so the two calls must stay in this order.
            helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)

            Call AssignWorstCaseString()


            finalColumnList = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput
            time1 = Now

            Final_line = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).FinalCalc 'worst ice/win case

            ' Final_line.currentPcentRTS is passed ByRef. The search can then report back the
            ' tension it settled on while also replacing Final_line and finalColumnList.
            Call DoIfThereIsAfinalLimit(secondRun, Final_line.currentPcentRTS)

            time2 = Now

            ' The same TempList goes into all three calculations before the rerun.
            ' SetupHelperVariables gave AfterLoadCalc a one-element placeholder array, and this
            ' line replaces it.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TempList = TempList
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TempList = TempList
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TempList = TempList

            ' The rerun uses whatever IceLoad PcntRTS the final-limit search left in place, so the
            ' lists read next reflect that value.
            helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)
            finalColumnList = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput 'worst wind_ice final
            initialColumnList = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartOutout

            ' Captured before DoThisNotSecondRun, which can run performCalc again. The after-load
            ' table therefore shows this run, while the initial and wind/ice lists may come from a
            ' later one.
            Dim afterLoadArray = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput
            Call DoThisNotSecondRun(secondRun)
            ' The tables are cleared before refilling so repeated calls do not pile up rows from
            ' earlier conductors or spans.
            tblInitial.Rows.Clear()
            tblAfterLoad.Rows.Clear()
            tblAfterIceWindLoad.Rows.Clear()
            Call SetUpInitialTable()

            ' The name is set after the table has been cleared and filled. Any code that looks the
            ' table up by name sees "init".
            tblInitial.TableName = "init"
            Call SetUpAfterLoad(afterLoadArray)

            Call SEtUpAfterIceWind()

            time3 = Now
            time4 = Now
            Return True
        Catch ex As System.Exception
            ' The message box title combines the assembly name and "MainCalculationCallex". The
            ' caller only sees False.
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies initialColumnList into tblInitial, one row per entry. TC goes through C2F and is
    ''' rounded to whole units. TlTsn and H are rounded to whole numbers, SagFt to 2 decimals and
    ''' effectiveWeight to 3. currentPcentRTS is scaled to a percentage with one decimal, so 0.2834
    ''' becomes 28.3. The column names must already exist in tblInitial. If a column or a Value is
    ''' missing, the loop stops at that row and the rows already added stay in the table.
    ''' </summary>
    Private Sub SetUpInitialTable()
        Try

            Dim irow As DataRow
            For Each Item In initialColumnList
                irow = tblInitial.NewRow
                irow("TC") = Math.Round(C2F(Item.TC), 0)
                irow("TlTsn") = Math.Round(Item.TlTsn.Value, 0)
                irow("H") = Math.Round(Item.H.Value, 0)
                irow("SagFt") = Math.Round(Item.SagFt.Value, 2)
                irow("effectiveWeight") = Math.Round(Item.effectiveWeight.Value, 3)
                irow("currentPcentRTS") = Math.Round(Item.currentPcentRTS * 100, 1)
                tblInitial.Rows.Add(irow)
            Next

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Same row mapping as SetUpInitialTable, applied to the after-load array passed in and written
    ''' to tblAfterLoad. The three table builders must be kept in step if a column changes.
    ''' </summary>
    Private Sub SetUpAfterLoad(obj2 As AllCalculationType())
        Try
            Dim irow As DataRow
            For Each Item In obj2
                irow = tblAfterLoad.NewRow
                irow("TC") = Math.Round(C2F(Item.TC), 0)
                irow("TlTsn") = Math.Round(Item.TlTsn.Value, 0)
                irow("H") = Math.Round(Item.H.Value, 0)
                irow("SagFt") = Math.Round(Item.SagFt.Value, 2)
                irow("effectiveWeight") = Math.Round(Item.effectiveWeight.Value, 3)
                irow("currentPcentRTS") = Math.Round(Item.currentPcentRTS * 100, 1)
                tblAfterLoad.Rows.Add(irow)
            Next


        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Same row mapping again, reading finalColumnList and writing to tblAfterIceWindLoad.
    ''' Whichever run last set finalColumnList, main, the final-limit search or the creep search,
    ''' supplies the rows.
    ''' </summary>
    Private Sub SEtUpAfterIceWind()
        Try

            Dim irow As DataRow
            For Each Item In finalColumnList
                irow = tblAfterIceWindLoad.NewRow
                irow("TC") = Math.Round(C2F(Item.TC), 0)
                irow("TlTsn") = Math.Round(Item.TlTsn.Value, 0)
                irow("H") = Math.Round(Item.H.Value, 0)
                irow("SagFt") = Math.Round(Item.SagFt.Value, 2)
                irow("effectiveWeight") = Math.Round(Item.effectiveWeight.Value, 3)
                irow("currentPcentRTS") = Math.Round(Item.currentPcentRTS * 100, 1)
                tblAfterIceWindLoad.Rows.Add(irow)
            Next

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Compares the final sag after wind/ice load with the sag from the TenYrCreep output and
    ''' records which one governs in _Reportingcase. When creep governs, it searches the IceLoad
    ''' PcntRTS and reruns performCalc, updating the module lists. It does nothing on a second run.
    ''' When DontUseCreep is set it only writes the report text.
    ''' </summary>
    Private Sub DoThisNotSecondRun(secondRun As Boolean)
        ' Only the first branch below assigns RTS. In the Else branch it is still 0 when used as
        ' the low end of the bisection.
        Dim RTS As Double = 0
        Try
            If secondRun = False Then
                If DontUseCreep Then
                    _Reportingcase = "Creep is not considered"
                    Return
                End If


                ' The installation, low-temperature, high-temperature and gust criteria are all
                ' set to 1. IceLoad is reset to the configured WindIceRTS, discarding any value
                ' left by the final-limit search.
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS = 1
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS = 1
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS = 1
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS = 1
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = Convert.ToDouble(collCases("WindIceRTS"))

                helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)
                Dim finallist = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput
                ' The second-to-last entry of each list is compared. Both the final list and the
                ' TenYrCreep list need at least two entries, or the index is negative and the
                ' catch below reports it.
                Dim lastFinalLoad = (finallist(finallist.Count - 2))

                Dim years30 = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutput
                Dim lastYears30 = years30(years30.Count - 2)
                time3 = Now

                Dim j As Int16 = 0
                ' This branch runs when the governing case text contains INITIAL, in any case, and
                ' the loaded final sag is below the creep sag. The loop then lowers the ice-load
                ' tension until the final sag passes the creep sag.
                If GovLoadCase.ToUpper.Contains("INITIAL") AndAlso lastFinalLoad.SagFt.Value < lastYears30.SagFt.Value Then
                    _Reportingcase = "Creep governs the final sag"
                    ' The creep sag target is fixed once here. Values re-read from years30 inside
                    ' the loop are not compared against.
                    Dim finalsag As Single = lastYears30.SagFt.Value
                    Dim sagtolerance As Single = 0.001
                    RTS = CDbl(collCases("WindIceRTS"))

                    ' Linear search in steps of 0.001 of RTS. Starting from WindIceRTS 0.25, it
                    ' tries 0.249, 0.248 and so on. It stops when the final sag first exceeds
                    ' finalsag or when RTS reaches 0. Each step is a full performCalc run, so a
                    ' large start value means many runs.
                    Do
                        RTS = RTS - sagtolerance

                        helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = RTS

                        helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)

                        finallist = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput
                        lastFinalLoad = (finallist(finallist.Count - 2))

                        years30 = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutput
                        lastYears30 = years30(years30.Count - 2)

                        If lastFinalLoad.SagFt.Value > finalsag Or RTS <= 0.0 Then Exit Do
                    Loop
                    ' Steps back one increment to the last tried value whose final sag had not yet
                    ' passed the creep sag. If the loop stopped at 0.240, the value used is 0.241.
                    ' That value is applied and the lists are refreshed from one more run.
                    RTS = RTS + sagtolerance
                    helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = RTS
                    helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)
                    finalColumnList = CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput 'worst wind_ice final
                    initialColumnList = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartOutout

                ElseIf lastFinalLoad.SagFt.Value > lastYears30.SagFt.Value Then
                    _Reportingcase = "Loading conditions govern the final sag"
                    Exit Sub

                Else
                    _Reportingcase = "Creep governs the final sag"
                    Dim done As Boolean = False

                    ' Bisection between maxinitlimit and 0, since RTS is still 0. A creep tension
                    ' above FinalLimit moves RTSstart down to the midpoint, and one at or below it
                    ' moves RTSend up. This assumes maxinitlimit is the higher end.
                    Dim RTSstart As Double = maxinitlimit
                    Dim RTSend As Double = RTS

                    j = 0
                    Do
                        RTS = (RTSstart + RTSend) / 2
                        helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = RTS

                        helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)

                        years30 = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutput
                        ' Unlike the comparison above, this reads the last entry of the TenYrCreep
                        ' output.
                        lastYears30 = years30(years30.Count - 1)

                        ' Stops after 150 trials even if not converged, and keeps the last
                        ' midpoint.
                        If j >= 150 Then Exit Do
                        ' Converged when the creep tension is within 1% of FinalLimit on either
                        ' side. With FinalLimit 40, any value between 39.6 and 40.4 percent stops
                        ' the loop.
                        If Math.Abs(lastYears30.currentPcentRTS * 100 - FinalLimit) < FinalLimit * 0.01 Then Exit Do
                        If lastYears30.currentPcentRTS * 100 > FinalLimit Then
                            RTSstart = RTS
                        Else
                            RTSend = RTS
                        End If
                        j = j + 1
                    Loop

                    ' The final midpoint is applied and calculated again. Only initialColumnList
                    ' is re-read here, so finalColumnList keeps the values it already had.
                    helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = RTS

                    helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig)

                    initialColumnList = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartOutout

                End If

            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' On a first run with ThereisAfinalLimit set, checks whether the worst final tension exceeds
    ''' FinalLimit, which is in percent while calcdRTS is a fraction. If it does, a bisection runs
    ''' on the IceLoad PcntRTS. Each step reruns performCalc and updates finalColumnList, Final_line
    ''' and calcdRTS. Success sets GovLoadCase to "final limit", which DoThisNotSecondRun later
    ''' tests. Running out of iterations shows a message and leaves GovLoadCase as it was.
    ''' </summary>
    Private Sub DoIfThereIsAfinalLimit(secondRun As Boolean, ByRef calcdRTS As Single)
        Try
            If secondRun = False Then
                If ThereisAfinalLimit Then
                    With helper
                        Dim RTS1 As Double = .CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS + 0.001

                        ' Example: calcdRTS 0.45 gives 45, which exceeds FinalLimit 40, so the
                        ' search runs. At 40 or below nothing changes.
                        If calcdRTS * 100 > FinalLimit Then
                            ' The search range runs from just above the current IceLoad PcntRTS to
                            ' FinalLimit as a fraction. With PcntRTS 0.20 and FinalLimit 40, the
                            ' first trial is (0.201 + 0.40) / 2 = 0.3005.
                            Dim RTSstart As Double = .CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS + 0.001
                            Dim RTSend As Double = FinalLimit / 100
                            ' Tolerance is 30 % of FinalLimit, below it only. With FinalLimit 40,
                            ' any result from 28 to 40 percent ends the search.
                            Const tolerance As Single = 0.3F
                            Dim j As Int16 = 0
                            Do
                                RTS1 = (RTSstart + RTSend) / 2
                                .CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = RTS1

                                .CalcParamsOrig = .controller.performCalc(.CalcParamsOrig)
                                finalColumnList = CType(.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcOutput 'worst wind_ice final
                                Final_line = CType(.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).FinalCalc
                                calcdRTS = Final_line.currentPcentRTS

                                ' After 100 unconverged trials, the jump skips the GovLoadCase
                                ' assignment. The IceLoad PcntRTS and the lists keep the last
                                ' trial's values.
                                If j >= 100 Then
                                    GoTo ERR1
                                End If
                                If calcdRTS * 100 <= FinalLimit AndAlso FinalLimit - calcdRTS * 100 <= FinalLimit * tolerance Then Exit Do
                                ' A result above the limit moves RTSstart to the midpoint and one
                                ' at or below it moves RTSend. Trials therefore move toward the
                                ' side where the computed final tension changes across FinalLimit.
                                If calcdRTS * 100 > FinalLimit Then
                                    RTSstart = RTS1
                                Else
                                    RTSend = RTS1
                                End If
                            j += 1

                            Loop
                            GovLoadCase = "final limit"
                            Exit Sub
ERR1:
                            MsgBox("Error calculating limit 1", MsgBoxStyle.Information, "Calc")

                        End If


                    End With
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the module span, incline and creep settings before SetupHelperVariables copies them
    ''' into the input tree. Each Try catches only FormatException and substitutes a default with a
    ''' message. Any other conversion error goes up to MainCalculationCallex, which returns False.
    ''' </summary>
    Private Sub SetSomeDefaults(RSLEn As Single)
        Try
            spantft = Convert.ToDouble(RSLEn)
        Catch ex As FormatException
            MsgBox("Span Feet is not double value field take default 1000.0")
            spantft = 1000.0
        End Try
        Try
            inclinedft = Convert.ToDouble(mInclinedFt)
        Catch ex As FormatException
            MsgBox("Inclined Feet is not double value field take default 0")
            inclinedft = 0.0
        End Try
        ' Spans under 50 are raised to 50 after conversion. A span of 30 becomes 50, and the clamp
        ' also applies to a value that has just defaulted.
        If spantft < 50 Then
            MsgBox("Span Feet is too small less than " & 50.0F.ToString & " take default " & 50.0F.ToString)
            spantft = 50
        End If

        Try
            ' creepTempr is shared state read later by SetupHelperVariables. If CreepT cannot be
            ' parsed it falls back to 50.
            creepTempr = Convert.ToDecimal(collCases("CreepT"))
        Catch ex As FormatException
            MsgBox("Creep Temperature set to default 50 C")
            creepTempr = 50
        End Try
        Try
            ' creepA and creepb are always the fixed values 0.1 and 0.2, whether or not the Try
            ' succeeds.
            creepA = Convert.ToDouble(0.1F)


        Catch ex As FormatException
            MsgBox("Creep A set to default 0.1")
            creepA = 0.1
        End Try
        Try
            creepb = Convert.ToDouble(0.2F)


        Catch ex As FormatException
            MsgBox("Creep b set to default 0.20")
            creepb = 0.2
        End Try

    End Sub
    Private Sub AssignWorstCaseString()
        Try
            With helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria
                If .GustLoad.IsControlling > 0 Then
                    GovLoadCase = .GustLoad.theWeatherCase.Description
                ElseIf .IceLoad.IsControlling > 0 Then
                    GovLoadCase = .IceLoad.theWeatherCase.Description
                ElseIf .LowTemperature.IsControlling > 0 Then
                    GovLoadCase = .LowTemperature.theWeatherCase.Description
                ElseIf .HighTemperature.IsControlling > 0 Then
                    GovLoadCase = .HighTemperature.theWeatherCase.Description
                Else
                    GovLoadCase = "Line 5"  'Not very good for all cases
                End If
            End With


        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new input tree for helper.CalcParamsOrig on every call, replacing the previous
    ''' OneCaseOfInstallation. It sets the five sagging criteria from collCases, the temperature
    ''' ranges for each calculation and the creep settings. Every collCases key read here must be
    ''' present and convertible. A failure stops the build at that point, and the catch reports it,
    ''' leaving the later parts unset.
    ''' </summary>
    Private Sub SetupHelperVariables()
        Try


            'INITIALIZE CONTROLLER
            helper.controller.ConductorTable = conductorPopertyDataTable

            'INITIALIZE CalcParamsOrig
            helper.CalcParamsOrig.Conductor.Name = helper.condctrName
            ' These are the values checked and defaulted by SetSomeDefaults, so that sub must run
            ' first.
            helper.CalcParamsOrig.InstallCondition.Sspan = spantft
            helper.CalcParamsOrig.InstallCondition.Sincline = inclinedft

            ' Needs at least one matching conductor row. With MaxOpTemp_C 180, T2 is 179 and
            ' becomes the end temperature of the stringing chart, the after-load calculations and
            ' every creep-year range. Convert.ToInt16 rounds a fractional T2 to the nearest whole
            ' number.
            Dim T2 As Double = dr(0).Item("MaxOpTemp_C") - 1

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation = New ACCCSagCalcConductorOneCaseOfInstallation
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria = New ACCCSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation = New SingleAutoSaggingCriteriaType

            ' The installation case has ice thickness and density forced to zero, so only
            ' temperature, wind and the NESC constant come from collCases.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS = Convert.ToDouble(collCases("InstallRTS"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase = New SingleWeatherCaseType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT = Convert.ToDouble(collCases("InstallT"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireIceThickness = 0.0
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireIceDensity = 0.0
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WindVelocity = Convert.ToDouble(collCases("InstallWindSpeed"))
            ' The same air density factor is given to every weather case built below.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.AirDensityFactor = Convert.ToDouble(0.00256F)
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.NescConstant = Convert.ToDouble(collCases("InstallNesc"))
            Dim adjdensity As Double

            Dim iceorwindisGoverning As Boolean
            iceorwindisGoverning = True
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging = "Yes"
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.Description = CStr(collCases("installdescription"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature = New SingleAutoSaggingCriteriaType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS = Convert.ToDouble(collCases("LowTemprRTS"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase = New SingleWeatherCaseType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT = Convert.ToDouble(collCases("LowTemprT"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WindVelocity = Convert.ToDouble(collCases("LowTempWindSpeed"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.AirDensityFactor = Convert.ToDouble(0.00256F)
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.NescConstant = Convert.ToDouble(collCases("LowTemprNesc"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.Description = CStr(collCases("lowtemprdescription"))

            ' The low-temperature ice density uses IceDens unless collCases holds a "lowtemp
            ' adjusted density" entry, which then takes precedence.
            adjdensity = Convert.ToDouble(IceDens)
            If collCases.Contains("lowtemp adjusted density") Then
                adjdensity = Convert.ToDouble(collCases("lowtemp adjusted density"))
            End If
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireIceDensity = adjdensity
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireIceThickness = Convert.ToDouble(collCases("lowtempricethickness"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature = New SingleAutoSaggingCriteriaType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS = Convert.ToDouble(collCases("HighTemprRTS"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase = New SingleWeatherCaseType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT = Convert.ToDouble(collCases("HighTemprT"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WindVelocity = Convert.ToDouble(collCases("HighTempWindSpeed"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.NescConstant = Convert.ToDouble(collCases("HighTemprNesc"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.AirDensityFactor = Convert.ToDouble(0.00256F)
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.Description = CStr(collCases("hightemprdescription"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad = New SingleAutoSaggingCriteriaType
            ' This starting PcntRTS is the value that DoIfThereIsAfinalLimit and
            ' DoThisNotSecondRun later search away from.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = Convert.ToDouble(collCases("WindIceRTS"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase = New SingleWeatherCaseType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceThickness = Convert.ToDouble(collCases("WindIceIceThickness"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WindVelocity = Convert.ToDouble(collCases("WindIceWindSpeed"))
            ' The wind/ice case has its own override key, "adjusted density", separate from the
            ' low-temperature one.
            adjdensity = Convert.ToDouble(IceDens)
            If collCases.Contains("adjusted density") Then
                adjdensity = Convert.ToDouble(collCases("adjusted density"))
            End If

            ' Assigning only when the value differs gives the same result as assigning directly,
            ' since the case object was just created.
            If adjdensity <> helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceDensity Then helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceDensity = adjdensity
            Dim adjAirDensity As Double = Convert.ToDouble(0.00256F)
            If adjAirDensity <> helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.AirDensityFactor Then helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.AirDensityFactor = adjAirDensity

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT = Convert.ToDouble(collCases("WindIceT"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.NescConstant = Convert.ToDouble(collCases("WindIceNesc"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.Description = CStr(collCases("windicedescription"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad = New SingleAutoSaggingCriteriaType

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS = Convert.ToDouble(collCases("WindOnlyRTS"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase = New SingleWeatherCaseType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WindVelocity = Convert.ToDouble(collCases("WindOnlyWindSpeed"))
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT = Convert.ToDouble(collCases("WindOnlyT"))

            adjAirDensity = Convert.ToDouble(0.00256F)
            If adjAirDensity <> helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.AirDensityFactor Then helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.AirDensityFactor = adjAirDensity
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceThickness = Convert.ToDouble(collCases("WindOnlyIceThickness"))
            ' The gust case always uses the base IceDens and has no override key.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceDensity = Convert.ToDouble(IceDens)

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.NescConstant = Convert.ToDouble(collCases("WindOnlyNesc"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.Description = CStr(collCases("windonlydescription"))

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.InitialInstallation = New AllCalculationType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc = New ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalc
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput = New ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalcStringingChartInput

            ' The stringing chart runs from -10 to T2 in steps of 5. The after-load, wind/ice and
            ' creep ranges below start at -40 instead.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.StartTemperature = -10
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.EndTemperature = Convert.ToInt16(T2)
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration = 20


            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TempList = TempList
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.OrigWeight = OriginalWt

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc = New ACCCSagCalcConductorOneCaseOfInstallationAfterLoadCalc
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput = New AfterLoadCalculationTypeAfterLoadCalcInput

            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.Iteration = 20
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.StartTemperature = -40
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TemperatuteStep = 5
            ' New Decimal(0) {} makes a one-element array holding 0. MainCalculationCallex later
            ' replaces it with TempList before the second run.
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TempList = New Decimal(0) {}
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.EndTemperature = Convert.ToInt16(T2)

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation = New AllCalculationType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration = 20

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.WindIceAndColdTSag = New ACCCSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.WindIceAndColdTSag, AllCalculationType).Iteration = 20

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc = New ACCCSagCalcConductorOneCaseOfInstallationAfterWindIceLoadCalc
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput = New AfterLoadCalculationTypeAfterLoadCalcInput
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.StartTemperature = -40
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.EndTemperature = Convert.ToInt16(T2)
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TemperatuteStep = 5
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.Iteration = 20
            CType(helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, AfterLoadCalculationType).AfterLoadCalcInput.TempList = TempList

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc = New ACCCSagCalcConductorOneCaseOfInstallationYearCreepCalc

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.Iteration = 20

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepTemperature = creepTempr

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA = creepA
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb = creepb

            ' Six creep-year entries are built, for 30, 25, 20, 15, 10 and 5 years, all with the
            ' same -40 to T2 range in steps of 5. DoThisNotSecondRun reads only the TenYrCreep
            ' output.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYear = 30
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)


            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYear = 25
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYear = 20
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)


            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYear = 15
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYear = 10
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)


            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep = New CreepYearType
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYear = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput = New CreepYearTypeCreepYearCalcInput
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.StartTemperature = -40
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.TemperatuteStep = 5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(T2)

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation = New AllCalculationType

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.Iteration = 20

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.SagFt.Value = 42.7 'units(ft)
            ' DoYearsCreep is set to False here and nothing in this module sets it to True.
            helper.CalcParamsOrig.DoYearsCreep = False

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

End Module
