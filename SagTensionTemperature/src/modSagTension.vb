''' <summary>
''' The model the window was opened with, shared with its calculation class.
''' </summary>
Friend Module modSagTension
    Friend api As clspnwmodel
End Module
