Option Compare Text

''' <summary>
''' Builds a filter string from the chosen field, operator and typed value, stores it in sFilter and
''' closes the form; the clear button stores "clear" instead.
''' </summary>
Public Class frmLibraryFilter
    Public sFilter As String
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim s As String
        Dim s2 As String
        s = cmbFields.Text
        If cmbLike.Text = "=" Then
            s = s & " = '"
        Else
            ' Any other operator wraps the value in * wildcards, e.g. field Name with value ab
            ' gives Name LIKE '*ab*'.
            s = s & " LIKE '*"
        End If
        If txtValue.Text = "" Then
            s2 = "*"
        Else
            ' Doubling single quotes keeps the value inside its quoted literal.
            s2 = txtValue.Text.Replace("'", "''")
        End If
        s = s & s2
        If cmbLike.Text = "=" Then
            s = s & "'"
        Else
            s = s & "*'"
        End If
        sFilter = s
        Me.Close()
    End Sub

    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        sFilter = "clear"
        Me.Close()
    End Sub
End Class
