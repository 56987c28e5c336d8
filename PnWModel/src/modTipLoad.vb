' Loads per-circuit conductor data into a table, converting it to metric, and then derives the tip
' loads that the conductors put on a pole for each wind direction. CreateDB must run before
' LoadinCCTS, and LoadinCCTS before CalcFt_MWL. CalcFt_MWL reads dt_Tip row by row. For each
' circuit and wind angle it finds the matching XarmLoads row and writes tension components into
' it. It also adds lever-arm-scaled loads and vertical loads into the shared loadVec1 array, which
' is indexed by wind angle. SideCalc only holds wind-side inputs. TiploadReportFile writes
' optional text output.
Option Compare Text
Imports System.IO
Public Module modTipLoad
    ''' <summary>
    ''' Chooses how wind pressure on the conductors is scaled by the angle between wind and circuit
    ''' before tension is recalculated. Independent uses full pressure, SinSquared uses the squared
    ''' Sind of that angle, and Sin uses Sind of it.
    ''' </summary>
    Public Enum ReductionType As Integer
        Independent = 1
        SinSquared = 2
        Sin = 3
    End Enum


    Friend dt_Tip As DataTable
    Dim ds_Tip As New DataSet
    Public CurrentWindDirection As Short?
    ''' <summary>
    ''' Indexed directly by wind angle in degrees, not by step number, so it must reach the highest
    ''' angle the wind loop visits.
    ''' </summary>
    Public loadVec1() As Structures1.loadsByWindAngle
    ''' <summary>
    ''' Must hold one row for each circuit "unique" value and wind angle; CalcFt_MWL finds that row
    ''' by row filter and overwrites ftx, fty, id and verttension in it.
    ''' </summary>
    Friend XarmLoads As New DataTable
    Friend aStays(2) As Structures.modStructures.aStay
    Public xWorstMWL As Single
    Public yWorstMWL As Single
    Public MWLworstCase_WindDir As Single
    Public MWLangle As Single
    Friend MWLunstayed As Single
    Friend MWLunstayedDir As Single
    Public xWorstMWL_unstayed As Single
    Public yWorstMWL_unstayed As Single
    Public EffectiveStay As Single
    Public FtnowindVert As Single
    Public xFtnowind As Single
    Public yFtnowind As Single
    Public NoWindAngle As Single
    Public MWLStayLoads As String
    Public MWLVert As Single
    Public faceWorst As Single
    Public sideWorst As Single
    Friend faceWorstLoad As Single
    Friend sideWorstLoad As Single
    Friend faceWorstLoad_windangle As Single
    Friend sideWorstLoad_windangle As Single
    Friend WorstLoadStay1whenByItself As Single
    Friend WorstLoadStay2whenByItself As Single
    Friend WorstLoadStay1Dir As Single
    Friend WorstLoadStay2Dir As Single
    Friend WorstLoadStay1 As Single
    Friend WorstLoadStay2 As Single
    Friend Const Sep As String = ";"
    ''' <summary>
    ''' Used as the key suffix for overtension entries; a repeated key would make Collection.Add
    ''' throw.
    ''' </summary>
    Friend OvertensionCount As Short
    Friend LoadName As String
    Public UsingApseudoStay As Structures.modStructures.PseudoStay

    ''' <summary>
    ''' Works only on rows with conductors and the include flag set. Attach height is raised by the
    ''' pole flex before it is scaled against the lever arm.
    ''' </summary>
    Public Sub CalcFt_MWL(aPole As Structures.modStructures.PoleData)
        ' Calculate loads on a per circuit basis  
        Dim circ As Integer
        Dim thisTens As Single
        Dim numCond As Integer
        Dim attachHt As Single
        Dim aCondCode As String
        Dim aDiam As Single
        Dim CBL As Single
        Dim aMass As Single
        Dim ModElast As Single
        Dim aCSA As Single
        Dim expCoeff As Single
        Dim stdT As Single
        Dim aHor As Single
        Dim metric_len As Single
        Dim SectLen As Single
        Dim ThisMESLen As Single
        Dim vert As Single
        Dim NewAngle As Single
        Dim thisDownload As Single
        Dim StrSect As String
        Dim temp As Single
        Dim tempPerpComp As Single
        Dim perpWindPress As Single
        Dim reductionFactor As Single
        Dim unitWeightDrag As Single
        Dim condParams As Structures.modStructures.CondParameters
        Try
            Dim newrow As DataRow
            Dim DV As New DataView
            DV.Table = XarmLoads
            For circ = 0 To dt_Tip.Rows.Count - 1
                newrow = dt_Tip.Rows(circ)
                numCond = newrow.Item("num conductors")
                If numCond > 0 And newrow.Item("include") Then
                    attachHt = newrow.Item("attach ht") + aPole.Flex
                    aCondCode = newrow.Item("conductor")
                    ' A null ice percentage means full ice (1.0); the value is shared module state
                    ' and is put back to 1.0 only after every circuit has been processed.
                    If IsDBNull(newrow.Item("iceperc")) Then
                        ThisSpanPartialIce = 1.0
                    Else
                        ThisSpanPartialIce = CType(newrow.Item("iceperc"), Single)
                    End If
                    ' In stress-strain mode a positive row weight makes the row's own diameter and
                    ' weight override the conductor library, and the drag factor is forced to 1;
                    ' CBL still comes from the library.
                    If mAPICommon.StressStrain AndAlso Not IsDBNull(newrow.Item("weight")) AndAlso newrow.Item("weight") > 0 Then
                        aDiam = CType(newrow.Item("diam"), Single)
                        aMass = CType(newrow.Item("weight"), Single)
                        condParams = mCondParams(aCondCode)
                        CBL = condParams.CBL
                        mAPICommon.DragFactorCond = 1
                    Else
                        condParams = mCondParams(aCondCode)
                        With condParams
                            aDiam = .Diam
                            CBL = .CBL
                            aMass = .Mass
                            ModElast = .ModElast
                            aCSA = .CSA
                            expCoeff = .ExpCoeff
                            mAPICommon.DragFactorCond = .Drag
                        End With
                    End If
                    stdT = newrow.Item("std tens")
                    temp = newrow.Item("mes")
                    ThisMESLen = newrow.Item("span length")
                    vert = newrow.Item("vertical")
                    StrSect = newrow.Item("strsect") & ""
                    SectLen = newrow.Item("sectlen")
                    ' A zero section length falls back to the span length, so the tension
                    ' calculation still gets a ruling length.
                    If SectLen = 0 Then
                        SectLen = ThisMESLen
                    End If
                    aHor = aMass
                    metric_len = aMass * mAPICommon.G_Metric
                    unitWeightDrag = aHor * mAPICommon.G_Metric
                    NewAngle = newrow.Item("angle")
                    ' With a step of 15 the loop visits 24 directions, 0 through 345.
                    For Wind As Short = 0 To 359 Step clspnwmodel.iStep
                        CurrentWindDirection = Wind
                        If mAPICommon.StressStrain Then
                            thisTens = stdT
                        Else
                            ' Smallest angle between wind and circuit, folded into 0–180; for
                            ' example wind 350 and circuit 10 give 340, which folds to 20.
                            tempPerpComp = Math.Abs(Wind - NewAngle)
                            If tempPerpComp > 180 Then tempPerpComp = 360 - tempPerpComp
                            ' An mReductionTension value outside the three cases leaves
                            ' reductionFactor at its previous value, which is 0 on the first
                            ' circuit.
                            Select Case mReductionTension
                                Case ReductionType.Independent
                                    reductionFactor = 1
                                Case ReductionType.SinSquared
                                    reductionFactor = Sind(tempPerpComp) ^ 2
                                Case ReductionType.Sin
                                    reductionFactor = Sind(tempPerpComp)
                            End Select
                            perpWindPress = mWindPressOnConds * reductionFactor
                            thisTens = mActTensCalc(stdT, temp, mTemp, aCondCode, perpWindPress, SectLen, 0)

                        End If
                        Dim percentLoad As Single
                        ' Percent of breaking load to one decimal; for example 12.5 kN on a 50 kN
                        ' CBL gives 25.0.
                        percentLoad = Math.Round(thisTens / CBL * 100, 1)
                        ' Only the flag is used here. The details go into a per-angle collection:
                        ' conductor, attach height converted back to feet, direction and percent.
                        If TensionHigh(percentLoad, condParams.Bundled).Item1 Then
                            'Overtension stuff
                            loadVec1(Wind).bOvertension = True
                            Dim coll As New Collection
                            coll.Add(aCondCode, "condcode")
                            coll.Add(Conv_m2ft(CType(newrow.Item("attach ht"), Single)), "attht")
                            coll.Add(newrow.Item("angle"), "direction")
                            coll.Add(percentLoad, "percentloaded")
                            OvertensionCount = OvertensionCount + 1
                            If IsNothing(loadVec1(Wind).OverTensioned) Then
                                loadVec1(Wind).OverTensioned = New Collection
                            End If
                            loadVec1(Wind).OverTensioned.Add(coll, "overtension" & OvertensionCount.ToString)
                        End If

                        ' The filter is built by concatenation. If no row matches, DV(0) throws
                        ' and the outer handler stops the remaining circuits, leaving partial
                        ' totals and the ice value unreset.
                        DV.RowFilter = "unique=" & newrow.Item("unique") & " AND windangle=" & Wind
                        Dim dr As DataRow
                        dr = DV(0).Row
                        ' Tension is resolved along the circuit angle.
                        dr.Item("ftx") = thisTens * Cosd(NewAngle)
                        dr.Item("fty") = thisTens * Sind(NewAngle)
                        dr.Item("id") = newrow.Item("circuit id")

                        ' Scales tension to an equivalent load at the lever arm, times the
                        ' conductor count; 10 kN at 9 m, lever arm 10 m, 3 conductors gives 27.
                        ' The results are added onto loadVec1, so totals from an earlier run
                        ' remain unless cleared first.
                        thisDownload = thisTens * attachHt / aPole.LeverArm * numCond
                        loadVec1(Wind).xFtMWL = loadVec1(Wind).xFtMWL + thisDownload * Cosd(NewAngle)
                        loadVec1(Wind).yFtMWL = loadVec1(Wind).yFtMWL + thisDownload * Sind(NewAngle)

                        ' verttension is stored per single conductor, while the download total is
                        ' multiplied by the conductor count.
                        Dim calcVert As Single = CalculateVertTension(thisTens, aMass, ThisMESLen, vert)
                        loadVec1(Wind).downloadCond_MWL += numCond * calcVert
                        dr.Item("verttension") = calcVert
                    Next
                End If
            Next
            ThisSpanPartialIce = 1.0
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "circ=" & circ & "  windangle=", MsgBoxStyle.Critical, "calcFt_MWL")
        End Try
    End Sub

    ''' <summary>
    ''' Catenary vertical component at the support. x is the catenary constant: tension in newtons
    ''' over weight per metre. h is the height difference between supports. With h = 0, c is 0 and
    ''' the log term is 0, so arg is half the span and the result is T·sinh(L/2x), the weight of
    ''' half the span. On exception the message is shown and 0 is returned.
    ''' </summary>
    Private Function CalculateVertTension(TensMWL As Single, ByVal aMass As Single,
                                            ByVal aLength As Single, ByVal h As Single) As Single
        Try
            Dim c As Single
            Dim arg As Single
            Dim x As Single
            Dim vert As Single
            x = TensMWL * 1000 / (aMass * mAPICommon.G_Metric)

            If h = 0 Then
                c = 0
            Else
                c = h * Math.Sqrt(Math.Exp(aLength / x)) / (x * (1 - Math.Exp(aLength / x)))
            End If
            arg = aLength / 2 + x * Math.Log(c + Math.Sqrt(1 + c ^ 2))
            vert = TensMWL * 1000 * Math.Sinh(-arg / x)
            vert = (vert * -1) / 1000 ' vert maxs out at 1/2 the total mass.  
            CalculateVertTension = vert
            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Determines whether or not Tension is high
    ''' </summary>
    Private Function TensionHigh0(ByVal aPer As Single, ByVal bBundled As Boolean) As Boolean
        ' Same test as TensionHigh, but with a default threshold of 100 and no cap.
        Try
            Dim iWarn As Single
            If bBundled Then
                iWarn = clspnwmodel.GetPnWOpt("sagten", "warn-bund", 100)
            Else
                iWarn = clspnwmodel.GetPnWOpt("sagten", "warning1", 100)
            End If
            If aPer > iWarn Then
                TensionHigh0 = True
            Else
                TensionHigh0 = False
            End If
            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod().Name)
            TensionHigh0 = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' The threshold comes from options (default 50) and is capped at 50. For example, a setting of
    ''' 60 becomes 50 and aPer 55 returns (True, "55 (OVER 50% LIMIT)"); with a setting of 40, aPer
    ''' 45 returns (True, "45 (OVER LIMIT)"). On exception the tuple is (False, Nothing).
    ''' </summary>
    Function TensionHigh(ByVal aPer As Single, ByVal bBundled As Boolean) As (Boolean, String)
        Try
            Dim iWarn As Single
            If bBundled Then
                iWarn = clspnwmodel.GetPnWOpt("sagten", "warn-bund", 50)
            Else
                iWarn = clspnwmodel.GetPnWOpt("sagten", "warning1", 50)
            End If
            Dim aWord As String = " (OVER LIMIT)"
            If iWarn > 50 Then
                iWarn = 50
                aWord = " (OVER 50% LIMIT)"
            End If
            If aPer > iWarn Then
                'Overtension, so make string
                Return (True, aPer.ToString & aWord)
            Else
                Return (False, aPer.ToString)
            End If
            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Replaces dt_Tip with the table built by DataTablesFunctions, adds the "std tens" column that
    ''' LoadinCCTS fills, and puts the table into the module-level ds_Tip.
    ''' </summary>
    Public Sub CreateDB()
        dt_Tip = New DataTable
        Dim dtf As New DataTablesFunctions
        dt_Tip = dtf.TipTable
        dt_Tip.Columns.Add("std tens", GetType(Single))
        ds_Tip.Tables.Add(dt_Tip)
        DataTablesFunctions.XarmLoadsCreate()
    End Sub
    ''' <summary>
    ''' Collection keys are a two-digit row number, an underscore and the column name; row 3 column
    ''' "sag" reads "03_sag". The "rowcount" key gives how many rows to read. A missing key becomes
    ''' 0 instead of failing.
    ''' </summary>
    Public Sub LoadinCCTS(collCCTs As Collection)
        'Add data to datatable from collection
        Dim circStr As String
        Dim cnt As Short
        Dim ii As Short
        Dim col As Short
        Dim tensVal As Single
        Dim newrow As DataRow
        Dim val As Object
        Try
            cnt = collCCTs.Item("rowcount")
            For ii = 1 To cnt
                circStr = Format(ii, "00") & "_" 'Collection Item Strings
                newrow = dt_Tip.NewRow 'Next row in dt_Tip to add values to
                For col = 0 To dt_Tip.Columns.Count - 1
                    Try
                        val = collCCTs.Item(circStr & dt_Tip.Columns(col).ColumnName)
                    Catch ex As Exception
                        val = 0
                    End Try
                    ' Option Compare Text makes these cases ignore letter case, so "Attach Ht"
                    ' also matches a column named "attach ht".
                    Select Case dt_Tip.Columns(col).ColumnName
                        Case "Attach Ht", "Dist from Top", "Span Length", "Sag", "MES", "vertical", "sectlen"
                            newrow(col) = Conv_ft2m(val, True)
                        Case "Temperature"
                            newrow(col) = Conv_F2C(val)
                        Case "No Wind Tens", "Max Wind Tens", "Trans Wind Force",
                             "vertTensNW",
                             "vertTensW",
                             "Ult Wind Tens",
                             "vertTensU",
                             "Ult Trans Wind Force",
                             "verttensfail", "verttensmaint", "windtensfail", "windtensmaint", "failtranswind"
                            newrow(col) = Conv_lbs2kN(val, True)

                        ' The stored value depends on tenstype. "%cbl" takes a percent of CBL
                        ' without unit conversion, so 20 with CBL 60 gives 12. "% span length"
                        ' turns the percent into a sag, so 2 on a span of 100 gives 2, and then
                        ' into tension. An unknown tenstype leaves the column unset.
                        Case "std tens"
                            'Determine the Stress from the tension
                            'read the 03_tension value from collCCTs() a value from the sagten table 
                            If mAPICommon.StressStrain Then
                                newrow(col) = Conv_lbs2kN(collCCTs(circStr & "tensvalue"), True)
                            Else
                                Select Case collCCTs(circStr & "tenstype")
                                    Case "tension"
                                        newrow(col) = Conv_lbs2kN(collCCTs(circStr & "tensvalue"), True)
                                    Case "%cbl"
                                        Dim aCond As String = collCCTs(circStr & "conductor")
                                        Dim condData As Structures.modStructures.CondParameters = clspnwmodel.CondDB(aCond)
                                        Dim CBL As Single = condData.CBL
                                        newrow(col) = collCCTs(circStr & "tensvalue") / 100 * CBL
                                    Case "table"
                                        newrow(col) = clspnwmodel.TabletokN(collCCTs(circStr & "tensvalue"), collCCTs(circStr & "conductor"))
                                    Case "% span length"
                                        Dim tempSag As Single = collCCTs(circStr & "tensvalue") / 100 * collCCTs(circStr & "span length")
                                        tensVal = clspnwmodel.StrTensfromSag(tempSag, mTemp, collCCTs(circStr & "span length"), collCCTs(circStr & "conductor"), collCCTs(circStr & "span length"), collCCTs(circStr & "vertical"))
                                        newrow(col) = tensVal
                                End Select
                            End If
                        ' Missing diameter or weight is stored as 0; CalcFt_MWL then falls back to
                        ' library values for weight in stress-strain mode.
                        Case "diam"
                            If Not IsNothing(val) AndAlso Not IsDBNull(val) Then
                                newrow(col) = Conv_in2mm(val, True)
                            Else
                                newrow(col) = 0
                            End If
                        Case "weight"
                            If Not IsNothing(val) AndAlso Not IsDBNull(val) Then
                                newrow(col) = Conv_lbspf2kgpm(val)
                            Else
                                newrow(col) = 0
                            End If

                        Case Else
                            newrow(col) = val
                    End Select
                Next
                dt_Tip.Rows.Add(newrow)
            Next
            Exit Sub
        Catch ex As Exception
            ' Any failure stops loading, and rows added before it stay in dt_Tip.
            MsgBox(ex.Message & vbCrLf & " row " & ii & " col " & dt_Tip.Columns(col).ColumnName)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Removes rows only; columns stay, so LoadinCCTS can refill the table without CreateDB.
    ''' </summary>
    Public Sub ClearDB()
        dt_Tip.Rows.Clear()
    End Sub
    'Compute the bending moment of every wind direction only loading just structures, guys, anchors, insulators, corss arms, 
    Friend Function CalcWorstMWL(aPole As Structures.modStructures.PoleData, Optional DebugFilename As String = "") As Structures1.loadsByWindAngle()
        Dim clsCalcWorstMWL As New clsCalcWorstMWL
        clsCalcWorstMWL.PoleID = aPole.ID
        Return clsCalcWorstMWL.Compute(aPole, DebugFilename)
    End Function

    ''' <summary>
    ''' VB Mod keeps the sign of the dividend, so a negative difference gets 360 added. Dir1 300 and
    ''' Dir2 30 give −270 + 360 = 90, which is quadrant 2. Equal directions such as 360 and 0 give
    ''' 360, which matches no quadrant, so the result is 0.
    ''' </summary>
    Private Function WhatQuad(Dir1 As Single, Dir2 As Single) As Short
        'Return 1,2,3 or 4 showing which quad Dir2 is wrt Dir1
        Dim d As Single = Dir1
        Dim TestDir As Single = Dir2
        Dim Angle1 As Single = (TestDir - d) Mod 360.0F
        If d > TestDir Then
            Angle1 += 360
        End If
        If 0.0F <= Angle1 AndAlso Angle1 < 90 Then 'quad 1
            Return 1
        ElseIf 90 <= Angle1 AndAlso Angle1 < 180 Then 'Quad 2
            Return 2
        ElseIf 180 <= Angle1 AndAlso Angle1 < 270 Then 'quad 3
            Return 3
        ElseIf 270 <= Angle1 AndAlso Angle1 < 360 Then 'quad 4
            Return 4
        End If
    End Function

    Friend Sub CalcWnExceptOnPole(apole As Structures.modStructures.PoleData)
        Dim clsCalcWn As New CalcWn
        clsCalcWn.Compute_Wn(apole)
    End Sub

    Friend Function mReturnResultAngle(forceInX As Single, forceInY As Single) As Single
        Dim clsMisc As New clsMisc
        Return clsMisc.ReturnResultAngleEX(forceInX, forceInY)
    End Function

    ''' <summary>
    ''' Returns the normal to the circuit on the side away from the wind. For circuit 30 the
    ''' opposite is 210: wind 100 lies in [30, 210) and gives −60 → 300, while wind 250 gives 120.
    ''' For circuit 200 the opposite is 20: wind 100 gives 290. The parameters are untyped, so
    ''' comparisons are late-bound.
    ''' </summary>
    Friend Function CalcCctNormalAngle(CctAngle, WindAngle) As Single
        Dim opNewAngle As Single = CctAngle + 180
        If opNewAngle >= 360 Then
            opNewAngle -= 360
        End If

        Dim NormalAngle As Single
        If CctAngle < 180 Then
            If WindAngle >= CctAngle And WindAngle < opNewAngle Then
                NormalAngle = CctAngle - 90
            Else
                NormalAngle = CctAngle + 90
            End If
        Else
            If WindAngle >= opNewAngle And WindAngle < CctAngle Then
                NormalAngle = CctAngle + 90
            Else
                NormalAngle = CctAngle - 90
            End If
        End If
        If NormalAngle >= 360 Then NormalAngle -= 360
        If NormalAngle < 0 Then NormalAngle += 360
        Return NormalAngle

    End Function

End Module
''' <summary>
''' Converts each Object argument to its field type in the constructor, so a value that cannot be
''' converted throws at construction.
''' </summary>
Public Class SideCalc
    Private aLength As Single
    Private aDiam As Single
    Private CctAngle As Single
    Private attachHt As Single
    Private BaseWindPress As Single
    Private NumCond As Short
    Private aWindCat As Single
    Private HtFlex As Single

    Public Sub New(ByVal Len0 As Object, ByVal Diam0 As Object, cctan0 As Object, attht0 As Object,
                   windpr0 As Object, numc0 As Object, windcat0 As Object, htfl As Object)
        aLength = Len0
        aDiam = Diam0
        CctAngle = cctan0
        attachHt = attht0
        BaseWindPress = windpr0
        NumCond = numc0
        aWindCat = windcat0
        HtFlex = htfl
    End Sub

    ''' <summary>
    ''' Same rule as the module's CalcCctNormalAngle, kept private to this class.
    ''' </summary>
    Private Function CalcCctNormalAngle(CctAngle, WindAngle) As Single
        Dim opNewAngle As Single = CctAngle + 180
        If opNewAngle >= 360 Then
            opNewAngle -= 360
        End If

        Dim NormalAngle As Single
        If CctAngle < 180 Then
            If WindAngle >= CctAngle And WindAngle < opNewAngle Then
                NormalAngle = CctAngle - 90
            Else
                NormalAngle = CctAngle + 90
            End If
        Else
            If WindAngle >= opNewAngle And WindAngle < CctAngle Then
                NormalAngle = CctAngle + 90
            Else
                NormalAngle = CctAngle - 90
            End If
        End If
        If NormalAngle >= 360 Then NormalAngle -= 360
        If NormalAngle < 0 Then NormalAngle += 360
        Return NormalAngle
    End Function

End Class

''' <summary>
''' Every call does nothing unless WriteOut is True. Create must run while WriteOut is True before
''' Write, WriteLine or Close are used with it True, otherwise outf is Nothing and the call throws.
''' The written text is also gathered in TheText.
''' </summary>
Friend Class TiploadReportFile
    Public WriteOut As Boolean = False
    Private outf As StreamWriter
    Private TheText As String = ""
    Public Sub Create(aFile As String)
        If WriteOut Then
            outf = New StreamWriter(aFile)
            TheText = ""
        End If
    End Sub
    Public Sub Write(aStr As String)
        If WriteOut Then
            outf.Write(aStr)
            TheText = TheText & aStr
        End If
    End Sub

    Public Sub WriteLine(aStr As String)
        If WriteOut Then
            outf.WriteLine(aStr)
            TheText = TheText & aStr & vbCrLf
        End If
    End Sub

    Public Sub Close()
        If WriteOut Then
            outf.Close()
        End If
    End Sub

End Class
