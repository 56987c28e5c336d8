' Dialog where the user types a chainage and sees the clearance there live, and can enter a new
' clearance value; the caller reads Ch and newCl after it closes.
Imports System.Math
Imports modProfile
Imports modProfile.GroundLine

Public Class frmRetension
    Public newCl As Single = -9999
    Friend aCCT As CCTDetails
    Friend Ch As Single

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Ch = txtCh.ToSingle()
        Me.Close()
    End Sub

    Private Sub txtCh_TextChanged(sender As Object, e As EventArgs) Handles txtCh.TextChanged
        Try
            If txtCh.ValidSingle Then
                ' Offset from the left pole (typed chainage minus Lch) gives the conductor height
                ' between the two attachment levels with the given sag; ground height at the same
                ' chainage is then subtracted.
                Dim clearance As Single = ProfileCommon.ProfilePoint(aCCT.Lch, aCCT.LattAbs, aCCT.Rch, aCCT.RattAbs, txtCh.ToSingle - aCCT.Lch, aCCT.Sag) - GroundLine.GroundHeightAtChainage(txtCh.ToSingle)
                lblCl.Text = Round(clearance, 2)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub txtNew_TextChanged(sender As Object, e As EventArgs) Handles txtNew.TextChanged

        ' -9999 marks "no new clearance", so blank, unparsable, zero or negative input all reset
        ' it.
        If txtNew.ValidSingle AndAlso txtNew.ToSingle() > 0 Then
            newCl = txtNew.ToSingle()

        Else
            newCl = -9999
        End If

    End Sub
End Class
