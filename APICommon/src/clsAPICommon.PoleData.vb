Partial Public Class clsAPICommon
#Region "Load pole data for nonlinear state change"
    'API end point for nonlinear state change loaded from aPICommon.vb routine above
    ''Load poledata for single pole nonlinear code runs in polesnwform and Standalone form
    Public Sub LoadUpPoleData(ByRef Pole1 As Structures.modStructures.PoleData, aPole As Structures.modStructures.PoleData)
        ' Copies aPole into Pole1 through the Conv_ functions with the metric flag True; Flex is
        ' first turned into the point of flexure. Exceptions are swallowed, so Pole1 can be left
        ' part-filled.
        Try
            Pole1.AveDiam = Conv_in2mm(aPole.AveDiam, True)
            Pole1.Flex = Conv_ft2m(GetPolePointOfFlex(aPole), True)
            Pole1.HtAG = Conv_ft2m(aPole.HtAG, True)
            Pole1.ID = aPole.ID
            Pole1.Length = Conv_ft2m(aPole.Length, True)
            Pole1.Orient = aPole.Orient
            Pole1.Round = aPole.Round
            Pole1.Sinking = Conv_ft2m(aPole.Sinking, True)
            Pole1.Type = aPole.Type
            Pole1.WidthFaceAve = Conv_in2mm(aPole.WidthFaceAve, True)
            Pole1.WidthSideAve = Conv_in2mm(aPole.WidthSideAve, True)
            Pole1.GndDiam = Conv_in2mm(aPole.GndDiam, True)
            Pole1._Class = aPole._Class
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses option "tiploads"/"pointflex", default 1. Mode 1 gives Flex × Sinking, and 3 returns
    ''' Flex. Mode 2 gives Sinking minus Flex percent of Length: Flex 10, Length 12 and Sinking 2
    ''' give 0.8. Any other value returns 0.
    ''' </summary>
    Private Function GetPolePointOfFlex(aPole As Structures.modStructures.PoleData) As Single
        Try
            'changed to just calc point of flex on entered flex value
            Select Case CShort(TheModel.GetPnWOpt("tiploads", "pointflex", 1))
                Case 1 'Field Measured
                    Return Math.Round(aPole.Flex * aPole.Sinking, 2)
                Case 2 ' pct of pole length above ground
                    Dim PtOfFlex As Single
                    PtOfFlex = aPole.Flex / 100 * aPole.Length
                    Return Math.Round(aPole.Sinking - PtOfFlex, 2)
                Case 3 ' Ok so just use it
                    Return aPole.Flex
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return aPole.Flex
        End Try
    End Function
#End Region

End Class
