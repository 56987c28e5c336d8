' Computes pole tip loads and stay loads over wind directions for one pole from a per-circuit
' table and module-level pole, plant and stay settings. CreateDB builds dt_Tip and LoadinCCTS
' fills it from a keyed collection, converting to metric units. CalcWn_MWL then clears and sizes
' loadVec1 and adds plant wind and conductor wind-span loads for each wind angle. CalcFt_MWL adds
' conductor tension and vertical downloads into the same vectors. CalcWorstMWL sums everything
' with load factors, applies stays and records the worst resultant, its direction and a stay
' report in module fields. Because CalcWn_MWL re-creates loadVec1, it has to run before
' CalcFt_MWL, and both before CalcWorstMWL.
Option Compare Text

Imports System.Math
Imports PnWModel.modFns
Imports Structures.modStructures
Imports BririRex.CommonDataTables
Imports PnWCommon2

Module modTipLoad
    ''' <summary>
    ''' Holds dt_Tip after CreateDB adds it.
    ''' </summary>
    Dim ds_Tip As New DataSet
    ''' <summary>
    ''' Supplies option lookups (GetPnWOpt) and the tension helpers TabletokN and StrTensfromSag
    ''' used when loading circuits.
    ''' </summary>
    Friend clsAPI As BririRex.clsBririRex = New BririRex.clsBririRex(mSecurityCode)
    ''' <summary>
    ''' One row per circuit; columns come from TipTable plus the "std tens" column added in
    ''' CreateDB, with lengths in metres and forces in kN after LoadinCCTS.
    ''' </summary>
    Private dt_Tip As DataTable
    ''' <summary>
    ''' ExtractStayDetails fills slots from index 1 upward, so slot 1 is the first stay with a
    ''' positive attachment height and slot 2 the second; slot 0 is never filled.
    ''' </summary>
    Private aStays(2) As Structures.modStructures.aStay
    Private Const Sep = ";"
    ''' <summary>
    ''' Chooses how conductor wind scales with the angle between wind and conductor direction:
    ''' Independent uses 1, SinSquared uses sin², Sin uses sin of that angle.
    ''' </summary>
    Public Enum ReductionType
        Independent = 1
        SinSquared
        Sin
    End Enum
    Public Structure aStay
        Public Direction As Single
        Public Load As Single
        Public ResAngle As Single
        Public StayForce As Single
        Public Actual As Single
        Public AlongWire As Single
        Public Vert As Single
        Public AttHt As Single
        Public AngletoGnd As Single
        Public Betw As Single
        Public Wire As String
    End Structure
    Private Structure AlphaBeta
        Public Alpha As Single
        Public Beta As Single
    End Structure
    ''' <summary>
    ''' Indexed directly by wind angle in degrees; CalcWn_MWL sizes it 0..365, and only multiples of
    ''' mStep from 0 to 359 are filled.
    ''' </summary>
    Public loadVec1() As loadsByWindAngle
    ''' <summary>
    ''' Set by CalcWorstMWL: the x/y components and wind angle of the largest resultant, and
    ''' MWLangle, the direction of that resultant.
    ''' </summary>
    Public xWorstMWL, yWorstMWL, MWLworstDir, MWLangle As Single
    Public FtnowindVert As Single
    Public xFtnowind As Single
    Public yFtnowind As Single
    Public NoWindAngle As Single
    ''' <summary>
    ''' Readable stay report built by CalcWorstMWL, with loads and percent loading per stay, or a
    ''' message when stays are disregarded.
    ''' </summary>
    Public MWLStayLoads As String
    Public MWLVert As Single
    ''' <summary>
    ''' Components of the final worst load across and along the pole orientation; only set for
    ''' non-round poles.
    ''' </summary>
    Public faceWorst, sideWorst As Single
    ''' <summary>
    ''' Signed largest face and side components found over all wind angles, compared by absolute
    ''' value, with the wind angle that produced each.
    ''' </summary>
    Friend faceWorstLoad, sideWorstLoad As Single
    Friend faceWorstLoad_windangle, sideWorstLoad_windangle As Single
    ''' <summary>
    ''' Receives the load name when a two-stay case has a stay between 90° and 135° of the worst
    ''' load direction.
    ''' </summary>
    Friend InvalidStayConfiguration As String
    ''' <summary>
    ''' Adds, for every included circuit and every wind angle, the conductor tension carried to the
    ''' pole tip into loadVec1 x/y tension fields, the vertical catenary component into
    ''' downloadCond_MWL, and one XarmLoads row per circuit and angle.
    ''' </summary>
    Public Sub CalcFt_MWL(aPole As PoleData)
        Dim iCirc As Integer
        Dim ActTens, ActTensH As Single
        Dim iCond As Integer
        Dim Hsag As Single
        Dim didCond As String
        Dim dCBL As Single
        Dim dArea As Single
        Dim condSagDiam As Single
        Dim dCondMass As Single
        Dim dCondMassH As Single
        Dim condCSA As Single
        Dim det As Single
        Dim windFace1 As Single
        Dim dxMWL As Single
        Dim strsection As String
        Dim sectionLen As Single
        Dim iarmload As DataRow
        Dim windFace2 As Single
        Dim modElastH As Single
        Dim expCoeffH As Single
        Dim dril As DataRow
        Dim condSpanH As Single
        Dim aCondParams As CondParameters
        Dim vertc As Single
        Dim Hc As Single
        Dim k As Single
        Dim TC As Single
        Dim k1 As Single
        Dim C3 As Single
        Dim FVC As Single
        Dim headerStr As Collection
        Dim reductionFactor As Single
        Dim aClsorder As List(Of Single) = New List(Of Single)

        Try
            ' Walks every row of dt_Tip, so LoadinCCTS must have been called first.
            For iCirc = 0 To dt_Tip.Rows.Count - 1
                dril = dt_Tip.Rows(iCirc)
                iCond = dril("num conductors")
                If iCond > 0 And dril("include") Then
                    ' Attachment height plus pole flex, used as the lever arm when transferring
                    ' the tension moment to the tip.
                    condSagDiam = dril("attach ht") + aPole.Flex
                    didCond = dril("conductor")
                    ' ThisSpanPartialIce is module-wide state that later tension calls may read;
                    ' it is set per circuit and put back to 1 after the loop.
                    If IsDBNull(dril("iceperc")) Then
                        ThisSpanPartialIce = 1
                    Else
                        ThisSpanPartialIce = dril("iceperc")
                    End If
                    ' In the stress-strain case diameter and weight come from the row when a
                    ' positive weight is given; otherwise every conductor property comes from the
                    ' conductor library.
                    If clsBririRex.StressStrain AndAlso Not IsDBNull(dril("weight")) AndAlso dril("weight") > 0 Then
                        dArea = dril("diam")
                        dCondMass = dril("weight")
                        mDragFactorCond = 1
                        aCondParams = mCondParams(didCond)
                        dCBL = aCondParams.CBL
                    Else
                        aCondParams = mCondParams(didCond)
                        dArea = aCondParams.Diam
                        dCBL = aCondParams.CBL
                        dCondMass = aCondParams.Mass
                        modElastH = aCondParams.ModElast
                        condCSA = aCondParams.CSA
                        expCoeffH = aCondParams.ExpCoeff
                        mDragFactorCond = aCondParams.Drag
                    End If
                    ' Already converted to kN by LoadinCCTS.
                    ActTensH = dril("std tens")
                    Hsag = dril("mes")
                    condSpanH = dril("span length")
                    vertc = dril("vertical")
                    strsection = dril("strsect") & ""
                    ' A zero section length falls back to the span length.
                    sectionLen = dril("sectlen") : If sectionLen = 0 Then sectionLen = condSpanH
                    dCondMassH = dCondMass
                    'this is for sidings only  
                    Hc = dCondMass * mAPICommon.G_Metric
                    k = dCondMassH * mAPICommon.G_Metric
                    windFace2 = dril("angle")
                    ' Each pass handles one wind direction in mStep-degree increments.
                    For windAngle As Integer = 0 To 359 Step mStep
                        ' Stress-strain runs use the stored tension unchanged for every wind
                        ' angle.
                        If clsBririRex.StressStrain Then
                            ActTens = ActTensH
                        Else
                            ' Smallest angle between wind and conductor direction, kept in 0..180;
                            ' e.g. wind 350° and conductor 10° give 340, folded to 20.
                            det = Abs(windAngle - windFace2)
                            If det > 180 Then det = 360 - det
                            Select Case mReductionTension
                                Case ReductionType.Independent
                                    reductionFactor = 1
                                Case ReductionType.SinSquared
                                    reductionFactor = Sind(det) ^ 2
                                Case ReductionType.Sin
                                    reductionFactor = Sind(det)
                            End Select
                            ' The conductor wind pressure is scaled by the reduction factor; e.g.
                            ' Sin with a 30° difference halves it.
                            windFace1 = mWindPressOnConds * reductionFactor
                            ActTens = mActTensCalc(ActTensH, Hsag, mTemp, didCond, windFace1, sectionLen, 0)
                        End If
                        ' Tension as a percentage of breaking load; e.g. 12 kN on a 60 kN CBL
                        ' gives 20%.
                        If TensionHigh(ActTens / dCBL * 100, aCondParams.Bundled) Then
                            loadVec1(windAngle).bOvertension = True
                            ' Records the conductor code, attachment height converted back to feet
                            ' and direction for the report; a later over-tensioned circuit at the
                            ' same angle replaces it.
                            headerStr = New Collection
                            headerStr.Add(didCond, "condcode")
                            headerStr.Add(Conv_m2ft(dril("attach ht")), "attht")
                            headerStr.Add(dril("angle"), "direction")
                            loadVec1(windAngle).OverTensioned = headerStr
                        End If
                        iarmload = XarmLoads.NewRow
                        ' Per-conductor horizontal tension resolved along the conductor direction;
                        ' the row keeps the number of conductors separately.
                        iarmload("ftx") = ActTens * Cosd(windFace2)
                        iarmload("fty") = ActTens * Sind(windFace2)
                        iarmload("num conductors") = iCond
                        iarmload("attht") = condSagDiam
                        iarmload("windangle") = windAngle
                        XarmLoads.Rows.Add(iarmload)
                        'MWL
                        dxMWL = ActTens * condSagDiam / (aPole.HtAG + aPole.Flex) * iCond
                        loadVec1(windAngle).xFtMWL += dxMWL * Cosd(windFace2)
                        loadVec1(windAngle).yFtMWL += dxMWL * Sind(windFace2)
                        If dril("include") Then
                            ' Catenary constant in metres: tension converted to N divided by
                            ' weight per metre (mass × G_Metric).
                            TC = ActTens * 1000 / (dCondMass * mAPICommon.G_Metric)
                            ' A level span leaves k1 at 0, so C3 reduces to half the span.
                            If vertc = 0 Then
                                k1 = 0
                            Else
                                k1 = vertc * Sqrt(Exp(condSpanH / TC)) / (TC * (1 - Exp(condSpanH / TC)))
                            End If
                            ' C3 places the catenary low point for the height difference vertc, so
                            ' the sinh below gives the vertical force at the pole end.
                            C3 = condSpanH / 2 + TC * Log(k1 + Sqrt(1 + k1 ^ 2))
                            FVC = ActTens * 1000 * Sinh(-C3 / TC) ' vert comp of load at vert=B
                            ' Back to kN with the sign flipped so a downward pull adds a positive
                            ' amount to downloadCond_MWL.
                            FVC = -FVC / 1000
                            loadVec1(windAngle).downloadCond_MWL += iCond * FVC
                        End If
                    Next
                End If
            Next
            ' Restores the default so later calculations outside this loop are not left with the
            ' last circuit's ice percentage.
            ThisSpanPartialIce = 1
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "circ=" & iCirc & "  windangle=", MsgBoxStyle.Critical, "calcFt_MWL")
        End Try
    End Sub

    ''' <summary>
    ''' Compares a percent-of-CBL value with an option threshold: "warn-bund" for bundled
    ''' conductors, "warning1" otherwise, each defaulting to 100; e.g. 105 against the default
    ''' returns True. Any error reports and returns False.
    ''' </summary>
    Private Function TensionHigh(aPer As Single, bBundled As Boolean) As Boolean
        Try
            Dim dAllowablePercent As Single
            If bBundled Then
                dAllowablePercent = clsAPI.GetPnWOpt("sagten", "warn-bund", 100)
            Else
                dAllowablePercent = clsAPI.GetPnWOpt("sagten", "warning1", 100)
            End If
            If aPer > dAllowablePercent Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Must run before LoadinCCTS, ClearDB or any load calculation, since they all use dt_Tip.
    ''' </summary>
    Public Sub CreateDB()
        dt_Tip = New DataTable
        dt_Tip = TipTable()
        dt_Tip.Columns.Add("std tens", GetType(System.Single))
        ds_Tip.Tables.Add(dt_Tip)
    End Sub

    ''' <summary>
    ''' Reads rowcount rows from the collection, where each value is keyed as two-digit row number,
    ''' underscore and column name; e.g. row 3 of "span length" is "03_span length". Missing keys
    ''' give 0.
    ''' </summary>
    Public Sub LoadinCCTS(collCCTs As Collection)
        Dim irow, icol As Short
        Dim tempval As Object
        Dim tempstr As String
        Dim cctData As DataRow
        Dim ts As Single
        Dim rowcnt As Short
        Dim dCondParams As CondParameters
        Try
            rowcnt = collCCTs("rowcount")
            For irow = 1 To rowcnt
                tempstr = Format(irow, "00") & "_"
                cctData = dt_Tip.NewRow
                ' Option Compare Text makes the Select Case below case-insensitive, so "Attach Ht"
                ' matches a column named "attach ht".
                For icol = 0 To dt_Tip.Columns.Count - 1
                    Try
                        tempval = collCCTs(tempstr & dt_Tip.Columns(icol).ColumnName)
                    Catch ex As Exception
                        tempval = 0
                    End Try
                    Select Case dt_Tip.Columns(icol).ColumnName
                        ' Imperial lengths become metres, temperature becomes Celsius and forces
                        ' become kN.
                        Case "Attach Ht", "Dist from Top", "Span Length", "Sag", "MES", "vertical", "sectlen"
                            'metres
                            cctData(icol) = Conv_ft2m(tempval, True)
                        Case "Temperature"
                            cctData(icol) = Conv_F2C(tempval)
                        Case "No Wind Tens", "Max Wind Tens", "Trans Wind Force", _
                        "vertTensNW", "vertTensW", "Ult Wind Tens", "vertTensU", "Ult Trans Wind Force", _
                        "verttensfail", "verttensmaint", "windtensfail", "windtensmaint", "failtranswind"
                            cctData(icol) = Conv_lbs2kN(tempval, True)
                        ' Reads the raw collection values ("tensvalue", "tenstype", span and
                        ' vertical in source units) rather than the converted row cells, so the
                        ' result does not depend on column order.
                        Case "std tens"
                            If clsBririRex.StressStrain Then
                                cctData(icol) = Conv_lbs2kN(CSng(collCCTs(tempstr & "tensvalue")), True)
                            Else
                                Select Case collCCTs(tempstr & "tenstype")
                                    Case "tension"
                                        cctData(icol) = Conv_lbs2kN(CSng(collCCTs(tempstr & "tensvalue")), True)
                                    ' Percentage of the conductor's CBL from CondDB; e.g. 20 with
                                    ' a 50 kN CBL gives 10 kN.
                                    Case "%cbl"
                                        Dim didCond As String = collCCTs(tempstr & "conductor")
                                        dCondParams = clsBririRex.CondDB.Item(didCond)
                                        Dim dCBL = dCondParams.CBL
                                        cctData(icol) = (collCCTs(tempstr & "tensvalue") / 100) * dCBL
                                    Case "table"
                                        cctData(icol) = clsAPI.TabletokN(CStr(collCCTs(tempstr & "tensvalue")), CStr(collCCTs(tempstr & "conductor")))
                                    ' The value is sag as a percent of span; e.g. 2 on a 50 span
                                    ' gives a sag of 1, turned into a tension by StrTensfromSag at
                                    ' temperature mTemp.
                                    Case "% span length"
                                        Dim ThisSpanSag As Single
                                        ThisSpanSag = collCCTs(tempstr & "tensvalue") / 100 * collCCTs(tempstr & "span length")
                                        ts = clsAPI.StrTensfromSag(ThisSpanSag, mTemp, collCCTs(tempstr & "span length"), CStr(collCCTs(tempstr & "conductor")), collCCTs(tempstr & "span length"), collCCTs(tempstr & "vertical"))
                                        cctData(icol) = ts
                                End Select
                            End If
                        Case "diam"
                            ' A missing key has already become 0, so that case converts 0.
                            If Not IsNothing(tempval) AndAlso Not IsDBNull(tempval) Then
                                cctData(icol) = Conv_in2mm(tempval, True)
                            Else
                                cctData(icol) = 0
                            End If
                        Case "weight"
                            If Not IsNothing(tempval) AndAlso Not IsDBNull(tempval) Then
                                cctData(icol) = Conv_lbspf2kgpm(tempval)
                            Else
                                cctData(icol) = 0
                            End If
                        Case Else
                            cctData(icol) = tempval
                    End Select
                Next
                dt_Tip.Rows.Add(cctData)
            Next
        Catch ex As Exception
            ' An error ends the whole load; rows already added stay in the table.
            MsgBox(ex.Message & vbCrLf & " row " & irow & " col " & dt_Tip.Columns(icol).ColumnName)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the columns so LoadinCCTS can refill the table.
    ''' </summary>
    Public Sub ClearDB()
        dt_Tip.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Combines all per-angle loads into a factored tip load, applies one or two stays, writes
    ''' per-angle details to a CSV in the temp folder when outfile is given, and returns loadVec1.
    ''' After an error it shows a message and returns Nothing.
    ''' </summary>
    Public Function CalcWorstMWL(aPole As PoleData, Optional outfile As String = "", Optional loadname As String = "") As loadsByWindAngle()
        Dim stayDowncomp As Single
        Dim windonstructure As Single
        Dim maxstayload As Single
        Dim windAngle As Integer
        Dim maxMWL As Single = 0
        Dim xmwl, ymwl, dTotal, dLoadBeforeStay, stayLoadHoriz, dStayLoad1, laststaydir, deltaD As Single
        Dim xdwColl(10) As Single
        Dim ydwColl(10) As Single
        Dim laststayHoriz As Single
        Dim notused As Single = 0
        Dim outset As New Collection
        Try
            Dim windangledifference As Single
            Dim endAngle As Short
            Dim centr As Single
            Dim bStayActive As Boolean
            Dim dWorstLoad, resAngle, dThisLoad As Single
            Dim strUnits As String
            If clsBririRex.Metric Then
                strUnits = " kN"
            Else
                strUnits = " lbs"
            End If
            Dim tipf As TiploadReportFile = New TiploadReportFile
            If outfile <> "" Then tipf.WriteOut = True
            Randomize()
            tipf.Create(System.IO.Path.GetTempPath() & "\" & outfile & ".csv")
            stayLoadHoriz = 0
            centr = GetCentroid(aPole)
            tipf.Write("pole ," & aPole.ID)
            tipf.Write("Load name," & loadname)
            tipf.Write("")
            tipf.Write("height," & aPole.HtAG)
            ' Worst values are reset every call because they are module-level.
            xWorstMWL = 0
            yWorstMWL = 0
            MWLworstDir = 0
            MWLStayLoads = ""
            faceWorstLoad = 0
            sideWorstLoad = 0
            ' For a round pole the wind on the pole does not depend on wind angle, so it is
            ' computed once: height × average diameter in metres × pressure × centroid factor,
            ' scaled by pole-top and terrain factors.
            If aPole.Round Then windonstructure = (aPole.HtAG + aPole.Flex) * (aPole.AveDiam / 1000) * mWindPressOnPole * centr / 1000 * mPoleTop * mTerrainFactor
            tipf.Write("wind on pole," & windonstructure)
            tipf.Write("wind dir,wind load x pole only,,wind load y pole only,wind span x,wind span y,,ft x,ft y,mwl")
            ' With no wind pressure on conductors only wind angle 0 is evaluated.
            If mWindPressOnConds = 0 Then
                endAngle = 0
            Else
                endAngle = 359
            End If
            ' Replaces mNumstays with the number of stays that have a positive attachment height.
            mNumstays = ExtractStayDetails(mNumstays)
            Dim MWLreverse, staySRF As Single
            Dim myStay As aStayItemFromDB
            For windAngle = 0 To endAngle Step mStep
                If Not aPole.Round Then
                    windangledifference = windAngle - aPole.Orient
                    ' Blends face and side widths by the angle to the pole orientation; a 0°
                    ' difference uses only the face width and 90° only the side width.
                    windonstructure = mWindPressOnPole * (aPole.WidthFaceAve * Cosd(windangledifference) ^ 2 + aPole.WidthSideAve * Sind(windangledifference) ^ 2) * centr * (aPole.HtAG + aPole.Flex) / 1000000.0 * mPoleTop * mTerrainFactor
                End If
                ' The pole wind load is resolved at windAngle + 180°; e.g. wind angle 0 gives a
                ' negative x component.
                xmwl = windonstructure * Cosd(windAngle + 180)
                ymwl = windonstructure * Sind(windAngle + 180)
                loadVec1(windAngle).xWindOnStructure = windonstructure * Cosd(windAngle + 180)
                loadVec1(windAngle).yWindOnStructure = windonstructure * Sind(windAngle + 180)
                tipf.Write(Join(New Object() {windAngle, xmwl, ymwl}, ";"))
                xmwl += loadVec1(windAngle).xWindSpan_MWL
                ymwl += loadVec1(windAngle).yWindSpan_MWL
                tipf.Write(Join(New String() {";", CStr(loadVec1(windAngle).xWindSpan_MWL), CStr(loadVec1(windAngle).yWindSpan_MWL)}, ";"))
                xmwl += loadVec1(windAngle).xPlantLoad_MWL
                ymwl += loadVec1(windAngle).yPlantLoad_MWL
                ' The wind factor covers pole, span and plant wind; conductor tension is added
                ' afterwards with its own factor.
                xmwl *= mWnfactor
                ymwl *= mWnfactor
                xmwl += loadVec1(windAngle).xFtMWL * mFtfactor
                ymwl += loadVec1(windAngle).yFtMWL * mFtfactor
                tipf.Write(Join(New String() {";", CStr(loadVec1(windAngle).xFtMWL), CStr(loadVec1(windAngle).yFtMWL)}, ";"))
                ' A fixed plant load is transferred to the tip by the ratio of plant attachment
                ' height to pole height above ground plus flex.
                If clsBririRex.Plant1FixedLoad > 0 Then
                    xmwl += clsBririRex.Plant1FixedLoad * Cosd(clsBririRex.PlantDir) * clsBririRex.PlantAttHt / (aPole.HtAG + aPole.Flex)
                    ymwl += clsBririRex.Plant1FixedLoad * Sind(clsBririRex.PlantDir) * clsBririRex.PlantAttHt / (aPole.HtAG + aPole.Flex)
                End If
                ' A single stay only acts when the resultant points more than 90° from the stay
                ' direction; it then cancels the load component opposite the stay. E.g. stay at 0°
                ' and 10 kN at 180°: deltaD is 180, the stay takes 10 kN and the resultant becomes
                ' zero.
                If mNumstays = 1 Then
                    laststaydir = aStays(1).Direction
                    deltaD = Abs(laststaydir - mReturnResultAngle(xmwl, ymwl))
                    If deltaD > 180 Then deltaD = 360 - deltaD
                    If deltaD > 90 Then
                        dLoadBeforeStay = Sqrt(xmwl ^ 2 + ymwl ^ 2)
                        stayLoadHoriz = dLoadBeforeStay * Cosd(180 - deltaD)
                        xmwl += stayLoadHoriz * Cosd(laststaydir)
                        ymwl += stayLoadHoriz * Sind(laststaydir)
                        ' Moves the horizontal stay force from tip height to stay attachment
                        ' height by moments, then divides by the cosine of the angle to ground for
                        ' the force along the stay; its sine part is the downward component.
                        dStayLoad1 = stayLoadHoriz * (aPole.HtAG + aPole.Flex) / (aStays(1).AttHt + aPole.Flex)
                        If 0 <= aStays(1).AngletoGnd AndAlso aStays(1).AngletoGnd < 90 Then
                            dStayLoad1 /= Cosd(aStays(1).AngletoGnd)
                            stayDowncomp = dStayLoad1 * Sind(aStays(1).AngletoGnd)
                        End If
                        loadVec1(windAngle).downloadCond_MWL += stayDowncomp
                        bStayActive = True
                    Else
                        bStayActive = False
                        dStayLoad1 = 0
                    End If
                    If mNumstays > 0 Then
                        ' Keeps the largest single-stay force over all wind angles for the report.
                        If dStayLoad1 > maxstayload Then maxstayload = dStayLoad1
                    End If
                    laststayHoriz = 0
                End If
                loadVec1(windAngle).xMWL1 = xmwl
                loadVec1(windAngle).yMWL1 = ymwl
                dTotal = Sqrt(xmwl ^ 2 + ymwl ^ 2)
                tipf.Write(";" & dTotal)
                ' The worst case is the largest resultant magnitude; equal later values do not
                ' replace an earlier one.
                If dTotal > maxMWL Then
                    maxMWL = dTotal
                    xWorstMWL = xmwl
                    yWorstMWL = ymwl
                    MWLworstDir = windAngle
                End If
                ' Face and side components are taken relative to the pole orientation and keep
                ' their sign.
                If Not aPole.Round Then
                    resAngle = mReturnResultAngle(xmwl, ymwl)
                    dThisLoad = dTotal * Cosd(resAngle - aPole.Orient)
                    If Abs(dThisLoad) > Abs(faceWorstLoad) Then
                        faceWorstLoad = dThisLoad
                        faceWorstLoad_windangle = windAngle
                    End If
                    dThisLoad = dTotal * Sind(resAngle - aPole.Orient)
                    If Abs(dThisLoad) > Abs(sideWorstLoad) Then
                        sideWorstLoad = dThisLoad
                        sideWorstLoad_windangle = windAngle
                    End If
                End If
            Next
            MWLangle = mReturnResultAngle(xWorstMWL, yWorstMWL)
            dWorstLoad = Sqrt(xWorstMWL ^ 2 + yWorstMWL ^ 2)
            ' Vertical load at the worst direction: structure and plant weight × mGsfactor,
            ' conductor weight × mGcfactor, plus the factored tension downloads for that wind
            ' angle.
            MWLVert = CalcGs_(aPole) * mGsfactor + CalcGc() * mGcfactor
            MWLVert += loadVec1(CInt(MWLworstDir)).downloadCond_MWL * mFtfactor
            ' Percent loaded is force ÷ (staySRF × stay strength) × 100, with staySRF defaulting
            ' to 0.8.
            staySRF = Convert.ToSingle(clsAPI.GetPnWOpt("tiploads", "staysrf", "0.8"))
            If mNumstays = 1 Then
                MWLStayLoads = "Stay @ " & aStays(1).Direction & "°: " & Round(Conv_kN2lbs(maxstayload), 2) & strUnits
                If aStays(1).StayModelCode.Length > 0 Then
                    myStay = clsBririRex.StaysDB.Item(aStays(1).StayModelCode)
                    MWLStayLoads = MWLStayLoads & vbCrLf & Round(maxstayload / (staySRF * myStay.strength) * 100, 0) & "% loaded"
                End If
            ElseIf mNumstays = 2 Then
                ' With two stays, a stay within 90° of the worst load direction makes both stays
                ' disregarded; within 135° the load name is flagged but the stays are still
                ' calculated.
                If mAPICommon.GetDiff(MWLangle, aStays(1).Direction) < 90 Then
                    MWLStayLoads = "Stay configuration is not valid; stays have been disregarded"
                ElseIf mAPICommon.GetDiff(MWLangle, aStays(2).Direction) < 90 Then
                    MWLStayLoads = "Stay configuration is not valid; stays have been disregarded"
                Else
                    If mAPICommon.GetDiff(MWLangle, aStays(1).Direction) < 135 Or mAPICommon.GetDiff(MWLangle, aStays(2).Direction) < 135 Then InvalidStayConfiguration = loadname
                    ' Direction opposite the worst load, brought back below 360 when it exceeds
                    ' it.
                    MWLreverse = MWLangle + 180
                    If MWLreverse > 360 Then MWLreverse -= 360
                    If PnWCommon2.PnWCommon2.ValidAngles(MWLreverse, aStays(1).Direction, aStays(2).Direction) Then
                        ' Calc_Twostays returns the two stay forces, a vertical component added to
                        ' MWLVert and a flag; the horizontal worst load is then zeroed because the
                        ' stays carry it.
                        Dim twoStays As (Single, Single, Single, Boolean) = mAPICommon.Calc_Twostays(dWorstLoad, aPole.HtAG + aPole.Flex, MWLangle, aStays(1), aStays(2))
                        xWorstMWL = 0
                        yWorstMWL = 0
                        dWorstLoad = 0
                        MWLStayLoads = "Stay @ " & aStays(1).Direction & "°: " & Round(Conv_kN2lbs(twoStays.Item1), 2) & strUnits & vbCrLf
                        If aStays(1).StayModelCode.Length > 0 Then
                            myStay = clsBririRex.StaysDB.Item(aStays(1).StayModelCode)
                            MWLStayLoads = MWLStayLoads & Round(twoStays.Item1 / (staySRF * myStay.strength) * 100, 0) & "% loaded" & vbCrLf
                        End If
                        MWLStayLoads = MWLStayLoads & "Stay @ " & aStays(2).Direction & "°: " & Round(Conv_kN2lbs(twoStays.Item2), 2) & strUnits
                        If aStays(2).StayModelCode.Length > 0 Then
                            myStay = clsBririRex.StaysDB.Item(aStays(2).StayModelCode)
                            MWLStayLoads = MWLStayLoads & vbCrLf & Round(twoStays.Item2 / (staySRF * myStay.strength) * 100, 0) & "% loaded"
                        End If
                        MWLVert += twoStays.Item3
                    Else
                        MWLStayLoads = "Stay configuration is not valid; stays have been disregarded"
                    End If
                End If
            Else
                MWLStayLoads = ""
            End If
            ' Uses the final worst load, which is zero when two stays took it.
            If Not aPole.Round Then
                faceWorst = dWorstLoad * Cosd(MWLangle - aPole.Orient)
                sideWorst = dWorstLoad * Sind(MWLangle - aPole.Orient)
            End If
            tipf.Close()
            If clsBririRex.Metric Then
                Return loadVec1
            End If
            Return loadVec1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "CalcWorst")
        End Try
    End Function

    ''' <summary>
    ''' Copies stay 1 and stay 2 settings into aStays, skipping any stay with no attachment height,
    ''' and returns how many were stored (0 to 2); a lone stay 2 lands in slot 1.
    ''' </summary>
    Private Function ExtractStayDetails(numStays As Short) As Short
        Try
            Dim stayCount As Short = 0
            If mNumstays > 0 Then
                If mStay1_attht > 0 Then
                    stayCount += 1
                    aStays(stayCount).Direction = mStay1_dir
                    aStays(stayCount).AttHt = mStay1_attht
                    aStays(stayCount).AngletoGnd = mStay1_angle
                    aStays(stayCount).StayModelCode = If(mStayWire1, "")
                End If
                If mStay2_attht > 0 Then
                    stayCount += 1
                    aStays(stayCount).Direction = mStay2_dir
                    aStays(stayCount).AttHt = mStay2_attht
                    aStays(stayCount).AngletoGnd = mStay2_angle
                    aStays(stayCount).StayModelCode = If(mStayWire2, "")
                End If
            End If
            Return stayCount
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Function

    ''' <summary>
    ''' Passes both plant flags and records with the pole to mAPICommon.CalcGs.
    ''' </summary>
    Private Function CalcGs_(ThePole1 As PoleData) As Single
        Return mAPICommon.CalcGs(clsBririRex.Plant1Include, clsBririRex.Plant, clsBririRex.Plant2Include, clsBririRex.Plant2, ThePole1)
    End Function

    ''' <summary>
    ''' Sums, for every included circuit, the conductor weight from the pole to the catenary low
    ''' point in kN; stress-strain runs return 0.
    ''' </summary>
    Private Function CalcGc() As Single
        Try
            Dim iCirc As Integer
            Dim didCond As String
            Dim iCond As Integer
            Dim dCondMass As Single
            Dim dril As DataRow
            Dim catConst, condLen, vertc, condSpan, condSag, lowX, lowY As Single
            Dim total As Single = 0
            If clsBririRex.StressStrain Then
                Return 0
            End If
            Dim ActTens, condLoad As Single
            For iCirc = 0 To dt_Tip.Rows.Count - 1
                dril = dt_Tip.Rows(iCirc)
                iCond = dril("num conductors")
                If iCond > 0 And dril("include") Then
                    didCond = dril("conductor")
                    Dim aCondParams As New CondParameters
                    aCondParams = mCondParams(didCond)
                    dCondMass = aCondParams.Mass
                    condSpan = dril("span length")
                    vertc = dril("vertical")
                    ActTens = mActTensCalc(dril("std tens"), dril("mes"), mTemp, didCond, 0, dril("sectlen"), 0)
                    condLoad = mCondLoad(dril("conductor"), 0, dril("sectlen"), 0)
                    condSag = mSagCalc(ActTens, condLoad, condSpan, vertc)
                    condLen = Sqrt(condSpan ^ 2 + vertc ^ 2)
                    catConst = mCalcCatConst(condSag, vertc, condSpan)
                    ' lowX locates the low point relative to this pole. For a level span the
                    ' InvSinh argument is 0, so with InvSinh(0) = 0 lowX is −span/2 and lowY is
                    ' catConst × sinh(span/(2 × catConst)), the arc length of half the span.
                    lowX = catConst * mAPICommon.InvSinh(vertc / (2 * catConst * Sinh(condSpan / (2 * catConst)))) - condSpan / 2
                    lowY = -1 * catConst * Sinh(lowX / catConst)
                    ' Weight per metre × that length × number of conductors, divided by 1000 for
                    ' kN.
                    total += dCondMass * lowY * mAPICommon.G_Metric * iCond / 1000
                End If
            Next
            Return total
        Catch ex As Exception
            MsgBox(Err.Description, , "calcGc")
        End Try
    End Function

    ''' <summary>
    ''' Measures the clockwise difference from Dir1 to Dir2 and returns its quadrant 1–4; e.g. 350
    ''' to 10 gives −340 Mod 360 = −340, plus 360 = 20, quadrant 1.
    ''' </summary>
    Private Function WhatQuad(Dir1 As Single, Dir2 As Single) As Short
        Dim startDir As Single = Dir1
        Dim endDir As Single = Dir2
        Dim diff As Single = (endDir - startDir) Mod 360
        If startDir > endDir Then diff += 360
        Select Case True
            Case 0 <= diff AndAlso diff < 90
                WhatQuad = 1
            Case 90 <= diff AndAlso diff < 180
                WhatQuad = 2
            Case 180 <= diff AndAlso diff < 270
                WhatQuad = 3
            Case 270 <= diff AndAlso diff < 360
                WhatQuad = 4
        End Select
    End Function

    ''' <summary>
    ''' Re-creates loadVec1, fills plant wind and eccentric plant weight moments per wind angle,
    ''' then adds conductor wind-span loads per circuit and angle and one XarmLoads row for each.
    ''' </summary>
    Public Sub CalcWn_MWL(aPole As PoleData)
        Dim windAngle As Integer
        Dim xp As Single
        Dim iCirc As Integer
        Dim condSagDiam As Single
        Dim didCond As String
        Dim vbuff As Single
        Dim dArea As Single
        Dim condfromstayDir As Single
        Dim deltaD As Single
        Dim reductionFactor As Single
        Dim windonstructure As Single
        Dim pwa As Single
        Dim dWindOnConds As Single
        Dim iCond As Short
        Dim fw As Single
        Dim windAngleDiff As Single
        Dim dWmech As Single
        Dim catConst As Single
        Dim vbuff2 As Single
        Dim th As Single
        Dim ct As Single
        Dim dril As DataRow
        Dim aCondParams As CondParameters
        Dim sbuff2 As Single
        Dim notused As Single
        Dim windangledifference As Single
        Dim windoncondsdir1 As Single
        Dim strloads(100) As Threading.Thread
        Dim aPlant As aPlant
        Dim aPlant2 As aPlant
        Dim arm1load As DataRow
        Try
            xp = mWindPressPlant

            ' ReDim without Preserve clears every earlier value, which is why tension loads must
            ' be added after this runs.
            ReDim loadVec1(365)
            'MWL
            If Not IsNothing(BririRex.clsBririRex.Plant.code) Or Not IsNothing(BririRex.clsBririRex.Plant2.code) Then
                aPlant = BririRex.clsBririRex.Plant
                aPlant2 = BririRex.clsBririRex.Plant2

                For windAngle = 0 To 359 Step mStep
                    If Not IsNothing(BririRex.clsBririRex.Plant.code) Then
                        'areas in m^2; xp in N/m2
                        windangledifference = windAngle - BririRex.clsBririRex.PlantDir
                        ' Plant wind blends face and side areas by the angle to the plant
                        ' direction and is transferred to the tip by attachment height over pole
                        ' height.
                        windoncondsdir1 = xp * (aPlant.areaFace * Cosd(windangledifference) ^ 2 + aPlant.areaSide * Sind(windangledifference) ^ 2) * (BririRex.clsBririRex.PlantAttHt + aPole.Flex) / (aPole.HtAG + aPole.Flex) / 1000 ' kN
                        ' Adds a tip moment from plant weight at its offset, acting along the
                        ' plant direction and the same for every wind angle.
                        loadVec1(windAngle).xPlantLoad_MWL = windoncondsdir1 * Cosd(windAngle + 180) +
                                aPlant.Offset * aPlant.weight * mAPICommon.G_Metric / (aPole.HtAG + aPole.Flex) * Cosd(BririRex.clsBririRex.PlantDir) / 1000
                        loadVec1(windAngle).yPlantLoad_MWL = windoncondsdir1 * Sind(windAngle + 180) +
                                aPlant.Offset * aPlant.weight * mAPICommon.G_Metric / (aPole.HtAG + aPole.Flex) * Sind(BririRex.clsBririRex.PlantDir) / 1000
                    End If
                    If Not IsNothing(BririRex.clsBririRex.Plant2.code) Then
                        'areas in m^2; xp in N/m2
                        windangledifference = windAngle - BririRex.clsBririRex.PlantDir2
                        windoncondsdir1 = xp * (aPlant2.areaFace * Cosd(windangledifference) ^ 2 + aPlant2.areaSide * Sind(windangledifference) ^ 2) * (BririRex.clsBririRex.PlantAttHt2 + aPole.Flex) / (aPole.HtAG + aPole.Flex) / 1000 ' kN
                        loadVec1(windAngle).xPlantLoad_MWL += windoncondsdir1 * Cosd(windAngle + 180) +
                                aPlant2.Offset * aPlant2.weight * mAPICommon.G_Metric / (aPole.HtAG + aPole.Flex) * Cosd(BririRex.clsBririRex.PlantDir2) / 1000
                        loadVec1(windAngle).yPlantLoad_MWL += windoncondsdir1 * Sind(windAngle + 180) +
                                aPlant2.Offset * aPlant2.weight * mAPICommon.G_Metric / (aPole.HtAG + aPole.Flex) * Sind(BririRex.clsBririRex.PlantDir2) / 1000
                    End If
                Next
            End If
            'wind on conds

            dWindOnConds = mWindPressOnConds

            'Wind span
            For iCirc = 0 To numCircs - 1
                ' Uses numCircs rows, so numCircs must not exceed the table's row count or the
                ' Catch reports an error.
                dril = dt_Tip.Rows(iCirc)
                iCond = dril("num conductors")
                If iCond > 0 And dril("include") Then
                    condSagDiam = dril("attach ht") + aPole.Flex
                    didCond = dril("conductor")
                    If IsDBNull(dril("iceperc")) Then
                        ThisSpanPartialIce = 1
                    Else
                        ThisSpanPartialIce = dril("iceperc")
                    End If
                    ' Stress-strain runs take a positive row diameter and a drag factor of 1;
                    ' otherwise diameter and drag come from the conductor library.
                    If clsBririRex.StressStrain AndAlso Not IsDBNull(dril("diam")) AndAlso dril("diam") > 0 Then ' StressStrain tension moduli and weight blank
                        dArea = dril("diam")
                        mDragFactorCond = 1
                    Else
                        aCondParams = mCondParams(didCond)
                        dArea = aCondParams.Diam   'diameter in metres
                        mDragFactorCond = aCondParams.Drag
                    End If
                    vbuff = dril("span length")
                    th = dril("vertical")
                    ' Stress-strain runs use the horizontal span as conductor length; otherwise
                    ' the sloping catenary length is derived from sag.
                    If clsBririRex.StressStrain Then
                        ct = vbuff
                    Else
                        sbuff2 = mActTensCalc(dril("std tens"), dril("mes"), mTemp, didCond, 0, dril("sectlen"), 0)
                        notused = mCondLoad(dril("conductor"), 0, dril("sectlen"), 0)
                        vbuff2 = mSagCalc(sbuff2, notused, dril("span length"), dril("vertical"))
                        'ds span in m; vbuff2 in m
                        catConst = mCalcCatConst(vbuff2, th, vbuff)
                        ct = mCalcCondLen(catConst, vbuff, th) 'ds sloping condlen 
                    End If
                    condfromstayDir = dril("angle")
                    For windAngle = 0 To 359 Step mStep
                        ' Same 0..180 folding as in CalcFt_MWL, but scaled by mReductionSide.
                        deltaD = Abs(windAngle - condfromstayDir)
                        If deltaD > 180 Then deltaD = 360 - deltaD
                        Select Case mReductionSide
                            Case ReductionType.Independent
                                reductionFactor = 1
                            Case ReductionType.SinSquared
                                reductionFactor = Sind(deltaD) ^ 2
                            Case ReductionType.Sin
                                reductionFactor = Sind(deltaD)
                        End Select
                        windonstructure = dWindOnConds * reductionFactor

                        pwa = ModWindPress(windonstructure, vbuff, False) * dArea / 1000 ' kN/m

                        ' Half the conductor length is attributed to this pole.
                        dWmech = pwa * 0.5 * ct / 1000 'tan force in kN

                        ' Transferred to the tip the same way as tension: lever arm over pole
                        ' height above ground plus flex, times conductors.
                        fw = dWmech * condSagDiam / (aPole.HtAG + aPole.Flex) * iCond
                        ' The load acts perpendicular to the conductor, on the side the wind
                        ' pushes.
                        windAngleDiff = CalcCctNormalAngle(condfromstayDir, windAngle)
                        loadVec1(windAngle).xWindSpan_MWL += fw * Cosd(windAngleDiff)
                        loadVec1(windAngle).yWindSpan_MWL += fw * Sind(windAngleDiff)
                        'MWL purposes
                        arm1load = XarmLoads.NewRow
                        arm1load("wnx") = dWmech * Cosd(windAngleDiff)
                        arm1load("wny") = dWmech * Sind(windAngleDiff)
                        arm1load("num conductors") = iCond
                        arm1load("attht") = condSagDiam
                        arm1load("windangle") = windAngle
                        XarmLoads.Rows.Add(arm1load)
                    Next
112:
                End If
            Next

            ThisSpanPartialIce = 1

        Catch ex As Exception
            MsgBox("Error " & Err.Description & " in CalcWn_MWL" & vbCrLf &
               "circ=" & iCirc & "  windangle=" & windAngle, MsgBoxStyle.Critical, "Limit State Tipload")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the pole wind point option (default "1") and hands it to mAPICommon.GetCentroid.
    ''' </summary>
    Private Function GetCentroid(ByRef ThePole As PoleData) As Single
        Dim center As Short
        center = clsAPI.GetPnWOpt("tiploads", "polewindpt", "1")
        GetCentroid = mAPICommon.GetCentroid(ThePole, center)
    End Function

    Private Function GetCentroid0(ByRef ThePole As PoleData) As Single
        'ds GetCentroid= centroid of conic frustum
        Dim centr, sgnd As Single
        Dim aStruct As StructParameters
        Dim center As Short
        Try
            center = clsAPI.GetPnWOpt("tiploads", "polewindpt", "1")
            ' Option 1 or a pole with no type uses a centroid factor of 0.5.
            If center = 1 Or ThePole.Type = "" Or ThePole.Type = Nothing Then
                GetCentroid0 = 0.5
                Exit Function
            Else
                aStruct = clsBririRex.StructuresDB.Item(ThePole.Type)
            End If

            If aStruct.diamTipLong <= 0 Then
                GetCentroid0 = 0.5
                Exit Function
            End If
            If aStruct.diamGLLong > 0 Then
                centr = mCentr(ThePole.HtAG, aStruct.diamTipLong, aStruct.diamGLLong)
                sgnd = aStruct.diamGLLong
            ElseIf aStruct.diamButtLong > 0 Then
                ' Ground-line diameter interpolated from butt to tip over the design length; e.g.
                ' butt 300, tip 200, defLength 10, Sinking 2 gives 300 − 2/10 × 100 = 280.
                sgnd = aStruct.diamButtLong - ThePole.Sinking / aStruct.defLength * (aStruct.diamButtLong - aStruct.diamTipLong)
                centr = mCentr(ThePole.HtAG, aStruct.diamTipLong, sgnd)
            Else
                GetCentroid0 = 0.5
                Exit Function
            End If
            ' AveDiam is written back through ByRef as the diameter at the centroid.
            ThePole.AveDiam = Round(sgnd - centr * (sgnd - aStruct.diamTipLong), 3)
            GetCentroid0 = centr
        Catch ex As Exception
            GetCentroid0 = 0.5
        End Try

    End Function

    ''' <summary>
    ''' Returns the centroid of a tapered pole as a fraction of height measured from the top, using
    ''' h/3 × (2·tip + ground)/(tip + ground); unit divisors cancel. E.g. tip 200, ground 300 gives
    ''' 700/500/3 = 0.4667, rounded to 0.47.
    ''' </summary>
    Private Function mCentr(ByVal ht As Single, ByVal stip As Single, ByVal sgnd As Single) As Single
        Dim cm1 As Single
        'ds mCentr = centroid of conic frustum top downwards
        Try
            If clsBririRex.Metric Then
                cm1 = ht / 3 * ((2 * stip / 1000 + sgnd / 1000) / (stip / 1000 + sgnd / 1000))
            Else
                cm1 = ht / 3 * ((2 * stip / 12 + sgnd / 12) / (stip / 12 + sgnd / 12))
            End If
            mCentr = Round(cm1 / ht, 2)
        Catch ex As Exception
            mCentr = 0.5
        End Try

    End Function
    Public Function mReturnResultAngle(ByVal forceInX As Single, ByVal forceInY As Single) As Single
        Return PnWCommon2.modMisc.ReturnResultAngleEX(forceInX, forceInY)
    End Function

    ''' <summary>
    ''' Returns the direction of (x, y) in whole degrees from 0, counter-clockwise from +x; e.g.
    ''' (−1, −1) gives atan 45°, then 225.
    ''' </summary>
    Public Function mReturnResultAngle0(ByVal forceInX As Single, ByVal forceInY As Single) As Single
        Dim angle As Single = 0
        If forceInX = 0 Then
            If forceInY < 0 Then
                angle = 270
            Else
                If forceInY = 0 Then
                    angle = 0
                Else
                    angle = 90
                End If
            End If
        Else
            angle = Abs(Atan(forceInY / forceInX)) * 180 / PI
            If forceInX < 0 Then
                If forceInY < 0 Then
                    angle = angle + 180
                Else
                    angle = 180 - angle
                End If
            Else
                If forceInY < 0 Then
                    angle = 360 - angle
                End If
            End If
        End If
        Do While angle >= 360
            angle = angle - 360
        Loop
        Return Round(angle, 0)
    End Function

    ''' <summary>
    ''' Degree-based sine, used throughout so all stored angles stay in degrees.
    ''' </summary>
    Public Function Sind(ByVal deg As Single) As Single
        Sind = Sin(deg * PI / 180)
    End Function

    Public Function Cosd(ByVal deg As Single) As Single
        Cosd = Cos(deg * PI / 180)
    End Function

    Private Function Tand(ByVal S1 As Single) As Single
        Tand = Tan(S1 * PI / 180)
    End Function

    ''' <summary>
    ''' Returns the conductor direction rotated by ±90°: wind within [CctAngle, CctAngle + 180)
    ''' gives CctAngle − 90, otherwise CctAngle + 90, wrapped to 0..359; e.g. conductor 30° with
    ''' wind 100° gives 300, with wind 250° gives 120.
    ''' </summary>
    Private Function CalcCctNormalAngle(CctAngle, WindAngle) As Single
        Dim capA As Single
        capA = CctAngle + 180
        If capA >= 360 Then capA -= 360
        If CctAngle < 180 Then
            If WindAngle >= CctAngle And WindAngle < capA Then
                CalcCctNormalAngle = CctAngle - 90
            Else
                CalcCctNormalAngle = CctAngle + 90
            End If
        Else
            If WindAngle >= capA And WindAngle < CctAngle Then
                CalcCctNormalAngle = CctAngle + 90
            Else
                CalcCctNormalAngle = CctAngle - 90
            End If
        End If
        If CalcCctNormalAngle >= 360 Then CalcCctNormalAngle -= 360
        If CalcCctNormalAngle < 0 Then CalcCctNormalAngle += 360
    End Function

End Module
