' Checks the stay ground angles and measures the smaller gap between two directions.
#Region " Option Statements "
Option Explicit On
Option Strict On
#End Region

Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form

#Region " Private Functions "
    Private Function ValidEntries() As Boolean
        ' Clearing first removes markers left by an earlier failed check.
        ErrorProvider1.Clear()

        ' Only a ticked stay is checked, and angles from 0 to 80 inclusive pass. The first failure
        ' returns at once, so the second stay goes unchecked.
        If chkStay.Checked = True Then
            If txtStGnd.ToSingle > 80.0F Or txtStGnd.ToSingle < 0.0F Then
                ErrorProvider1.SetError(txtStGnd, "Invalid angle")
                Return False
            End If
        End If

        If chkSt2.Checked = True Then
            If txtStGnd2.ToSingle > 80.0F Or txtStGnd2.ToSingle < 0.0F Then
                ErrorProvider1.SetError(txtStGnd2, "Invalid angle")
                Return False
            End If
        End If

        Return True
    End Function

    Private Function GetDiff(ByVal dir1 As Single, ByVal dir2 As Single) As Single
        Dim diff As Single
        diff = Math.Abs(dir1 - dir2)
        ' For example, 350 and 10 give 340, which folds to 20, so results stay within 0 to 180.
        If diff > 180 Then diff = 360 - diff
        Return diff
    End Function

#End Region

End Class
