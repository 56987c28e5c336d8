' Holds a shared model instance and a stress-strain module flag, off by default.
Imports TiploadModel

Module modVariables

    Friend _clsModel As clsTiploadModel
    Friend UsingStressStrainModule As Boolean = False
End Module
