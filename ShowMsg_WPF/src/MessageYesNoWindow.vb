''' <summary>
''' A message with up to three buttons (one without text is left out). Reading DialogRes shows it
''' and gives Yes for the first button, No for the second and Cancel for the third or a closed
''' window. The window is only made then, so the object can be made where WPF cannot run.
''' </summary>
Public Class MessageYesNoWindow
    Public MESSAGE, Btn1Text, Btn2Text, Btn3Text As String

    Public ReadOnly Property DialogRes As MsgBoxResult
        Get
            Dim res As MsgBoxResult = MsgBoxResult.Cancel
            Dim w As New Window With {.SizeToContent = SizeToContent.WidthAndHeight, .WindowStartupLocation = WindowStartupLocation.CenterScreen}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            For Each b In {(Btn1Text, MsgBoxResult.Yes), (Btn2Text, MsgBoxResult.No), (Btn3Text, MsgBoxResult.Cancel)}
                If b.Item1 = "" Then Continue For
                Dim btn As New Button With {.Content = b.Item1, .Margin = New Thickness(5), .MinWidth = 75}
                Dim r As MsgBoxResult = b.Item2
                AddHandler btn.Click, Sub()
                                          res = r
                                          w.Close()
                                      End Sub
                buttons.Children.Add(btn)
            Next
            Dim panel As New StackPanel With {.Margin = New Thickness(10)}
            panel.Children.Add(New TextBlock With {.Text = MESSAGE, .Margin = New Thickness(5)})
            panel.Children.Add(buttons)
            w.Content = panel
            w.ShowDialog()
            Return res
        End Get
    End Property
End Class
