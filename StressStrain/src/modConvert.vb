''' <summary>
''' Converts single measurements between metric and imperial units by multiplying or dividing by a
''' fixed factor, then rounding with Math.Round in all but one function. Paired functions such as
''' Conv_in2mm and Conv_mm2in use the same factor in opposite directions. A round trip therefore
''' returns the input only up to that rounding.
''' </summary>
Public Module modConvert

    Friend Function Conv_mm22in2(what As Single, Forced As Boolean) As Single

        Conv_mm22in2 = Math.Round(what * 0.001550003, 2)

    End Function

    Friend Function Conv_in22mm2(what As Single) As Single

        Conv_in22mm2 = Math.Round(what / 0.001550003, 2)

    End Function

    Public Function Conv_mm2in(what As Single, Forced As Boolean) As Single

        Conv_mm2in = Math.Round(what / 25.4, 2)

    End Function

    Friend Function Conv_in2mm(what As Single) As Single

        Conv_in2mm = Math.Round(what * 25.4, 2)

    End Function

    Friend Function Conv_ft2m(what As Single) As Single

        Conv_ft2m = Math.Round(what * 0.3048, 2)

    End Function

    Public Function Conv_m2ft(what As Single) As Single

        Conv_m2ft = Math.Round(what / 0.3048, 2)

    End Function

    Public Function Conv_kgm32lbft3(what As Single) As Single

        Conv_kgm32lbft3 = Math.Round(what * 0.06243, 2)

    End Function

    Friend Function Conv_kN2lbs(what As Single, forced As Boolean) As Single

        ' Dividing by 9.80665 turns kN into kilograms-force, and 2.204623 then scales to pounds,
        ' so 1 gives 101.97 × 2.204623 ≈ 224.81.
        Conv_kN2lbs = Math.Round(what * 1000 / 9.80665 * 2.204623, 2)

    End Function

    Friend Function Conv_lbs2kN(what As Single) As Single

        ' Rounding to two decimals drops small inputs entirely: 1 gives 0.00445, which rounds to
        ' 0.
        Conv_lbs2kN = Math.Round(what / 1000 * 9.80665 / 2.204623, 2)

    End Function

    Friend Function Conv_kgpm2lbsp1000(what As Single, Forced As Boolean) As Single

        ' Scales by 0.67197 and again by 1000, so 1 gives 671.97.
        Conv_kgpm2lbsp1000 = Math.Round(what * 0.67197 * 1000.0, 2)

    End Function

    Friend Function Conv_lbsp10002kgpm(what As Single) As Single

        Conv_lbsp10002kgpm = Math.Round(what / 0.67197 / 1000.0, 2)

    End Function

    Friend Function Conv_pa2psi(what As Single, forced As Boolean) As Single

        Conv_pa2psi = Math.Round(what * 0.1450326, 2)

    End Function

    Friend Function Conv_psi2pa(what As Single) As Single

        Conv_psi2pa = Math.Round(what / 0.1450326, 2)

    End Function


    Friend Function Conv_perC2perF(what As Single, Forced As Boolean) As Single

        ' Unlike the other conversions, this result is not rounded; 1.8 gives 1.0.
        Conv_perC2perF = what * 5 / 9

    End Function

    Public Function Conv_F2C(what As Single) As Single

        ' Keeps three decimals instead of two; 212 gives 180 × 5/9 = 100.000.
        Conv_F2C = Math.Round(((what - 32) * 5 / 9), 3)

    End Function

    Public Function Conv_C2F(what As Single) As Single

        Conv_C2F = Math.Round(what * 9 / 5 + 32, 3)

    End Function

    Friend Function Conv_lbsft22pa(what As Single) As Single

        ' Rounds to one decimal place.
        Conv_lbsft22pa = Math.Round(what / 0.02092, 1)

    End Function


    Friend Function Conv_pa2lbsft2(what As Single) As Single

        Conv_pa2lbsft2 = Math.Round(what * 0.02092, 1)

    End Function

    Friend Function Conv_lb2kg(what As Single) As Single

        Conv_lb2kg = Math.Round(what * 0.4536, 2)

    End Function

    Public Function Conv_kgm2lbft(what As Single) As Single

        Conv_kgm2lbft = Math.Round(what / 1.48816, 2)

    End Function

End Module
