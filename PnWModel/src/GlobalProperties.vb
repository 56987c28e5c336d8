''' <summary>
''' Holds Trialmode, a program-wide Boolean flag that starts False until code sets it.
''' </summary>
Public Module GlobalProperties
    Public Trialmode As Boolean
End Module
