''' <summary>
''' Declares the Form1 class with an empty body; nothing is added here.
''' </summary>
Public Class Form1

End Class
