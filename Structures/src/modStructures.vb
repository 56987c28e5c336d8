''' <summary>
''' The value types the model, the loaders and the windows share: conductors, pole types, poles,
''' species, plant, stays and constructions, in the units the loaders give them.
''' </summary>
Public Module modStructures

    ''' <summary>A conductor: CSA mm², ExpCoeff /°C, ModElast GPa, Mass kg/m, Diam mm, CBL kN.</summary>
    Public Structure CondParameters
        Dim Code As String
        Dim Name1 As String
        Dim Name2 As String
        Dim Insulation As String
        Dim Material As String
        Dim SetName As String
        Dim CSA As Single
        Dim ExpCoeff As Single
        Dim ModElast As Single
        Dim Mass As Single
        Dim InitMass As Single
        Dim Diam As Single
        Dim InitDiam As Single
        Dim CBL As Single
        Dim NumStrands As Short
        Dim StrandDiam As Single
        Dim Drag As Single
        Dim TempCoeff As Single
        Dim Resistance As Single
        Dim Staywire As Boolean
        Dim Bundled As Boolean
    End Structure

    ''' <summary>A pole type of table structures1: lengths in m, diameters in mm, limits in kN.</summary>
    Public Structure StructParameters
        Dim code As String
        Dim setName As String
        Dim defLength As Single
        Dim defSunk1 As Single
        Dim defHeight As Single
        Dim weightTotal As Single
        Dim limitnowind As Single
        Dim limitwind1 As Single
        Dim limitwind2 As Single
        Dim limitultimate As Single
        Dim limitTrans As Single
        Dim limitdownult As Single
        Dim geometry As Boolean
        Dim diamAvLong As Single
        Dim diamAvTrans As Single
        Dim diamButtLong As Single
        Dim diamButtTrans As Single
        Dim diamTipLong As Single
        Dim diamTipTrans As Single
        Dim diamGLLong As Single
        Dim diamGLTrans As Single
        Dim StrengthGroup As Short
        Dim AddedFromTemp As Boolean
    End Structure

    ''' <summary>A pole as placed; TipHt is the height above ground.</summary>
    Public Structure PoleData
        Dim ID As String
        Dim HtAG As Single
        ReadOnly Property TipHt As Single
            Get
                Return HtAG
            End Get
        End Property
        Dim Length As Single
        Dim Sinking As Single
        Dim AveDiam As Single
        Dim Type As String
        Dim Orient As Single
        Dim WidthSideAve As Single
        Dim WidthFaceAve As Single
        Dim Round As Boolean
        Dim Flex As Single
        Dim _Class As String
        Dim GndDiam As Single

        ReadOnly Property LeverArm() As Single
            Get
                If StandardToUseLocal = 4 Then
                    Return Math.Round(HtAG + Flex - 0.3, 2)
                End If
                Return Math.Round(HtAG + Flex, 2)
            End Get
        End Property

        Function PoleDiamAtHt(Ht As Single) As Single
            Try
                Dim answer As Single
                Select Case Type
                    Case "", "User defined"
                        answer = If(MetricLocal, AveDiam / 1000, AveDiam / 12)
                    Case Else
                        Dim p = StructuresDB(Type)
                        Dim ps As StructParameters = If(p Is Nothing, New StructParameters, p)
                        answer = ps.diamButtLong / 1000 - (((ps.diamButtLong - ps.diamTipLong) / 1000) * (Ht / TipHt))
                End Select
                Return Math.Round(answer, 3)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Diameter @ ht")
                Return Nothing
            End Try
        End Function
    End Structure

    ''' <summary>Pole-mounted plant of table polemountedplant.</summary>
    Public Structure aPlant
        Dim code As String
        Dim setName As String
        Dim calcType As String
        Dim weight As Single
        Dim attachHt As Single
        Dim Offset As Single
        Dim orientation As Single
        Dim areaFace As Single
        Dim areaSide As Single
        Dim force As Single
        Dim force1 As Single
        Dim nwforce As Single
        Dim dforce As Single
    End Structure

    ''' <summary>A timber species or strength group of table poles.</summary>
    Public Structure aSpecies
        Dim Code As String
        Dim Desc As String
        Dim MOR As Single
        Dim MSF_no_wind As Single
        Dim MSF_wind As Single
        Dim fb As Single
        Dim fc As Single
        Dim gammat As Single
        Dim rhoc As Single
        Dim fs As Single
        Dim midtaper As Single
        Dim diamtaper As Single
        Dim Softwood As Boolean
        Dim StrengthGroup As Short
        Dim ModElast As Single
    End Structure

    ''' <summary>A stay on the pole: direction and angle to ground in degrees, attachment height.</summary>
    Public Structure aStay
        Dim Direction As Single
        Dim AngletoGnd As Single
        Dim AttHt As Single
        Dim StayModelCode As String
    End Structure

    ''' <summary>A stay type of table stays; strength in kN.</summary>
    Public Structure aStayItemFromDB
        Dim code As String
        Dim strength As Single
        Dim desc As String
        Dim setName As String
        Dim WireCode As String
    End Structure

    ''' <summary>A single stay standing in for two stays that act as one.</summary>
    Public Structure PseudoStay
        Dim Used As Boolean
        Dim Direction As Single
        Dim Stay As aStay
    End Structure

    ''' <summary>A construction of table Constructions; attachHt and attachOutreach are ";" lists.</summary>
    Public Structure aConstr
        Dim code As String
        Dim description As String
        Dim setName As String
        Dim filename As String
        Dim attachHt As String
        Dim attachOutreach As String
        Dim numAttachPts As Short
        Dim refDefault As Single
        Dim refDBT As Single
        Dim refDBSCct As Single
        Dim refDNomHt As Single
        Dim nomVoltLL As Single
        Dim nomVoltLG As Single
        Dim weight As Single
        Dim Favourite As Boolean
    End Structure

    Public Structure XY
        Dim X As Double
        Dim Y As Double
    End Structure

    Public Structure XYs
        Dim X As Single
        Dim Y As Single
    End Structure

End Module
