' Text-editing window: setting theText also loads the text box, and Window_Closing copies the
' box's edited contents back into theText for the caller to read.
Imports System.ComponentModel
Public Class wText

    Dim _theText As String
    Public Property theText() As String
        Get
            Return _theText
        End Get
        Set(ByVal value As String)
            _theText = value
            txt1.Text = value
        End Set
    End Property

    Private Sub Window_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        _theText = txt1.Text
    End Sub

End Class
