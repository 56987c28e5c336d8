Module modStays
    ''' <summary>
    ''' Convert has angle to radians. Angle A is the ange from the vertical.
    ''' </summary>
    ''' <param name="StayDir">The direction the stay elevation line is viewed from (from North).</param>
    ''' <param name="AttHt">The attahcment height in metres.</param>
    ''' <param name="AngleG">The angle of the stay from the horizontal in degrees.</param>
    ''' <param name="Dir180">The direction from hanging point to pole base. (In 2D , along axis so +/- 180deg.)</param>
    ''' <returns>Tuple of Alpha and Beta values in degrees.</returns>
    Friend Function GetAlphaBeta_deg(StayDir As Single, AttHt As Single, AngleG As Single, Dir180 As Single) As (Single, Single)
        ' If GetAlphaBeta catches an error it returns (0, 0), so this also gives (0, 0).
        Dim ReturnAngsRad = GetAlphaBeta(StayDir, AttHt, AngleG, Dir180)
        GetAlphaBeta_deg = (ReturnAngsRad.Item1 / Math.PI * 180, ReturnAngsRad.Item2 / Math.PI * 180)
    End Function

    ''' <summary>
    ''' Return the ANgle a and Angle b cefficientas clacualted from tan(a)=cos(b)tan(c). Angle a is the pitch from the horizontal plane
    ''' and angle c is the angle between the vertical plane of "the return bracket" and the vertical plane containing the asymetric (unique) stays.
    ''' </summary>
    ''' <param name="StayDir"> degrees.</param>
    ''' <param name="AttHt">metres.</param>
    ''' <param name="AngleG">Degrees.</param>
    ''' <param name="DirnOpp2TipLd">Degrees, 0 is due North. Beta value can be negative too. Value of 0rad no tilt to the elevation. Value of PI/2 tilts to direction of stay. Value of -PI/2 tilts away to direction of course and azimith direction from hanging point to pole base.</param>
    ''' <returns>Tuple of results in RADIANs.</returns>
    Friend Function GetAlphaBeta(StayDir As Single, AttHt As Single, AngleG As Single, DirnOpp2TipLd As Single) As (Single, Single)
        ' This value is returned when the Catch runs.
        GetAlphaBeta = (0, 0)
        Try
            ' Diff lies in 0 to 180, so stays mirrored about the reference direction give the same
            ' angles.
            Dim Diff As Double = GetDiff(StayDir, DirnOpp2TipLd)
            Dim G As Double = AngleG
            Dim AttH As Double = AttHt
            ' Horizontal reach of the stay. With AttHt 10 and G 45, H1 is 10.
            Dim H1 = AttH / Math.Tan(G / 180 * Math.PI)
            Dim F1 As Double
            Dim F2 As Double
            F1 = H1 * Math.Sin(Diff / 180 * Math.PI)
            F2 = H1 * Math.Cos(Diff / 180 * Math.PI)
            ' With Diff 60: F1 = 8.66, F2 = 5, A is about 40.9 degrees, F0 = sqrt(F1^2+AttH^2) =
            ' 13.23 and C is about 20.7 degrees.
            Dim A = Math.Atan(H1 * Math.Sin(Diff / 180 * Math.PI) / AttH)
            ' When Diff is 0, F1 and A are 0, so F0 takes its limiting value AttH.
            Dim F0 = If(F1 = 0, AttH, F1 / Math.Sin(A))
            Dim C = Math.Atan(F2 / F0)
            ' Item1 is C and Item2 is A.
            Return (C, A)
        Catch ex As Exception
            MsgBox("Error in GetAB" & vbCrLf & ex.Message, vbInformation, "Stays")
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' 350 and 10 give 340, folded to 20. Inputs outside 0 to 360 are not wrapped.
    ''' </summary>
    Private Function GetDiff(ByVal dir1 As Single, ByVal dir2 As Single) As Single
        'Returns a positive difference between two bearings or directions.
        'Angles  >180 should not be used if based on a normal compass.
        GetDiff = Math.Abs(dir1 - dir2)
        If GetDiff > 180 Then GetDiff = 360 - GetDiff
    End Function

End Module
