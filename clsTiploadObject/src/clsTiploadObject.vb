''' <summary>
''' The tipload of one pole as the Forms tipload window (TipLoadModele) sets it up on the BririRex api.
''' IntermediateSuspension tells whether the pole is an intermediate suspension pole; the window
''' clears it before each calculation.
''' </summary>
Public Class clsTiploadObject
    Private ReadOnly api As BririRex.clsBririRex
    Public Property IntermediateSuspension As Boolean

    Public Sub New(ByRef TheApi As BririRex.clsBririRex)
        api = TheApi
    End Sub
End Class
