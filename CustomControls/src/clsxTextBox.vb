''' <summary>
''' Text box that reads its text as a Single: ToSingle returns 0 for empty text and otherwise
''' converts it with CType, while ValidSingle only reports whether Single.TryParse accepts the text.
''' </summary>
Public Class clsxTextBox : Inherits TextBox
    Public Function ToSingle() As Single
        If Text.Length > 0 Then
            Return CType(Text, Single)
        Else
            Return 0
        End If
    End Function
    Public Function ValidSingle() As Boolean
        Dim sVal As Single
        If Single.TryParse(Text, sVal) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
