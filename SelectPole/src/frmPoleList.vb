''' <summary>Picks one name from a list (a pole, or a segment); Selection stays "" when none is picked.</summary>
Public Class frmPoleList
    Inherits Window
    Private ReadOnly lst As New ListBox With {.Height = 300, .Margin = New Thickness(5)}
    Public Selection As String = ""

    Public Sub New(Names As List(Of String))
        Title = "Select a Pole"
        SizeToContent = SizeToContent.WidthAndHeight
        lst.ItemsSource = Names
        Dim ok As New Button With {.Content = "OK", .Margin = New Thickness(5), .MinWidth = 75, .HorizontalAlignment = HorizontalAlignment.Right}
        ' The OK button and a double-click on the list both go through Choose, so either one ends
        ' the dialog the same way.
        AddHandler ok.Click, Sub() Choose()
        AddHandler lst.MouseDoubleClick, Sub() Choose()
        Dim panel As New StackPanel With {.Margin = New Thickness(10), .MinWidth = 200}
        panel.Children.Add(lst)
        panel.Children.Add(ok)
        Content = panel
    End Sub

    Private Sub Choose()
        ' The window closes even when nothing is selected, so the caller must check Selection for
        ' an empty string.
        If lst.SelectedItem IsNot Nothing Then Selection = CStr(lst.SelectedItem)
        Close()
    End Sub
End Class
