Option Compare Text

Public Class frmFindCond
    ' Conductor finder opened by clsBririRex.SelCond: the codes in the conductor library whose code
    ' or name holds the text typed; OK (or a double-click) puts the chosen code in SelectedCond.
    Private Sub frmFindCond_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SelectedCond = ""
        FillList()
    End Sub

    Private Sub FillList()
        lstConds.Items.Clear()
        For Each cp As Structures.modStructures.CondParameters In Structures.modDBs.CondDB_orig
            If txtFind.Text = "" OrElse InStr(cp.Code & " " & cp.Name1, txtFind.Text) > 0 Then lstConds.Items.Add(cp.Code)
        Next
    End Sub

    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        FillList()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, lstConds.DoubleClick
        If lstConds.SelectedItem IsNot Nothing Then SelectedCond = lstConds.SelectedItem.ToString
        Me.Close()
    End Sub
End Class
