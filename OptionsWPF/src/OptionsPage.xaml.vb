' Closing the window only hides it, so it can be reopened.
Imports System.ComponentModel
Imports System.Windows

Public Class OptionsPage

    Private Sub OptionsPage_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide() 'just hide it, dont close it
        ' Cancelling the close keeps this window instance alive for reuse.
        e.Cancel = True
    End Sub

    Private Sub OptionsPage_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub


End Class
