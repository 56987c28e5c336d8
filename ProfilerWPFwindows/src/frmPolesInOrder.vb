''' <summary>The prefix and first number for renaming the poles in chainage order.</summary>
Public Class frmPolesInOrder
    Inherits Window
    ''' <summary>
    ''' Both boxes open with defaults, so accepting at once gives the prefix "P" and the start
    ''' number 1.
    ''' </summary>
    Private ReadOnly txtPrefix As New TextBox With {.Text = "P", .Margin = New Thickness(5), .MinWidth = 100}
    Private ReadOnly txtStart As New TextBox With {.Text = "1", .Margin = New Thickness(5), .MinWidth = 100}

    Public Sub New()
        Title = "Rename poles in sequence"
        SizeToContent = SizeToContent.WidthAndHeight
        Dim ok As New Button With {.Content = "OK", .Margin = New Thickness(5), .MinWidth = 75, .HorizontalAlignment = HorizontalAlignment.Right}
        ' Setting DialogResult closes the window when it was shown with ShowDialog, which then
        ' returns True. There is no Cancel button, so closing the window any other way returns
        ' False.
        AddHandler ok.Click, Sub() DialogResult = True
        Dim panel As New StackPanel With {.Margin = New Thickness(10)}
        For Each c As UIElement In {New TextBlock With {.Text = "Prefix"}, txtPrefix, New TextBlock With {.Text = "Start number"}, txtStart, ok}
            panel.Children.Add(c)
        Next
        Content = panel
    End Sub

    Public ReadOnly Property Prefix As String
        Get
            Return txtPrefix.Text
        End Get
    End Property

    Public ReadOnly Property StartNumber As Long
        Get
            ' Val reads only the leading number, so "12a" gives 12 and "abc" gives 0. CLng then
            ' rounds any fraction to a whole number.
            Return CLng(Val(txtStart.Text))
        End Get
    End Property
End Class
