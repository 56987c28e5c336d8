' Adds a pole row to the shared dt_profpoles table at a chainage and height the user enters. On
' load, the height is filled from a stored pole option, and the form proposes the first unused id
' made of "auto" and a number. Double-clicking the chainage box opens a relative-distance dialog
' to fill it. On confirm, the new row gets its easting and northing from the ground line at that
' chainage, a zero sunk depth, and a diameter computed from the height, and then the form closes.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Data.OleDb
Imports Structures
Imports PNWReporting
Imports System.Data.SqlClient

Public Class frmDropPole

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A non-numeric chainage or height is reported and no row is added.
        If Not IsNumeric(txtChain.Text) OrElse Not IsNumeric(txtHt.Text) Then
            MessageBox.Show("Chainage and height must be numbers.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim NewPoleRow As DataRow = dt_profpoles.NewRow
        NewPoleRow("id") = txtID.Text
        NewPoleRow("distance") = CSng(txtChain.Text)
        NewPoleRow("HeightAG") = CSng(txtHt.Text)
        ' With nothing sunk, the pole's length starts equal to its height above ground.
        NewPoleRow("length") = NewPoleRow("HeightAG")
        NewPoleRow("sunk") = 0
        Dim newXY As XY = GroundLine.GetENfromChainage(CSng(txtChain.Text))
        NewPoleRow("easting") = newXY.X
        NewPoleRow("northing") = newXY.Y
        NewPoleRow("diam") = ApiModel.CalcAveDiam(CSng(NewPoleRow("HeightAG")), "")
        dt_profpoles.Rows.Add(NewPoleRow)

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmDropPole_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim dr As DataRow()
            Me.Icon = ApiModel.FormIcon
            Try
                txtHt.Text = PnWModel.clspnwmodel.GetPnWOpt("poles", "defaultpolelen")
            Catch exOpt As Exception
                ' No default length available; the height is left for the user to enter.
                txtHt.Text = ""
            End Try
            ' Probes auto1, auto2 and so on until Select finds no matching row; for example, if
            ' auto1 and auto2 exist, the id becomes auto3.
            Dim r As Short = 0
            Do
                r = r + 1
                dr = dt_profpoles.Select("id='auto" & r & "'")
            Loop While dr.Length <> 0
            txtID.Text = "auto" & r

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtChain_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChain.DoubleClick
        Using frmRD As New frmRelativeDistance
        frmRD.ThisPole = ""
        frmRD.ShowDialog()
        ' A return value of -9999 or below means no distance was chosen, so the chainage box keeps
        ' its text.
        If frmRD.ReturnValue > -9999 Then
            txtChain.Text = frmRD.ReturnValue.ToString
        End If
        End Using
    End Sub
End Class
