Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Public Class frmGrid0

    ''' <summary>
    ''' Stays empty if the form closes without a cell double-click.
    ''' </summary>
    Public ReturnedValue As String = ""
    ''' <summary>
    ''' Double-clicking a cell stores its value in frmGrid0Return and ReturnedValue and sets
    ''' DialogResult to OK, so a caller can tell a pick from a plain close.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Try
            frmGrid0Return = DataGridView1(e.ColumnIndex, e.RowIndex).Value
            ReturnedValue = frmGrid0Return
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' When the cell can't be read, as with a header double-click where the row index is
            ' -1, the row index text is returned and DialogResult is not set to OK.
            ReturnedValue = e.RowIndex.ToString
            Me.Close()
        End Try
    End Sub

    Private Sub frmGrid0_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private StartingTop As Integer = 75
    Private Sub frmGrid0_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' theBotton becomes the larger of StartingTop and the label height, so a 120-pixel label
        ' gives 120.
        Dim theBotton As Integer = StartingTop
        If lblText.Height > theBotton Then
            theBotton = lblText.Height
        End If

    End Sub
End Class
