''' <summary>
''' Minimal dialog form whose only action closes it when Button1 is clicked.
''' </summary>
Public Class frmPolesSelect
    Private Sub frmPolesSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
