''' <summary>
''' The program's WPF text box for numbers (the WPF counterpart of CustomControls.clsxTextBox).
''' IsValid is raised whenever the text changes to a number within Minimum..Maximum.
''' </summary>
Public Class MyTextbox : Inherits TextBox
    Public Event IsValid(sender As Object, e As EventArgs)

    Public Property Minimum As Single = Single.MinValue
    Public Property Maximum As Single = Single.MaxValue

    Public Function ToSingle() As Single
        ' Empty text gives 0; other text that cannot convert makes CType throw.
        If Text.Length > 0 Then
            Return CType(Text, Single)
        Else
            Return 0
        End If
    End Function

    Public Function ValidSingle() As Boolean
        Dim sVal As Single
        Return Single.TryParse(Text, sVal) AndAlso sVal >= Minimum AndAlso sVal <= Maximum
    End Function

    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        MyBase.OnTextChanged(e)
        If ValidSingle() Then RaiseEvent IsValid(Me, EventArgs.Empty)
    End Sub
End Class
