Partial Class DrawSegments
    ''' <summary>
    ''' The sag of a span strung to a "set" tension: its temperature row holds the tension and its
    ''' weight the load.
    ''' </summary>
    Private Function GetSagForSetTension(VertDiff As Single, j As Short) As Single
        Return ApiModel.SagCalc(CSng(drTemps(j)("temp")), CSng(drTemps(j)("wt")), spLen, VertDiff)
    End Function
End Class
