Module modMod
    ''' <summary>
    ''' Returns difference between two directions, allowing for wrap 0 - 360 degrees
    ''' </summary>
    Friend Function mGetDiff(dir1 As Single, dir2 As Single) As Single
        ' Example: 350 and 10 differ by 340, which wraps to 20. The result stays within 0 to 180
        ' only if the inputs are at most 360 apart.
        Dim getdiff As Single = Math.Abs(dir1 - dir2)
        If getdiff > 180 Then getdiff = 360 - getdiff
        Return getdiff
    End Function
End Module
