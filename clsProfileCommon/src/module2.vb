Imports System.Data.SqlClient

Public Module module2

    Friend dt_ground_pc As DataTable
    Friend dt_seg_attpt_pc As DataTable
    Friend dt_profpoles_pc As DataTable
    Public glTableEX As DataTable
    ''' <summary>
    ''' Shared by all ground objects. Set it before assigning GlTable, which recalculates from it.
    ''' </summary>
    Friend _gndType As Short

    Public Enum GroundType As Short
        ChainageLevel = 1
        SOLNOTRA = 2
        SlopeDistanceAngle = 3
        ChainageAngle = 4
        ''' <summary>
        ''' Chainage and level from a survey, with easting and northing: the chainage-level ground,
        ''' which moving the profile shifts along with its poles.
        ''' </summary>
        RTK = ChainageLevel
    End Enum

End Module
