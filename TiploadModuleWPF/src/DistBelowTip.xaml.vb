' Shows one grid row per row of the passed tip table, with its circuit ID, attachment height and
' distance below the pole tip, where the distance is the pole height minus the attachment height.
' Editing either number recomputes the other in the same row. On Save the attachment heights are
' copied back into the tip table by row position, and then the window closes. Row i of the grid's
' table is built from row i of the tip table, and the save step depends on that pairing.
Option Compare Text
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Controls

Public Class DistBelowTip
    Dim dv As DataView = New DataView
    Dim dt As DataTable = New DataTable("hts")
    Dim TipTable As DataTable
    Dim PoleHt As Single

    ''' <summary>
    ''' TipT is kept by reference, so SaveValues writes straight into the caller's table. PoleHt has
    ''' to be set before SetupWindow, because SetupWindow uses it.
    ''' </summary>
    Public Sub New(ByRef TipT As DataTable, PoleHt As Single)
        InitializeComponent()
        TipTable = TipT
        Me.PoleHt = PoleHt
        SetupWindow()
    End Sub
    Private Sub Window_Loaded(sender As Object, e As Windows.RoutedEventArgs)
        Try
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub SetupWindow()
        Try
            ' The columns are added only when the table has none yet, so calling this again cannot
            ' add a second set.
            If dt.Columns.Count = 0 Then 'set its columns
                With dt.Columns
                    .Add("Circuit ID")
                    .Add(New DataColumn("Distance below Tip", System.Type.GetType("System.Single")))
                    .Add(New DataColumn("Attachment Height", System.Type.GetType("System.Single")))
                End With
            End If
            dv.Table = dt
            grd1.ItemsSource = dv
            ' The sort orders only the view. The rows in dt keep the tip table's order, so
            ' SaveValues can still pair rows by index.
            dv.Sort = "[attachment height] DESC"
            dt.Columns(0).ReadOnly = True


            Dim newRow As DataRow
            For Each r In TipTable.Rows
                newRow = dt.NewRow
                newRow("circuit id") = r.item("circuit id")
                newRow("Attachment Height") = r.item("attach ht")
                ' For example, a pole height of 12.5 and an attachment height of 10.25 give 2.25,
                ' rounded to two decimals.
                newRow("Distance below Tip") = Math.Round(PoleHt - newRow("Attachment Height"), 2)
                dt.Rows.Add(newRow)
            Next

            grd1.CanUserAddRows = False
            grd1.CanUserDeleteRows = False
            grd1.CanUserReorderColumns = False


        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub Grd1_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        Try
            If IsNothing(e) = False AndAlso e.EditAction = DataGridEditAction.Commit Then
                Dim r As DataRow = e.Row.Item.row
                ' Text that is not a number makes Convert.ToSingle throw. The Catch block then
                ' reports it and cancels the edit.
                Dim NewValue As Single = Convert.ToSingle(CType(e.EditingElement, TextBox).Text)
                Dim i As String = e.Column.SortMemberPath
                Select Case i
                    Case "Distance below Tip"
                        ' For example, with a pole height of 12.5, entering 3 as the distance sets
                        ' the attachment height to 9.5.
                        r("Attachment Height") = Math.Round(PoleHt - NewValue, 2)
                    Case "Attachment Height"
                        r("Distance below Tip") = Math.Round(PoleHt - NewValue, 2)
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            e.Cancel = True
        End Try
    End Sub
    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        Try

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub SaveValues()
        Try
            For i As Short = 0 To dt.Rows.Count - 1
                Dim DTR As DataRow = dt.Rows(i)
                ' Only Attachment Height is written back. Distance below Tip is always derived
                ' from it.
                TipTable.Rows(i).Item("attach ht") = DTR.Item("Attachment Height")
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub BtnSave_Click(sender As Object, e As Windows.RoutedEventArgs)
        SaveValues()
        Me.Close()
    End Sub

End Class
