''' <summary>
''' Finds a conductor of the stress-strain table by part of its name. SelectedCond is the name
''' picked, or empty when the window is closed without a choice.
''' </summary>
Public Class frmCondSearch

    Public Property SelectedCond As String = ""

    Private Sub frmCondSearch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call _FillList()
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Call _FillList()
    End Sub

    Private Sub _FillList()
        Try
            lstConds.Items.Clear()
            For Each dr As DataRow In conductorPopertyDataTable.Rows
                Dim sName As String = dr("ConcantenatedConductorName").ToString
                If sName.IndexOf(txtSearch.Text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then lstConds.Items.Add(sName)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, lstConds.DoubleClick
        If lstConds.SelectedIndex >= 0 Then
            SelectedCond = lstConds.SelectedItem.ToString
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SelectedCond = ""
        Me.Close()
    End Sub

End Class
