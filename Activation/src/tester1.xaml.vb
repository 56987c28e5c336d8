' Test window that opens the activation window modally once loaded.
Imports System.Windows

Public Class tester1

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Dim frm As New Activation

        frm.ShowDialog()

    End Sub

End Class
