' Holds one pole's groundline inputs (diameter, sound wood, second solid factor, species, age and
' the 20-year degradation flag) and turns them into inputs and outputs for the strength
' calculation: the capacity factor phi, kd, the slenderness ratio and the result rows. GetOne
' chooses the class: the base class uses the stored values as they are, and WPParameters, used
' only for standard 4, lowers several getters by fixed amounts. WPParameters also takes its
' choices from shared state in PoleStrengthGlobals.clsCalcModel, including the calculation pass,
' the single-span flag and whether an entered phi is used. Callers fill the properties before
' calling Calculatekd, GetPhi, SlendernessRatio or AddResults. Option Compare Text makes the "="
' string tests here case-insensitive.
Option Compare Text
Imports PnWModel
Imports Structures.modStructures
Public Class clsParameters
    Protected _Diameter As Single
    Protected _GoodWood As Single
    Protected _secondSolidFactor As Single
    Protected _PoleSpecies As aSpecies
    Protected _Degrad20 As Boolean
    Private _typeOfPole As Short
    Public WP As Boolean = False
    Public Bolted As Boolean = False
    Protected _poleAge1 As Single

    Public SaveTestNumber As Short
    Public SecondFactor As Single

    ''' <summary>
    ''' Not set directly; every read of AverageDiameter overwrites it.
    ''' </summary>
    Public xCentroid As Single ' x = distance from groundline or top of section to centroid
    Private _SectionHt2 As Single
    ''' <summary>
    ''' Treats the pole as a straight taper from groundline diameter D0 to tip diameter D1 over
    ''' PoleHt and returns the diameter at the centroid of that trapezoid. Example: D0 0.3, D1 0.15,
    ''' height 10 gives xCentroid (0.3+0.3)*10/(3*0.45) = 4.444, so the result is 0.3 -
    ''' 4.444/10*0.15 = 0.23.
    ''' </summary>
    Public ReadOnly Property AverageDiameter() As Single
        Get
            Dim D0 As Single = PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw
            Dim D1 As Single
            Dim UsedTipDiam As Boolean = True
            If PoleStrengthGlobals.clsCalcModel.TipDiameter > 0 Then
                D1 = PoleStrengthGlobals.clsCalcModel.TipDiameter
                UsedTipDiam = False
            Else
                ' With no tip diameter, D1 comes from midtaper over the full height and is written
                ' back (×1000, two decimals), so later reads take the branch above.
                D1 = D0 - PoleStrengthGlobals.clsCalcModel.midtaper * PoleStrengthGlobals.clsCalcModel.PoleHt / 1000
                PoleStrengthGlobals.clsCalcModel.TipDiameter = Math.Round(D1 * 1000, 2)
            End If
            xCentroid = (D0 + 2 * D1) * PoleStrengthGlobals.clsCalcModel.PoleHt / (3 * (D0 + D1))
            If Not UsedTipDiam Then
                Return Math.Round(D0 - xCentroid / PoleStrengthGlobals.clsCalcModel.PoleHt * (D0 - D1), 2)
            Else
                Return Math.Round(D0 - PoleStrengthGlobals.clsCalcModel.midtaper * xCentroid / 1000, 2)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Factory: standard 4 gets the WPParameters overrides and every other standard gets the base
    ''' behaviour.
    ''' </summary>
    Public Shared Function GetOne() As clsParameters
        Select Case PnWModelApi.StandardToUse
            Case 4
                Return New WPParameters
            Case Else
                Return New clsParameters
        End Select
    End Function
    Public Overridable Property Diameter As Single
        Get
            Return _Diameter
        End Get
        Set(ByVal value As Single)
            _Diameter = value
        End Set
    End Property
    ''' <summary>
    ''' The _Raw properties bypass any override and return the stored value, e.g. without the
    ''' WPParameters reductions.
    ''' </summary>
    Public ReadOnly Property Diameter_Raw As Single
        Get
            Return _Diameter
        End Get
    End Property
    Public Overridable Property GoodWood As Single
        Get
            Return _GoodWood
        End Get
        Set(ByVal value As Single)
            _GoodWood = value
        End Set
    End Property
    Public ReadOnly Property GoodWood_Raw As Single
        Get
            Return _GoodWood
        End Get
    End Property
    Public Overridable Property SecondSolidFactor As Single
        Get
            Return _secondSolidFactor
        End Get
        Set(ByVal value As Single)
            _secondSolidFactor = value
        End Set
    End Property
    Public ReadOnly Property s2_Raw As Single
        Get
            Return _secondSolidFactor
        End Get
    End Property
    Public Property PoleSpecies As aSpecies
        Get
            Return _PoleSpecies
        End Get
        Set(ByVal value As aSpecies)
            _PoleSpecies = value
        End Set
    End Property
    Public Property Degradation_20years As Boolean
        Get
            Return _Degrad20
        End Get
        Set(ByVal value As Boolean)
            _Degrad20 = value
        End Set
    End Property
    ''' <summary>
    ''' The base always reads the main result set, whatever SaveTestNumber holds.
    ''' </summary>
    Public Overridable ReadOnly Property SaveNoWind As Single
        Get
            Return _dictResults(loadnames(2))
        End Get
    End Property
    Public Overridable ReadOnly Property SaveWind As Single
        Get
            Return _dictResults(loadnames(1))
        End Get
    End Property
    Public Overridable ReadOnly Property SaveVerticalStrength() As Single
        Get
            Return _dictResults("Vertical strength")
        End Get
    End Property
    Public Property SectionHt2 As Single
        Get
            Return _SectionHt2
        End Get
        Set(value As Single)
            _SectionHt2 = value
        End Set
    End Property
    Public Property PoleAge As Single
        Get
            Return _poleAge1
        End Get
        Set(value As Single)
            _poleAge1 = value
        End Set
    End Property
    Public Property TypeOfPole() As Short
        Get
            Return _typeOfPole
        End Get
        Set(ByVal value As Short)
            _typeOfPole = value
        End Set
    End Property
    ''' <summary>
    ''' Fixes first-pass, non-softwood, group 0, age 0 and pole type 2, ignoring TypeOfPole and the
    ''' species. It reads the overridable Diameter. If kd_calc throws, a message is shown and 0 is
    ''' returned.
    ''' </summary>
    Public Overridable Function Calculatekd() As Single
        Dim _kd As Single
        Try
            Dim ckd As New kdCalc.kd_calc
            With ckd
                .IsDraveNex = WP
                .Is2ndCalc = False
                .Is3rdCalc = False
                .PoleIsSoftwood = False
                .PoleStrengthGroup = 0
                .PoleAge = 0
                .PoleDiameter_m = Diameter
                .TypeOfPole = 2
                .Degradation_20years = Degradation_20years
                _kd = .Calculatekd
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return _kd
    End Function
    ''' <summary>
    ''' A blank or whitespace entry gives the 0.9 default. An entry that fails to parse shows a
    ''' message and returns 0.
    ''' </summary>
    Public Overridable Function GetPhi(ByVal tx As String) As Single
        Dim _phi As Single
        Try
            If Trim(tx) = "" Then
                Return 0.9
            End If
            _phi = TextBoxToSingle(tx)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "clsParameters.GetPhi")
        End Try
        Return _phi
    End Function
    ''' <summary>
    ''' Reads the second solid-wood box. A parse failure returns 0 after a message.
    ''' </summary>
    Public Overridable Function Gets2(ByRef _theFrontForm As PoleStrengthWPF) As Single
        Dim _s2 As Single
        Try
            _s2 = TextBoxToSingle(_theFrontForm.txtSolid2)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "params.Gets2")
            _s2 = 0
        End Try
        Return _s2
    End Function
    ''' <summary>
    ''' SecondFactor = 1.5 or 2.0 (for bending or pole crippling)
    ''' </summary>
    Public Overridable Function SlendernessRatio(ByVal EffectiveLenFactor As Single, ByVal Len As Single, ByVal Diam_mm As Single) As (Lr_d As Single, SecondFactor As Single?)
        ' Effective length factor × length ÷ diameter in metres, with no second factor. Example: 2
        ' × 10 ÷ 0.25 = 80. If an exception is caught, the default tuple (0, Nothing) is returned.
        Try
            Return (EffectiveLenFactor * Len / (Diam_mm / 1000), Nothing)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "clsParameters.SlendernessRation")
        End Try
    End Function
    ''' <summary>
    ''' Tip capacity is shown per load case, with moment = capacity × HT0. Non-positive capacities
    ''' become "N/A". Dictionary.Add throws if a key is already present, so dict0 must not already
    ''' hold these rows.
    ''' </summary>
    Public Overridable Sub AddResults(ByRef dict0 As Dictionary(Of String, String), HT0 As Single)
        If Ftip_cap_LC1 > 0 Then
            dict0.Add(loadnames(1), Ftip_cap_LC1)
            dict0.Add(loadnames(1) & " (Bending moment)", Ftip_cap_LC1 * HT0)
        Else
            dict0.Add(loadnames(1), "N/A")
            dict0.Add(loadnames(1) & " (Bending moment)", "N/A")
        End If
        If Ftip_cap_LC2 > 0 Then
            dict0.Add(loadnames(2), Ftip_cap_LC2)
            dict0.Add(loadnames(2) & " (Bending moment)", Ftip_cap_LC2 * HT0)
        Else
            dict0.Add(loadnames(2), "N/A")
            dict0.Add(loadnames(2) & " (Bending moment)", "N/A")
        End If
    End Sub
End Class
''' <summary>
''' DraveNex specific methods that override base class (but derived from same "at-ground line" parameters such as diam, goodwood, s2)
''' </summary>
Public Class WPParameters
    Inherits clsParameters
    Public Sub New()
        ' This flag is passed to the kd calculation as IsDraveNex.
        WP = True
    End Sub
    ''' <summary>
    ''' A hardwood diameter is reported 0.01 smaller than stored; a softwood diameter is returned
    ''' unchanged.
    ''' </summary>
    Public Overrides Property Diameter As Single
        Get
            Select Case _PoleSpecies.Softwood
                Case True
                    Return _Diameter
                Case Else
                    Return _Diameter - 0.01
            End Select
        End Get
        Set(value As Single)
            _Diameter = value
        End Set
    End Property
    ''' <summary>
    ''' Always 0.02 below the stored value; GoodWood_Raw gives the stored value.
    ''' </summary>
    Public Overrides Property GoodWood As Single
        Get
            Return _GoodWood - 0.02
        End Get
        Set(value As Single)
            _GoodWood = value
        End Set
    End Property
    Public Overrides Property SecondSolidFactor As Single
        Get
            Return _secondSolidFactor - 0.02
        End Get
        Set(value As Single)
            _secondSolidFactor = value
        End Set
    End Property
    ''' <summary>
    ''' The box read depends on the calculation pass. Is2ndCalc is tested first, so it wins if both
    ''' flags are set. A parse failure returns 0.
    ''' </summary>
    Public Overrides Function Gets2(ByRef _theFrontForm As PoleStrengthWPF) As Single
        Dim _s2 As Single
        Try
            If PoleStrengthGlobals.clsCalcModel.Is2ndCalc Then
                _s2 = TextBoxToSingle(_theFrontForm.txtDecay2)
            ElseIf PoleStrengthGlobals.clsCalcModel.Is3rdCalc Then
                _s2 = TextBoxToSingle(_theFrontForm.txtGW10)
            Else
                _s2 = TextBoxToSingle(_theFrontForm.txtSolid1)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "WPparams.gets2")
            _s2 = 0
        End Try
        Return _s2
    End Function
    ''' <summary>
    ''' SaveTestNumber 1, 2 or 3 picks the main, the second-height or the third-height result set.
    ''' Any other value returns 0.
    ''' </summary>
    Public Overrides ReadOnly Property SaveNoWind As Single
        Get
            Select Case SaveTestNumber
                Case 1
                    Return _dictResults(loadnames(2))
                Case 2
                    Return dictResultsAt13(loadnames(2))
                Case 3
                    Return dictResultsAt3rdHt(loadnames(2))
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property SaveWind As Single
        Get
            Select Case SaveTestNumber
                Case 1
                    Return _dictResults(loadnames(1))
                Case 2
                    Return dictResultsAt13(loadnames(1))
                Case 3
                    Return dictResultsAt3rdHt(loadnames(1))
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Reads the "phiN" entry instead of "Vertical strength".
    ''' </summary>
    Public Overrides ReadOnly Property SaveVerticalStrength() As Single
        Get
            Return _dictResults("phiN")
        End Get
    End Property
    ''' <summary>
    ''' Checks in order: an entered value is used as typed; age 20 or less gives 0.9; the second or
    ''' third pass, a listed hardwood or a bolted pole gives 0.7; anything else gives 0.9. Example:
    ''' a 25-year-old jarrah pole on the first pass gives 0.7.
    ''' </summary>
    Public Overrides Function GetPhi(ByVal tx As String) As Single
        Dim _phi As Single
        Dim hardwoods As String() = {"jarrah", "karri", "marri", "scott pine", "wa blackbutt", "bolted"}
        Try
            If PoleStrengthGlobals.clsCalcModel.UseEnteredPhiValue Then
                Return TextBoxToSingle(tx)
            ElseIf ParametersObj.PoleAge <= 20 Then
                Return 0.9
            End If
            ' Lowercased because Contains uses ordinal equality, which Option Compare Text does
            ' not affect.
            Dim _species As String = _PoleSpecies.Desc.ToLower()
            If Bolted Then _species = "bolted"
            If PoleStrengthGlobals.clsCalcModel.Is2ndCalc Or PoleStrengthGlobals.clsCalcModel.Is3rdCalc Or hardwoods.Contains(_species) Then
                Return 0.7
            End If
            _phi = 0.9
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "WPParameters.GetPhi")
        End Try
        Return _phi
    End Function
    ''' <summary>
    ''' The passed factor is ignored: 1.15 is used, times 2 for a single-span pole or 1.5 otherwise,
    ''' over the length less 0.3. Example: length 10, 250 mm, single span gives 1.15*2*9.7/0.25 =
    ''' 89.24. The second factor is also stored in SecondFactor.
    ''' </summary>
    Public Overrides Function SlendernessRatio(ByVal EffectiveLenFactor As Single, ByVal Len As Single, ByVal Diam_mm As Single) As (Lr_d As Single, SecondFactor As Single?)
        Try
            Dim f1 As Single = EffectiveLenFactor
            f1 = 1.15
            Dim f2 As Single
            f2 = If(PoleStrengthGlobals.clsCalcModel._singleSpanPole, 2, 1.5)
            'NZSEE 2017 appraisal: for H4 or greater ... for H3 and lower = 1.5
            SecondFactor = f2
            Return (f1 * f2 * (Len - 0.3) / (Diam_mm / 1000), f2)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "clsParameters.SlendernessRation")
        End Try
    End Function
    Public Overrides Sub AddResults(ByRef dict0 As Dictionary(Of String, String), HT0 As Single)
        ' Lever arm 0.3 below HT0; force = moment ÷ lp. Example: moment 50 with HT0 10.3 gives
        ' 5.0. HT0 of 0.3 divides by zero, which gives Infinity rather than an exception.
        Dim lp As Single = HT0 - 0.3
        If MomentPhiLoadCase1 > 0 Then
            dict0.Add(loadnames(1), Math.Round(MomentPhiLoadCase1 / lp, 1))
            dict0.Add(loadnames(1) & " (Bending moment)", Math.Round(MomentPhiLoadCase1, 1))
        Else
            dict0.Add(loadnames(1), "N/A")
            dict0.Add(loadnames(1) & " (Bending moment)", "N/A")
        End If
        If MomentPhiLoadCase2 > 0 Then
            dict0.Add(loadnames(2), Math.Round(MomentPhiLoadCase2 / lp, 1))
            dict0.Add(loadnames(2) & " (Bending moment)", Math.Round(MomentPhiLoadCase2, 1))
        Else
            dict0.Add(loadnames(2), "N/A")
            dict0.Add(loadnames(2) & " (Bending moment)", "N/A")
        End If
    End Sub
    ''' <summary>
    ''' Passes the real species, age, pass flags and pole type 1. MyBase.Diameter returns the stored
    ''' diameter, so the hardwood 0.01 reduction does not reach kd.
    ''' </summary>
    Public Overrides Function Calculatekd() As Single
        Dim _kd As Single
        Try
            Dim ckd As New kdCalc.kd_calc
            With ckd
                .IsDraveNex = WP
                .Is2ndCalc = PoleStrengthGlobals.clsCalcModel.Is2ndCalc
                .Is3rdCalc = PoleStrengthGlobals.clsCalcModel.Is3rdCalc
                .PoleIsSoftwood = PoleSpecies.Softwood
                .PoleStrengthGroup = PoleSpecies.StrengthGroup
                .PoleAge = PoleAge
                .PoleDiameter_m = MyBase.Diameter
                .TypeOfPole = 1
                .Degradation_20years = Degradation_20years
                _kd = .Calculatekd
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return _kd
    End Function
End Class
