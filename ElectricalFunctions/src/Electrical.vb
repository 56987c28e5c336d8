Imports ElectricalFunctions.ElectricalStructures
Imports System.Reflection
Imports Structures


Public Module Electrical
    ''' <summary>
    ''' Returns the AC resistance and the parsed strands; on any error it shows a message and
    ''' returns 0 instead of throwing.
    ''' </summary>
    Public Function ConvertDCresistanceToACresistance(ByVal DesignTemp As Single, ByVal acond As modStructures.CondParameters, ByVal Frequency As Single) As (ACresistance As Single, ACSRParm As ACSRCond)
        Dim parm As ACSRCond
        Try

            ' Linear correction from 20 degrees, e.g. 0.1 at coefficient 0.004 and 75 degrees
            ' gives 0.1 * 1.22 = 0.122.
            Dim DCresistance_Temp As Single = acond.Resistance * (1 + acond.TempCoeff * (DesignTemp - 20))
            Dim p As Single
            Dim Xm As Single                'relative skin effect
            Dim Ym As Single                'relative proximity effect
            Dim ACResistance As Single
            Dim TotalStrands As Short
            Dim CoreDia As Single

            ' Otherwise parm stays all zero, so TotalStrands and CoreDia are 0 and p uses the full
            ' diameter.
            If acond.Diam > 0 AndAlso acond.Material.Contains("ACSR") Then

                'updates for strand structure
                parm = GetACSRStrands(acond.Name2)
                TotalStrands = parm.OuterStrands + parm.CoreStrands


                'estimates for radius of imaginary center strand based on strand bundle 
                'take average so that change at 7 core is smooth and filled
                Select Case parm.CoreStrands
                    Case 1
                        CoreDia = parm.CoreDiam
                    Case 7
                        ' Three strands span the bundle, e.g. 7 strands of 2.5 give 7.5; 19
                        ' strands span five. Core counts 2, 5, 6 leave CoreDia at 0.
                        CoreDia = parm.CoreDiam * 3
                    Case 19
                        CoreDia = parm.CoreDiam * 5
                    Case 4
                        CoreDia = parm.CoreDiam * 2
                    Case 3
                        CoreDia = parm.CoreDiam * 1.6
                    Case 2
                    Case 5
                    Case 6
                End Select


            Else
                'conductor is not represented by flat annular modeling
            End If


            'Pull in variables
            Dim DeCp As Single = acond.Diam

            'perform calcs...
            '###################################################################################
            '    This was from trial and error.  See calc 2006175, tab formated, page 2.2
            '###################################################################################
            If DCresistance_Temp <> 0 Then
                ' With CoreDia 0 this reduces to 0.01 * sqrt(8 * pi * Frequency /
                ' DCresistance_Temp).
                p = 0.01 * (DeCp + 2 * CoreDia) / (DeCp + CoreDia) * (8 * Math.PI * Frequency * (DeCp - CoreDia) / (DCresistance_Temp * (DeCp + CoreDia))) ^ 0.5

                ' At p = 0 the factor is 0.99609, slightly under 1.
                Xm = 0.99609 + 0.018578 * p - 0.030263 * p ^ 2 + 0.020735 * p ^ 3       'for first layer (6 or 7 strands)

                ' For example, 26 outer plus 7 core gives 33 strands and applies the second-layer
                ' factor.
                If TotalStrands > 30 And acond.Material.Contains("ACSR") Then
                    'for ACSR Bipolar with wide strand gap, 2nd layer is capturing close proximity effects
                    Ym = 0.99947 + 0.028895 * p - 0.0059348 * p ^ 2 + 0.00042258 * p ^ 3     'for second layer

                    ACResistance = Xm * Ym * DCresistance_Temp
                Else
                    ACResistance = Xm * DCresistance_Temp
                End If


            Else
                ' A zero DC resistance would divide by zero in p, so 0 is returned.
                ACResistance = 0
            End If


            Return (ACResistance, parm)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
            Return (0, parm)
        End Try

    End Function

    Public Function GetACSRStrands(ByVal Name2 As String) As ACSRCond
        Try
            Dim AllParts() As String
            Dim parts() As String
            Dim newparts() As String
            Dim lastpart As String
            Dim parm As ACSRCond

            'This returns the outer and core strans and diameters based on the conductor name.
            'in order to properly calculate the core diameter based on the output of the tables


            If Name2.Contains("+") Then
                'this is an alternating conductor with larger ACSR with smaller ACSR at the bottom
                AllParts = Name2.Split("+")
                ' For "54/3.5+7/2.8 x" the outer is 54 of 3.5 and the core is 7 of 2.8; text after
                ' a space is dropped.
                parts = AllParts(1).Split("/")                      'get core 
                parm.CoreStrands = CShort(parts(0))
                If parts(1).Contains(" ") Then
                    newparts = parts(1).Split(" ")              'core diam
                    lastpart = newparts(0)
                Else
                    lastpart = parts(1)
                End If
                parm.CoreDiam = CSng(lastpart)
                parts = AllParts(0).Split("/")                      'get outer 
                parm.OuterStrands = CShort(parts(0))
                parm.OuterDiam = CSng(parts(1))

            ElseIf CountCharacter(Name2, "/") = 2 Then

                ' For "26/7/2.5" this gives 26 outer strands, 7 core strands and a diameter of
                ' 2.5.
                parts = Name2.Split("/")

                parm.CoreStrands = CShort(parts(1))
                If parts(2).Contains(" ") Then
                    newparts = parts(2).Split(" ")              'get core diam
                    lastpart = newparts(0)
                Else
                    lastpart = parts(2)                        'get core diam
                End If
                parm.CoreDiam = CSng(lastpart)

                parm.OuterStrands = CShort(parts(0))
                parm.OuterDiam = CSng(lastpart)

            Else
                'conductor is not represented by flat annular modeling
                Return Nothing
            End If

            ' A name with neither "+" nor exactly two "/" returns an all-zero structure.
            Return parm
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try

    End Function

    Private Function CountCharacter(ByVal value As String, ByVal ch As Char) As Short
        Return value.Count(Function(c As Char) c = ch)
    End Function
End Module
