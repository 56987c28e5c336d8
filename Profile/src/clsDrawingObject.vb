''' <summary>
''' Initializes Lcad and sets one of its string properties on construction.
''' </summary>
Public Class clsDrawingObject
    Public Sub New()
        Lcad.Initialize()
        Lcad.PropPutStr(0, 1, "YOUR-REGISTRATION-CODE")
    End Sub

    Public Property WndHdl As Integer
End Class
