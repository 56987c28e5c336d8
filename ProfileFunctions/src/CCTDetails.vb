''' <summary>
''' One circuit span: a conductor between two attachment points at one temperature. DrawSegments
''' fills the span and its sag; DrawaCCT draws the catenary (Y times Vs) on the circuits layer with
''' its label, notes it in CCTsegs and collEnt under its entity handle and works out the vertical
''' loads, uplift and blowout.
''' </summary>
Public Class CCTDetails
    Public Segment, LPole, RPole, Cond, Label As String
    ''' <summary>Chainages, heights above ground, levels (ground + height) and cross-arm outreaches.</summary>
    Public Lch, Rch, Latt, Ratt, LattAbs, RattAbs, LX, RX As Single
    Public Sag, Temp, MES, StdTens, ActTens, Blowout As Single
    Public TempColour As Integer
    Public NumConds As Short
    Public Usestress, UpliftCheckonly, UpliftL, UpliftR, SameTempAsUplift As Boolean
    ''' <summary>A clearance line drawn this far below the curve (above it when negative); 0 draws none.</summary>
    Public OffsetClearanceLine As Single
    ''' <summary>Vertical download of the circuit's conductors on its left and right pole.</summary>
    Public VtL, VtR As Single
    Public Handle, LabelHdl As Integer
    ''' <summary>X the chainage of the least clearance to ground, Y that clearance.</summary>
    Public MinClearanceXY As Structures.modStructures.XYs

    Public ReadOnly Property SpanLength As Single
        Get
            Return Rch - Lch
        End Get
    End Property

    ''' <summary>The conductor's level at chainage x.</summary>
    Private Function LevelAt(x As Single) As Single
        Return clsProfileCommon.ProfileCommon.ProfilePoint(Lch, LattAbs, Rch, RattAbs, x - Lch, Sag)
    End Function

    ''' <summary>Chainages one unit apart from the left attachment to the right.</summary>
    Private Function Chainages() As List(Of Single)
        Dim xs As New List(Of Single)
        For x As Single = Lch To Rch Step 1
            xs.Add(x)
        Next
        If xs.Count = 0 OrElse xs.Last < Rch Then xs.Add(Rch)
        Return xs
    End Function

    Public Sub DrawaCCT(upliftT As Single)
        Try
            SameTempAsUplift = (Temp = upliftT)
            CalcLoads()
            Dim h As IntPtr = DrawCurve(0)
            _GUI.SetObjectColour(h, GetRGB(TempColour))
            Handle = h.ToInt32
            If OffsetClearanceLine <> 0 Then _GUI.SetObjectColour(DrawCurve(OffsetClearanceLine), GetRGB(TempColour))
            DrawLabel()
            collEnt(Handle) = "Circuit: " & Label & vbCrLf & "Segment: " & Segment & vbCrLf & "Conductor: " & Cond & vbCrLf &
                "Temperature: " & Temp.ToString & vbCrLf & "Sag: " & Sag.ToString & vbCrLf & "Span: " & SpanLength.ToString
            CCTsegs.Add(Me, CStr(Handle))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Function DrawCurve(Offset As Single) As IntPtr
        Dim h As IntPtr = _GUI.PolylineAdd(0, False, False)
        For Each x In Chainages()
            _GUI.PolylineVertex(h, IntPtr.Zero, x, (LevelAt(x) - Offset) * Vs)
        Next
        Return h
    End Function

    ''' <summary>
    ''' The temperature label sits at mid-span on the curve, or where the user dragged it (a row of
    ''' Dt_cctLabels holding its place relative to the left attachment).
    ''' </summary>
    Private Sub DrawLabel()
        Dim x As Single = (Lch + Rch) / 2, y As Single = LevelAt(x)
        Dim drs() As DataRow = Dt_cctLabels.Select("lpole='" & LPole.Replace("'", "''") & "' AND rpole='" & RPole.Replace("'", "''") &
                                                    "' AND segment='" & Segment.Replace("'", "''") & "' AND temp=" & Temp.ToString(Globalization.CultureInfo.InvariantCulture))
        If drs.Length > 0 Then
            x = Lch + CSng(drs(0)("xrel"))
            y = LattAbs + CSng(drs(0)("yrel"))
        End If
        _GUI.SetToLayer(GUI.GUIcommon.lCCTLabels)
        Dim t As IntPtr = _GUI.AddText2(Label, x, y * Vs, 0, clsFontsInProfiler.CCTLabel)
        _GUI.SetObjectColour(t, GetRGB(TempColour))
        _GUI.SetToLayer(GUI.GUIcommon.Lccts)
        LabelHdl = t.ToInt32
        collCCTlabels.Add(Me, CStr(LabelHdl))
    End Sub

    ''' <summary>
    ''' The vertical loads at the two poles from the catenary (a pull upward is negative) and the
    ''' conductor's blowout in the blowout wind; both need a tension, which a sag given as a share
    ''' of the span or from stress-strain does not give.
    ''' </summary>
    Private Sub CalcLoads()
        If ActTens <= 0 OrElse Not CondsDB.Contains(Cond) Then Exit Sub
        Dim cp As Structures.modStructures.CondParameters = CondsDB(Cond)
        Dim res = apiModel.CalcUplift(SpanLength, RattAbs - LattAbs, Sag, ActTens, cp.Mass)
        VtL = -res.Item1 * NumConds
        VtR = -res.Item2 * NumConds
        If SameTempAsUplift Then
            UpliftL = -VtL > UpliftThresh
            UpliftR = -VtR > UpliftThresh
            If UpliftL AndAlso PolesDet.Contains(LPole) Then CType(PolesDet(LPole), PoleDetails).Uplift = True
            If UpliftR AndAlso PolesDet.Contains(RPole) Then CType(PolesDet(RPole), PoleDetails).Uplift = True
        End If
        If StdTens > 0 AndAlso Not clspnwmodel.StressStrain Then
            Blowout = apiModel.CalcBlowout(LattAbs - RattAbs, SpanLength, CSng(clspnwmodel.GetPnWOpt("sagten", "blowtemp", 15)),
                                           StdTens, MES, Cond, CSng(clspnwmodel.GetPnWOpt("windloads", "cond_blow", 500)))
        End If
    End Sub

    ''' <summary>The least clearance between the conductor and the ground along the span.</summary>
    Public Sub GetMinimumClearance()
        Dim best As Single = Single.MaxValue
        For Each x In Chainages()
            Dim clr As Single = LevelAt(x) - GroundLine.GroundHeightAtChainage(x)
            If clr < best Then
                best = clr
                MinClearanceXY = New Structures.modStructures.XYs With {.X = CSng(Math.Round(x, 2)), .Y = CSng(Math.Round(clr, 2))}
            End If
        Next
    End Sub

    ''' <summary>The curve as a DXF polyline on layer CCTS in the circuit's colour.</summary>
    Public Sub DrawCCT_DXF()
        Dim RGBval() As String = GetRGB(TempColour).Split(","c)
        Dim col As Integer = ACADcol(CInt(RGBval(0)), CInt(RGBval(1)), CInt(RGBval(2)))
        Dim xs = Chainages()
        DXFFile.DXFPoly(1, Lch, 0, "0", col, "CCTS")
        For i As Integer = 0 To xs.Count - 1
            DXFFile.DXFPoly(If(i = xs.Count - 1, 3, 2), xs(i), LevelAt(xs(i)) * DXFFile.Vs_DXF, "0", col, "CCTS")
        Next
    End Sub
End Class
