' Builds per-direction wind loads on a pole from the current pole data, the model's plant items
' and the circuits in dt_Tip. Compute_Wn clears loadVec1, adds plant wind and weight-offset terms,
' then adds conductor side wind circuit by circuit. Each load is stored as x/y components of
' moment divided by the pole's lever arm, and a matching row is added to XarmLoads. The
' per-circuit fields are set in a fixed order (row values, conductor parameters, wind length)
' before the wind loop reads them. Most errors are shown in a message box and swallowed.
Option Compare Text

Imports Structures.modStructures
Imports Structures
Imports Structures1

Friend Class CalcWn

    Private PlantWind As Single
    Private Circ As Short
    Private attachHt As Single
    Private aCond As String
    Private aLength As Single
    Private aDiam As Single
    Private CctAngle As Single
    Private BaseWindPressConds As Single
    Private NumCond As Short
    Private Ac As Single
    Private aVertical As Single
    Private aWindCatenaryLength As Single
    ''' <summary>
    ''' Holds the current dt_Tip circuit row, but CalcSideWindOnConductors reuses it for new
    ''' XarmLoads rows, so GetSideWindOnConds must reassign it for each circuit.
    ''' </summary>
    Private dr As DataRow
    Private CondDets As CondParameters
    Private Ang2 As Single
    Private f As Single
    Private thr(100) As Threading.Thread
    Private ThePlant As aPlant
    Private ThePlant2 As aPlant
    Private aPole2 As PoleData
    Private CCTUniqueKey As Integer

    Public Sub Compute_Wn(_aPole As PoleData)
        Try
            aPole2 = _aPole
            PlantWind = mWindPressPlant
            ' A fresh array (indices 0 to 365) clears totals from any earlier pole, because both
            ' load methods accumulate into it with "+=".
            loadVec1 = New loadsByWindAngle(365) {}
            ' Plant loads must come first: the first plant's components are assigned with "=",
            ' which would overwrite conductor loads added before it.
            GetWnOnPlant()
            BaseWindPressConds = mWindPressOnConds
            GetSideWindOnConds()
            ' Circuits may have left a partial-ice value set from their "iceperc" column, so it is
            ' put back to full ice here.
            ThisSpanPartialIce = 1 'just in case earlier value was changed for some unforeseen reason
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub GetWnOnPlant()
        Dim angRef As Integer
        Dim TFCurrent As Single
        Dim WnOnPlant As Single
        Dim adr As DataRow
        Try
            ' Runs when at least one of the two plants has a code; each plant is then checked on
            ' its own inside the loop.
            If Not (IsNothing(clspnwmodel.Plant.code) = True) Or Not (IsNothing(clspnwmodel.Plant2.code) = True) Then
                ThePlant = clspnwmodel.Plant
                ThePlant2 = clspnwmodel.Plant2
                ' Only multiples of iStep are filled, so other loadVec1 entries stay zero.
                For angRef = 0 To 359 Step clspnwmodel.iStep
                    CurrentWindDirection = angRef
                    TFCurrent = TopographicMultEX()
                    If Not IsNothing(clspnwmodel.Plant.code) Then
                        adr = XarmLoads.NewRow
                        adr.Item("attht") = clspnwmodel.PlantAttHt
                        Ang2 = angRef - clspnwmodel.PlantDir
                        ' Wind acts on an area that blends face and side area by the angle between
                        ' the wind and the plant direction. At Ang2 = 0 only areaFace counts; at
                        ' 90 only areaSide; at 45 each counts half. The moment about the
                        ' attachment height (plus pole flex) is divided by the lever arm and by
                        ' 1000.
                        f = PlantWind * TFCurrent ^ 2 * clspnwmodel.TerrainFactor ^ 2 * (ThePlant.areaFace * Cosd(Ang2) ^ 2 + ThePlant.areaSide * Sind(Ang2) ^ 2) _
                            * (clspnwmodel.PlantAttHt + aPole2.Flex) / aPole2.LeverArm / 1000
                        ' cos(angRef + 180) equals -cos(angRef), so for a wind angle of 0 the x
                        ' component is -f and y is 0.
                        WnOnPlant = f * Cosd(angRef + 180)
                        adr.Item("wnx plant") = WnOnPlant
                        ' Adds the moment of the plant weight at its offset, resolved along
                        ' PlantDir; this term does not change with wind angle.
                        loadVec1(angRef).xPlantLoad_MWL = WnOnPlant + ThePlant.Offset * ThePlant.weight * mAPICommon.G_Metric / aPole2.LeverArm * Cosd(clspnwmodel.PlantDir) / 1000
                        WnOnPlant = f * Sind(angRef + 180)
                        adr.Item("wny plant") = WnOnPlant
                        loadVec1(angRef).yPlantLoad_MWL = WnOnPlant + ThePlant.Offset * ThePlant.weight * mAPICommon.G_Metric / aPole2.LeverArm * Sind(clspnwmodel.PlantDir) / 1000
                        XarmLoads.Rows.Add(adr)
                    End If
                    If Not IsNothing(clspnwmodel.Plant2.code) Then
                        adr = XarmLoads.NewRow
                        adr.Item("attht") = clspnwmodel.PlantAttHt2
                        Ang2 = angRef - clspnwmodel.PlantDir2
                        f = PlantWind * TFCurrent ^ 2 * clspnwmodel.TerrainFactor ^ 2 * (ThePlant2.areaFace * Cosd(Ang2) ^ 2 + ThePlant2.areaSide * Sind(Ang2) ^ 2) _
                            * (clspnwmodel.PlantAttHt2 + aPole2.Flex) / aPole2.LeverArm / 1000
                        WnOnPlant = f * Cosd(angRef + 180)
                        adr.Item("wnx plant") = WnOnPlant
                        ' The second plant adds to the first plant's components rather than
                        ' replacing them.
                        loadVec1(angRef).xPlantLoad_MWL += WnOnPlant + ThePlant2.Offset * ThePlant2.weight * mAPICommon.G_Metric / aPole2.LeverArm * Cosd(clspnwmodel.PlantDir2) / 1000
                        WnOnPlant = f * Sind(angRef + 180)
                        adr.Item("wny plant") = WnOnPlant
                        loadVec1(angRef).yPlantLoad_MWL += WnOnPlant + ThePlant2.Offset * ThePlant2.weight * mAPICommon.G_Metric / aPole2.LeverArm * Sind(clspnwmodel.PlantDir2) / 1000
                        XarmLoads.Rows.Add(adr)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "circ=" & CStr(Circ) & "  windangle=" & angRef, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub GetSideWindOnConds()
        Try
	        ' Reads one dt_Tip row per circuit, so dt_Tip must hold at least numCircs rows. A
	        ' failure inside IfIncludeAndNotStay is caught there and the loop carries on.
	        For Circ = 0 To numCircs - 1
		        dr = dt_Tip.Rows(Circ)
		        NumCond = dr.Item("num conductors")
                CCTUniqueKey = dr.Item("unique")
                IfIncludeAndNotStay()
	        Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub IfIncludeAndNotStay()
        Try
	        ' Circuits with no conductors or not marked for inclusion add no load.
	        If (NumCond > 0) And dr.Item("include") Then
                ExtractValuesFromDr()
                ' A missing ice percentage means full ice (1) for this span.
                If IsDBNull(dr.Item("iceperc")) Then
                    ThisSpanPartialIce = 1
                Else
                    ThisSpanPartialIce = dr.Item("iceperc")
                End If
                ' Needs aCond, which ExtractValuesFromDr set just before.
                GetSomeCondParameters()
                ' In stress-strain mode the straight span length is used as the wind length;
                ' otherwise the sagged catenary length is.
                If mAPICommon.StressStrain Then
                    aWindCatenaryLength = aLength
                Else
                    aWindCatenaryLength = GetCatenaryLength()
                End If
                CalcSideWindOnConductors()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Function GetCatenaryLength() As Single
        Dim TempK As Single
        Dim SagX As Single
        Dim CondLoad1 As Single
        Try
            ' Tension at mTemp, then conductor load, then sag give a catenary constant, and from
            ' it the conductor length over the span and vertical difference.
            TempK = mActTensCalc(dr.Item("std tens"), dr.Item("mes"), mTemp, aCond, 0, dr.Item("sectlen"), 0)
            CondLoad1 = mCondLoad(dr.Item("conductor"), 0, dr.Item("sectlen"), 0)
            SagX = mSagCalc(TempK, CondLoad1, dr.Item("span length"), dr.Item("vertical"))
            Ac = mCalcCatConst(SagX, aVertical, aLength)
            GetCatenaryLength = mCalcCondLen(Ac, aLength, aVertical)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' On failure the function returns the span length, so this circuit still adds conductor wind.
            GetCatenaryLength = aLength
            Exit Function
        End Try

    End Function

    Private Sub ExtractValuesFromDr()
        Try
            ' The attachment height includes pole flex, the same as for the plant moments.
            attachHt = dr.Item("attach ht") + aPole2.Flex
            aCond = dr.Item("conductor")
            aLength = dr.Item("span length")
            aVertical = dr.Item("vertical")
            CctAngle = dr.Item("angle")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' The rethrow makes IfIncludeAndNotStay skip the whole circuit, so no load uses
            ' half-set fields.
            Throw
        End Try
    End Sub

    Private Sub GetSomeCondParameters()
        Try
            ' A positive row diameter in stress-strain mode replaces the library diameter, with a
            ' drag factor of 1. Otherwise both come from mCondParams for the conductor name.
            If mAPICommon.StressStrain AndAlso Not IsDBNull(dr.Item("diam")) AndAlso dr.Item("diam") > 0 Then
                aDiam = dr.Item("diam")
                mAPICommon.DragFactorCond = 1
            Else
                CondDets = mCondParams(aCond)
                aDiam = CondDets.Diam
                mAPICommon.DragFactorCond = CondDets.Drag
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub CalcSideWindOnConductors()
        Dim Wn1 As Single
        Dim Wn As Single
        Dim Wst As Single
        Dim CCTNormalAngle As Single
        Dim WnTipwind As Single
        Dim CosCoeff As Single
        Try
            Dim diffAng As Single
            For WindAngle As Short = 0 To 359 Step clspnwmodel.iStep
                CurrentWindDirection = WindAngle
                ' Folds the difference into 0 to 180. For example, wind 350 against circuit 10
                ' gives 340, then 20.
                diffAng = CSng(Math.Abs(WindAngle - CctAngle))
                If diffAng > 180 Then diffAng = 360 - diffAng
                ' Mode 1 takes the full force, mode 2 sin² and mode 3 sin of the angle. At 30
                ' degrees these give 1, 0.25 and 0.5.
                Select Case mReductionSide
                    Case 1
                        CosCoeff = 1 ' 100% of force
                    Case 2
                        CosCoeff = CSng(Sind(diffAng) ^ 2)
                    Case 3
                        CosCoeff = Sind(diffAng)
                End Select
                Wst = BaseWindPressConds * CosCoeff
                ' Pressure times diameter (divided by 1000) gives force per unit length of
                ' conductor.
                Wn = ModWindPressForConductors(Wst, aLength, False) * aDiam / 1000
                ' Half the wind length is charged to this pole, since each span is shared by the
                ' poles at its two ends.
                Wn1 = CSng(Wn * 0.5 * aWindCatenaryLength / 1000)
                CCTNormalAngle = CalcCctNormalAngle(CctAngle, WindAngle)
                'Get the overturning moment
                WnTipwind = Wn1 * attachHt / aPole2.LeverArm * NumCond
                loadVec1(WindAngle).xWindSpan_MWL += WnTipwind * Cosd(CCTNormalAngle)
                loadVec1(WindAngle).yWindSpan_MWL += WnTipwind * Sind(CCTNormalAngle)
                'But save the load as actually applied at cross-arm for CALC commentary
                dr = XarmLoads.NewRow
                ' The XarmLoads row keeps the force of a single conductor at the cross-arm, not
                ' the lever-arm equivalent. The conductor count is stored separately.
                dr.Item("wnx cond") = Wn1 * Cosd(CCTNormalAngle)
                dr.Item("wny cond") = Wn1 * Sind(CCTNormalAngle)
                dr.Item("num conductors") = NumCond
                dr.Item("attht") = attachHt
                dr.Item("windangle") = WindAngle
                dr.Item("unique") = CCTUniqueKey
                dr.Item("cct direction") = CctAngle
                XarmLoads.Rows.Add(dr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
