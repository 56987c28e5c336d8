' Computes a pole foundation's capacity from a selected soil row and the pole dimensions typed
' into the window. On load, the soil grid is bound to the shared SoilsTable and the text boxes are
' filled from the module-level defaults. The change handlers are attached only after that, so the
' initial values trigger no recalculation. Editing the sunk depth or the length recomputes the
' height, and editing the height recomputes the sunk depth. Each handler reports errors in a
' message box titled with the failing method's name.
Option Compare Text
Imports PnWModel
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class PoleFoundations

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

  End Sub

  Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
   Try
      txtInfo.Text = My.Resources.Info
      SetupGrid()
      LoadDefaults()
      AddHandler txtLength.TextChanged, AddressOf LenChanged
			AddHandler txtHeight.TextChanged, AddressOf HtChanged
			AddHandler txtSunk.TextChanged, AddressOf SunkChanged
			Title = "Pole Foundation Calculator. Build " + Assembly.GetExecutingAssembly().GetName().Version.ToString
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

  Private Sub SunkChanged(sender As Object, e As TextChangedEventArgs)
    Try
      ' HtChanged is detached while the height is written, so the chain of height changing sunk
      ' changing height does not re-fire endlessly. It is reattached afterwards.
      RemoveHandler txtHeight.TextChanged, AddressOf HtChanged
      txtHeight.Text = CStr(Math.Round(txtLength.ToSingle - txtSunk.ToSingle, 2))
      AddHandler txtHeight.TextChanged, AddressOf HtChanged
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	''' <summary>
	''' This is the inverse of SunkChanged: sunk = length − height, so a length of 6 and a height of
	''' 4.5 give 1.5. SunkChanged is detached meanwhile to break the same loop.
	''' </summary>
	Private Sub HtChanged(sender As Object, e As TextChangedEventArgs)
    Try
      RemoveHandler txtSunk.TextChanged, AddressOf SunkChanged
      txtSunk.Text = CStr(Math.Round(txtLength.ToSingle - txtHeight.ToSingle, 2))
      AddHandler txtSunk.TextChanged, AddressOf SunkChanged
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	''' <summary>
	''' A new length keeps the sunk depth fixed and moves the height instead.
	''' </summary>
	Private Sub LenChanged(sender As Object, e As TextChangedEventArgs)
    Try
      RemoveHandler txtHeight.TextChanged, AddressOf HtChanged
      txtHeight.Text = CStr(Math.Round(txtLength.ToSingle - txtSunk.ToSingle, 2))
      AddHandler txtHeight.TextChanged, AddressOf HtChanged
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	Private Sub ClearResults()
		lblCapacity.Content = ""
	End Sub

	Private Sub LoadDefaults()
    Try
      txtLength.Text = Length
      txtSunk.Text = Sunk
      txtHeight.Text = CStr(Math.Round(Length - Sunk, 2))
      ' The footing is derived from pole length and diameter: a length of 6 with DefPoleDiam 0.5
      ' gives 6*0.5/100*1000 = 30, rounded to a whole number.
      txtFooting.Text = CStr(Math.Round(Length * DefPoleDiam / 100 * 1000, 0))
      txtFactor.Text = "1.8"
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	Private Sub SetupGrid()
    Try
      grdSoils.ItemsSource = SoilsTable.DefaultView
      grdSoils.IsReadOnly = True
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	Private Sub DoCalc()
    Try
      If ValidValues() Then
        ' Only the first selected soil row is used. With no row selected, a prompt is shown and
        ' the result label is left unchanged.
        If grdSoils.SelectedItems.Count > 0 Then
          Dim dv = CType(grdSoils.SelectedItems(0), DataRowView)
          Dim dr = dv.Row
          Dim kMax = CSng(dr("kMax_kPa_m"))
          ' Capacity = kMax * (footing/1000) * sunk³ / (12 * (height + 0.75 * sunk)), then scaled
          ' by the factor. For example, kMax 100, footing 300, sunk 1 and height 4 give 30/57 ≈
          ' 0.526, which times 1.8 shows as 0.95 kN.
          Dim result As Single = CSng(kMax * txtFooting.ToSingle / 1000 * Math.Pow(txtSunk.ToSingle, 3) / (12 * ((txtHeight.ToSingle) + 0.75 * txtSunk.ToSingle)))
          result *= txtFactor.ToSingle
          lblCapacity.Content = Math.Round(result, 2).ToString + " kN"
        Else
          MsgBox("Select a row in grid", MsgBoxStyle.Information, "Pole foundations")
        End If
      End If
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub

	Private Sub btnCalc_Click(sender As Object, e As RoutedEventArgs)
    DoCalc()
  End Sub

	Private Function ValidValues() As Boolean

		Return True
	End Function

	Private Sub btnPrint_Click(sender As Object, e As RoutedEventArgs)
		Dim oPr As New clsPrint(Me)
		oPr.Printout("Pole foundations report")
	End Sub

  Private Sub grdSoils_AutoGeneratingColumn(sender As Object, e As System.Windows.Controls.DataGridAutoGeneratingColumnEventArgs)
    Try
      Select Case e.PropertyName
        Case "code"
          e.Column.Header = "Code"
        Case "desc"
          e.Column.Header = "Description"
          e.Column.MaxWidth = 200
        Case "kMax_kPa_m"
          e.Column.Header = "Max. Passive Soil Reaction/m"
        Case "setname"
          e.Column.Header = "Set Name"
      End Select
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
		End Try
	End Sub
End Class
