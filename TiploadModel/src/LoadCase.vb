''' <summary>
''' Holds one load case's settings; new cases are included by default.
''' </summary>
Public Class LoadCase
    Public Include As Boolean = True
    Public ID As String
    Public StrengthReductionFactor As Single
    Public LoadingInIni As String
End Class
