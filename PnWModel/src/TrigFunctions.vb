''' <summary>
''' Degree-based sine and cosine: each converts degrees to radians, then narrows the Double result
''' to Single.
''' </summary>
Public Module TrigFunctions
    ''' <summary>
    ''' Degree wrapper, e.g. 30 gives 0.5.
    ''' </summary>
    Public Function Sind(deg As Single) As Single
        Return Math.Sin((deg * Math.PI) / 180.0)
    End Function

    Public Function Cosd(deg As Single) As Single
        ' For example, 90 gives a tiny nonzero value rather than exactly 0.
        Return Math.Cos((deg * Math.PI) / 180.0)
    End Function
End Module
