''' <summary>
''' The design standard in use: clspnwmodel.StandardToUse, read from misc/standard1 (1 by default).
''' The parts name the standards under several enums; all share that one numbering, and
''' standards.res beside pnw.ini labels the values for the options dialog.
''' </summary>
Partial Public Class clspnwmodel
    Public Enum Standards
        PNW = 1
        Lorsalia = 2
        Idaho = 3
        DraveNex = 4 'lever arm 0.3 m shorter (PoleData.LeverArm)
        Portland = 5
    End Enum
    Public Enum PnWStandard
        FrameworkForOverheadDesign = 6
        OverheadLineDesign_EG0025 = 7
    End Enum
End Class

Public Enum Standards
    AS7101_2021 = 8
    NESC2023 = 9
End Enum

Public Enum StandardsList
    Mexico = 10
End Enum

Public Enum SelectedStandard
    kN = 11
End Enum
