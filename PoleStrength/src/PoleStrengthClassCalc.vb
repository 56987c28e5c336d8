' Computes the strength of a wooden pole at one cross-section and saves the pole with those
' results to a database. It works either as limit-state capacities (calcLimitState) or as
' safety-factor loads (CalcSafetyfactor). Many properties read and write shared fields of
' PoleStrengthGlobals rather than the instance, so every instance sees the same factors and
' ParametersObj. A limit-state run derives the mid and tip diameters, picks the size and
' slenderness factors from the mid diameter, and builds the section modulus and ground-line area
' from GroundSection; it then combines them into compression, moment and tip-load capacities for
' two load cases. Each run keeps its result dictionary in _dictResultsPS, which GetPoleDetails
' reads when saving, and ResetForCalc clears the shared results and report text between runs.
Option Compare Text

Imports Structures
Imports System.Windows.Annotations
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Reflection
Imports PNWReports
Imports PnWModel

Public Class PoleStrengthClassCalc
    ''' <summary>
    ''' Standard gravity in m/s², used by calcLimitState to turn the compressive mass into a force.
    ''' </summary>
    Const G As Single = 9.80665

    Private _LScalc As Boolean
    Private sCalcs As String

    Private _len As Single
    Private _sink As Single
    Private _ht As Single
    Private _s1 As Single
    Private _d1 As Single
    Private _s2 As Single
    Private _d2 As Single
    Private _aSpec As Structures.modStructures.aSpecies
    Private _GroundSection As Short
    Private _ID As String = ""
    Private _Remarks As String = ""
    Private _MSF1 As Single
    Private _MSF2 As Single
    Private _SubtractPole As Boolean
    Private _PTallowance As Single
    Private _WindPr As Single
    Private _AveDiam As Single
    Private _midtaper As Single
    ''' <summary>
    ''' Dmin_tip and Dnom_mid are held in millimetres and set by DeriveDiameters; Dnom_mid drives
    ''' k20, k12 and the self-weight.
    ''' </summary>
    Private Dmin_tip As Single
    Private Dnom_mid As Single
    Private _TipDiameter As Single
    Private _PoleHt As Single
    ''' <summary>
    ''' Ac is the ground-line area in mm²; the _LC1/_LC2 fields hold the same quantity for load case
    ''' 1 and load case 2, which differ only in the k1 factor.
    ''' </summary>
    Private Ac As Single
    Private M1_LC1 As Single
    Private M1_LC2 As Single
    Private Nc_LC1 As Single
    Private phiN_LC1 As Single
    Private Nc_LC2 As Single
    Private phiN_LC2 As Single
    Private Nsw As Single
    Private Ft_ST_LC1_max As Single
    Private Ft_ST_LC2_max As Single

    ''' <summary>
    ''' Last result dictionary from calcLimitState or CalcSafetyfactor; GetPoleDetails reads it when
    ''' saving.
    ''' </summary>
    Private _dictResultsPS As New Dictionary(Of String, String)

    Public Property Len() As Single
        Get
            Return _len
        End Get
        Set(ByVal value As Single)
            _len = value
        End Set
    End Property
    Public Property Sink() As Single
        Get
            Return _sink
        End Get
        Set(ByVal value As Single)
            _sink = value
        End Set
    End Property
    Public Property Height() As Single
        Get
            Return _ht
        End Get
        Set(ByVal value As Single)
            _ht = value
        End Set
    End Property
    Public Property SubtractPole() As Boolean
        Get
            Return _SubtractPole
        End Get
        Set(ByVal value As Boolean)
            _SubtractPole = value
        End Set
    End Property
    Public Property MSF1() As Single
        Get
            Return _MSF1
        End Get
        Set(ByVal value As Single)
            _MSF1 = value
        End Set
    End Property
    Public Property MSF2() As Single
        Get
            Return _MSF2
        End Get
        Set(ByVal value As Single)
            _MSF2 = value
        End Set
    End Property
    Public Property AveDiam() As Single
        Get
            Return _AveDiam
        End Get
        Set(ByVal value As Single)
            _AveDiam = value
        End Set
    End Property
    Public Property WindPr() As Single
        Get
            Return _WindPr
        End Get
        Set(ByVal value As Single)
            _WindPr = value
        End Set
    End Property
    Public Property PTallowance() As Single
        Get
            Return _PTallowance
        End Get
        Set(ByVal value As Single)
            _PTallowance = value
        End Set
    End Property
    Public Property GroundSection() As Short
        Get
            Return _GroundSection
        End Get
        Set(ByVal value As Short)
            _GroundSection = value
        End Set
    End Property
    ''' <summary>
    ''' Comp and most factor properties below store nothing in the instance: they forward to
    ''' PoleStrengthGlobals, so the value is shared by all instances and by the calc methods, which
    ''' read the globals directly.
    ''' </summary>
    Public Property Comp() As Single
        Get
            Return PoleStrengthGlobals._Comp
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._Comp = value
        End Set
    End Property
    Public Property K1LoadCase1() As Single
        Get
            Return PoleStrengthGlobals.Factor1LoadCase1
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Factor1LoadCase1 = value
        End Set
    End Property
    Public Property K1LoadCase2() As Single
        Get
            Return PoleStrengthGlobals.Factor1LoadCase2
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Factor1LoadCase2 = value
        End Set
    End Property
    Public Property DegradationFactor() As Single
        Get
            Return PoleStrengthGlobals.DiameterFactor
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.DiameterFactor = value
        End Set
    End Property
    Public Property AddLoad() As Single
        Get
            Return PoleStrengthGlobals._AddLoad
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._AddLoad = value
        End Set
    End Property
    Public Property Density() As Single
        Get
            Return PoleStrengthGlobals._Density
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._Density = value
        End Set
    End Property
    Public Property EffectLenFactor() As Single
        Get
            Return PoleStrengthGlobals._EffectLenFactor
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._EffectLenFactor = value
        End Set
    End Property
    ''' <summary>
    ''' The setter also copies the species into ParametersObj.PoleSpecies, whose Softwood flag
    ''' Calck20 reads, so aSpec has to be set before calcLimitState.
    ''' </summary>
    Public Property aSpec() As Structures.modStructures.aSpecies
        Get
            Return _aSpec
        End Get
        Set(ByVal value As Structures.modStructures.aSpecies)
            _aSpec = value
            PoleStrengthGlobals.ParametersObj.PoleSpecies = value
        End Set
    End Property
    Public Property ResistanceFactor() As Single
        Get
            Return PoleStrengthGlobals.Phi
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Phi = value
        End Set
    End Property
    ''' <summary>
    ''' Takes millimetres and stores metres: setting 300 keeps 0.3, and the getter returns 0.3. The
    ''' same scaling applies to FirstSolidSection, SecondSolidSection, FirstDecay, SecondDecay and
    ''' TipDiameter.
    ''' </summary>
    Public Property GroundlineDiameter() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.Diameter
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.ParametersObj.Diameter = value / 1000
        End Set
    End Property
    ''' <summary>
    ''' Unscaled value held by ParametersObj; report text and the saved record multiply it by 1000.
    ''' </summary>
    Public ReadOnly Property GroundlineDiameter_raw() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.Diameter_Raw
        End Get
    End Property
    Public Property FirstSolidSection() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.GoodWood
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.ParametersObj.GoodWood = value / 1000
        End Set
    End Property
    Public ReadOnly Property s1_raw() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.GoodWood_Raw
        End Get
    End Property
    Public Property SecondSolidSection() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.SecondSolidFactor
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.ParametersObj.SecondSolidFactor = value / 1000
        End Set
    End Property
    Public ReadOnly Property s2_raw() As Single
        Get
            Return PoleStrengthGlobals.ParametersObj.s2_Raw
        End Get
    End Property
    Public Property FirstDecay() As Single
        Get
            Return _d1
        End Get
        Set(ByVal value As Single)
            _d1 = value / 1000
        End Set
    End Property
    Public Property SecondDecay() As Single
        Get
            Return _d2
        End Get
        Set(ByVal value As Single)
            _d2 = value / 1000
        End Set
    End Property
    Public Property midtaper() As Single
        Get
            Return _midtaper
        End Get
        Set(ByVal value As Single)
            _midtaper = value
        End Set
    End Property
    Public Property SizeFactor() As Single
        Get
            Return PoleStrengthGlobals.Factor20
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Factor20 = value
        End Set
    End Property
    Public Property SlendernessFactor() As Single
        Get
            Return PoleStrengthGlobals.Factor12
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Factor12 = value
        End Set
    End Property
    Public Property ReliabilityFactor() As Single
        Get
            Return PoleStrengthGlobals.Factor22
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals.Factor22 = value
        End Set
    End Property
    Public Property k21_bend() As Single
        Get
            Return PoleStrengthGlobals._k21_bend
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._k21_bend = value
        End Set
    End Property
    Public Property k21_comp() As Single
        Get
            Return PoleStrengthGlobals._k21_comp
        End Get
        Set(ByVal value As Single)
            PoleStrengthGlobals._k21_comp = value
        End Set
    End Property
    Public Property LScalc() As Boolean
        Get
            Return _LScalc
        End Get
        Set(ByVal value As Boolean)
            _LScalc = value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    Public Property TipDiameter() As Single
        Get
            Return _TipDiameter
        End Get
        Set(ByVal value As Single)
            _TipDiameter = value / 1000
        End Set
    End Property
    ''' <summary>
    ''' Millimetres, and meaningful only after DeriveDiameters has run.
    ''' </summary>
    Public ReadOnly Property MidDiameter() As Single
        Get
            Return Dnom_mid
        End Get
    End Property
    Public Property PoleHt() As Single
        Get
            Return _PoleHt
        End Get
        Set(ByVal value As Single)
            _PoleHt = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the limit-state results with the factor entries appended; bSilent suppresses
    ''' dialogs. On a failed section check, a silent call returns an empty dictionary and also
    ''' empties _dictResultsPS. Any exception returns an empty dictionary.
    ''' </summary>
    Public Function calcLimitState(Optional ByVal bSilent As Boolean = False) As Dictionary(Of String, String)
        Dim cresPS As New Dictionary(Of String, String)
        Try
            sCalcs = ""
            ' Order matters: DeriveDiameters sets Dnom_mid, which Calck20, k12_Calculate and the
            ' self-weight read, and Factor20 and Factor12 must be set before the capacities below
            ' use them.
            DeriveDiameters()
            Calck20()
            Dim Zgl As Single = CalcSectionModulus()
            ' CalcSectionModulus gives -100 for invalid geometry, or 0 when the fallback section
            ' has a non-positive dimension; either fails this test.
            If Zgl > 0 Then

                ' The modulus comes back in m³ because diameters are stored in metres, and ×10^9
                ' gives mm³. Example: a 0.3 m full round gives π/32·0.027 ≈ 0.002651 m³, i.e.
                ' 2.651e6 mm³. Slenderness (k12) is computed next, ahead of the compression
                ' capacity that uses it.
                Zgl *= 10 ^ 9
                'a12
                k12_Calculate() 'note the changed K1 (C1789)
                'N* (ie Ao) (C1773)
                Nsw = (Math.PI / 4 * (Dnom_mid / 1000) ^ 2) * _ht * PoleStrengthGlobals._Density
                ' Nsw is the volume of a cylinder of diameter Dnom_mid (mm scaled to m) and length
                ' _ht times Density; 260 mm and 8 m give about 0.425 m³ before density.
                cresPS.Add("weightAboveCritical", Math.Round(Nsw, 0))
                ' N* adds AddLoad to the self-weight and scales by Comp; G/1000 turns a mass in
                ' kilograms into kilonewtons.
                Dim Aw As Single = Comp * (Nsw + PoleStrengthGlobals._AddLoad) * G / 1000
                PoleStrengthGlobals.Add2("Nsw", Nsw)
                PoleStrengthGlobals.Add2("N*", Aw)
                'GL area
                Ac = GLArea() 'in m^2
                PoleStrengthGlobals.Add2("GL area", Ac)
                '11.3.2 phiNc
                PoleStrengthGlobals.Add2("Mid diameter", Dnom_mid)
                ' Compression capacity is phi × the load-case k1 × k12 × k20 × k21 (compression) ×
                ' k22 × kd × species fc × area in mm²; /1000 turns newtons into kN when fc is in
                ' MPa.
                phiN_LC1 = PoleStrengthGlobals.Phi * PoleStrengthGlobals.Factor1LoadCase1 * PoleStrengthGlobals.Factor12 * PoleStrengthGlobals.Factor20 * PoleStrengthGlobals._k21_comp * PoleStrengthGlobals.Factor22 * PoleStrengthGlobals.DiameterFactor * _aSpec.fc * Ac / 1000
                phiN_LC2 = PoleStrengthGlobals.Phi * PoleStrengthGlobals.Factor1LoadCase2 * PoleStrengthGlobals.Factor12 * PoleStrengthGlobals.Factor20 * PoleStrengthGlobals._k21_comp * PoleStrengthGlobals.Factor22 * PoleStrengthGlobals.DiameterFactor * _aSpec.fc * Ac / 1000
                PoleStrengthGlobals.Add2(Chr(216) & "N_LC1", phiN_LC1)
                PoleStrengthGlobals.Add2(Chr(216) & "N_LC2", phiN_LC2)
                'phiM
                PoleStrengthGlobals.Add2("Zgl0", Zgl)
                ' Bending capacity uses the same chain with k21 (bending) and fb but without k12;
                ' /10^6 turns N·mm into kN·m. Example: a factor product of 0.5, fb 80 and 2.651e6
                ' mm³ give 106.0.
                PoleStrengthGlobals.MomentPhiLoadCase1 = PoleStrengthGlobals.Phi * PoleStrengthGlobals.Factor1LoadCase1 * PoleStrengthGlobals.Factor20 * PoleStrengthGlobals._k21_bend * PoleStrengthGlobals.Factor22 * PoleStrengthGlobals.DiameterFactor * _aSpec.fb * Zgl / 10 ^ 6
                PoleStrengthGlobals.MomentPhiLoadCase2 = PoleStrengthGlobals.Phi * PoleStrengthGlobals.Factor1LoadCase2 * PoleStrengthGlobals.Factor20 * PoleStrengthGlobals._k21_bend * PoleStrengthGlobals.Factor22 * PoleStrengthGlobals.DiameterFactor * _aSpec.fb * Zgl / 10 ^ 6
                PoleStrengthGlobals.Add2(Chr(216) & "M LC1", PoleStrengthGlobals.MomentPhiLoadCase1)
                PoleStrengthGlobals.Add2(Chr(216) & "M LC2", PoleStrengthGlobals.MomentPhiLoadCase2)
                'calc Mstar
                M1_LC1 = PoleStrengthGlobals.MomentPhiLoadCase1 * (1 - Aw / phiN_LC1)
                M1_LC2 = PoleStrengthGlobals.MomentPhiLoadCase2 * (1 - Aw / phiN_LC2)
                ' M* reduces each bending capacity by the share of compression capacity already
                ' used: phiM 106, N* 5 and phiN 500 give 106·(1 − 0.01) = 104.94.
                PoleStrengthGlobals.Add2("M*_LC1", M1_LC1)
                PoleStrengthGlobals.Add2("M*_LC2", M1_LC2)
                'Ft tip, cap
                PoleStrengthGlobals.Ftip_cap_LC1 = Math.Round(M1_LC1 / _ht, 1)
                PoleStrengthGlobals.Ftip_cap_LC2 = Math.Round(M1_LC2 / _ht, 1)
                PoleStrengthGlobals.Add2("tip cap LC1", PoleStrengthGlobals.Ftip_cap_LC1)
                PoleStrengthGlobals.Add2("tip cap LC2", PoleStrengthGlobals.Ftip_cap_LC2)

                ' ParametersObj writes its own results for this height into the dictionary ahead
                ' of the strength entries.
                PoleStrengthGlobals.ParametersObj.AddResults(cresPS, _ht)

                ' "Vertical strength" divides phi and k1 back out of the load case 1 compression
                ' capacity; "phiN" divides out only k1.
                cresPS.Add("Vertical strength", Math.Round(phiN_LC1 / (PoleStrengthGlobals.Phi * PoleStrengthGlobals.Factor1LoadCase1), 1))
                cresPS.Add("phiN", Math.Round(phiN_LC1 / PoleStrengthGlobals.Factor1LoadCase1, 1))

                ' Option Compare Text makes this "yes" test ignore case; the window appears only
                ' in debug mode and only for non-silent calls.
                If PnWModelApi.GetPnWOpt("misc", "debugmode", "no") = "yes" Then
                    If Not bSilent Then
                        Dim win As New PoleStrengthWindow
                        win.StatusText.Text = sCalcs
                        win.Show()
                    End If
                End If
            Else
                ' In non-silent mode the failure is only reported, and control falls through, so
                ' the returned dictionary then holds just the factor entries.
                If Not bSilent Then
                    MsgBox("Error calculating section modulus." & vbCrLf & "Check section dimensions", 64, "Pole Strength")
                Else
                    cresPS.Clear()
                    _dictResultsPS.Clear()
                    Return cresPS
                End If
            End If

            ' Factors go after all other results, and the finished dictionary becomes
            ' _dictResultsPS so a later save reads this run.
            AddFactorsToResultsDictionary(cresPS)
            _dictResultsPS = cresPS
            Return cresPS
        Catch ex As Exception
            ' _dictResultsPS is left holding the previous run's results here.
            If Not bSilent Then
                MsgBox(ex.Message, 64, "LS calc")
            End If
            cresPS.Clear()
            Return cresPS
        End Try
    End Function
    ''' <summary>
    ''' Builds PoleStrengthGlobals.dtFactors with a "Factor" column and CalcFactorsCount empty rows,
    ''' then adds one value column for each non-Nothing dictionary among the ground-line, 1.3 m and
    ''' second-height results.
    ''' </summary>
    Friend Sub GenerateTableFromFactors()
        Try
            PoleStrengthGlobals.dtFactors = New DataTable
            PoleStrengthGlobals.dtFactors.Columns.Add("Factor")

            Dim iCol As Short

            Dim row As DataRow
            ' The row count comes from AddFactorsToResultsDictionary (11, or 12 with WP); more "_"
            ' keys than rows raise an index error, which the handler below reports.
            For i1 As Short = 0 To PoleStrengthGlobals.WPFController.CalcFactorsCount - 1
                row = PoleStrengthGlobals.dtFactors.NewRow()
                PoleStrengthGlobals.dtFactors.Rows.Add(row)
            Next

            Dim arrDicts() = {PoleStrengthGlobals._dictResults, PoleStrengthGlobals.dictResultsAt13, PoleStrengthGlobals.dictResultsAt3rdHt}

            Dim sCol() As String = {"At Ground Line", "At 1.3m", "At " & PoleStrengthGlobals.ParametersObj.SectionHt2.ToString("0.0") & "m"}
            iCol = 0
            For i2 As Short = 0 To arrDicts.Length - 1
                Dim adict As Dictionary(Of String, String) = arrDicts(i2)
                If IsNothing(adict) Then Continue For
                iCol += 1
                ' Dots become spaces in the header, so "At 1.3m" becomes "At 1 3m".
                PoleStrengthGlobals.dtFactors.Columns.Add(sCol(i2).Replace(".", " "))
                Dim irow As Short = 0
                Dim sFactor As String
                Dim sFactorResult As Single
                For ikey As Short = 0 To adict.Count - 1
                    sFactor = adict.Keys(ikey)
                    ' Only keys starting with "_" are factors; the prefix is stripped and the
                    ' value rounded to four decimals. Rows fill in key order, so each dictionary
                    ' must list its factors in the same order, and names are written only from the
                    ' ground-line dictionary (i2 = 0).
                    If sFactor.StartsWith("_") Then
                        sFactor = sFactor.Substring(1)
                        sFactorResult = Math.Round(Convert.ToSingle(adict.Values(ikey)), 4)
                        If i2 = 0 Then
                            PoleStrengthGlobals.dtFactors.Rows(irow)(0) = sFactor
                        End If
                        PoleStrengthGlobals.dtFactors.Rows(irow)(iCol) = sFactorResult
                        irow += 1
                    End If
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.Message, 64, Assembly.GetCallingAssembly().GetName.Name & ":" & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Appends each factor under a "_"-prefixed key, which GenerateTableFromFactors looks for, and
    ''' sets CalcFactorsCount to match: 11 entries, plus a 12th for the second k12 factor when
    ''' ParametersObj.WP is set. The ChrW code points form the Greek phi and subscript digits of the
    ''' labels.
    ''' </summary>
    Private Sub AddFactorsToResultsDictionary(ByVal cresPS As Dictionary(Of String, String))
        Try
            PoleStrengthGlobals.WPFController.CalcFactorsCount = 11
            cresPS.Add("_" & ChrW(&H3A6), PoleStrengthGlobals.Phi)
            cresPS.Add("_k" & ChrW(&H2081) & " (Load case 1)", PoleStrengthGlobals.Factor1LoadCase1)
            cresPS.Add("_k" & ChrW(&H2081) & " (Load case 2)", PoleStrengthGlobals.Factor1LoadCase2)
            ' The kd label depends on WP, so key names differ between the two modes.
            cresPS.Add(If(PoleStrengthGlobals.ParametersObj.WP, "_Degradation (kd)/Age factor", "_kd"), PoleStrengthGlobals.DiameterFactor)
            cresPS.Add("_k" & ChrW(&H2081) & ChrW(&H2082), PoleStrengthGlobals.Factor12)
            cresPS.Add("_k" & ChrW(&H2082) & ChrW(&H2080), PoleStrengthGlobals.Factor20)
            cresPS.Add("_k" & ChrW(&H2082) & ChrW(&H2081) & " (compression)", PoleStrengthGlobals._k21_comp)
            cresPS.Add("_k" & ChrW(&H2082) & ChrW(&H2081) & " (bending)", PoleStrengthGlobals._k21_bend)
            cresPS.Add("_k" & ChrW(&H2082) & ChrW(&H2082), PoleStrengthGlobals.Factor22)
            cresPS.Add("_Additional Comp Load", AddLoad)
            cresPS.Add("_Comp. factor", Comp)
            If PoleStrengthGlobals.ParametersObj.WP Then
                cresPS.Add("_k" & ChrW(&H2081) & ChrW(&H2082) & " 2nd factor", PoleStrengthGlobals.ParametersObj.SecondFactor)
                PoleStrengthGlobals.WPFController.CalcFactorsCount += 1

            End If

        Catch ex As Exception
            MsgBox(ex.Message, 64, Assembly.GetCallingAssembly().GetName.Name & ":" & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Friend _singleSpanPole As Boolean
    Public UseEnteredPhiValue As Boolean
    Public Is2ndCalc As Boolean
    ''' <summary>
    ''' If True (e.g. 3rd calc in WP scenario)
    ''' </summary>
    ''' <remarks>
    ''' This will result in heading text e.g. "Diameter @ 3m"
    ''' </remarks>
    Public Is3rdCalc As Boolean

    ''' <summary>
    ''' Raised by k12_Calculate when the slenderness calculation returns a second value.
    ''' </summary>
    Public Event UpdateSecondFactor()
    ''' <summary>
    ''' Sets Factor12 from x = rhoc × slenderness ratio: 1 up to 10, 1.5 − 0.05x up to 20, and
    ''' 200/x² above. The pieces meet at x = 10 (1.0) and x = 20 (0.5), and x = 15 gives 0.75.
    ''' Slenderness uses EffectLenFactor, _ht and Dnom_mid, so DeriveDiameters must run first.
    ''' </summary>
    Private Sub k12_Calculate()
        Try
            Dim slenderness = PoleStrengthGlobals.ParametersObj.SlendernessRatio(PoleStrengthGlobals._EffectLenFactor, _ht, Dnom_mid)
            PoleStrengthGlobals.Add2("slenderness ratio", slenderness.Item1)
            Select Case _aSpec.rhoc * slenderness.Item1
                Case Is <= 10
                    PoleStrengthGlobals.Factor12 = 1
                Case Is <= 20
                    PoleStrengthGlobals.Factor12 = 1.5 - 0.05 * _aSpec.rhoc * slenderness.Item1
                Case Is > 20
                    PoleStrengthGlobals.Factor12 = 200 / ((_aSpec.rhoc * slenderness.Item1) ^ 2)
            End Select
            If slenderness.Item2.HasValue Then RaiseEvent UpdateSecondFactor()
        Catch ex As Exception
            MsgBox(ex.Message(), 64, "k12_Calculate")
        End Try
    End Sub
    ''' <summary>
    ''' Working-stress path: each capacity moment is MOR ×10^6 × section modulus (m³) × a safety
    ''' factor, /1000; MSF1 gives lr and MSF2 gives l2. A 0.3 m full round (0.002651 m³), MOR 80 and
    ''' MSF1 0.5 give lr ≈ 106.04, and with _ht 8 a tip load of 13.25. Returns Nothing on an
    ''' exception.
    ''' </summary>
    Public Function CalcSafetyfactor() As Dictionary(Of String, String)
        Dim cresPS As New Dictionary(Of String, String)
        Try
            Dim lr As Single
            Dim l1 As Single
            Dim l2 As Single
            l1 = _aSpec.MOR * 1000000
            Dim Zgl As Single = CalcSectionModulus()
            If Zgl > 0 Then
                lr = Zgl * _MSF1 * l1 / 1000
                l2 = Zgl * _MSF2 * l1 / 1000
                ' With SubtractPole, the moment of wind on the pole itself comes off l2:
                ' pressure/1000 × AveDiam × _ht is the force on the projected area, acting at half
                ' the height and scaled by PTallowance.
                If _SubtractPole Then
                    l2 = l2 - _WindPr / 1000 * _AveDiam * _ht * 0.5 * _PTallowance * _ht
                End If
            Else
                ' After this message lr and l2 stay 0, so the results come out as zeros.
                MsgBox("Error calculating section modulus." & vbCrLf & "Check section dimensions", 64, "Pole Strength")
            End If

            Dim cr2 As Dictionary(Of String, String) = cresPS
            ' loadnames(1) takes the l2 result and loadnames(2) the lr result; GetPoleDetails
            ' reads them under the same names. With _ht ≤ 0 only the two load entries are written,
            ' as "0", with no moment entries.
            If _ht > 0 Then
                cr2.Add(PoleStrengthGlobals.loadnames(1), Math.Round(l2 / _ht, 2))
                cr2.Add(PoleStrengthGlobals.loadnames(2), Math.Round(lr / _ht, 2))
                cr2.Add(PoleStrengthGlobals.loadnames(1) & " (Bending moment)", Math.Round(l2, 2))
                cr2.Add(PoleStrengthGlobals.loadnames(2) & " (Bending moment)", Math.Round(lr, 2))
            Else
                cr2.Add(PoleStrengthGlobals.loadnames(1), "0")
                cr2.Add(PoleStrengthGlobals.loadnames(2), "0")
            End If

            ' cr2 refers to the same dictionary as cresPS, so dropping the reference leaves the
            ' results intact.
            cr2 = Nothing

            _dictResultsPS = cresPS
            Return cresPS

        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Refused in trial mode; otherwise printing is handed to modPrintReport.Printout2.
    ''' </summary>
    Public Sub PrintPDF()
        If Not GlobalProperties.Trialmode Then
            Try

                modPrintReport.Printout2("")
            Catch ex As Exception
                MsgBox(ex.Message, 64, "Print")
            End Try
        Else
            MsgBox("This function is not available in Trial mode", 64, "Trial")

        End If
    End Sub

#Region "Database operations"
    ''' <summary>
    ''' Permanent saves need the database password when DataTablesFunctions asks for one, and a
    ''' wrong password stops the save; non-permanent saves go straight through.
    ''' </summary>
    Public Sub SavePoletoDB(ByVal setname1 As String, ByVal Permanent As Boolean)
        Try
            If Permanent Then
                ''need to set flag permdb = true for poles saved in permanent section
                If DataTablesFunctions.NeedToGetPassword() Then
                    If DataTablesFunctions.DBpasswordIsOK() Then
                        _SavePoletoDB(setname1, Permanent)
                    Else
                        MsgBox("Invalid password", 64, "Database")
                    End If
                Else
                    'no password needed
                    _SavePoletoDB(setname1, Permanent)
                End If
            Else
                'not in permanent section
                _SavePoletoDB(setname1, Permanent)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the pole record with GetPoleDetails and passes it, with the species strength group,
    ''' to the API, reporting success or failure in a message.
    ''' </summary>
    Private Sub _SavePoletoDB(ByVal setname1 As String, ByVal Permanent As Boolean)

        Try
            Dim a1 As Dictionary(Of String, String) = New Dictionary(Of String, String)
            a1 = GetPoleDetails(setname1)
            Dim ans As Boolean
            ans = PoleStrengthGlobals._api.AddPole2DB(a1, Permanent, aSpec.StrengthGroup)

            If ans Then
                MsgBox("Pole has been saved", 64, "Save pole")
            Else
                MsgBox("Error saving pole", 64, "Save pole")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Ground-line area in m² by GroundSection, returned in mm² (×10^6). 1 is a full circle; 2 is a
    ''' ring with bore D − s1 − s2, where s2 becomes s1 under WP; 3 is a circle less a decay circle
    ''' of diameter d1; 5 is face × side; any other value subtracts two decay circles. Invalid or
    ''' non-positive dimensions return 0. A 0.3 m full round gives 0.070686 m², i.e. 70686 mm².
    ''' </summary>
    Private Function GLArea() As Single
        '13.3
        'Groundline area for bending 

        Dim area As Single
        If GroundSection = 1 Then
            'full round
            area = Math.PI * GroundlineDiameter ^ 2 / 4
        ElseIf _GroundSection = 3 Then
            If FirstSolidSection <= 0 Or _d1 <= 0 Then
                Return 0
            End If
            If FirstSolidSection + _d1 > (GroundlineDiameter / 2) Then
                Return 0
            End If
            area = Math.PI * (GroundlineDiameter ^ 2 / 4 - _d1 ^ 2 / 4)
        ElseIf _GroundSection = 2 Then
            Dim my_s2 As Single = SecondSolidSection
            If PoleStrengthGlobals.ParametersObj.WP Then
                my_s2 = FirstSolidSection
            End If
            If FirstSolidSection <= 0 Or my_s2 <= 0 Then
                Return 0
            End If
            If FirstSolidSection + my_s2 >= GroundlineDiameter Then
                Return 0
            End If

            area = Math.PI * (GroundlineDiameter ^ 2 - (GroundlineDiameter - FirstSolidSection - my_s2) ^ 2) / 4
        ElseIf _GroundSection = 5 Then
            area = GroundlineDiameter * FirstSolidSection
        Else
            If FirstSolidSection > 0 And SecondSolidSection > 0 And _d1 > 0 And _d2 > 0 Then
                If FirstSolidSection + _d1 + SecondSolidSection + _d2 >= GroundlineDiameter Then
                    Return 0
                End If
                area = Math.PI * (GroundlineDiameter ^ 2 / 4 - _d1 ^ 2 / 4 - _d2 ^ 2 / 4)
            Else
                Return 0
            End If
        End If
        Return area * 10 ^ 6
    End Function
    ''' <summary>
    ''' With PoleAge ≤ 0, the tip comes from TipDiameter and the mid diameter is the mean of ground
    ''' line and tip: 0.3 m and 0.2 m give Dmin_tip 200 and Dnom_mid 250 mm. Otherwise both come
    ''' from the taper: 0.3 m, midtaper 10 and _ht 8 give 220 and 260, so midtaper is millimetres of
    ''' diameter per unit of _ht.
    ''' </summary>
    Private Sub DeriveDiameters()
        Try
            If PoleStrengthGlobals.ParametersObj.PoleAge <= 0 Then
                Me.Dmin_tip = TipDiameter * 1000
            Else
                Me.Dmin_tip = GroundlineDiameter * 1000 - _midtaper * _ht
            End If
            If PoleStrengthGlobals.ParametersObj.PoleAge <= 0 Then
                Dnom_mid = (GroundlineDiameter + Me.Dmin_tip / 1000) / 2 * 1000
            Else
                Dnom_mid = GroundlineDiameter * 1000 - _midtaper * _ht / 2
            End If
        Catch ex As Exception
            MsgBox(ex.Message, 64, "Calc3")
        End Try
    End Sub
    ''' <summary>
    ''' Factor20 by mid diameter in mm: non-softwood is 0.8 up to 75, 0.9 up to 100, else 1;
    ''' softwood starts at 0.7 and rises 0.05 per 25 mm band to 1 above 200. A softwood pole at 160
    ''' mm gets 0.9.
    ''' </summary>
    Private Sub Calck20()
        'Dnom_mid in mm here
        If Not PoleStrengthGlobals.ParametersObj.PoleSpecies.Softwood Then
            Select Case Dnom_mid
                Case Is <= 75
                    PoleStrengthGlobals.Factor20 = 0.8
                Case Is <= 100
                    PoleStrengthGlobals.Factor20 = 0.9
                Case Else
                    PoleStrengthGlobals.Factor20 = 1.0
            End Select
        Else
            Select Case Dnom_mid
                Case Is <= 75
                    PoleStrengthGlobals.Factor20 = 0.7
                Case Is <= 100
                    PoleStrengthGlobals.Factor20 = 0.75
                Case Is <= 125
                    PoleStrengthGlobals.Factor20 = 0.8
                Case Is <= 150
                    PoleStrengthGlobals.Factor20 = 0.85
                Case Is <= 175
                    PoleStrengthGlobals.Factor20 = 0.9
                Case Is <= 200
                    PoleStrengthGlobals.Factor20 = 0.95
                Case Else
                    PoleStrengthGlobals.Factor20 = 1
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Returns the section modulus in m³ for the GroundSection shape, or -100 for invalid
    ''' dimensions. Each call that gets past the checks appends dimension lines to
    ''' modPrintReport.SectionDims, which build up until ResetForCalc clears them. Hollow shapes use
    ''' π/(32D)·(D⁴ − inner⁴).
    ''' </summary>
    Private Function CalcSectionModulus() As Single
        Dim a As Single
        Dim sFirst As String = Create1stString()
        If _GroundSection = 1 Then
            '13.1
            a = Math.PI / 32 * GroundlineDiameter ^ 3 'Wnet (OddComp)
            modPrintReport.SectionDims &= sFirst & (PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw * 1000).ToString & vbCrLf
        ElseIf _GroundSection = 3 Then
            If FirstSolidSection <= 0 Or _d1 <= 0 Then
                Return -100
            End If
            If FirstSolidSection + _d1 > GroundlineDiameter / 2 Then
                Return -100
            End If
            ' A solid shell s1 thick on each side leaves an inner diameter of D − 2·s1; a solid
            ' core of diameter D − 2·s1 − d1 inside the decayed band is added back. D 0.3, s1 0.05
            ' and d1 0.1 give π/9.6·(0.0081 − 0.0016 + 0.0001) ≈ 0.00216 m³.
            a = Math.PI / (32 * GroundlineDiameter) * (GroundlineDiameter ^ 4 - (GroundlineDiameter - FirstSolidSection - FirstSolidSection) ^ 4 + (GroundlineDiameter - FirstSolidSection - FirstSolidSection - _d1) ^ 4)
            modPrintReport.SectionDims &= sFirst & (PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw * 1000).ToString & vbCrLf & "Solid: " & (PoleStrengthGlobals.clsCalcModel.s1_raw * 1000).ToString & vbCrLf & "Decay: " & (PoleStrengthGlobals.clsCalcModel.FirstDecay * 1000).ToString
        ElseIf _GroundSection = 2 Then
            Dim my_s2 As Single = SecondSolidSection
            If PoleStrengthGlobals.ParametersObj.WP Then
                my_s2 = FirstSolidSection
            End If
            If FirstSolidSection <= 0 Or my_s2 <= 0 Then
                Return -100
            End If
            If FirstSolidSection + my_s2 >= GroundlineDiameter Then
                Return -100
            End If
            ' The bore is what is left after both solid thicknesses: D − s1 − s2.
            a = Math.PI / (32 * GroundlineDiameter) * (GroundlineDiameter ^ 4 - (GroundlineDiameter - FirstSolidSection - my_s2) ^ 4)
            modPrintReport.SectionDims &= sFirst & (PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw * 1000).ToString & vbCrLf & "Solid 1: " & (PoleStrengthGlobals.clsCalcModel.s1_raw * 1000).ToString & vbCrLf & "Solid 2: " & (PoleStrengthGlobals.clsCalcModel.s2_raw * 1000).ToString & vbCrLf
        ElseIf _GroundSection = 5 Then
            'square
            a = GroundlineDiameter * FirstSolidSection ^ 2 / 6 'Wnet (OddComp)
            ' For the rectangular section, GroundlineDiameter is the face and FirstSolidSection
            ' the side, giving face × side²/6, and the report labels them that way.
            modPrintReport.SectionDims &= "Face: " & (PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw * 1000).ToString & vbCrLf & "Side: " & (PoleStrengthGlobals.clsCalcModel.s1_raw * 1000).ToString
        Else
            ' Any non-positive input leaves a at 0, which the callers reject just like -100, but
            ' the dimension text below is still appended.
            If FirstSolidSection > 0 And SecondSolidSection > 0 And _d1 > 0 And _d2 > 0 Then
                If FirstSolidSection + _d1 + SecondSolidSection + _d2 >= GroundlineDiameter Then
                    Return -100
                End If
                a = Math.PI / (32 * GroundlineDiameter) * (GroundlineDiameter ^ 4 - (GroundlineDiameter - FirstSolidSection - SecondSolidSection) ^ 4 + (GroundlineDiameter - FirstSolidSection - SecondSolidSection - _d1 - _d2) ^ 4)
            End If
            modPrintReport.SectionDims &= sFirst & (PoleStrengthGlobals.clsCalcModel.GroundlineDiameter_raw * 1000).ToString & vbCrLf & "Solid 1: " & (PoleStrengthGlobals.clsCalcModel.s1_raw * 1000).ToString & vbCrLf & "Decay 1: " & (PoleStrengthGlobals.clsCalcModel.FirstDecay * 1000).ToString & vbCrLf & "Solid 2: " & (PoleStrengthGlobals.clsCalcModel.SecondSolidSection * 1000).ToString & vbCrLf & "Decay 2: " & (PoleStrengthGlobals.clsCalcModel.SecondDecay * 1000).ToString
        End If
        Return a
    End Function
    ''' <summary>
    ''' Heading label for the report lines; Is2ndCalc takes precedence over Is3rdCalc.
    ''' </summary>
    Private Function Create1stString() As String
        Try
            If Is2ndCalc Then
                Return "Diameter @ 1.3m: "
            End If
            If Is3rdCalc Then
                Return "Diameter @ " & PoleStrengthGlobals.ParametersObj.SectionHt2.ToString & "m: "
            End If
            Return "Diameter @ Groundline: "
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Builds the save record. In limit-state mode the limits come from ParametersObj and the
    ''' weight from TotalWeight; otherwise the limits are read from _dictResultsPS under the
    ''' loadnames keys, so CalcSafetyfactor has to have filled it, or the lookup throws and a
    ''' message is shown. "remarks" is added only when non-empty.
    ''' </summary>
    Private Function GetPoleDetails(ByVal SetName2 As String) As Dictionary(Of String, String)

        Dim r As New Dictionary(Of String, String)
        Try
            With r
                .Add("code", _ID)
                .Add("description", _ID)
                .Add("defLength", _len)
                .Add("defSunk1", _sink)
                .Add("defHeight", PoleHt)
                .Add("material", "Wood")

                If _LScalc Then
                    .Add("limitnowind", PoleStrengthGlobals.ParametersObj.SaveNoWind)
                    .Add("limitultimate", PoleStrengthGlobals.ParametersObj.SaveWind)
                    .Add("limitdownult", PoleStrengthGlobals.ParametersObj.SaveVerticalStrength)
                    .Add("weightTotal", Me.TotalWeight)
                    .Add("limitwind1", 0)
                Else
                    .Add("limitnowind", _dictResultsPS(PoleStrengthGlobals.loadnames(2)))
                    .Add("limitwind1", _dictResultsPS(PoleStrengthGlobals.loadnames(1)))
                    .Add("limitdownult", 0)
                    .Add("weightTotal", 0)
                    .Add("limitultimate", 0)
                End If

                .Add("Favourite", False)
                .Add("diamAvLong", AveDiam * 1000)
                .Add("diamGLLong", GroundlineDiameter_raw * 1000)
                .Add("geometry", True)

                .Add("setName", SetName2)
                If _Remarks.Length > 0 Then
                    .Add("remarks", _Remarks)
                End If
            End With
            Return r
        Catch ex As Exception
            MsgBox(ex.Message, 64, "Get pole details")
        End Try
    End Function
    ''' <summary>
    ''' Clears the shared intermediates, the three result dictionaries, the Is2ndCalc/Is3rdCalc
    ''' flags and the report text, and zeroes the tip, ground-line and average diameters;
    ''' GenerateTableFromFactors skips dictionaries left as Nothing.
    ''' </summary>
    Friend Sub ResetForCalc()
        PoleStrengthGlobals.dictIntermediates.Clear()
        PoleStrengthGlobals._dictResults = Nothing
        PoleStrengthGlobals.dictResultsAt3rdHt = Nothing
        PoleStrengthGlobals.dictResultsAt13 = Nothing
        Is2ndCalc = False
        Is3rdCalc = False
        modPrintReport.SectionDims = ""
        TipDiameter = 0
        GroundlineDiameter = 0
        AveDiam = 0
    End Sub
    ''' <summary>
    ''' Frustum volume π/3·L·(r₁² + r₂² + r₁r₂) with r₁ = TipDiameter/2 and r₂ = Dmid/2
    ''' (TipDiameter·Dmid/4 is r₁r₂), times Density and rounded to a whole number. Dmid extends the
    ''' average diameter by the taper over xCentroid + Sink, with /1000 taking the taper from
    ''' millimetres to metres.
    ''' </summary>
    Friend Function TotalWeight() As Single
        Try
            Dim Dmid = PoleStrengthGlobals.ParametersObj.AverageDiameter + (PoleStrengthGlobals.ParametersObj.xCentroid + Sink) * midtaper / 1000
            Dim Nc As Single = Math.PI / 3 * Len * ((TipDiameter / 2) ^ 2 + (Dmid / 2) ^ 2 + (TipDiameter * Dmid / 4))
            Dim Nd As Single = Nc * (Density)
            Return Math.Round(Nd, 0)
        Catch ex As Exception
            MsgBox(ex.Message, 64, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function


End Class
