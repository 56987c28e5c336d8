''' <summary>
''' Degree-based sine and cosine; for example, Sin(30) uses π/6 radians and gives about 0.5.
''' </summary>
Module Trig
    Friend Function Sin(deg As Single) As Single
        Return Math.Sin(deg * Math.PI / 180)
    End Function
    Friend Function Cos(deg As Single) As Single
        Return Math.Cos(deg * Math.PI / 180)
    End Function
End Module
