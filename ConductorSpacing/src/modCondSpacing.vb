' Holds the calculator, model and project name shared with the window.
Imports PnWModel

Module modCondSpacing
    Public clsCalc As Calculate
    Public api As clspnwmodel
    Public ProjName As String
End Module
