''' <summary>
''' Declares the window class with an empty body; no members or handlers are added here.
''' </summary>
Public Class PoleStrengthWindow

End Class
