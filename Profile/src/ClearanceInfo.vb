''' <summary>
''' One record per line crossing, holding public fields and no logic.
''' </summary>
Friend Class ClearanceInfo

    'For line crossing situations...

    Public LPole, RPole As String
    Public Clearance, Temp As Single
    Public Seg As String
    Public Done As Boolean

End Class
