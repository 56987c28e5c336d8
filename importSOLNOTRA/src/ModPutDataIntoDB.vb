' Holds the shared tables that imported pole, segment, ground, stay, attachment-point and
' temperature data are collected into, plus helpers that append rounded values as new rows. The
' segment module fills its section tables and reads pole distances back from the pole table, so
' poles must be added before segments. Clear1 and Clear2 are stamped onto every ground point, so
' callers set them before adding points.
Imports PnWModel
Imports Ini

Module modPutDataIntoDB
    Friend dt_pole As DataTable = New DataTable
    Friend dt_segs As DataTable = New DataTable
    Friend dt_ground As DataTable = New DataTable
    Friend dt_stays As DataTable = New DataTable

    Friend segCnt As Short = 0
    Friend Clear1 As Single
    Friend Clear2 As Single

    Friend dt_seg_attpt As DataTable = New DataTable
    Friend dt_seg_temps As DataTable = New DataTable

#Region "Ground arrays"


    ''' <summary>
    ''' The table must already have these columns; coordinates are rounded to two decimals, so an
    ''' easting of 512.3456 is stored as 512.35.
    ''' </summary>
    Friend Sub PutInGroundDataPoint(ByRef dt_gnd As DataTable, Ch As Single, level As Single, E As Double, N As Double, Optional Comment As String = "")
        Dim dr As DataRow = dt_gnd.NewRow
        dr("chainage") = Math.Round(Ch, 2)
        dr("level") = Math.Round(level, 2)
        dr("easting") = Math.Round(E, 2)
        dr("northing") = Math.Round(N, 2)
        dr("clearance1") = Clear1
        dr("clearance2") = Clear2
        dr("comment") = Comment
        dt_gnd.Rows.Add(dr)

    End Sub

#End Region

    Friend Sub PutInStID(ch As Single, elevation As Single, stuID1 As String)

    End Sub

    Friend Sub PutinPole(ByRef dt_p As DataTable, ch As Single, E As Double, N As Double, stuID1 As String, PoleHt1 As Single,
                         PoleLength1 As Single)
        Dim dr As DataRow = dt_p.NewRow
        dr("ID") = stuID1
        dr("Distance") = Math.Round(ch, 2)
        dr("HeightAG") = Math.Round(PoleHt1, 2)
        dr("Length") = PoleLength1
        ' Sunk depth is total length minus height above ground, so length 11 and height 9.2 give
        ' 1.8; length itself is stored unrounded.
        dr("Sunk") = Math.Round(PoleLength1 - PoleHt1, 2)
        dr("Easting") = Math.Round(E, 2)
        dr("Northing") = Math.Round(N, 2)
        dt_p.Rows.Add(dr)
    End Sub
End Module
