''' <summary>
''' Holds core and outer strand counts and diameters parsed from a conductor name, used to estimate
''' core size for AC resistance.
''' </summary>
Public Module ElectricalStructures

    Public Structure ACSRCond
        Dim CoreDiam As Single
        Dim CoreStrands As Short
        Dim OuterDiam As Single
        Dim OuterStrands As Short
    End Structure


End Module
