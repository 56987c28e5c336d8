' Shows a tipload report for one load case chosen by name, in two bound tables. Per-direction
' results come from the object passed to the constructor, indexed by load-case position and wind
' angle, and per-conductor rows come from the CCTloads dictionary. Window_Loaded builds and binds
' the tables, reads the angle step and fills both grids for the first load case. Later fills
' follow the load-case combo, the factor checkbox and the tab choice. Option Compare Text makes
' the load-name match case-insensitive.
Option Compare Text

Imports System.Data
Imports System.Xaml
Imports ModelForms
Imports MEScalc
Imports MRU_WPF
Imports Structures
Imports PnWModel

Public Class FullReport

	''' <summary>
	''' iStep is the wind-angle increment for the direction grid; iSel is the 1-based load-case
	''' position used as the first index into b.
	''' </summary>
	Dim iStep, iSel As Int16
	''' <summary>
	''' b is indexed as b(loadCase, angle), and each element exposes x/y force components.
	''' </summary>
	Dim b As Object
	Dim dtAll As New DataTable
	Dim dtCCTs As New DataTable
	''' <summary>
	''' Maps each load case name to a DataTable whose columns (windangle, ftx, fty, wnx cond, …)
	''' SetupGridCCTs copies from.
	''' </summary>
	Property CCTloads As New Dictionary(Of String, Object)
	Dim LoadCaseNumber As Short

	Sub New(FR As Object)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		b = FR
	End Sub

	''' <summary>
	''' The grids bind to these tables in Window_Loaded, so this must run before any rows are added.
	''' </summary>
	Private Sub SetupTables()
		Dim dc As DataColumnCollection

        dtAll.TableName = "Table1"
		dc = dtAll.Columns
		dc.Add(New DataColumn("Wind Direction", GetType(String)))
		dc.Add(New DataColumn("Conductor Tension", GetType(Single)))
		dc.Add(New DataColumn("Conductor Tension Direction", GetType(Int16)))
		dc.Add(New DataColumn("Plant Load", GetType(Single)))
		dc.Add(New DataColumn("Plant load Direction", GetType(Int16)))
		dc.Add(New DataColumn("Load on Pole", GetType(Single)))
		dc.Add(New DataColumn("Tipload", GetType(Single)))
		dc = Nothing

        dtCCTs.TableName = "Table2"
		dc = dtCCTs.Columns
		dc.Add(New DataColumn("Wind Direction", GetType(Int16)))
		dc.Add(New DataColumn("Ft (X)", GetType(Single)))
		dc.Add(New DataColumn("Ft (Y)", GetType(Single)))
		dc.Add(New DataColumn("Att Ht", GetType(Single)))
		dc.Add(New DataColumn("CCT direction", GetType(Int16)))
		dc.Add(New DataColumn("Num Conds", GetType(Single)))
		dc.Add(New DataColumn("Wn (X)", GetType(Single)))
		dc.Add(New DataColumn("Wn (Y)", GetType(Single)))
		dc.Add(New DataColumn("Vert tension", GetType(Single)))
		dc = Nothing
	End Sub

	''' <summary>
	''' Captions are set by column position, so they must follow the column order in SetupTables.
	''' </summary>
	Private Sub SetColumnHeaders()

		dtAll.Columns(0).Caption = "Wind Direction"
		dtAll.Columns(1).Caption = "Conductor tension"
		dtAll.Columns(2).Caption = "Conductor tension Direction"
		dtAll.Columns(3).Caption = "Plant Load"
		dtAll.Columns(4).Caption = "Plant load Direction"
		dtAll.Columns(5).Caption = "Load on pole"
		dtAll.Columns(6).Caption = "Tipload"

		dtCCTs.Columns(0).Caption = "Wind Direction"
		dtCCTs.Columns(1).Caption = "Ft (X)"
		dtCCTs.Columns(2).Caption = "Ft (Y)"
		dtCCTs.Columns(3).Caption = "Att. Ht"
		dtCCTs.Columns(4).Caption = "CCT direction"
		dtCCTs.Columns(5).Caption = "Num. Conds."
		dtCCTs.Columns(6).Caption = "Wn (X)"
		dtCCTs.Columns(7).Caption = "Wn (Y)"
		dtCCTs.Columns(8).Caption = "Vert. tension"
	End Sub

	Private Sub CmbLoads_DropDownClosed(sender As Object, e As EventArgs)
		Dim sLoadName As String
		Dim sg1 As Single
		Dim i As Short

		Try
			' Index 0 in the combo becomes load case 1 in b.
			iSel = cmbLoads.SelectedIndex + 1
			' Clearing happens before the name search, so an unmatched name leaves the direction
			' grid empty.
			dtAll.Rows.Clear()
			For i = 1 To 7
				sLoadName = clsPnWModel.GetPnWOpt("loading" & i.ToString, "name")
				' Set on every pass, so after Exit For it holds the matched case number that
				' SetupGridCCTs uses to read its factors.
				LoadCaseNumber = i
				If sLoadName = cmbLoads.Text Then
					sg1 = clsPnWModel.GetPnWOpt("loading" & i.ToString, "windcond")
					' Math.Sign gives 0 for no wind and ±1 otherwise, so only the zero case is
					' treated specially.
					Call SetupGridAll(Math.Sign(sg1))
					Call SetupGridCCTs(sLoadName)
					Exit For
				End If
			Next i
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub SetupGridAll(sg1 As Int16)
		Dim i As Integer

		Try
			' With no wind, one row is built from angle index 0.
			If sg1 = 0 Then
				' Each magnitude is sqrt(x² + y²): components 3 and 4 give 5.
				dtAll.Rows.Add("No wind", Math.Round(Math.Sqrt(b(iSel, 0).xFtMWL ^ 2 + b(iSel, 0).yFtMWL ^ 2), 2),
				Math.Round(clsPnWModel.RRA(b(iSel, 0).xFtMWL, b(iSel, 0).yFtMWL), 0), Math.Round(Math.Sqrt(b(iSel, 0).xPlantLoad_MWL ^ 2 + b(iSel, 0).yPlantLoad_MWL ^ 2), 2),
				Math.Round(clsPnWModel.RRA(b(iSel, 0).xPlantLoad_MWL, b(iSel, 0).yPlantLoad_MWL), 0),
				Math.Round(Math.Sqrt(b(iSel, 0).xWindOnStructure ^ 2 + b(iSel, 0).yWindOnStructure ^ 2), 2), Math.Round(Math.Sqrt(b(iSel, 0).xMWL ^ 2 + b(iSel, 0).yMWL ^ 2), 2))
			Else
				' One row per step: a step of 15 gives angles 0, 15, … 345, 24 rows.
				For i = 0 To 359 Step iStep
					dtAll.Rows.Add(i, Math.Round(Math.Sqrt(b(iSel, i).xFtMWL ^ 2 + b(iSel, i).yFtMWL ^ 2), 2), Math.Round(clsPnWModel.RRA(b(iSel, i).xFtMWL, b(iSel, i).yFtMWL), 0),
					Math.Round(Math.Sqrt(b(iSel, i).xPlantLoad_MWL ^ 2 + b(iSel, i).yPlantLoad_MWL ^ 2), 2), Math.Round(clsPnWModel.RRA(b(iSel, i).xPlantLoad_MWL, b(iSel, i).yPlantLoad_MWL), 0),
					Math.Round(Math.Sqrt(b(iSel, i).xWindOnStructure ^ 2 + b(iSel, i).yWindOnStructure ^ 2), 2), Math.Round(Math.Sqrt(b(iSel, i).xMWL ^ 2 + b(iSel, i).yMWL ^ 2), 2))
				Next i
			End If
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub SetupGridCCTs(LoadCaseName As String)

		Dim sng1, sng2, sng3 As Single
		Dim dtFromCCTs As DataTable
		Dim dr2 As DataRow

		Try
			sng1 = 1
			sng2 = 1
			sng3 = 1
			' IsChecked is nullable; an unset state counts as unchecked, keeping every factor at 1
			' so raw values show.
			If chkLoaded.IsChecked Then
				sng1 = clsPnWModel.GetPnWOpt("loading" & LoadCaseNumber.ToString, "wnfactor", 1.0F)
				sng2 = clsPnWModel.GetPnWOpt("loading" & LoadCaseNumber.ToString, "ftfactor", 1.0F)
				sng3 = clsPnWModel.GetPnWOpt("loading" & LoadCaseNumber.ToString, "gcfactor", 1.0F)
			End If
			dtCCTs.Clear()
			' A name missing from CCTloads throws, and the message box below reports it.
			dtFromCCTs = CCTloads(LoadCaseName)
			For Each dr As DataRow In dtFromCCTs.Rows
				dr2 = dtCCTs.NewRow

				dr2("Wind Direction") = dr("windangle")
				' Tension is scaled then rounded: ftx 120.456 with ftfactor 1.5 gives 180.684,
				' shown as 180.68.
				dr2("Ft (X)") = Math.Round(dr("ftx") * sng2, 2)
				dr2("Ft (Y)") = Math.Round(dr("fty") * sng2, 2)
				dr2("Wn (X)") = Math.Round(dr("wnx cond") * sng1, 2)
				dr2("Wn (Y)") = Math.Round(dr("wny cond") * sng1, 2)
				dr2("CCT direction") = dr("cct direction")
				dr2("Num Conds") = dr("num conductors")
				dr2("Att Ht") = Math.Round(dr("attht"), 2)
				dr2("Vert tension") = Math.Round(dr("verttension") * sng3, 2)
				dtCCTs.Rows.Add(dr2)
			Next
		Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        Try
            Call SetupTables()
			grdMain.DataContext = dtAll.DefaultView
			grdCCTloads.DataContext = dtCCTs.DefaultView
			' Read before the first fill, since SetupGridAll uses it as the loop step.
			iStep = clsPnWModel.GetPnWOpt("tiploads", "step")
            cmbLoads.SelectedIndex = 0
            ' Setting SelectedIndex does not raise DropDownClosed, so the handler is called
            ' directly to fill the grids.
            Call CmbLoads_DropDownClosed(Nothing, Nothing)
        Catch ex As Exception
			MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
		End Try

    End Sub

    Private Sub ChkLoaded_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Rebuilds only the conductor table, reusing LoadCaseNumber from the last combo selection.
        Call SetupGridCCTs(cmbLoads.Text)
    End Sub

    Private Sub TabControl_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            ' The checkbox is shown only on the second tab, as its factors apply only to the
            ' conductor table.
            Select Case sender.selectedindex
                Case 0
                    chkLoaded.Visibility = Visibility.Hidden
                    lblDesc.Content = "Table shows the unfactored contribution to the tipload of each component, by wind direction."
                Case 1
                    chkLoaded.Visibility = Visibility.Visible
                    lblDesc.Content = "Table shows the factored/unfactored tensions in conductors, by wind direction."
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnuCopy1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Only the conductor table is exported, labelled with the current load case name.
            clsMisc.SaveDTtoExcel(dtCCTs, "", cmbLoads.Text)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
