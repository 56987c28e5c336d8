Option Compare Text

Module modConv
	Public Function Conv_mm22in2(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.001550003, 3))
		End If
	End Function

	Public Function Conv_in22mm2(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.001550003, 3))
		End If
	End Function

	Public Function Conv_mm2in(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 25.4, 3))
		End If
	End Function

	Public Function Conv_in2mm(what As Single, Optional Use As Boolean = True) As Single
		If Use = False Then
			Return what
		Else
			If clsBririRex.Metric = True Then
				Return what
			Else
				Return CSng(Math.Round(what * 25.4, 3))
			End If

		End If
	End Function

	Public Function Conv_m2ft(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 3.28084, 3))
		End If
	End Function

	Public Function Conv_ft2m(what As Single, Optional Use As Boolean = True) As Single
		If Use = False Then
			Return what
		Else
			If clsBririRex.Metric = True Then
				Return what
			Else
				Return CSng(Math.Round(what / 3.28084, 3))
			End If
		End If
	End Function

	Public Function Conv_pa2psi(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.0001450326, 3))
		End If
	End Function

	Public Function Conv_psi2pa(what As Single) As Single
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.1450326, 3))
		End If
	End Function

	Public Function Conv_kN2lbs(what As Single) As Single
		'Converts Drag Values. kN ==> lbs (Rem 1 lb = 4.44822 N)
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 1000 / mAPICommon.G_Metric * 2.204623, 3))
		End If
	End Function

	Public Function Conv_lbs2kN(what As Single, Optional Use As Boolean = True) As Single
		'Converts Drag Values. lbs ==> kN (Rem 1 lb = 4.44822 N)
		If Use = False Then
			Return what
		Else
			If clsBririRex.Metric = True Then
				Return what
			Else
				Return CSng(Math.Round(what / 2.204623 * mAPICommon.G_Metric / 1000, 5))
			End If
		End If
	End Function

	Public Function Conv_C2F(what As Single) As Single
		'Conversion of Temperatures: °C ==> °F
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 9 / 5 + 32, 3))
		End If
	End Function

	Public Function Conv_F2C(what As Single) As Single
		'Conversion of Temperatures: °F ==> °C
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(5 / 9 * (what - 32), 3))
		End If
	End Function

	Public Function Conv_perC2perF(what As Single) As Single
		'Conversion of Temperature Gradient 1/C ==> 1/F
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return what * 5 / 9
		End If
	End Function

	Public Function Conv_perF2perC(what As Single) As Single
		'Conversion of Temperature Gradient 1/F ==> 1/C
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return what * 9 / 5
		End If
	End Function

	Public Function Conv_ohmspkm2ohmspm(what As Single) As Single
		'Converts Electrical Resistivity. Ohm/km ==> Ohm/m
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 1000 / 0.0006213712, 3))
		End If
	End Function

	Public Function Conv_ohmspm2ohmspkm(what As Single) As Single
		'Converts Electrical Resistivity. Ohm/m ==> Ohm/km
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.0006213712 * 1000, 3))
		End If
	End Function

	Public Function Conv_kgm2lbsf(what As Single) As Single
		'Converts Mass-moment of inertia. kgm2 ==> lbs-f
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.67197, 3))
		End If
	End Function

	Public Function Conv_lbsf2kgm(what As Single) As Single
		'Converts Mass-moment of inertia. lbs-f ==> kgm2
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.67197, 3))
		End If
	End Function

	Public Function Conv_pa2lbsft2(ByVal what As Single) As Single
		'Converts Presure. Pa ==> lbs-ft2
		'must consider the Water Mass and the Density
		Dim tmpObj As New clsBririRex
		If clsBririRex.Metric = True Then
			If tmpObj.WU = "ms" Then
				Return CSng(Math.Round(Math.Sqrt(what / 0.613), 3))
			Else
				Return what
			End If
		Else
			Return CSng(Math.Round(what * 0.02092, 3))
		End If
	End Function

	Public Function Conv_lb2kg(ByVal what As Single, Optional USe As Boolean = True) As Single
		'Converts Weight/Force/Mass. lb ==> kg
		If USe = False Then
			Return what
		Else
			If clsBririRex.Metric = True Then
				Return what
			Else
				Return CSng(Math.Round(what * 0.453592, 3))
			End If
		End If
	End Function

	Public Function Conv_kg2lb(ByVal what As Single) As Single
		'Converts Weight/Force/Mass. kg ==> lb
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.453592, 3))
		End If
	End Function

	Public Function Conv_lbsft22pa(ByVal what As Single) As Single
		'Converts Presure. lbs-ft2 ==> Pa
		'must consider the Water Mass and the Density
		Dim tmpObj As New clsBririRex
		If clsBririRex.Metric = True Then
			If tmpObj.WU = "m/s" Then
				Return CSng(Math.Round(0.613 * what ^ 2, 3))
			Else
				Return what
			End If
		Else
			Return CSng(Math.Round(what / 0.02092, 3))
		End If
	End Function

	Public Function Conv_kgpm2lbsp1000(ByVal what As Single) As Single
		'Convert a Mass Flow Rate. k * g / m^2  ==>  lb * h / 1000 * ft^2
		'must use the Weight Unit to figure the Factor
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.67197 * 1000, 3))
		End If
	End Function

	Public Function Conv_lbsp10002kgpm(ByVal what As Single) As Single
		'Convert a Mass Flow Rate. lb * h / 1000 * ft^2  ==>  k * g / m^2
		'must use the Weight Unit to figure the Factor
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 671.9699999999999, 3))
		End If
	End Function

	Public Function Conv_lbspf2kgpm(ByVal what As Single) As Single
		'Convert a Mass Flow U. lbs-f  ==>  k * g / m^2
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.67197, 3))
		End If
	End Function

	Public Function Conv_Npm2lbpft(ByVal what As Single) As Single
		'Convert a Tension per. Force per Length unit. N/m ==> lbf/ft
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 0.06852, 3))
		End If
	End Function

	Public Function Conv_lbpft2Npm(ByVal what As Single) As Single
		'Convert a Tension per. Force per Length unit. lbf/ft  ==>  N/m
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what / 0.06852, 3))
		End If
	End Function

	Public Function Conv_lbpft32kgpm3(ByVal what As Single) As Single
		'Converts lb/ft3  ==>  Kg/m3  = Density or U.W
		If clsBririRex.Metric = True Then
			Return what
		Else
			Return CSng(Math.Round(what * 16.01846, 3))
		End If
	End Function
End Module
