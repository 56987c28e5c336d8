' Builds a column of fifty numeric input boxes when the window loads and computes a single
' weighted length figure from them. Each box raises a validity event that reruns the calculation
' over every box. Pressing Enter moves focus to the next box. The result is kept in MES, and
' FromMES is set when the window closes.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Class MEScalc
    Public Property MES As Single
    Private cellls(49) As WPFCustom.MyTextbox
    Public Property FromMES As Boolean

    Public Sub New()

        ' This call is needed by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MES = 0
    End Sub

    ''' <summary>
    ''' Sums the valid entries as the total length and also sums their cubes, then takes the square
    ''' root of the ratio rounded to one decimal; for entries 2 and 4 the total is 6, the cubes sum
    ''' to 72, 72/6 = 12, giving 3.5.
    ''' </summary>
    Private Sub CalculateMES()
        Try
            Dim MESlength As Single = 0
            Dim sumKvadrat As Single = 0
            For i As Int16 = 0 To 49
                If cellls(i).ValidSingle Then
                    MESlength = MESlength + cellls(i).ToSingle
                    sumKvadrat += cellls(i).ToSingle ^ 3
                End If
            Next
            lblTotalLength.Content = MESlength.ToString
            ' With no valid entries, Single division of 0 by 0 yields NaN rather than an
            ' exception, so MES becomes NaN.
            MES = Math.Round(Math.Sqrt(sumKvadrat / MESlength), 1)
            lblMES.Content = MES.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            For p As Int16 = 0 To 49

                ' Each box gets its own 23-pixel row, so box p sits in grid row p.
                Dim rowDefinition As New RowDefinition With {.Height = New GridLength(23, GridUnitType.Pixel)}
                Spans.RowDefinitions.Add(rowDefinition)

                ' The numeric name suffix equals the array index, which EnterInText parses to find
                ' the next box.
                Dim aTextBox = New WPFCustom.MyTextbox With {
                    .Text = "",
                    .TextAlignment = TextAlignment.Center,
                    .Name = "txt" & p.ToString
                }

                AddHandler aTextBox.IsValid, AddressOf CalculateMES
                AddHandler aTextBox.KeyUp, AddressOf EnterInText

                cellls(p) = aTextBox

                Grid.SetRow(aTextBox, p)
                Grid.SetColumn(aTextBox, 0)
                Spans.Children.Add(aTextBox)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub EnterInText(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Enter Then
                Dim TextName As Int16 = CShort(sender.name.ToString.Replace("txt", ""))
                ' The last box, index 49, has no successor, so Enter there leaves focus where it
                ' is.
                If TextName < cellls.Length - 1 Then
                    Dim txt As WPFCustom.MyTextbox = cellls(TextName + 1)
                    txt.Focus()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        FromMES = True
    End Sub
End Class
