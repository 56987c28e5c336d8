' Lets the user pick another pole and returns its distance plus an offset. Loading lists each
' other pole from dt_profpoles, ordered by distance, as "id {distance}"; closing parses the
' distance back out of the chosen entry into ReturnValue, which stays -10001 without a selection.
Option Compare Text

Imports System.Windows
Imports ProfileFunctions

Public Class wdwRelativeDistance
    Public ReturnValue As Single = -10001
    Dim ThisPole As String = ""
    Sub New(_ThisPole As String)
        InitializeComponent()
        ThisPole = _ThisPole
    End Sub

    Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Try
            Dim Selection = lstPoles.SelectedItems
            If Selection.Count > 0 Then
                Dim _value As String = Selection(0)
                Dim _values() As String = _value.Split("{")
                ' For "P7 {12.5}", the split yields "P7 " and "12.5}", so 12.5 is parsed.
                _value = _values(1).Replace("}", "")
                ReturnValue = CSng(_value) + txtOffset.ToSingle
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            Dim Rows = dt_profpoles.Select(Nothing, "distance")
            If Rows.Count > 0 Then

                For i As Int16 = 0 To Rows.Count - 1
                    ' Option Compare Text makes this comparison case-insensitive.
                    If Rows(i)("id") <> ThisPole Then
                        lstPoles.Items.Add(Rows(i)("id") & " {" & Rows(i)("distance") & "}")
                    End If
                Next
            Else 'no pole
                ' With no poles there is nothing to choose, so the window closes at once.
                Me.Close()
            End If
            Me.Title = "Pole position - " & ThisPole

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
End Class
