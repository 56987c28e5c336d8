''' <summary>
''' Converts values between the metric units used internally and imperial display units, switched by
''' the Metric flag of the shared _themodel object. When metric is on, or when no model is set,
''' every function returns its input unchanged, except the two wind-pressure functions, which under
''' WU "ms" convert between pressure and speed instead. The functions with an optional Use flag also
''' pass the input through when it is False. Most results are rounded to three decimals.
''' </summary>
Module modConv
    ''' <summary>
    ''' Declared without a type, so it is Object and members such as Metric, WU and CondDB are bound
    ''' at run time; clsTensionObject reads it too.
    ''' </summary>
    Friend _themodel
    Friend ReadOnly Property _Metric As Boolean
        Get
            If Not IsNothing(_themodel) Then
                Return _themodel.Metric
            Else
                Return True

            End If
        End Get
    End Property

    ''' <summary>
    ''' Standard gravity, used to turn kilonewtons into kilograms-force before converting to pounds.
    ''' </summary>
    Friend Const _G_metric As Single = 9.80665

    Public Function Conv_mm22in2(what As Single) As Single
        If _Metric Then Return what
        ' Example: 100 mm² times 0.001550003 gives 0.155 in².
        Return Math.Round(what * 0.001550003, 3)
    End Function
    Public Function Conv_in22mm2(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 0.001550003, 3)
    End Function
    Public Function Conv_mm2in(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 25.4, 3)
    End Function
    Public Function Conv_in2mm(what As Single, Optional Use As Boolean = True) As Single
        If Not Use Then Return what
        If _Metric Then Return what
        Return Math.Round(what * 25.4, 3)
    End Function
    Public Function Conv_m2ft(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what * 3.28084, 3)
    End Function
    Public Function Conv_ft2m(what As Single, Optional Use As Boolean = True) As Single
        If Not Use Then Return what
        If _Metric Then Return what
        Return Math.Round(what / 3.28084, 3)
    End Function
    Public Function Conv_pa2psi(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what * 0.0001450326, 3)
    End Function
    Public Function Conv_psi2pa(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 0.1450326, 3)
    End Function
    Public Function Conv_kN2lbs(what As Single) As Single
        If _Metric Then Return what
        ' Example: 1 kN becomes 1000 / 9.80665 = 101.972 kgf, times 2.204623 = 224.809 lbs.
        Return Math.Round(what * 1000 / _G_metric * 2.204623, 3)
    End Function
    Public Function Conv_lbs2kN(what As Single, Optional Use As Boolean = True) As Single
        If Not Use Then Return what
        If _Metric Then Return what
        ' Rounded to five decimals rather than three, so small loads keep their precision after
        ' dividing by about 224.8.
        Return Math.Round(what / 2.204623 * _G_metric / 1000, 5)
    End Function
    Public Function Conv_C2F(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what * 9 / 5 + 32, 3)
    End Function
    Public Function Conv_F2C(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(5 / 9 * (what - 32), 3)
    End Function

    Public Function Conv_perC2perF(what As Single) As Single

        If _Metric Then Return what
        ' A coefficient per degree scales inversely with the degree size, so per °C times 5/9
        ' gives per °F; unlike most conversions here, the result is not rounded.
        Return what * 5 / 9
    End Function

    Public Function Conv_perF2perC(what As Single) As Single
        If _Metric Then Return what
        Return what * 9 / 5
    End Function
    Public Function Conv_ohmspkm2ohmspm(what As Single) As Single

        If _Metric Then Return what
        ' Example: 1 becomes 1 / 1000 / 0.0006213712 = 1.609.
        Return Math.Round(what / 1000 / 0.0006213712, 3)

    End Function
    Public Function Conv_ohmspm2ohmspkm(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what * 0.0006213712 * 1000, 3)

    End Function

    Public Function Conv_kgm2lbsf(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what * 0.67197, 3)

    End Function

    Public Function Conv_lbsf2kgm(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 0.67197, 3)

    End Function

    Public Function Conv_pa2lbsft2(what As Single) As Single
        If _Metric Then
            ' With metric units and WU "ms", the input is taken as a pressure and returned as a
            ' speed from q = 0.613·v²: 613 becomes √1000 = 31.623.
            If _themodel.WU = "ms" Then
                Return Math.Round(Math.Sqrt(what / 0.613), 3)
            Else
                Return what
            End If
        End If
        Return Math.Round(what * 0.02092, 3)
    End Function
    ''' <summary>
    ''' Converts pounds to kilograms
    ''' </summary>
    Public Function Conv_lb2kg(what As Single, Optional USe As Boolean = True) As Single
        If Not USe Then Return what
        If _Metric Then Return what
        Return Math.Round(what * 0.453592, 3)
    End Function

    Public Function Conv_kg2lb(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 0.453592, 3)
    End Function

    Public Function Conv_lbsft22pa(what As Single) As Single
        If _Metric Then
            If _themodel.WU = "ms" Then
                ' Inverse of Conv_pa2lbsft2 under WU "ms": a speed of 30 becomes 0.613 × 900 =
                ' 551.7.
                Return Math.Round(0.613 * what ^ 2, 3)
            Else
                Return what
            End If
        End If
        Return Math.Round(what / 0.02092, 3)
    End Function

    Public Function Conv_kgpm2lbsp1000(what As Single) As Single

        If _Metric Then Return what
        ' Per-metre to per-1000-feet in one step: 1 becomes 671.97.
        Return Math.Round(what * 0.67197 * 1000, 3)
    End Function
    Public Function Conv_lbsp10002kgpm(what As Single) As Single

        If _Metric Then Return what
        ' 671.97 is 0.67197 × 1000, so this undoes Conv_kgpm2lbsp1000.
        Return Math.Round(what / 671.9699999999999, 3)
    End Function

    Public Function Conv_lbspf2kgpm(what As Single) As Single
        If _Metric Then Return what
        Return Math.Round(what / 0.67197, 3)
    End Function
    Public Function Conv_Npm2lbpft(what As Single) As Single

        If _Metric Then Return what
        Return Math.Round(what * 0.06852, 3)
    End Function
    Public Function Conv_lbpft2Npm(what As Single) As Single

        If _Metric Then Return what
        Return Math.Round(what / 0.06852, 3)
    End Function
    Public Function Conv_lbpft32kgpm3(what As Single) As Single

        If _Metric Then Return what
        Return Math.Round(what * 16.01846, 3)
    End Function
End Module
