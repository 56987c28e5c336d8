' Event handlers for the main window's controls, each reading control state and pushing it into
' the model or the screen. Plant combo boxes fill attachment height and direction from the plant
' database. The charts menu passes the included load cases to a report dialog. A grid edit commits
' its whole row, and choosing field data as the tension type fetches and stores a tension. Other
' handlers reload options after a multiplier dialog saves, warn about invalid pole ID characters,
' and rebuild filters. Option Strict Off lets late-bound calls such as row.item and
' sender.datacontext compile, and exceptions are shown in a message box captioned with assembly
' and method name.
Option Compare Text
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports PnWModel.clspnwmodel
Imports System.Data
Imports SagFromField
Imports Structures.modStructures
Partial Public Class TiploadMainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' The text is looked up as a key in PlantDB after the dropdown closes. On a match, the plant's
    ''' attachment height and orientation are copied into the plant 1 boxes. Text that is not a key
    ''' leaves both boxes unchanged.
    ''' </summary>
    Private Sub CmbPlant1_DropDownClosed(sender As Object, e As EventArgs) Handles cmbPlant1.DropDownClosed
        Try
            If api.PlantDB.Contains(cmbPlant1.Text) Then
                Dim q = DirectCast(api.PlantDB.Item(cmbPlant1.Text), aPlant)
                txtAttHtPlant1.Text = q.attachHt
                txtDirPlant1.Text = q.orientation

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as the plant 1 handler, writing to the second plant's boxes.
    ''' </summary>
    Private Sub CmbPlant2_DropDownClosed(sender As Object, e As EventArgs) Handles cmbPlant2.DropDownClosed
        Try
            If api.PlantDB.Contains(cmbPlant2.Text) Then
                Dim q = DirectCast(api.PlantDB.Item(cmbPlant2.Text), aPlant)
                txtAttHtPlant2.Text = q.attachHt
                txtDirPlant2.Text = q.orientation
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub MnuCharts_Click(sender As Object, e As RoutedEventArgs) Handles mnuCharts.Click
        Try
            Dim report As New ChartReports(api)
            Dim cases As New List(Of String)
            ' Only rows whose "include" cell converts to True add their "loadcase" value, in grid
            ' order. A cell that cannot convert to Boolean throws and is reported by the catch
            ' block.
            For Each row In dt_LoadGrid.Rows
                If row.item("include") Then
                    cases.Add(row.item("loadcase"))
                End If
            Next
            report.cmbCases.ItemsSource = cases
            report.ASource = ClsModel.FullReport
            ' Modal, so this handler does not return until the report window closes.
            report.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Cancelled edits are ignored. A committed cell edit is widened to a commit of the whole row,
    ''' so the bound row gets every edited value at once.
    ''' </summary>
    Private Sub GridCCTs_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs) Handles GridCCTs.CellEditEnding
        If e.EditAction <> DataGridEditAction.Commit Then Exit Sub
        Debug.Print("GridCCTs_CellEditEnding")
        ' CommitEdit at row level raises CellEditEnding again. Detaching the handler first stops
        ' it from re-entering itself; it is reattached afterwards.
        RemoveHandler GridCCTs.CellEditEnding, AddressOf GridCCTs_CellEditEnding
        GridCCTs.CommitEdit(DataGridEditingUnit.Row, True)
        AddHandler GridCCTs.CellEditEnding, AddressOf GridCCTs_CellEditEnding
    End Sub
    Private Sub tenstype_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            Dim args As IList = e.AddedItems
            ' Option Compare Text makes this match case-insensitive. If the selection is cleared,
            ' AddedItems is empty and nothing is done.
            If args.Count > 0 AndAlso args(0) = "Field Data" Then 'set the value to the value obtained from the field data 
                ' Reads the DataRow behind the sender's data context through late binding.
                Dim row As DataRow = sender.datacontext.row
                ' The result is a pair. Item1 is the tension written to "tensvalue", and Item2 is
                ' saved with the row as its field data.
                Dim res = ClsModel.GetStringingTensionFromFieldData(row("conductor"), row("mes"), row("span length"), row("vertical"), row("unique"))
                row("tensvalue") = res.Item1
                ClsModel.SaveFieldData(row, res.Item2)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SetMult_Click(sender As Object, e As RoutedEventArgs) Handles SetMult.Click
        Try
            Dim f As New TopoMult.topomult(api)
            f.ShowDialog()
            ' The options are reloaded only when the dialog reports saved values. Closing without
            ' saving keeps the current options.
            If f.ValuesSaved = True Then
                api.LoadOpts()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub PolarDiagram_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles PolarDiagram.MouseMove
        Try
            Dim pos = Input.Mouse.GetPosition(PolarDiagram)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub btnChangeFilter_Click(sender As Object, e As RoutedEventArgs) Handles btnChangeFilter.Click
        ChangePoleTypeFilter()
    End Sub
    Private Sub btnChangeFilter_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles btnChangeFilter.MouseDoubleClick
        ChangePoleTypeFilter()
    End Sub
    Private Sub txtID_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtID.LostFocus
        Try
            ' A difference after CleanInput means the ID holds characters that CleanInput alters.
            ' The user is only warned, and the text box is left as typed.
            If txtID.Text <> Structures.modFunctions.CleanInput(txtID.Text) Then
                MsgBox("Replace invalid characters in pole ID", MsgBoxStyle.Information, "Pole ID")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub chkFilterPlant_Checked(sender As Object, e As RoutedEventArgs)
        SetUpPlantTabs("")
    End Sub


End Class
