''' <summary>
''' Declares the class with an empty body, adding no members or behavior of its own.
''' </summary>
Public Class DisplayFactors

End Class
