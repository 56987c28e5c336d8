' Builds a filter expression from the chosen field, operator and value, stores it in the public
' sFilter and closes the dialog; the Clear button instead stores the word "clear".
Option Compare Text
Imports System.Windows
Public Class frmLibraryFilter_x
    Public sFilter As String

    Private Sub btnApply_Click(sender As Object, e As RoutedEventArgs) Handles btnApply.Click
        Dim sTemp As String = cmbField.Text
        If cmbLike.Text = "=" Then
            sTemp &= " = '"
        Else
            ' Any operator other than "=" gives a contains-style LIKE, wrapping the value in
            ' asterisks.
            sTemp &= " LIKE '*"
        End If
        Dim sVal As String
        If txtValue.Text = "" Then
            ' An empty value becomes "*", giving e.g. "Name = '*'" or "Name LIKE '***'".
            sVal = "*"
        Else
            ' Doubling quotes keeps the value inside the literal, e.g. O'Neil becomes 'O''Neil'.
            sVal = txtValue.Text.Replace("'", "''")
        End If
        sTemp &= sVal

        If cmbLike.Text = "=" Then
            sTemp &= "'"
        Else
            sTemp &= "*'"
        End If

        sFilter = sTemp
        Me.Close()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As RoutedEventArgs) Handles btnClear.Click
        ' "clear" is a marker word, not a filter expression.
        sFilter = "clear"
        Me.Close()
    End Sub
End Class
