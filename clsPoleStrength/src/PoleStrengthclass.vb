' Computes the strength of a wooden pole from its ground-line cross-section and species data,
' either by a limit-state method (calcLimitState) or by a working-stress safety-factor method
' (CalcSafetyfactor), and then saves or prints the result. Callers set the geometry, species and
' factor properties first. Both calculation methods use CalcSectionModulus, and on their normal
' paths they store their result dictionary in _dictResultsPS. SavePoletoDB (through
' GetPoleDetails) and PrintPDF/Printout2 (through AddContent) read fixed keys from _dictResultsPS,
' so a calculation must have completed before either is called. LScalc chooses which keys are read
' and which report layout is drawn; the limit-state keys include Vertical strength, which
' CalcSafetyfactor never produces. Under Option Compare Text, string comparisons here ignore case.
Option Compare Text

Imports BririRex
Imports ExcelWrapper
Imports OptionsWPF
Imports PNWReports
Imports Structures.modStructures

Public Class PoleStrengthclass
    ''' <summary>
    ''' Helper instance used for option lookups (GetPnWOpt), saving to the database (AddPole2DB) and
    ''' the average-diameter fallback (CalcAveDiam).
    ''' </summary>
    Dim api As New BririRex.clsBririRex

    Dim _LScalc As Boolean
    Dim sCalcs As String
    ''' <summary>
    ''' Standard gravity in m/s2, used to turn masses into weights in Nsw and Nc and to turn Nsw
    ''' back into a mass in GetPoleDetails.
    ''' </summary>
    Const G As Single = 9.80665F
    ''' <summary>
    ''' _len, _sink and _ht hold values exactly as set. _gld, _s1, _d1, _s2 and _d2 hold one
    ''' thousandth of what their setters receive, so 250 becomes 0.25. calc3 and AddContent multiply
    ''' by 1000 again for diameter arithmetic and display.
    ''' </summary>
    Dim _len, _sink, _ht, _gld, _s1, _d1, _s2, _d2 As Single 'dimensions
    Dim _aSpec As aSpecies
    ''' <summary>
    ''' Cross-section code: 1 is round, 2 is centre decay, 3 is one-sided decay and 5 is
    ''' rectangular. GLArea and CalcSectionModulus treat every other code as double-sided decay.
    ''' AddContent labels 4 as double-sided and any other unlisted code as rectangular.
    ''' </summary>
    Dim _GroundSection As Short
    Private _ID As String = ""
    Private _Remarks As String = ""


    ''' <summary>
    ''' In CalcSafetyfactor, MSF1 scales the No Wind Loading result and MSF2 scales the Wind Loading
    ''' result.
    ''' </summary>
    Dim _MSF1, _MSF2 As Single 'load factors
    ''' <summary>
    ''' When set, CalcSafetyfactor removes from the wind capacity the moment that wind pressure
    ''' WindPr exerts on a pole of diameter AveDiam, scaled by PTallowance.
    ''' </summary>
    Dim _SubtractPole As Boolean
    Dim _PTallowance As Single
    Dim _WindPr As Single
    Dim _AveDiam As Single
    ''' <summary>
    ''' calc3 uses diamtaper for the butt and tip diameters and midtaper for the mid-height
    ''' diameter.
    ''' </summary>
    Dim _diamtaper, _midtaper As Single

    ''' <summary>
    ''' Diameters derived by calc3, in the same units as _gld × 1000. Dnom_mid drives slenderness,
    ''' k20, self weight and the saved average diameter.
    ''' </summary>
    Dim Dmax_butt, Dmin_tip, Dnom_mid As Single

    ''' <summary>
    ''' calcLimitState recomputes k12 and Calck20 recomputes k20, overwriting any value set through
    ''' their properties. The other factors are inputs multiplied into the capacity formulas.
    ''' </summary>
    Dim _k20, _k12, _k22, _k21_bend, _k21_comp, _k1_LC1, _k1_LC2, _kd, _phi, _Density, _AddLoad, _Comp As Single
    ''' <summary>
    ''' Calck20 uses its coarser k20 table when PD is 1 or more.
    ''' </summary>
    Dim _PD As Short 'pressure treatment
    ''' <summary>
    ''' Ground-line area in mm2 from GLArea. It is 0 when the decay dimensions are rejected.
    ''' </summary>
    Dim Ac As Single 'GL area
    'Results
    Dim M1_LC1 As Single
    Dim phiM_LC1 As Single
    Dim M1_LC2 As Single
    Dim phiM_LC2 As Single
    Dim Nc_LC1 As Single
    Dim phiNc_LC1 As Single
    Dim Nc_LC2 As Single
    Dim phiNc_LC2 As Single

    ''' <summary>
    ''' calc3 sets this lever arm to _ht. Tip capacities are ground-line moments divided by it.
    ''' </summary>
    Dim _larm As Single

    ''' <summary>
    ''' Multiplied by the lever arm to form the slenderness ratio ZNc.
    ''' </summary>
    Dim _EffectLen As Single


    'interim variables
    Dim Nsw As Single 'self weight
    ''' <summary>
    ''' Compression load in kN: self weight plus additional load, scaled by Comp.
    ''' </summary>
    Dim Nc As Single 'total load

    'stress limitation

    Dim Ft_BC_LC1_max As Single
    Dim Ft_BC_LC2_max As Single
    Dim Ft_ST_LC1_max As Single
    Dim Ft_ST_LC2_max As Single

    Dim Ftip_cap_LC1 As Single
    Dim Ftip_cap_LC2 As Single

    ''' <summary>
    ''' Results of the last calculation that reached its end. GetPoleDetails and AddContent read it
    ''' with Item, which throws KeyNotFoundException when a key is absent; it starts empty.
    ''' </summary>
    Dim _dictResultsPS As New Dictionary(Of String, String)
    Public Property Len() As Single
        Get
            Return _len
        End Get
        Set(ByVal Value As Single)
            _len = Value
        End Set
    End Property
    Public Property Sink() As Single
        Get
            Return _sink
        End Get
        Set(ByVal Value As Single)
            _sink = Value
        End Set
    End Property
    Public Property Ht() As Single
        Get
            Return _ht
        End Get
        Set(ByVal Value As Single)
            _ht = Value
        End Set
    End Property
    Public Property SubtractPole() As Boolean
        Get
            Return _SubtractPole
        End Get
        Set(ByVal Value As Boolean)
            _SubtractPole = Value
        End Set
    End Property
    Public Property MSF1() As Single
        Get
            Return _MSF1
        End Get
        Set(ByVal Value As Single)
            _MSF1 = Value
        End Set
    End Property
    Public Property MSF2() As Single
        Get
            Return _MSF2
        End Get
        Set(ByVal Value As Single)
            _MSF2 = Value
        End Set
    End Property
    Public Property AveDiam() As Single
        Get
            Return _AveDiam
        End Get
        Set(ByVal Value As Single)
            _AveDiam = Value
        End Set
    End Property
    Public Property WindPr() As Single
        Get
            Return _WindPr
        End Get
        Set(ByVal Value As Single)
            _WindPr = Value
        End Set
    End Property
    Public Property PTallowance() As Single
        Get
            Return _PTallowance
        End Get
        Set(ByVal Value As Single)
            _PTallowance = Value
        End Set
    End Property
    ''' <summary>
    ''' The Single value is narrowed to Short on store, so a fractional code is rounded to a whole
    ''' number.
    ''' </summary>
    Public Property GroundSection() As Single
        Get
            Return _GroundSection
        End Get
        Set(ByVal Value As Single)
            _GroundSection = Value
        End Set
    End Property

    Public Property PD() As Short
        Get
            Return _PD

        End Get
        Set(ByVal Value As Short)
            _PD = Value

        End Set
    End Property
    Public Property Comp() As Single
        Get
            Return _Comp

        End Get
        Set(ByVal Value As Single)
            _Comp = Value

        End Set
    End Property
    ''' <summary>
    ''' In calcLimitState the LC1 results become the Wind Loading entries. k1_LC1 is also divided
    ''' back out of the Vertical strength value.
    ''' </summary>
    Public Property k1_LC1() As Single
        Get
            Return _k1_LC1

        End Get
        Set(ByVal Value As Single)
            _k1_LC1 = Value
        End Set
    End Property

    Public Property k1_LC2() As Single
        Get
            Return _k1_LC2

        End Get
        Set(ByVal Value As Single)
            _k1_LC2 = Value
        End Set
    End Property
    Public Property kd() As Single
        Get
            Return _kd

        End Get
        Set(ByVal Value As Single)
            _kd = Value

        End Set
    End Property

    Public Property AddLoad() As Single
        Get
            Return _AddLoad
        End Get
        Set(ByVal Value As Single)
            _AddLoad = Value
        End Set
    End Property

    Public Property Density() As Single
        Get
            Return _Density
        End Get
        Set(ByVal Value As Single)
            _Density = Value
        End Set
    End Property
    Public Property EffectLen() As Single
        Get
            Return _EffectLen
        End Get
        Set(ByVal Value As Single)
            _EffectLen = Value
        End Set
    End Property
    Public Property aSpec() As aSpecies
        Get
            Return _aSpec
        End Get
        Set(ByVal Value As aSpecies)
            _aSpec = Value
        End Set
    End Property

    Public Property phi() As Single
        Get
            Return _phi
        End Get
        Set(ByVal Value As Single)
            _phi = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores a thousandth of the value, so reading Gld back returns the scaled value rather than
    ''' the one that was set.
    ''' </summary>
    Public Property Gld() As Single
        Get
            Return _gld
        End Get
        Set(ByVal Value As Single)
            _gld = Value / 1000
        End Set
    End Property
    ''' <summary>
    ''' Like Gld, s1, s2, d1 and d2 store a thousandth of the value given, keeping every section
    ''' dimension in the scaled units that GLArea and CalcSectionModulus expect.
    ''' </summary>
    Public Property s1() As Single
        Get
            Return _s1
        End Get
        Set(ByVal Value As Single)
            _s1 = Value / 1000
        End Set
    End Property
    Public Property s2() As Single
        Get
            Return _s2
        End Get
        Set(ByVal Value As Single)
            _s2 = Value / 1000
        End Set
    End Property
    Public Property d1() As Single
        Get
            Return _d1
        End Get
        Set(ByVal Value As Single)
            _d1 = Value / 1000
        End Set
    End Property
    Public Property d2() As Single
        Get
            Return _d2
        End Get
        Set(ByVal Value As Single)
            _d2 = Value / 1000
        End Set
    End Property

    Public Property diamtaper() As Single
        Get
            Return _diamtaper
        End Get
        Set(ByVal Value As Single)
            _diamtaper = Value
        End Set
    End Property
    Public Property midtaper() As Single
        Get
            Return _midtaper
        End Get
        Set(ByVal Value As Single)
            _midtaper = Value
        End Set
    End Property

    Public Property k20() As Single
        Get
            Return _k20
        End Get
        Set(ByVal Value As Single)
            _k20 = Value
        End Set
    End Property

    Public Property k12() As Single
        Get
            Return _k12
        End Get
        Set(ByVal Value As Single)
            _k12 = Value
        End Set
    End Property

    Public Property k22() As Single
        Get
            Return _k22
        End Get
        Set(ByVal Value As Single)
            _k22 = Value
        End Set
    End Property

    Public Property k21_bend() As Single
        Get
            Return _k21_bend
        End Get
        Set(ByVal Value As Single)
            _k21_bend = Value
        End Set
    End Property

    Public Property k21_comp() As Single
        Get
            Return _k21_comp
        End Get
        Set(ByVal Value As Single)
            _k21_comp = Value
        End Set
    End Property

    Public Property LScalc() As Boolean
        Get
            Return _LScalc
        End Get
        Set(ByVal Value As Boolean)
            _LScalc = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value

        End Set
    End Property

    ''' <summary>
    ''' Order matters here. calc3 must run before Calck20 and the slenderness step because both read
    ''' Dnom_mid, and the section modulus must be positive before any capacity is formed. Returns
    ''' Wind and No Wind tip capacities and bending moments plus Vertical strength, all as strings.
    ''' With bSilent set, failures return an empty dictionary and show no messages.
    ''' </summary>
    Public Function calcLimitState(Optional bSilent As Boolean = False) As Dictionary(Of String, String)
        'calcualtes limit state design (BS/EN)
        Dim dictd As New Dictionary(Of String, String)
        Try
            Dim SectModulus, ZNc As Single
            sCalcs = ""
            calc3() 'get drawing diameters at ground, at bottom of holes, at tip and lengths
            Calck20() 'get section factor
            SectModulus = CalcSectionModulus() 'get the modulus of the whole section
            If SectModulus > 0 Then
                ' A species without a positive fs cannot be used. When not silent, a message is
                ' shown and execution falls through to store and return the still-empty
                ' dictionary. When silent, it returns at once and _dictResultsPS keeps its
                ' previous contents.
                If IsDBNull(_aSpec.fs) OrElse _aSpec.fs <= 0 Then
                    If Not bSilent Then
                        MsgBox("Limit state calculation cannot be performed" & vbNewLine &
                               "using that species", MsgBoxStyle.Information, "Pole Strength")
                    Else
                        Return dictd
                    End If
                Else
                    ' Scales the modulus from cubic metres to cubic millimetres; for example,
                    ' 0.001534 becomes about 1.534e6.
                    SectModulus = SectModulus * 1000000000.0

                    ' Slenderness ratio: the effective length factor times the height, divided by
                    ' the mid diameter in metres. For example, 2 × 8 / 0.218 ≈ 73.4.
                    ZNc = _EffectLen * _larm / (Dnom_mid / 1000)

                    ' k12 is 1 up to lambda 10, then falls linearly to 0.5 at lambda 20, then
                    ' follows 200/lambda², which also gives 0.5 at 20, so the curve has no jumps.
                    ' For example, lambda 15 gives 0.75 and lambda 25 gives 0.32. A NaN lambda
                    ' matches no branch, and k12 keeps its earlier value.
                    Dim lambda As Single = _aSpec.rhoc * ZNc
                    If lambda <= 10 Then
                        _k12 = 1
                    ElseIf lambda <= 20 Then
                        _k12 = 1.5 - 0.05 * _aSpec.rhoc * ZNc
                    ElseIf lambda > 20 Then
                        _k12 = 200 / (_aSpec.rhoc * ZNc) ^ 2
                    End If

                    Add2("k12", k12)

                    ' Self weight of the above-ground length, treated as a cylinder of the mid
                    ' diameter. With Dnom_mid 200, _ht 8 and Density 1000, the volume is about
                    ' 0.251; multiplying by 1000 and G gives about 2464, and dividing by 1000
                    ' gives about 2.46.
                    Nsw = (Math.PI / 4 * (Dnom_mid / 1000) ^ 2 * _ht * _Density * G) / 1000 'kN
                    ' The additional load is converted with G and /1000 in the same way as the
                    ' self weight, and the sum is scaled by the Comp factor.
                    Nc = _Comp * (Nsw + (_AddLoad * G / 1000))
                    Add2("Nsw", Nsw)
                    Add2("Nc", Nc)

                    ' A zero area makes both compressive capacities 0. Single division then yields
                    ' an infinite or NaN M1, which is reported as N/A below instead of raising an
                    ' exception.
                    Ac = GLArea() 'get GL area
                    Add2("GL area", Ac)

                    ' Compression capacity is the product of all factors, fc and the area. When fc
                    ' is in N/mm2, the /1000 turns N/mm2 × mm2 into kN. LC1 and LC2 differ only in
                    ' the k1 duration factor.
                    phiNc_LC1 = _phi * _k1_LC1 * _k12 * _k20 * _k21_comp * _k22 * _kd * _aSpec.fc * Ac / 1000
                    phiNc_LC2 = _phi * _k1_LC2 * _k12 * _k20 * _k21_comp * _k22 * _kd * _aSpec.fc * Ac / 1000
                    Add2(Chr(216) & "Nc_LC1", phiNc_LC1)
                    Add2(Chr(216) & "Nc_LC2", phiNc_LC2)

                    Add2("Zgl0", SectModulus)

                    ' Bending capacity uses the same factors as compression except that k12 is
                    ' left out and k21_bend replaces k21_comp. The /1e6 turns N/mm2 × mm3 into
                    ' kN·m.
                    phiM_LC1 = _phi * _k1_LC1 * k20 * _k21_bend * _k22 * _kd * _aSpec.fb * SectModulus / 1000000.0
                    phiM_LC2 = _phi * _k1_LC2 * k20 * _k21_bend * _k22 * _kd * _aSpec.fb * SectModulus / 1000000.0
                    Add2(Chr(216) & "M LC1", phiM_LC1)
                    Add2(Chr(216) & "M LC2", phiM_LC2)

                    ' Bending capacity is reduced in proportion to the share of compression
                    ' capacity already used; for example, phiM 50, Nc 10 and phiNc 100 give 45.
                    ' Once Nc reaches phiNc the result is zero or negative and is reported as N/A
                    ' below.
                    M1_LC1 = phiM_LC1 * (1 - (Nc / phiNc_LC1))
                    M1_LC2 = phiM_LC2 * (1 - (Nc / phiNc_LC2))

                    Add2("M*_LC1", M1_LC1)
                    Add2("M*_LC2", M1_LC2)

                    ' Tip force capacity is the reduced ground-line moment divided by the lever
                    ' arm. Because _larm equals _ht, multiplying by _ht below gives M1 back as the
                    ' bending-moment entry.
                    Ft_BC_LC1_max = M1_LC1 / _larm
                    Ft_BC_LC2_max = M1_LC2 / _larm

                    Ftip_cap_LC1 = Ft_BC_LC1_max
                    Ftip_cap_LC2 = Ft_BC_LC2_max

                    Add2("tip cap LC1", Format(Ftip_cap_LC1, "0.0"))
                    Add2("tip cap LC2", Format(Ftip_cap_LC2, "0.0"))

                    ' Limit-state LC1 is reported as Wind Loading and LC2 as No Wind Loading. The
                    ' dictionary holds strings, so the rounded numbers are converted on Add.
                    If Ftip_cap_LC1 > 0 Then
                        dictd.Add("Wind Loading", Math.Round(Ftip_cap_LC1, 1))
                        dictd.Add("Wind Loading (Bending moment)", Math.Round(Ftip_cap_LC1 * _ht, 1))
                    Else
                        dictd.Add("Wind Loading", "N/A")
                        dictd.Add("Wind Loading (Bending moment)", "N/A")
                        If Not bSilent Then MsgBox("This configuration does not give a valid result for Wind Loading", MsgBoxStyle.Information, "Pole strength")
                    End If

                    If Ftip_cap_LC2 > 0 Then
                        dictd.Add("No Wind Loading", Math.Round(Ftip_cap_LC2, 1))
                        dictd.Add("No Wind Loading (Bending moment)", Math.Round(Ftip_cap_LC2 * _ht, 1))
                    Else
                        dictd.Add("No Wind Loading", "N/A")
                        dictd.Add("No Wind Loading (Bending moment)", "N/A")
                        If Not bSilent Then MsgBox("This configuration does not give a valid result for No Wind Loading", MsgBoxStyle.Information, "Pole strength")
                    End If
                    ' Dividing out phi and k1_LC1 leaves the product of the remaining factors, fc
                    ' and the area.
                    dictd.Add("Vertical strength", Math.Round(phiNc_LC1 / (_phi * _k1_LC1), 1))

                    ' Only when the debugmode option reads yes in any letter case and the call is
                    ' not silent, the accumulated sCalcs text is shown in a form.
                    If api.GetPnWOpt("misc", "debugmode", "no") = "yes" AndAlso Not bSilent Then
                        Dim frmd As New frmCalcs
                        frmd.TextBox1.Text = sCalcs
                        frmd.Show()
                    End If
                End If
            Else
                ' A non-positive modulus ends up here: −100 when a dimension check fails, or 0 for
                ' double-sided input with a missing dimension. When not silent, a message is shown
                ' and the empty dictionary is stored and returned below.
                If Not bSilent Then
                    MsgBox("Error calculating section modulus." & vbCrLf & "Check section dimensions", MsgBoxStyle.Information, "Pole Strength")
                Else
                    dictd.Clear()
                    _dictResultsPS.Clear()
                    Return dictd
                End If
            End If

            ' Results are stored only when execution reaches this point. The Catch path returns an
            ' empty dictionary and leaves _dictResultsPS unchanged.
            _dictResultsPS = dictd
            Return dictd
        Catch exp As Exception
            If Not bSilent Then MsgBox(exp.Message, MsgBoxStyle.Information, "LS calc")
            dictd.Clear()
            Return dictd
        End Try
    End Function
    ''' <summary>
    ''' Working-stress path. It needs only the section modulus (in cubic metres, from the scaled
    ''' dimensions), the species MOR and the two load factors. It does not call calc3, so Dnom_mid
    ''' keeps whatever value the last limit-state run left. MSF1 gives No Wind Loading and MSF2
    ''' gives Wind Loading.
    ''' </summary>
    Public Function CalcSafetyfactor() As Dictionary(Of String, String)
        'calculates the safety factor by dividing the tip capacity with the working load
        Dim Ftip, Ftip2 As Single
        Dim rupture_load As Single
        Dim dictd As New Dictionary(Of String, String)
        Try
            rupture_load = _aSpec.MOR * 1000000 'convert from N/m2 to kN/m2 (same as kPa)
            Dim SecMod As Single
            SecMod = CalcSectionModulus() 'in m3
            If SecMod > 0 Then
                ' Moment capacity is the modulus × load factor × rupture value / 1000. For
                ' example, modulus 0.001534, factor 1 and MOR 50 give 0.001534 × 5e7 / 1000 ≈
                ' 76.7.
                Ftip = SecMod * _MSF1 * rupture_load / 1000
                Ftip2 = SecMod * _MSF2 * rupture_load / 1000

                If _SubtractPole Then
                    ' Subtracts the moment the wind exerts on the pole itself. WindPr/1000 ×
                    ' AveDiam/1000 × height is the force on the exposed face; it acts at half the
                    ' height and is then scaled by PTallowance. For example, 500, 200, 8 and 1
                    ' give 0.8 × 4 = 3.2. Only the wind result is reduced.
                    Ftip2 = Ftip2 - _WindPr / 1000 * _AveDiam / 1000 * _ht * 0.5 * _PTallowance * _ht
                End If
            Else
                ' After this message Ftip and Ftip2 are still 0, so zero capacities are returned
                ' and stored.
                MsgBox("Error calculating section modulus." & vbCrLf & "Check section dimensions", MsgBoxStyle.Information, "Pole Strength")
            End If
            With dictd
                ' Tip force is the moment divided by the height. With a non-positive height only
                ' the two force keys are added, so the bending-moment keys that AddContent reads
                ' are absent.
                If _ht > 0 Then
                    .Add("No Wind Loading", Math.Round(Ftip / _ht, 2))
                    .Add("Wind Loading", Math.Round(Ftip2 / _ht, 2))
                    .Add("No Wind Loading (Bending moment)", Math.Round(Ftip, 2))
                    .Add("Wind Loading (Bending moment)", Math.Round(Ftip2, 2))
                Else
                    'shouldn't really end up here. Normally wouldn't make a pole 0 ht!
                    .Add("Wind Loading", "0")
                    .Add("No Wind Loading", "0")
                End If
            End With

            _dictResultsPS = dictd
            Return dictd
        Catch exp As Exception
            ' On an exception the caller gets Nothing rather than an empty dictionary, and
            ' _dictResultsPS is not updated.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Passing an empty name makes Printout2 write to a temporary file and open it. In trial mode
    ''' only a message is shown.
    ''' </summary>
    Public Sub PrintPDF()

        If Not PoleReport.Globals.trialmode Then
            Try
                Printout2("")
            Catch exp As Exception
                MsgBox(exp.Message, MsgBoxStyle.Information, "Print")
            End Try

        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub
    ''' <summary>
    ''' GetPoleDetails reads results from _dictResultsPS, so a missing key raises an exception here.
    ''' That happens when no calculation has completed, or when the last one does not match LScalc.
    ''' The exception is reported with this method's name as the caption.
    ''' </summary>
    Public Sub SavePoletoDB(setname As String)
        'save pole
        Try

            Dim dict As New Dictionary(Of String, String)
            dict = GetPoleDetails(setname)
            Dim b As Boolean = api.AddPole2DB(dict, True)
            If b Then
                MsgBox("Pole has been saved", vbInformation, "Save pole")
            Else
                MsgBox("Error saving pole", vbInformation, "Save pole")
            End If
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the ground-line area in mm2 for the current section code. It returns 0 when the
    ''' decay dimensions fail the same checks that CalcSectionModulus applies.
    ''' </summary>
    Private Function GLArea() As Single
        'gets the effecting area
        Dim a As Single
        If GroundSection = 1 Then '(round)
            a = Math.PI * _gld ^ 2 / 4
        ElseIf GroundSection = 3 Then '(square one side decay)
            ' One-sided decay: a full circle minus a circular void of diameter d1. Solid plus
            ' decay must not exceed the radius.
            If _s1 <= 0 Or _d1 <= 0 Or (_s1 + _d1) > _gld / 2 Then Return 0
            a = Math.PI * (_gld ^ 2 / 4 - _d1 ^ 2 / 4)
        ElseIf GroundSection = 2 Then '(square two side decay)
            If _s1 <= 0 Or _s2 <= 0 Or (_s1 + _s2) >= _gld Then Return 0
            ' Centre decay: the ring between the ground diameter and an inner core of gld − s1 −
            ' s2. For example, 0.25, 0.05 and 0.05 give π × (0.015625 − 0.005625) ≈ 0.0314, which
            ' is 31416 mm2 after scaling.
            a = Math.PI * (_gld ^ 2 / 4 - ((_gld - _s1 - _s2) ^ 2 / 4))
        ElseIf GroundSection = 5 Then 'not drawn as this section can be solid or shaved (almost same as for rectangular case)
            ' Rectangular section: the ground dimension times s1.
            a = _gld * _s1
        Else
            ' Double-sided decay: a circle minus two circular voids of diameters d1 and d2. All
            ' four dimensions must be positive and must sum to less than the ground diameter.
            If _s1 > 0 And _s2 > 0 And _d1 > 0 And _d2 > 0 Then
                If (_s1 + _d1 + _s2 + _d2) >= _gld Then Return 0
                a = Math.PI * (_gld ^ 2 / 4 - _d1 ^ 2 / 4 - _d2 ^ 2 / 4)
            Else
                Return 0
            End If
        End If
        Return a * 1000000.0   'in mm2
    End Function
    ''' <summary>
    ''' Derives diameters in the unscaled units (×1000) from taper per unit length. The butt widens
    ''' below ground by diamtaper × sink, the tip narrows by diamtaper × height, and the mid-height
    ''' diameter narrows by midtaper over half the height. For example, gld 250, midtaper 8 and ht 8
    ''' give Dnom_mid 218. Also sets the lever arm to the full height above ground.
    ''' </summary>
    Private Sub calc3()
        'calculate drawing diameters
        Try
            Dmax_butt = _diamtaper * _sink + _gld * 1000
            Dmin_tip = _gld * 1000 - _diamtaper * _ht
            Dnom_mid = _gld * 1000 - _midtaper * _ht / 2

            _larm = _ht

        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Information, "Calc3")
        End Try
    End Sub

    ''' <summary>
    ''' Picks k20 from Dnom_mid using inclusive upper bounds, so it must run after calc3. Treated
    ''' poles (PD ≥ 1) step through 0.8, 0.9 and 1 at 75 and 100. Other poles rise by 0.05 from 0.7,
    ''' reaching 1 above 200. For example, 160 gives 0.9 untreated and 1 treated.
    ''' </summary>
    Private Sub Calck20()
        'calculates section factor (k20) for limit state (BS/EN) calculation
        If _PD >= 1 Then
            Select Case Dnom_mid
                Case Is <= 75
                    _k20 = 0.8
                Case Is <= 100
                    _k20 = 0.9
                Case Else
                    _k20 = 1
            End Select
        Else
            Select Case Dnom_mid
                Case Is <= 75
                    _k20 = 0.7
                Case Is <= 100
                    _k20 = 0.75
                Case Is <= 125
                    _k20 = 0.8
                Case Is <= 150
                    _k20 = 0.85
                Case Is <= 175
                    _k20 = 0.9
                Case Is <= 200
                    _k20 = 0.95
                Case Else
                    _k20 = 1
            End Select
        End If
    End Sub

    Private Sub Add2(ByVal s1 As String, ByVal s2 As String)

    End Sub

    ''' <summary>
    ''' Returns the section modulus in cubic metres, because the dimensions are stored scaled. It
    ''' returns −100 when a decay check fails, and 0 for the double-sided code when any of s1, s2,
    ''' d1 or d2 is not positive. Callers therefore treat any non-positive value as an error.
    ''' </summary>
    Private Function CalcSectionModulus() As Single
        'calc section modulus of circular solid section
        Dim I As Single
        If _GroundSection = 1 Then '(round)
            ' Solid circle: π d³ / 32. A gld of 0.25 gives about 0.001534.
            I = Math.PI / 32 * _gld ^ 3
        ElseIf _GroundSection = 3 Then '(square one side decay)
            If _s1 <= 0 Or _d1 <= 0 Or (_s1 + _d1) > _gld / 2 Then Return -100
            ' One-sided decay: π/(32 D) times D⁴ minus the fourth power of D − 2·s1, plus the
            ' fourth power of D − 2·s1 − d1.
            I = Math.PI / (32 * _gld) * (_gld ^ 4 - (_gld - _s1 - _s1) ^ 4 + (_gld - _s1 - _s1 - _d1) ^ 4)
        ElseIf _GroundSection = 2 Then '(square two side decay)
            If _s1 <= 0 Or _s2 <= 0 Or (_s1 + _s2) >= _gld Then Return -100
            ' Centre decay: the hollow-circle modulus π/(32 D) × (D⁴ − inner⁴), with an inner
            ' diameter of D − s1 − s2.
            I = Math.PI / (32 * _gld) * (_gld ^ 4 - (_gld - _s1 - _s2) ^ 4)
        ElseIf _GroundSection = 5 Then 'not drawn as this section can be solid or shaved. It is assumed it has been corrected 
            ' Rectangle: breadth × depth² / 6, with gld as the breadth and s1 as the depth.
            I = _gld * (_s1 ^ 2) / 6
        Else
            If _s1 > 0 And _s2 > 0 And _d1 > 0 And _d2 > 0 Then
                If (_s1 + _d1 + _s2 + _d2) >= _gld Then Return -100
                ' Double-sided decay follows the same pattern as one-sided, using s1 + s2 for the
                ' solid rings and d1 + d2 for the voids.
                I = Math.PI / (32 * _gld) * (_gld ^ 4 - (_gld - _s1 - _s2) ^ 4 + (_gld - _s1 - _s2 - _d1 - _d2) ^ 4)
            End If
        End If
        Return I
    End Function
    ''' <summary>
    ''' Builds "v", the version entry from clsBririRex.Options, "/", and the version of the assembly
    ''' that contains frmMain. A missing version key throws, and AddContent catches it.
    ''' </summary>
    Private Function GetVers() As String
        Dim s As String = "v" & CType(clsBririRex.Options, Dictionary(Of String, Object))("version").ToString
        Dim assem As System.Reflection.Assembly = GetType(frmMain).Assembly
        Dim assemName As System.Reflection.AssemblyName = assem.GetName()
        Dim ver As System.Version = assemName.Version
        s = s & "/" & ver.ToString
        Return s
    End Function
    ''' <summary>
    ''' Maps the current inputs and stored results to database field names. Limit-state saves
    ''' include Vertical strength and the self weight as a mass (Nsw × 1000 / G, rounded to whole
    ''' units, which reverses the weight conversion). Working-stress saves write 0 for both and
    ''' store the wind result under limitwind1 instead of limitultimate. Non-string values are
    ''' converted to strings on Add.
    ''' </summary>
    Private Function GetPoleDetails(ByVal SetName0 As String) As Dictionary(Of String, String)
        'collect pole details for the db
        Dim pd As New Dictionary(Of String, String)
        With pd
            .Add("code", _ID)
            .Add("description", _ID)
            .Add("defLength", _len)
            .Add("defSunk1", _sink)
            .Add("defHeight", _ht)
            .Add("material", "Wood")

            If _LScalc Then
                .Add("limitnowind", _dictResultsPS.Item("No Wind Loading"))
                .Add("limitultimate", _dictResultsPS.Item("Wind Loading"))
                .Add("limitdownult", _dictResultsPS.Item("Vertical strength"))
                .Add("weightTotal", Math.Round(Nsw * 1000 / G, 0))
            Else
                .Add("limitnowind", _dictResultsPS.Item("No Wind Loading"))
                .Add("limitwind1", _dictResultsPS.Item("Wind Loading"))
                .Add("limitdownult", 0)
                .Add("weightTotal", 0)

            End If
            .Add("Favourite", False)

            Dim dbav As Single
            ' Only calc3 sets Dnom_mid, so a working-stress save before any limit-state run on
            ' this instance falls back to CalcAveDiam.
            If Dnom_mid <= 0 Then
                dbav = api.CalcAveDiam(_len, "")
            Else
                dbav = Dnom_mid
            End If
            .Add("diamAvLong", dbav)
            .Add("geometry", True)
            ' An empty set name is saved as Custom.
            .Add("setName", IIf(SetName0 <> "", SetName0, "Custom"))

            ' The remarks key is added only when _Remarks is non-empty.
            If _Remarks.Length > 0 Then .Add("remarks", _Remarks)

        End With
        Return pd
    End Function
    ''' <summary>
    ''' Renders the report to Filenm, or to a temporary name when Filenm is empty, and opens the
    ''' result only in the second case.
    ''' </summary>
    Public Sub Printout2(Optional ByVal Filenm As String = "")
        'this uses the migradoc component
        Try
            Dim doc As New MigraDoc.DocumentObjectModel.Document
            Dim mpg As New MigraDoc.DocumentObjectModel.Section
            Dim fn As String
            If Filenm <> "" Then
                fn = Filenm
            Else
                ' GetTempFileName creates an empty .tmp file and returns its path. Appending .pdf
                ' gives a new, separate path for the report.
                fn = System.IO.Path.GetTempFileName & ".pdf"

            End If
            Dim doc2Print As MigraDoc.Rendering.PdfDocumentRenderer
            Dim fn2 As String


            With doc.Info
                .Author = "SylaVia"
                .Title = "Pole strength report"
            End With
            PnWCommon2.modMisc.DefineStyles(doc)
            doc.DefaultPageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.A4
            doc.DefaultPageSetup.LeftMargin = MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2)
            doc.DefaultPageSetup.RightMargin = "1cm"
            mpg = doc.AddSection
            AddContent(mpg)

            ' True requests Unicode text output, and fonts are always embedded in the saved PDF.
            doc2Print = New MigraDoc.Rendering.PdfDocumentRenderer(True, PdfSharp.Pdf.PdfFontEmbedding.Always)
            doc2Print.Document = doc
            doc2Print.RenderDocument()
            doc2Print.PdfDocument.Save(fn)
            ' With the printoptions setting on, an options report is rendered to its own temporary
            ' file, and both reports are merged, main pages first, into fn + ".options.pdf". The
            ' file at fn keeps only the main report. CBool throws on a value it cannot convert,
            ' and that is caught below.
            If CBool(api.GetPnWOpt("misc", "printoptions")) Then
                Dim doc3 As New PNWReports.Structures.PNWDocument("")
                Dim fn3 As String = System.IO.Path.GetTempFileName & ".pdf"
                doc3.Add(OptionsWPF.API.Report(False, Nothing))
                doc3.Render(fn3)
                Dim pdfDocument1 As PdfSharp.Pdf.PdfDocument 'main report
                Dim pdfDocument2 As PdfSharp.Pdf.PdfDocument 'options report
                Dim pdfDocument3 As PdfSharp.Pdf.PdfDocument 'combined report
                ' PdfSharp needs Import mode to copy pages from these files into another document.
                pdfDocument1 = PdfSharp.Pdf.IO.PdfReader.Open(fn, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                pdfDocument2 = PdfSharp.Pdf.IO.PdfReader.Open(fn3, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                pdfDocument3 = New PdfSharp.Pdf.PdfDocument
                Dim page As PdfSharp.Pdf.PdfPage
                Dim pc As Short = pdfDocument1.PageCount - 1
                Dim i As Short
                For i = 0 To pc
                    page = pdfDocument1.Pages(i)
                    pdfDocument3.AddPage(page)
                Next
                For j As Integer = 0 To pdfDocument2.PageCount - 1
                    page = pdfDocument2.Pages(j)
                    pdfDocument3.AddPage(page)
                Next
                fn2 = fn & ".options.pdf"
                pdfDocument3.Save(fn2)
            Else
                fn2 = fn
            End If
            ' The default PDF viewer is launched only for temporary output, never when the caller
            ' supplied a file name.
            If Filenm = "" Then Process.Start(fn2)

        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Information, "Print report")
        End Try

    End Sub


    ''' <summary>
    ''' Fills the section with a title, a footer, an input table, a results and cross-section table
    ''' and, for limit state, a factors table. It reads fixed keys from _dictResultsPS; a missing
    ''' key throws, is caught below, and leaves the section only partly built.
    ''' </summary>
    Private Sub AddContent(ByVal asec As MigraDoc.DocumentObjectModel.Section)
        Dim ss, sTitle As String
        Dim tbl As MigraDoc.DocumentObjectModel.Tables.Table
        Dim açs, açs1 As String
        Dim row1 As MigraDoc.DocumentObjectModel.Tables.Row
        Dim cell1 As MigraDoc.DocumentObjectModel.Tables.Cell
        Dim bm As System.Drawing.Bitmap
        Try
            ss = ""
            With asec
                If _LScalc Then
                    sTitle = "Pole strength Report (Limit state method)"
                Else
                    sTitle = "Pole strength Report (Working stress method)"
                End If
                .AddParagraph(sTitle, "Title")

                Dim par As New MigraDoc.DocumentObjectModel.Paragraph
                par.AddText(Now.ToShortDateString & " " & Now.ToShortTimeString)
                par.AddTab()
                par.AddTab()
                par.AddText("Report by Poles 'n' Wires " & GetVers() & " #" &
                            PoleReport.Globals.LicenceFileValues.Item("serial"))

                ' MigraDoc adds images from a file path, so the embedded logo is first saved as a
                ' temporary PNG.
                bm = New System.Drawing.Bitmap(My.Resources.logo30mm600dpi)
                Dim sfname As String = System.IO.Path.GetTempFileName & ".png"
                bm.Save(sfname, System.Drawing.Imaging.ImageFormat.Png)
                bm.Dispose()
                Dim pic As MigraDoc.DocumentObjectModel.Shapes.Image = par.AddImage(sfname)
                pic.LockAspectRatio = True
                pic.Height = "15mm"
                .Footers.Primary.Add(par)

                ' Five columns: a label and value on the left, an empty spacer column at index 2,
                ' and a label and value on the right.
                tbl = .AddTable
                tbl.AddColumn("3cm")
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2))
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(4))
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(5))
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(3))
                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Pole ID")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_ID)
                cell1 = row1.Cells(3)
                cell1.AddParagraph("Species code")
                cell1 = row1.Cells(4)
                açs = _aSpec.Code
                cell1.AddParagraph(açs)
                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Length")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_len.ToString)
                cell1 = row1.Cells(3)
                cell1.AddParagraph("Species name")
                cell1 = row1.Cells(4)
                açs = _aSpec.Desc
                cell1.AddParagraph(açs)

                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Sunk")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_sink.ToString)

                ' Density, the tapers and an extra row for the mid taper are shown only for the
                ' limit-state method, which uses them.
                If _LScalc Then
                    cell1 = row1.Cells(3)
                    cell1.AddParagraph("Density")
                    cell1 = row1.Cells(4)
                    cell1.AddParagraph(_Density.ToString)
                End If

                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Height")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_ht)
                If _LScalc Then
                    cell1 = row1.Cells(3)
                    cell1.AddParagraph("Diameter taper")
                    cell1 = row1.Cells(4)
                    cell1.AddParagraph(_diamtaper.ToString)
                    row1 = tbl.AddRow
                    cell1 = row1.Cells(3)
                    cell1.AddParagraph("Mid length taper")
                    cell1 = row1.Cells(4)
                    cell1.AddParagraph(_midtaper.ToString)
                End If


                .AddParagraph("", "Title")

                Dim s As String
                s = System.IO.Path.GetTempFileName & ".png"
                ' sd1 holds section values (multiplied by 1000 back to input units) and sd2 holds
                ' their labels. Both are indexed 1 to 5 to match result rows 1 to 5, and index 0
                ' stays empty.
                Dim sd1(5), sd2(5) As String
                sd1 = {"", "", "", "", "", ""}
                sd2 = {"", "Ground diameter", "", "", "", ""}
                sd1(1) = (_gld * 1000).ToString

                ' Chooses the picture and which dimension labels to show. Code 5 and any unlisted
                ' code are drawn as rectangular, with Face replacing the Ground diameter label and
                ' Side added.
                If GroundSection = 1 Then '(round)
                    ss = ss & "Solid (round)"
                    bm = New System.Drawing.Bitmap(My.Resources.Solid)
                ElseIf GroundSection = 2 Then '(square two side decay)
                    ss = ss & "Centre decay"
                    bm = New System.Drawing.Bitmap(My.Resources.Central1)
                    sd1(2) = (_s1 * 1000).ToString
                    sd1(3) = (_s2 * 1000).ToString
                    sd2(2) = "Solid 1"
                    sd2(3) = "Solid 2"

                ElseIf GroundSection = 3 Then '(square one side decay)
                    ss = ss & "Single sided decay"
                    bm = New System.Drawing.Bitmap(My.Resources.OneSide)
                    sd1(2) = (_s1 * 1000).ToString
                    sd1(3) = (_d1 * 1000).ToString
                    sd2(2) = "Solid"
                    sd2(3) = "Decay"

                ElseIf GroundSection = 4 Then '(square two side decay)
                    ss = ss & "Double sided decay"
                    bm = New System.Drawing.Bitmap(My.Resources.TwoSide)
                    sd1(2) = (_s1 * 1000).ToString
                    sd1(4) = (_s2 * 1000).ToString
                    sd1(3) = (_d1 * 1000).ToString
                    sd1(5) = (_d2 * 1000).ToString
                    sd2(2) = "Solid 1"
                    sd2(3) = "Decay 1"
                    sd2(4) = "Solid 2"
                    sd2(5) = "Decay 2"
                Else '(rectangle solid)
                    ss = ss & "Solid (rectangular)"
                    bm = New System.Drawing.Bitmap(My.Resources.sq2)
                    sd1(2) = (_s1 * 1000).ToString
                    sd2(1) = "Face"
                    sd2(2) = "Side"
                End If
                bm.Save(s, System.Drawing.Imaging.ImageFormat.Png)
                bm.Dispose()

                ' Six columns: result labels, Wind, No Wind, a spacer, then the cross-section
                ' label and value. Six rows are added below, so rows 4 and 5 exist for Vertical
                ' strength in limit-state mode.
                tbl = .AddTable
                tbl.BottomPadding = MigraDoc.DocumentObjectModel.Unit.FromMillimeter(2)

                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(4))
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2))
                tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2))

                tbl.AddColumn("2cm")
                tbl.AddColumn("4cm")
                tbl.AddColumn("4cm")

                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("RESULTS")
                cell1.VerticalAlignment = MigraDoc.DocumentObjectModel.Tables.VerticalAlignment.Top
                cell1 = row1.Cells(4)
                cell1.AddParagraph("Cross section")
                cell1 = row1.Cells(5)
                cell1.AddParagraph(ss)
                Dim pic2 As MigraDoc.DocumentObjectModel.Shapes.Image = cell1.AddImage(s)
                pic2.LockAspectRatio = True
                pic2.Height = "8mm"
                row1 = tbl.AddRow
                cell1 = row1.Cells(0)

                cell1 = row1.Cells(1)
                cell1.AddParagraph("Wind Loading")
                cell1.Shading.Color = MigraDoc.DocumentObjectModel.Colors.PaleGreen
                cell1 = row1.Cells(2)
                cell1.AddParagraph("No Wind Loading")
                cell1.Shading.Color = MigraDoc.DocumentObjectModel.Colors.PaleGreen

                cell1 = row1.Cells(4)
                cell1.AddParagraph(sd2(1))
                cell1 = row1.Cells(5)
                cell1.AddParagraph(sd1(1))
                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Max tip capacity")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_dictResultsPS.Item("Wind Loading"))
                cell1 = row1.Cells(2)
                cell1.AddParagraph(_dictResultsPS.Item("No Wind Loading"))
                cell1 = row1.Cells(4)
                cell1.AddParagraph(sd2(2))
                cell1 = row1.Cells(5)
                cell1.AddParagraph(sd1(2))
                row1 = tbl.AddRow
                cell1 = row1.Cells(0)
                cell1.AddParagraph("Bending moment")
                cell1 = row1.Cells(1)
                cell1.AddParagraph(_dictResultsPS.Item("Wind Loading (Bending moment)"))
                cell1 = row1.Cells(2)
                cell1.AddParagraph(_dictResultsPS.Item("No Wind Loading (Bending moment)"))
                cell1 = row1.Cells(4)
                cell1.AddParagraph(sd2(3))
                cell1 = row1.Cells(5)
                cell1.AddParagraph(sd1(3))
                row1 = tbl.AddRow
                cell1 = row1.Cells(4)
                cell1.AddParagraph(sd2(4))
                cell1 = row1.Cells(5)
                cell1.AddParagraph(sd1(4))
                row1 = tbl.AddRow
                cell1 = row1.Cells(4)
                cell1.AddParagraph(sd2(5))
                cell1 = row1.Cells(5)
                cell1.AddParagraph(sd1(5))

                ' SetEdge takes a start column, start row, column count and row count. The first
                ' box frames columns 1 and 2 of rows 1 to 3; the second frames column 0 of rows 2
                ' and 3.
                tbl.SetEdge(1, 1, 2, 3, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))
                tbl.SetEdge(0, 2, 1, 2, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))

                If Not _LScalc Then
                    .AddParagraph("", "Title")
                Else
                    ' Reuses rows 4 and 5 of the results table to show Vertical strength beside
                    ' the section dimensions.
                    row1 = tbl.Rows(4)
                    cell1 = row1.Cells(0)
                    cell1.AddParagraph("")


                    row1 = tbl.Rows(5)
                    cell1 = row1.Cells(0)
                    cell1.AddParagraph("Vertical strength")
                    cell1 = row1.Cells(1)
                    cell1.AddParagraph(_dictResultsPS.Item("Vertical strength"))
                    tbl.SetEdge(0, 5, 2, 1, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))

                    .AddParagraph("", "Title")
                    .AddParagraph("Factors used in the calculation")

                    tbl = .AddTable
                    tbl.BottomPadding = MigraDoc.DocumentObjectModel.Unit.FromMillimeter(1)

                    tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(4))
                    tbl.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(2))

                    row1 = tbl.AddRow
                    row1.Shading.Color = MigraDoc.DocumentObjectModel.Colors.PaleGreen
                    cell1 = row1.Cells(0)
                    cell1.AddParagraph("Factor")
                    cell1 = row1.Cells(1)
                    cell1.AddParagraph("Value")

                    ' nArray and sArray are paired by index and must stay the same length. The
                    ' loop runs over nArray, so a shorter sArray throws.
                    Dim nArray() As Single = {_phi, _k1_LC1, _k1_LC2, _kd, _k22, _k21_bend, _k21_comp, _AddLoad, _Comp, _EffectLen}
                    Dim sArray() As String = {"Ø", "Duration 1", "Duration 2", "Degradation", "Immaturity", "Bending", "Shaved", "Additional load", "Compression", "Effective length"}
                    Dim i As Short
                    For i = 0 To nArray.Length - 1

                        row1 = tbl.AddRow
                        cell1 = row1.Cells(0)
                        cell1.AddParagraph(sArray(i))
                        cell1 = row1.Cells(1)
                        cell1.AddParagraph(nArray(i).ToString)
                    Next
                    row1 = tbl.AddRow
                    cell1 = row1.Cells(0)
                    cell1.AddParagraph("k12")
                    cell1 = row1.Cells(1)
                    cell1.AddParagraph(_k12.ToString("0.00"))
                    ' The box spans the header, the nArray rows and the k12 row, so 10 factors
                    ' give 12 rows. The blank row added next falls outside it.
                    tbl.SetEdge(0, 0, 2, nArray.Length + 2, MigraDoc.DocumentObjectModel.Tables.Edge.Box Or MigraDoc.DocumentObjectModel.Tables.Edge.Interior, MigraDoc.DocumentObjectModel.BorderStyle.Single, MigraDoc.DocumentObjectModel.Unit.FromMillimeter(0.1))

                    row1 = tbl.AddRow
                    cell1 = row1.Cells(0)
                    cell1.AddParagraph("")
                End If
                ' The unit legend follows the application-wide Metric setting, not anything
                ' computed here.
                If clsBririRex.Metric Then
                    açs1 = "Units:" & vbNewLine & "Pole lengths: m" & vbNewLine & "section dimensions: mm" & vbNewLine & "Strengths: kN or kN.m"
                Else
                    açs1 = "Units:" & vbNewLine & "Pole lengths: ft" & vbNewLine & "section dimensions: in" & vbNewLine & "Strengths: lb or ft.lb"
                End If

                .AddParagraph(açs1)
            End With


        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Information, "Print report; content")
        End Try
    End Sub


    ''' <summary>
    ''' Draws the whole of bm into a new bitmap with high-quality bicubic interpolation and disposes
    ''' bm, so a caller must not use bm afterwards.
    ''' </summary>
    Private Sub ResizeImage(bm As Drawing.Bitmap, ByVal newht As Single)
        'resize image
        Dim nht, nWd As Integer
        Dim bm1 As New Drawing.Bitmap(nht, nWd)
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bm1)
        g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(bm, New Drawing.Rectangle(0, 0, nht, nWd), New Drawing.Rectangle(0, 0, bm.Width, bm.Height), Drawing.GraphicsUnit.Pixel)
        g.Dispose()
        bm.Dispose()
        bm1.Save("", System.Drawing.Imaging.ImageFormat.Jpeg)
        bm1.Dispose()
    End Sub


End Class
