''' <summary>
''' Stay checks shared by the stays module and the tipload engine.
''' </summary>
Public Module PnWCommon2

    ''' <summary>
    ''' Two stays can hold a load only when the direction opposite the load (Dir180) lies on the
    ''' smaller arc between the two stay directions: e.g. Dir180 180 with stays at 150 and 210 is
    ''' valid, with stays at 100 and 150 it is not. Directions are compass bearings in degrees.
    ''' </summary>
    Public Function ValidAngles(ByVal Dir180 As Single, ByVal Dir1 As Single, ByVal Dir2 As Single) As Boolean
        Dim toStay1 As Single = APICommon.clsAPICommon.GetDiffEX(Dir180, Dir1)
        Dim toStay2 As Single = APICommon.clsAPICommon.GetDiffEX(Dir180, Dir2)
        Dim betweenStays As Single = APICommon.clsAPICommon.GetDiffEX(Dir1, Dir2)
        ' On the arc the two parts add up to the whole; off it they add up to more.
        Return Math.Abs(toStay1 + toStay2 - betweenStays) < 0.01
    End Function

End Module
