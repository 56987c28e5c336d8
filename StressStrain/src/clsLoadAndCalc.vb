' Builds the load cases for a sag-tension run from a loadings table and a temperature table, runs
' the main calculation, and for a messenger with extra wires runs it a second time on a temporary
' conductor. LoadandCalcEX drives everything: it filters the included rows, fills TempList, fills
' the shared keyed collection collCases through the setup methods in a fixed order, calls
' MainCalculationCall, and then gathers the report tables into AllResults. The setup methods
' depend on each other through shared state. The wind-ice step records the heaviest initial line
' in the MaxLoad fields and removes it from dtLds, and the wind-only step takes the next initial
' row. The default low-temperature step checks whether that case's key already exists, and the
' high-temperature step reads the creep temperature. Most steps catch their own exceptions and
' show a message box, so a failing step does not stop the steps after it.
Imports System.IO
Imports ExcelWrapper
Imports PnWModel
Imports WirePropertiesSag10.DB
Imports SagCalcOneInstalation
Imports System.Reflection
Imports System.Math
Imports StringManipLibrary

Public Class clsLoadAndCalc
    ''' <summary>
    ''' Copied into modClsCT.IceDens at the start of each run and again after the second run; ice
    ''' ring areas in square feet are multiplied by it to give ice weight per foot.
    ''' </summary>
    Public Property IceDens As Single
    ''' <summary>
    ''' Used for the creep case when CreepIsTicked, and added to TempList whenever it is above zero,
    ''' even when creep is not ticked.
    ''' </summary>
    Public Property CreepTemperature As Single = 0
    Public Property CreepIsTicked As Boolean
    Public Property Sag10_2_compatible As Boolean
    ''' <summary>
    ''' Scales the weight, diameter and, depending on KonAll and Sag10_2_compatible, the k value
    ''' added for a messenger.
    ''' </summary>
    Public Property NumExtraWires As Short
    Public Property ConcantenatedConductorName As String
    ''' <summary>
    ''' Added straight to the nominalod_in column, so it is in the same inch units.
    ''' </summary>
    Public Property DiamExtraWires As Single
    ''' <summary>
    ''' Per foot for one wire; DoASecondRun multiplies it by 1000 before adding it to the
    ''' per-thousand-foot weight column.
    ''' </summary>
    Public Property WtExtraWires As Single
    ''' <summary>
    ''' When set, GetLoadedMessenger adds k once for the messenger and once for each extra wire
    ''' instead of only once.
    ''' </summary>
    Public Property KonAll As Boolean
    Public Property ShowPDF As Boolean
    Public Property SpanFT As Single
    Public Property DatabaseFile As String
    ''' <summary>
    ''' Filled only by IsMessengerCode; otherwise it keeps its earlier value, and SaveAllResults
    ''' stores it either way.
    ''' </summary>
    Public tblReportWithExtraWires As DataTable
    Public tblReportWithExtraWires_metric As DataTable
    ''' <summary>
    ''' Rows matching the current conductor name in DoASecondRun; the first row is the template for
    ''' the temporary conductor.
    ''' </summary>
    Public conductor_fake() As DataRow
    ''' <summary>
    ''' MaxLoadk, MaxLoadTemp, MaxLoadWind and MaxLoadIce describe the heaviest initial line chosen
    ''' by SetupWindIceLine and are read later by SetupLowTempLine and DoASecondRun, so those must
    ''' run after it.
    ''' </summary>
    Private MaxLoadk As Single
    ''' <summary>
    ''' Working copy of the included loading rows; setup steps remove the rows they take, so each
    ''' later step sees only what is left.
    ''' </summary>
    Private dtLds As DataTable
    Private i1 As Short
    Private MaxLoadTemp As Single
    Private MaxLoadWind As Single
    Private MaxLoadIce As Single
    ''' <summary>
    ''' Index, within the array of initial rows, of the heaviest wind-ice case; it is also reused in
    ''' the low-temperature description and in windonlyline.
    ''' </summary>
    Private hiWtline As Short

    Public Sub New()
        modClsCT.dtLoadings.TableName = "Loadings"
    End Sub
    Public ReadOnly Property TotalReport() As DataTable
        Get
            Return dtTotalReport
        End Get
    End Property
    ''' <summary>
    ''' Shares its backing value with CreepIntoCases, which overwrites it when creep is not ticked.
    ''' </summary>
    Public Property ReportingCase() As String
        Get
            Return _Reportingcase
        End Get
        Set(ByVal value As String)
            _Reportingcase = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes GovLoadCase directly, the same value SaveAllResults stores under
    ''' governingLoadLimit.
    ''' </summary>
    Public Property WorstCase() As String
        Get
            Return GovLoadCase
        End Get
        Set(ByVal value As String)
            GovLoadCase = value
        End Set
    End Property
    ''' <summary>
    ''' Must hold a dictionary before LoadandCalcEX runs, because SaveAllResults clears and refills
    ''' it rather than creating one.
    ''' </summary>
    Public Property AllResults() As Dictionary(Of String, Object)
        Get
            Return _AllResults
        End Get
        Set(value As Dictionary(Of String, Object))
            _AllResults = value
        End Set
    End Property
    ''' <summary>
    ''' Clears helper and points dbName at wirefilesdata.xml under datapath before loading the
    ''' condition data; errors are shown in a box titled with the assembly and method names.
    ''' </summary>
    Public Sub Setup()
        Try
            helper = Nothing
            dbName = datapath + "\wirefilesdata.xml"
            LoadCondsfromFile()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the result of MainCalculationCall, or False when an exception reaches this level;
    ''' failures inside the setup steps are shown and swallowed there, so the run can continue with
    ''' partly filled cases.
    ''' </summary>
    Public Function LoadandCalcEX() As Boolean

        LoadandCalcEX = True
        time1 = Now()

        Try
            modClsCT.IceDens = IceDens
            ' DataView.ToTable returns a detached copy, so rows that later steps remove from dtLds
            ' stay in dtLoadings.
            Dim DV As New DataView With {
                .Table = dtLoadings,
                .RowFilter = "include=1"
            }
            dtLds = DV.ToTable
            ' Plain temperature rows, where wind, ice and k are zero or missing, supply the rated
            ' temperatures for TempList.
            Dim DVT As New DataView With {
                .Table = dtLoadTemps,
                .RowFilter = "include=1 and (wind=0 or wind is null)  and (ice=0 or ice is null) and (k=0 or k is null)"
            }
            Dim dtLTemps As DataTable = DVT.ToTable
            'Get lowest rated temperature
            Dim cnt As Short
            cnt = 0

            cnt = PutTempsIntoTempList(dtLTemps, cnt)

            ' Each run writes to its own XML output file, named with a timestamp after the .out
            ' text.
            helper.CalcParamsOrig.OutputDataXMLFileName = helper.CalcParamsOrig.OutputDirectory & Path.DirectorySeparatorChar & "SagCalcresult.out" & DateTime.Now.ToString("MM.dd.yyyy.hh.mm.ss") & ".xml"

            ' SetupWindIceLine scales k only while FirsttimeThrough is set. collCases is cleared
            ' because adding a key that already exists to a Collection throws.
            FirsttimeThrough = True
            collCases.Clear()

            'Creep
            CreepIntoCases()

            'Install
            SetupInstallLine()

            ' Diameter and weight must be set before SetupWindIceLine, which ranks the initial
            ' lines with them; the install step has already read dtLds before any initial rows are
            ' removed.
            thisDiam = helper.CalcParamsOrig.Conductor.ConductorProperty.OutsieDiameter
            thisCondWt = helper.CalcParamsOrig.Conductor.ConductorProperty.wUnitWeight

            ' The wind-ice step returns the initial rows left after removing the heaviest one, and
            ' the first of them becomes the wind-only case.
            Dim dr() = SetupWindIceLine()
            SetupWindOnlyLine(dr)

            ' The default low-temperature case is added only when SetupLowTempLine added none, so
            ' these two calls must stay in this order.
            SetupLowTempLine()
            SetupDefaultLowTempLine()  'in case there is no low temperature limit set

            SetupHighTempLine()

            ThereisAfinalLimit = collCases("useinstall")
            If Not ThereisAfinalLimit Then
            End If

            Dim condToUse As String
            Dim concantenatedName As String
            concantenatedName = ConcantenatedConductorName
            condToUse = concantenatedName
            OriginalWt = 0

            ' The last argument is False for this first pass and True for the second run in
            ' DoASecondRun.
            LoadandCalcEX = MainCalculationCall(condToUse, SpanFT, ShowPDF, False)

            'For a messenger, run it again with the extra wires to get additional results
            IsMessengerCode(condToUse)
            SaveAllResults()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replaces the dictionary contents with the imperial and metric report tables, with and
    ''' without extra wires, plus the governing and reporting case texts; Clear comes first because
    ''' Add throws on a key that is already present.
    ''' </summary>
    Private Sub SaveAllResults()
        Try
            AllResults.Clear()
            AllResults.Add("results_table1", dtTotalReport)
            AllResults.Add("results_afterExtraWires", tblReportWithExtraWires)
            AllResults.Add("governingLoadLimit", GovLoadCase)
            AllResults.Add("reportingCase", ReportingCase)
            AllResults.Add("results_table1_metric", dtTotalReport_metric)
            AllResults.Add("results_afterExtraWires_metric", tblReportWithExtraWires_metric)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the heaviest included initial line by resultant load per foot. The vertical part is
    ''' bare weight plus ice weight, the horizontal part is the wind value times the iced diameter
    ''' in feet, and k is added to their resultant. Example: diameter 1 in, ice 0.5 in, density 57,
    ''' weight 1.0, wind 4 and k 0.3 give an ice area of 0.01636, a vertical load of 1.933, a
    ''' horizontal load of 0.667, a resultant of 2.044 and a test value of 2.344.
    ''' </summary>
    Private Function SetupWindIceLine() As DataRow()
        Try
            Dim LoadArea As Single
            Dim IceArea As Single
            Dim icecond As Single
            Dim windcond As Single
            Dim testcond As Single
            Dim windarea As Single
            Dim k As Single
            Dim windiceRTSLine = dtLds.Select("usage='initial'")
            'wind/ice combo
            If windiceRTSLine.Count > 0 Then
                For i1 As Short = 0 To windiceRTSLine.Count - 1

                    icecond = windiceRTSLine(i1).Item("ice")
                    k = windiceRTSLine(i1).Item("k")

                    windcond = windiceRTSLine(i1).Item("wind")

                    ' The area is π(2rt + t²), with radius and thickness converted from inches to
                    ' feet, which is the cross-section of the ice ring.
                    IceArea = PI * (2 * thisDiam / 2 / 12 * (icecond) / 12 + (icecond / 12) ^ 2)
                    LoadArea = thisCondWt + IceArea * modClsCT.IceDens
                    windarea = windcond * ((thisDiam + 2 * icecond) / 12)
                    testcond = Sqrt(LoadArea ^ 2 + windarea ^ 2) + k
                    If testcond > hiWt Then
                        hiWt = testcond
                        hiWtline = i1
                    End If
                Next
                ' The limit is a percentage of rated strength stored as a fraction, so 40 becomes
                ' 0.4; a zero limit makes maxinitlimit 1, while collCases still receives 0.
                collCases.Add(windiceRTSLine(hiWtline).Item("limit") / 100, "windiceRTS")
                If windiceRTSLine(hiWtline).Item("limit") Then
                    maxinitlimit = windiceRTSLine(hiWtline).Item("limit") / 100
                Else
                    maxinitlimit = 1
                End If

                MaxLoadTemp = windiceRTSLine(hiWtline).Item("temp")
                collCases.Add(F2C(MaxLoadTemp), "windiceT")
                MaxLoadWind = windiceRTSLine(hiWtline).Item("wind")
                collCases.Add(lbft2mph(MaxLoadWind), "WindiceWindspeed")
                MaxLoadIce = windiceRTSLine(hiWtline).Item("ice")
                collCases.Add(MaxLoadIce, "windiceiceThickness")

                '''
                '''How does multiple windice lines work even conceptually'
                '''
                MaxLoadk = windiceRTSLine(hiWtline).Item("k")
                Dim WIceKVal As Single = MaxLoadk

                ' On a messenger's first pass in compatible mode, k is applied once per wire
                ' including the messenger; with 3 extra wires and k 0.3 the stored value is 1.2.
                ' DoASecondRun restores the unscaled MaxLoadk.
                If (IsMessenger And FirsttimeThrough) Then
                    If Sag10_2_compatible Then
                        WIceKVal = (NumExtraWires + 1) * MaxLoadk
                    End If
                End If
                collCases.Add(WIceKVal, "windiceNesc")

                collCases.Add("Heaviest load (initial)", "windicedescription")
                collCases.Add(True, "usewindice")
                ' Removing the chosen row and reselecting leaves only the other initial rows for
                ' the wind-only case.
                dtLds.Rows.Remove(windiceRTSLine(hiWtline))
                windiceRTSLine = dtLds.Select("usage='initial'")
                windiceline = hiWtline
            Else
                'Put dummy even though nothing fits
                collCases.Add(1, "windiceRTS")
                ' Every windice key is still added with neutral values so that later lookups by
                ' key find an entry; usewindice False marks the case as unused.
                maxinitlimit = 1
                collCases.Add(F2C(60), "windiceT")
                collCases.Add(0, "WindiceWindspeed")
                collCases.Add(0, "windiceNesc")
                collCases.Add(0, "windiceiceThickness")
                collCases.Add("Line -1", "windicedescription")
                collCases.Add(False, "usewindice")

            End If
            Return windiceRTSLine
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Takes the first initial row left after the wind-ice step as the second initial limit, stores
    ''' it under the windonly keys and removes it from dtLds; without such a row it adds neutral
    ''' values and sets usewindonly to False.
    ''' </summary>
    Private Sub SetupWindOnlyLine(ByVal dr As DataRow())
        Try
            'wind only
            If dr.Count > 0 Then
                collCases.Add(dr(0).Item("limit") / 100, "windonlyRTS")
                If dr(0).Item("include") Then
                    second_init_limit = dr(0).Item("limit") / 100
                Else
                    second_init_limit = 1
                End If

                collCases.Add(F2C(dr(0).Item("temp")), "windonlyT")
                collCases.Add(lbft2mph(dr(0).Item("wind")), "windonlywindspeed")
                collCases.Add(dr(0).Item("k"), "windonlyNesc")
                collCases.Add(dr(0).Item("ice"), "windonlyicethickness")
                collCases.Add("Second initial limit", "windonlydescription")
                collCases.Add(True, "usewindonly")
                windonlyline = hiWtline
                dtLds.Rows.Remove(dr(0))
            Else
                'Put dummy even though nothing fits
                collCases.Add(1, "windonlyRTS")
                second_init_limit = 1
                collCases.Add(0, "windonlyT")
                collCases.Add(0, "windonlywindspeed")
                collCases.Add(0, "windonlyNesc")
                collCases.Add(0, "windonlyicethickness")
                collCases.Add("Line -1", "windonlydescription")
                collCases.Add(False, "usewindonly")

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' For a messenger, the low-temperature case comes from the heaviest wind-ice line: RTS 2, that
    ''' line's temperature, no wind or ice, and as k the loaded messenger load minus its bare weight
    ''' per foot. Otherwise it uses the first included temperature row that carries wind, ice or k,
    ''' reading missing values as 0. If there is none, nothing is added and SetupDefaultLowTempLine
    ''' fills the keys.
    ''' </summary>
    Private Sub SetupLowTempLine()
        Try
            If IsMessenger Then
                ' Apostrophes in the name are doubled so the DataTable filter expression stays
                ' valid.
                Dim MessCondToUse = conductorPopertyDataTable.Select("concantenatedConductorName='" & Replace(ConcantenatedConductorName, "'", "''") & "'")
                collCases.Add(2, "lowtemprRTS")
                collCases.Add(F2C(MaxLoadTemp), "lowtemprT")
                collCases.Add(0, "lowtempWindspeed")
                ' Example: a loaded result of 1.955 for a messenger weighing 300 per thousand feet
                ' stores 1.955 − 0.3 = 1.655, rounded to three places.
                collCases.Add(Round(GetLoadedMessenger(MessCondToUse(0), MaxLoadk, MaxLoadIce, MaxLoadWind) - MessCondToUse(0).Item("TotalNominalWeight_lbpkft") / 1000, 3), "lowtemprNesc")
                collCases.Add("loaded messenger", "lowtemprdescription")
                collCases.Add(0, "lowtempricethickness")
                collCases.Add(True, "uselow")
            Else
                'Low temperature
                Dim lowtemp As DataRow() = dtLoadTemps.Select("include and (wind>0 or ice>0 or k>0)")
                If lowtemp.Count > 0 Then

                    collCases.Add(1, "lowtemprRTS")
                    collCases.Add(F2C(lowtemp(0).Item("temp")), "lowtemprT")
                    collCases.Add(lbft2mph(IIf(IsDBNull(lowtemp(0).Item("wind")), 0, lowtemp(0).Item("wind"))), "lowtempWindspeed")
                    collCases.Add(IIf(IsDBNull(lowtemp(0).Item("k")), 0, lowtemp(0).Item("k")), "lowtemprNesc")
                    collCases.Add(IIf(IsDBNull(lowtemp(0).Item("ice")), 0, lowtemp(0).Item("ice")), "lowtempricethickness")
                    collCases.Add("Line " & hiWtline.ToString, "lowtemprdescription")
                    collCases.Add(True, "uselow")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' For a messenger, the first-pass dtTotalReport is copied, DoASecondRun overwrites it, and the
    ''' copy is put back so that TotalReport still shows the run without extra wires. The second-run
    ''' table then has its first row overwritten from ob across tblReport's column count and is
    ''' converted to metric.
    ''' </summary>
    Private Sub IsMessengerCode(ByVal CondToUse As String)
        Try
            'If Messenger then Additionally calculate it again and save it to be reported as well an an options
            If IsMessenger Then
                MessNum = NumExtraWires
                MessDiam = DiamExtraWires
                MessWt = WtExtraWires
                ' Cleared before the second run so that code checking FirsttimeThrough sees the
                ' second pass.
                FirsttimeThrough = False
                'Save ORIGINAL (without extra weight) report table
                Dim tblReportWithoutExtraWeight As New DataTable
                tblReportWithoutExtraWeight = dtTotalReport.Copy

                tblReportWithExtraWires = New DataTable
                tblReportWithExtraWires = DoASecondRun(CondToUse).Copy
                'reset the report table to original
                dtTotalReport = tblReportWithoutExtraWeight.Copy

                For cnt As Short = 0 To tblReport.Columns.Count - 1
                    tblReportWithExtraWires.Rows(0)(cnt) = ob(cnt)
                Next
                tblReportWithExtraWires_metric = ConvertReportTableToMetric(tblReportWithExtraWires)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Collection keys are not case-sensitive, so CreepT finds the creept entry, which
    ''' CreepIntoCases must already have added; the case itself is marked unused.
    ''' </summary>
    Private Shared Sub SetupHighTempLine()
        Try
            'All this needs to be done regardless of initial limits
            'High temperature
            collCases.Add(1, "hightemprRTS")
            collCases.Add(collCases("CreepT"), "hightemprT")
            collCases.Add(0, "hightempWindSpeed")
            collCases.Add(0, "hightemprNesc")
            collCases.Add("Line -1", "hightemprdescription")
            collCases.Add(False, "usehigh")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the low-temperature keys with neutral values only when no low-temperature case exists,
    ''' so later lookups of those keys succeed.
    ''' </summary>
    Private Shared Sub SetupDefaultLowTempLine()
        Try
            'All this needs to be done regardless of initial limits
            If Not collCases.Contains("uselow") Then
                collCases.Add(1, "lowtemprRTS")
                collCases.Add(0, "lowtemprT")
                collCases.Add(0, "lowtempWindspeed")
                collCases.Add(0, "lowtemprNesc")
                collCases.Add("Line -1", "lowtemprdescription")
                collCases.Add(0, "lowtempricethickness")
                collCases.Add(False, "uselow")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the first included final row as the install case. installRTS is 1 in both branches,
    ''' while FinalLimit takes the row's limit as stored, without the division by 100 applied to the
    ''' initial limits; with no final row, neutral values and useinstall False are added.
    ''' </summary>
    Private Sub SetupInstallLine()
        Try
            '###########################################
            'Install 
            '##########
            Dim InstallLine As DataRow()
            InstallLine = dtLds.Select("usage='final'")
            If InstallLine.Count > 0 Then
                collCases.Add(1, "installRTS")
                If InstallLine(0).Item("include") Then
                    FinalLimit = InstallLine(0).Item("limit")
                Else
                    FinalLimit = 1
                End If
                collCases.Add(F2C(InstallLine(0).Item("temp")), "installT")
                collCases.Add(lbft2mph(InstallLine(0).Item("wind")), "installWindSpeed")
                collCases.Add(InstallLine(0).Item("k"), "installNesc")
                collCases.Add("Limit 3 (final)", "installdescription")
                collCases.Add(True, "useinstall")
                collCases.Add(InstallLine(0).Item("ice"), "installiceThickness")
            Else
                collCases.Add(1, "installRTS")
                FinalLimit = 1
                collCases.Add(F2C(60), "installT")
                collCases.Add(0, "installWindSpeed")
                collCases.Add(0, "installNesc")
                collCases.Add("Line -1", "installdescription")
                collCases.Add(False, "useinstall")
                collCases.Add(0, "installiceThickness")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the creept key that SetupHighTempLine copies: the converted creep temperature when
    ''' creep is ticked, otherwise the fixed 21.1, with DontUseCreep set and the reporting text
    ''' replaced.
    ''' </summary>
    Private Sub CreepIntoCases()
        Try
            If CreepIsTicked Then
                collCases.Add(F2C(CreepTemperature), "creept")
                DontUseCreep = False
            Else
                collCases.Add(21.1, "creept")
                _Reportingcase = "Creep is not considered"
                DontUseCreep = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Writes converted rated temperatures into TempList starting at index cnt, then adds the creep
    ''' temperature if it is above zero and not yet listed, and trims the array to the count used.
    ''' The array starts with 21 slots; more entries raise an exception that is shown, and the
    ''' function then returns 0. With no entries the array becomes empty.
    ''' </summary>
    Private Function PutTempsIntoTempList(ByVal dtTemprs As DataTable, ByVal cnt As Short) As Short
        Try
            ReDim TempList(20)
            'first put lowest rated temps into templist
            For Each dr As DataRow In dtTemprs.Rows
                TempList(cnt) = F2C(dr.Item("temp"))
                cnt += 1
            Next

            'put creep temps into list
            If CreepTemperature > 0 Then
                If Not TempList.Contains(F2C(CreepTemperature)) Then
                    TempList(cnt) = F2C(CreepTemperature)
                    cnt += 1
                End If
            End If
            ReDim Preserve TempList(cnt - 1)
            Return cnt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Copies the current conductor's row under a random name, with every extra wire's weight and
    ''' diameter added, and writes it to DatabaseFile before running. Example: 2 extra wires of 0.05
    ''' and 0.2 in each add 100 to the per-thousand-foot weight and 0.4 in to the diameter. After
    ''' the run the row is removed from the file again.
    ''' </summary>
    Private Function DoASecondRun(ByVal CondinUse As String) As DataTable 'Throw a wrench into the works for a second run through including extra wires
        'THIS IS A CHEAT!!!!  MUST OVERHAUL IN ORDER TO NOT DO THIS
        'create a FAKE conductor by changing the buried nominalod_in, unitwt and totalweight to include the extra wires
        'and then run a calculation with it

        Try
            conductor_fake = conductorPopertyDataTable.Select("concantenatedConductorName='" & Replace(CondinUse, "'", "''") & "'")
            Dim DRFAKE As DataRow = conductorPopertyDataTable.NewRow
            DRFAKE.ItemArray = conductor_fake(0).ItemArray
            ' The random name keeps the row from clashing with an existing conductor, and it is
            ' used to find the row for deletion afterwards.
            Dim fakeName As String = Path.GetRandomFileName
            DRFAKE.Item("concantenatedConductorName") = fakeName
            Dim tmpWt As Single = DRFAKE.Item("TotalNominalWeight_lbpkft")
            DRFAKE.Item("TotalNominalWeight_lbpkft") =
                DRFAKE.Item("TotalNominalWeight_lbpkft") + NumExtraWires * WtExtraWires * 1000
            DRFAKE.Item("nominalod_in") = DRFAKE.Item("nominalod_in") + NumExtraWires * DiamExtraWires

            conductorPopertyDataTable.Rows.Add(DRFAKE)
            'Write it back out
            conductorPopertyDataTable.WriteXml(DatabaseFile, XmlWriteMode.WriteSchema)
            ' Collection has no replace, so each value is changed by Remove then Add, and Remove
            ' throws if the key is absent. windiceNesc first gets back the unscaled k.
            collCases.Remove("windiceNesc")
            collCases.Add(MaxLoadk, "windiceNesc")
            Dim EquivDensWithE = EquivDensity(conductor_fake(0), collCases("windiceNesc"), collCases("windiceiceThickness"), collCases("WindiceWindspeed"), 0)
            ' BareLoadedTens and BareLoadedWt are read from shared state after the first pass. The
            ' tension becomes a fraction of the temporary conductor's rated strength, and the
            ' loaded weight less the temporary bare weight per foot becomes the new k.
            Dim wiceTLRTSwE As Single = BareLoadedTens / DRFAKE.Item("TotalRTS_lbf")
            collCases.Remove("windiceRTS")
            collCases.Add(wiceTLRTSwE, "windiceRTS")
            collCases.Remove("windiceNesc")
            collCases.Add(BareLoadedWt - DRFAKE.Item("TotalNominalWeight_lbpkft") / 1000, "windiceNesc")
            collCases.Remove("windiceiceThickness")
            ' Ice and wind are set to zero because their effect is now carried by the new RTS
            ' fraction and k.
            collCases.Add(0, "windiceiceThickness")
            collCases.Remove("windicewindspeed")
            collCases.Add(0, "windicewindspeed")
            ' The other limits are set to 1 and the low-temperature case is switched off for this
            ' run.
            collCases.Remove("installRTS")
            FinalLimit = 1
            collCases.Add(1, "installRTS")
            second_init_limit = 1
            collCases.Remove("windonlyRTS")
            collCases.Add(1, "windonlyRTS")
            collCases.Remove("lowtemprRTS")
            collCases.Add(1, "lowtemprRTS")
            collCases.Remove("uselow")
            collCases.Add(False, "uselow")
            'End Cheat changes
            Issag10_v2_compatible = Sag10_2_compatible

            MainCalculationCall(fakeName, SpanFT, ShowPDF, True)

            modClsCT.IceDens = IceDens
            Dim dt1 As New DataTable
            ' The file is read into a fresh table, the temporary row is removed by name, and the
            ' table is written back so the stored conductor list no longer contains it.
            dt1.ReadXml(DatabaseFile)
            Dim DRT() As DataRow
            DRT = dt1.Select("concantenatedConductorName='" & fakeName & "'")
            dt1.Rows.Remove(DRT(0))
            dt1.WriteXml(DatabaseFile, XmlWriteMode.WriteSchema) 'need to put out for LoadCondsFromFile sub
            ' Returns dtTotalReport as the second run left it; IsMessengerCode restores the
            ' first-pass table afterwards.
            Return dtTotalReport
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Resultant load per foot of a messenger with NumExtraWires iced extra wires. The vertical
    ''' part is the messenger and its ice plus each extra wire and its ice, and the horizontal part
    ''' is the wind value times the summed iced diameters in feet. Any exception returns 0. Example
    ''' without ice: a messenger of 0.5 in and 0.3, two wires of 0.8 in and 0.6, wind 4 and k 0.3
    ''' give 1.5 and 0.7, a resultant of 1.655, and 1.955 or 2.555 with KonAll.
    ''' </summary>
    Private Function GetLoadedMessenger(MessCond As DataRow, k As Single, IceThick As Single, WindSpeed As Single) As Single
        Try
            Dim iceWtMess As Single
            Dim windAreaMess As Single
            Dim icewindAreaMess As Single
            Dim Diam As Single = MessCond.Item("nominalod_in")
            Dim wt As Single = MessCond.Item("TotalNominalWeight_lbpkft") / 1000

            iceWtMess = PI * (2 * Diam / 2 / 12 * IceThick / 12 + (IceThick / 12) ^ 2)

            Dim wtMess = wt + iceWtMess * IceDens

            icewindAreaMess = PI * (2 * DiamExtraWires / 2 / 12 * IceThick / 12 + (IceThick / 12) ^ 2)

            Dim iceAreaMess = (WtExtraWires + icewindAreaMess * IceDens) * NumExtraWires
            windAreaMess = WindSpeed * ((Diam + 2 * IceThick + (DiamExtraWires + 2 * IceThick) * NumExtraWires) / 12)

            Dim LoadedMess As Single
            LoadedMess = Sqrt((wtMess + iceAreaMess) ^ 2 + windAreaMess ^ 2)
            If KonAll Then
                LoadedMess = LoadedMess + k * (NumExtraWires + 1)
            Else
                LoadedMess += k
            End If

            Return LoadedMess
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Works back from the conductor's wind-loaded weight: the wind load on the diameter including
    ''' all extra wires is taken out of that resultant. The vertical load that remains, less a
    ''' baseline weight, is divided by the ice area of the wider bundle. WindSpeed goes through
    ''' mph2lbft, so it uses the units stored under the windspeed keys.
    ''' </summary>
    Private Function EquivDensity(ByVal EquivCond As DataRow, ByVal k As Single, ByVal IceThick As Single, ByVal WindSpeed As Single, Optional ByVal OrigWt As Single = 0) As Single
        Try

            Dim windAreaEquiv As Single
            Dim Diam As Single = EquivCond.Item("nominalod_in")
            Dim wt As Single = EquivCond.Item("TotalNominalWeight_lbpkft") / 1000

            Dim LoadEquiv As Single

            windAreaEquiv = mph2lbft(WindSpeed) * ((Diam + 2 * IceThick) / 12)
            LoadEquiv = Sqrt(wt ^ 2 + windAreaEquiv ^ 2)

            ' k is added here and removed again below, so it does not change the result.
            LoadEquiv = LoadEquiv + k

            'Calculate backwards to find the equivalent density of the extra wires

            Dim iceareaExtra = PI * (2 * (Diam + DiamExtraWires * NumExtraWires) / 2 / 12 * IceThick / 12 + (IceThick / 12) ^ 2)

            Dim windAreaExtra = mph2lbft(WindSpeed) * ((Diam + DiamExtraWires * NumExtraWires + 2 * IceThick) / 12)

            ' If the extra-wire wind load exceeds the resultant, the square root of a negative
            ' number gives NaN.
            Dim newwt = Sqrt((LoadEquiv - k) ^ 2 - windAreaExtra ^ 2)

            Dim densEquv As Single
            ' A positive OrigWt replaces the conductor-plus-extra-wires weight as the baseline.
            ' With zero ice thickness the ice area is 0, and Single division gives infinity or NaN
            ' rather than an exception.
            If OrigWt > 0 Then
                densEquv = (newwt - OrigWt) / iceareaExtra
            Else
                densEquv = (newwt - (wt + WtExtraWires * NumExtraWires)) / iceareaExtra
            End If
            Return densEquv
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
End Class
