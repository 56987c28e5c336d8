' Lists the other poles in chainage order. When the window closes with one of them selected,
' ReturnValue is set to that pole's chainage plus the offset typed above. Double-clicking a pole
' closes the window at once. Option Compare Text makes the test of each ID against ThisPole ignore
' case.
Option Compare Text
''' <summary>
''' A pole's position picked relative to another pole: the chosen pole's chainage plus an offset.
''' </summary>
Public Class frmRelativeDistance
    Inherits Form
    ''' <summary>The pole being placed ("" for a new one); it is left out of the list.</summary>
    Public ThisPole As String = ""
    ''' <summary>
    ''' ReturnValue stays at this value when no pole is selected, or when reading the chainage or
    ''' the offset fails.
    ''' </summary>
    Public ReturnValue As Single = -10001
    Private WithEvents txtOffset As New CustomControls.clsxTextBox With {.Dock = DockStyle.Top, .Text = "0"}
    Private WithEvents lstPoles As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(300, 350)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(lstPoles)
        Controls.Add(New Label With {.Dock = DockStyle.Top, .Text = "Relative to pole:"})
        Controls.Add(txtOffset)
    End Sub

    Private Sub frmRelativeDistance_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' With no poles at all, the window closes before it is shown.
            Dim Rows = dt_profpoles.Select(Nothing, "distance")
            If Rows.Count = 0 Then
                Close()
                Exit Sub
            End If
            For Each r As DataRow In Rows
                ' Each item reads "id {chainage}", and the closing handler parses the number back
                ' from between the braces. For example, "P3 {120.5}" with an offset of 10 gives
                ' 130.5.
                If r("id") <> ThisPole Then lstPoles.Items.Add(r("id") & " {" & r("distance") & "}")
            Next
            Text = "Pole position - " & ThisPole
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub frmRelativeDistance_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If lstPoles.SelectedItem IsNot Nothing Then
                ReturnValue = CSng(CStr(lstPoles.SelectedItem).Split("{"c)(1).Replace("}", "")) + txtOffset.ToSingle
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub lstPoles_DoubleClick(sender As Object, e As EventArgs) Handles lstPoles.DoubleClick
        Close()
    End Sub
End Class
