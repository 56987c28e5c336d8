Partial Public MustInherit Class DrawSegments
    ''' <summary>
    ''' Tension units "set" (from stress-strain): each temperature row holds the conductor's
    ''' tension in its temp column and its load per length in wt.
    ''' </summary>
    Private Function GetSagForSetTension(VertDiff As Single, j As Short) As Single
        Return apiModel.SagCalc(CSng(drTemps(j)("temp")), CSng(drTemps(j)("wt")), spLen, VertDiff)
    End Function
End Class
