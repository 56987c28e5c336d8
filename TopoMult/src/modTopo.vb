' Returns the topographic multiplier for a wind direction by mapping the direction to one of eight
' 45-degree sectors and reading that sector's stored factor; it returns 1 when there is no
' direction, when the wind-only option is on and HasAloading is True, or when anything throws.
Option Compare Text
Public Module modTopo
    Public Function TopographicMult(ByVal CurrentWindDirection As Single?, ByVal HasAloading As Boolean) As Single
        Try
            If CurrentWindDirection Is Nothing = False Then
                Dim windOnlySetting As Boolean
                ' A stored or default 2 turns wind-only on; any other value, such as the 1 the
                ' dialog saves, leaves it off.
                If PnWModel.clspnwmodel.GetPnWOpt("topomult", "windonly", 2) = 2 Then
                    windOnlySetting = True
                Else
                    windOnlySetting = False
                End If
                If (windOnlySetting = False) OrElse (windOnlySetting And (HasAloading = False)) Then
                    ' Offsets half a sector so sector 1 centres on north. Example: 90 gives 112.5,
                    ' rounded to 112, then 112 \ 45 = 2, sector 3; 350 gives 9, wrapped to 1.
                    Dim dirsect As Int16 = (CurrentWindDirection + 22.5) \ 45 + 1
                    If dirsect > 8 Then dirsect = dirsect - 8
                    ' Keys are the sector numbers "1" to "8"; an unset sector falls back to 1.
                    Dim ltopomult As Single = PnWModel.clspnwmodel.GetPnWOpt("topomult", dirsect.ToString, 1.0!)
                    Return ltopomult
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return 1.0!
        End Try
    End Function
End Module
