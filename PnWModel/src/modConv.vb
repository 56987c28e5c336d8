Option Compare Text

''' <summary>
''' Converts engineering quantities between metric and imperial units. Nearly every converter reads
''' the shared clspnwmodel.Metric flag and returns its argument unchanged when it is True, so metric
''' mode is a pass-through. Overloads with a Forced or forced parameter skip that check and always
''' convert, whatever value the flag holds. An optional Use argument set to False returns the input
''' before Metric is read. Most results go through Math.Round to three places; the per-degree pair
''' and the wind-speed helpers are not rounded. The pressure converters also consult WindUnits on a
''' new clspnwmodel instance, so in metric mode they can switch between pressure and wind speed.
''' </summary>
Module modConv 'will hold all of the different conversion functions
    Public Function Conv_mm22in2(what As Single) As Single
        'convert square mm to square inches
        Try
            If clspnwmodel.Metric Then
                ' Only this converter traps errors; after the message box it returns 0, the
                ' default for Single.
                Conv_mm22in2 = what
            Else
                Conv_mm22in2 = Math.Round(what * 0.001550003,
                                          3)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Forced is never read, so even False converts; 1000 mm² gives 1.55.
    ''' </summary>
    Friend Function Conv_mm22in2(what As Single, Forced As Boolean) As Single
        'convert square mm to square inches
        Conv_mm22in2 = Math.Round(what * 0.001550003,
                                  3)
    End Function
    Public Function Conv_in22mm2(what As Single) As Single
        'convert square inches to square mm
        If clspnwmodel.Metric Then
            Conv_in22mm2 = what
        Else
            ' Inverse of Conv_mm22in2, dividing by the same factor: 1.55 gives 1000.
            Conv_in22mm2 = Math.Round(what / 0.001550003,
                                      3)
        End If
    End Function
    Public Function Conv_mm2in(what As Single) As Single
        'convert mm to inches
        If clspnwmodel.Metric Then
            Conv_mm2in = what
        Else
            ' 100 mm gives 3.937.
            Conv_mm2in = Math.Round(what / 25.4,
                                    3)
        End If
    End Function
    Public Function Conv_mm2in(what As Single,
                                      Forced As Boolean) As Single
        'convert mm to inches
        Conv_mm2in = Math.Round(what / 25.4,
                                3)

    End Function

    Public Function Conv_in2mm(what As Single, Optional Use As Boolean = True) As Single
        'convert inches to mm
        If Not Use Then Return what
        If clspnwmodel.Metric Then
            Conv_in2mm = what
        Else

            ' 2 in gives 50.8.
            Conv_in2mm = Math.Round(what * 25.4,
                                    3)
        End If
    End Function
    Public Function Conv_m2ft(what As Single) As Single
        'convert meters to feet
        If clspnwmodel.Metric Then
            Conv_m2ft = what
        Else
            ' 10 m gives 32.808 after rounding.
            Conv_m2ft = Math.Round(what * 3.28084,
                                   3)
        End If
    End Function
    Public Function Conv_ft2m(what As Single, Optional Use As Boolean = True) As Single
        'convert feet to meters
        If Not Use Then Return what
        If clspnwmodel.Metric Then
            Conv_ft2m = what
        Else
            Conv_ft2m = Math.Round(what / 3.28084,
                                   3)
        End If
    End Function

    Public Function Conv_pa2psi(what As Single) As Single
        'convert Pascals to psi
        If clspnwmodel.Metric Then
            Conv_pa2psi = what
        Else
            ' 1000 Pa gives 145.033 after rounding.
            Conv_pa2psi = Math.Round(what * 0.1450326,
                                     3)
        End If
    End Function
    Public Function Conv_pa2psi(what As Single,
                                forced As Boolean) As Single
        'convert Pascals to psi
        Conv_pa2psi = Math.Round(what * 0.1450326,
                                 3)
    End Function
    Public Function Conv_psi2pa(what As Single) As Single
        'convert psi to Pascals
        If clspnwmodel.Metric Then
            Conv_psi2pa = what
        Else
            Conv_psi2pa = Math.Round(what / 0.1450326,
                                     3)
        End If
    End Function
    Public Function Conv_kN2lbs(what As Single) As Single
        'convert force to lbs
        If clspnwmodel.Metric Then
            Conv_kN2lbs = what
        Else
            ' Scales kN to N, divides by mAPICommon.G_Metric and multiplies by 2.204623.
            ' mAPICommon must already be assigned, or this line throws.
            Conv_kN2lbs = Math.Round((what * 1000) / modCommonAPI_model.mAPICommon.G_Metric * 2.204623,
                                     3)
        End If

    End Function
    Public Function Conv_kN2lbs(what As Single,
                               forced As Boolean) As Single
        'convert force to lbs
        Conv_kN2lbs = Math.Round((what * 1000) / modCommonAPI_model.mAPICommon.G_Metric * 2.204623,
        3)

    End Function

    Public Function Conv_lbs2kN(what As Single, Optional Use As Boolean = True) As Single
        'convert lbs to force
        If Not Use Then Return what
        If clspnwmodel.Metric Then
            Conv_lbs2kN = what
        Else
            ' Reverses Conv_kN2lbs but rounds to five places rather than three.
            Conv_lbs2kN = Math.Round(what / 2.204623 * modCommonAPI_model.mAPICommon.G_Metric / 1000,
                                     5)
        End If
    End Function

    Public Function Conv_C2F(what As Single) As Single
        'convert celsius to fahrenheit
        If clspnwmodel.Metric Then
            Conv_C2F = what
        Else
            ' 20 °C gives 68.
            Conv_C2F = Math.Round(what * 9 / 5 + 32,
                                  3)

        End If
    End Function
    Public Function Conv_F2C(what As Single) As Single
        'convert fahrenheit to Celsius
        If clspnwmodel.Metric Then Conv_F2C = what Else Conv_F2C = Math.Round(5 / 9 * (what - 32),
                                                                               3)
    End Function

    Friend Function Conv_perC2perF(what As Single) As Single
        'convert perc to perf
        If clspnwmodel.Metric Then Conv_perC2perF = what Else Conv_perC2perF = what * 5 / 9

    End Function
    Friend Function Conv_perC2perF(what As Single, Forced As Boolean) As Single
        'convert perc to perf
        Conv_perC2perF = what * 5 / 9
    End Function


    Public Function Conv_perF2perC(what As Single) As Single
        'convert perF to perC
        If clspnwmodel.Metric Then Conv_perF2perC = what Else Conv_perF2perC = what * 9 / 5
    End Function

    Public Function Conv_ohmspkm2ohmspm(what As Single) As Single
        'convert ohms/km to ohms /meter
        If clspnwmodel.Metric Then Conv_ohmspkm2ohmspm = what Else Conv_ohmspkm2ohmspm = Math.Round(what / 1000 / 0.0006213712,
                                                                                                     3)

    End Function
    Public Function Conv_ohmspm2ohmspkm(what As Single) As Single
        'convert ohms/meter to ohms/km
        If clspnwmodel.Metric Then Conv_ohmspm2ohmspkm = what Else Conv_ohmspm2ohmspkm = Math.Round(what * 0.0006213712 * 1000,
                                                                                                     3)

    End Function
    Public Function Conv_kgm2lbsf(what As Single) As Single
        'convert force to lbsforce from kgs
        If clspnwmodel.Metric Then Conv_kgm2lbsf = what Else Conv_kgm2lbsf = Math.Round(what * 0.67197,
                                                                                         3)
    End Function
    Public Function Conv_lbsf2kgm(what As Single) As Single
        'convert force to kgs from lbsforce 
        If clspnwmodel.Metric Then Conv_lbsf2kgm = what Else Conv_lbsf2kgm = Math.Round(what / 0.67197,
                                                                                         3)
    End Function
    Public Function Conv_pa2lbsft2(what As Single) As Single
        'convert pressure;  Pa2psf
        Dim api As New pnwmodel.clspnwmodel

        If clspnwmodel.Metric Then
            ' WindUnits comes from a fresh clspnwmodel instance on every call. With "ms", the
            ' pressure is turned into a speed through Conv_Pa2mps: 61.3 gives 10.
            If api.WindUnits = "ms" Then
                Conv_pa2lbsft2 = Math.Round(Conv_Pa2mps(what),
                                                  3)
            Else
                Conv_pa2lbsft2 = what
            End If


            Exit Function
        End If
        ' Imperial mode: 1000 gives 20.92.
        Conv_pa2lbsft2 = Math.Round(what * 0.02092,
                                    3)
    End Function
    Friend Function Conv_mps2Pa(What As Single) As Single
        ' Ignores Metric and does not round; 10 gives 61.3.
        Conv_mps2Pa = 0.613 * What ^ 2
    End Function

    Friend Function Conv_Pa2mps(What As Single) As Single
        ' Inverse of Conv_mps2Pa; a negative pressure makes Math.Sqrt return NaN.
        Conv_Pa2mps = Math.Sqrt(What / 0.613)
    End Function
    Public Function Conv_lb2kg(what As Single,
                               Optional USe As Boolean = True) As Single
        'convert lbs to kgs
        If Not USe Then Return what
        If clspnwmodel.Metric Then
            Conv_lb2kg = what
        Else
            ' 10 lb gives 4.536.
            Conv_lb2kg = Math.Round(what * 0.453592,
                                    3)
        End If

    End Function
    Public Function Conv_kg2lb(what As Single) As Single
        'convert  kgs to lbs
        If clspnwmodel.Metric Then
            Conv_kg2lb = what
        Else
            Conv_kg2lb = Math.Round(what / 0.453592,
                                    3)
        End If
    End Function
    Public Function Conv_lbsft22pa(what As Single) As Single
        'convert pressure;  psf2Pa
        Dim api As New pnwmodel.clspnwmodel

        If clspnwmodel.Metric Then
            If api.WindUnits = "ms" Then
                ' With "ms", the input is treated as a speed, using the same formula as
                ' Conv_mps2Pa but rounded: 10 gives 61.3.
                Conv_lbsft22pa = Math.Round(0.613 * what ^ 2,
                                            3)
            Else
                Conv_lbsft22pa = what
            End If


            Exit Function
        End If
        ' 20.92 gives 1000, reversing Conv_pa2lbsft2.
        Conv_lbsft22pa = Math.Round(what / 0.02092,
                                    3)
    End Function
    Public Function Conv_kgpm2lbsp1000(what As Single) As Single
        'convert from kg/m to lbs per 1000
        If clspnwmodel.Metric Then
            Conv_kgpm2lbsp1000 = what
            Exit Function
        End If
        ' 1 kg/m gives 671.97.
        Conv_kgpm2lbsp1000 = Math.Round(what * 0.67197 * 1000,
                                         3)
    End Function
    Public Function Conv_kgpm2lbsp1000(what As Single,
                                       Forced As Boolean) As Single
        'convert from kg/m to lbs per 1000
        Conv_kgpm2lbsp1000 = Math.Round(what * 0.67197 * 1000,
                                         3)
    End Function
    Public Function Conv_lbsp10002kgpm(what As Single) As Single
        'convert from lbs per 1000 to kg/m
        If clspnwmodel.Metric Then
            Conv_lbsp10002kgpm = what
            Exit Function
        End If
        ' 671.97 equals 0.67197 × 1000, so this undoes Conv_kgpm2lbsp1000: 671.97 gives 1.
        Conv_lbsp10002kgpm = Math.Round(what / 671.97,
                                         3)
    End Function

    Public Function Conv_lbspf2kgpm(what As Single) As Single
        'convert from lbs per ft to kgs per metre
        If clspnwmodel.Metric Then
            Conv_lbspf2kgpm = what
            Exit Function
        End If
        ' Uses the same divisor as Conv_lbsf2kgm, so both give identical results for the same
        ' input.
        Conv_lbspf2kgpm = Math.Round(what / 0.67197,
                                     3)
    End Function
    Public Function Conv_Npm2lbpft(what As Single) As Single
        'convert from N/m to lbs per ft
        If clspnwmodel.Metric Then
            Conv_Npm2lbpft = what
            Exit Function
        End If
        ' 100 N/m gives 6.852.
        Conv_Npm2lbpft = Math.Round(what * 0.06852,
                                    3)
    End Function
    Public Function Conv_lbpft2Npm(what As Single) As Single
        'convert from lbs per ft to N/m
        If clspnwmodel.Metric Then
            Conv_lbpft2Npm = what
            Exit Function
        End If
        ' 6.852 gives 100.
        Conv_lbpft2Npm = Math.Round(what / 0.06852,
                                    3)
    End Function
    Public Function Conv_lbpft32kgpm3(what As Single) As Single
        'convert from lb/pft3 to kg/m3
        If clspnwmodel.Metric Then
            Conv_lbpft32kgpm3 = what
            Exit Function
        End If
        ' 1 gives 16.018 after rounding; unlike most converters, there is no reverse function
        ' here.
        Conv_lbpft32kgpm3 = Math.Round(what * 16.01846,
                                       3)
    End Function

End Module
