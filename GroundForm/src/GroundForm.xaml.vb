' Shows the shared ground table dt_ground in an editable grid, and ProfileCommon.gndType sets the
' window title, which columns are hidden and whether easting and northing can be edited. On load
' the grid is bound through a DataView, and handlers are attached to the table's RowChanged and
' RowDeleted events. Each edited row goes through GndRowChangedEX, which fills in derived values,
' and then RedrawNow is raised so a listener can redraw. Context-menu items copy the current row
' and insert the copy before or after it through CopyAndInsertGndDataPoint. Closing the window
' detaches both handlers and sets HasBeenClosed for the owner to check.
Option Compare Text
Imports ProfileFunctions.modCommonStuff
Imports clsProfileCommon
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class GroundForm
    Public Event RedrawNow()
    Dim dvGridSource As New DataView
    Public HasBeenClosed As Boolean = False
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            dvGridSource.Table = dt_ground
            ' Only chainage/level ground (type 1) is sorted, so the grid lists its points in
            ' chainage order whatever order the rows have in the table; the other types show rows
            ' in table order.
            If clsProfileCommon.ProfileCommon.gndType = 1 Then dvGridSource.Sort = "chainage"
            grdGnd.ItemsSource = dvGridSource
            SetupGridColumns()
            ' These handlers are removed again in GroundForm_Closed, so the shared table stops
            ' calling into this window once it has closed.
            AddHandler dt_ground.RowChanged, AddressOf GndRowChanged
            AddHandler dt_ground.RowDeleted, AddressOf DeletedRow
            grdGnd.ClipboardCopyMode = DataGridClipboardCopyMode.IncludeHeader
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub DeletedRow(sender As Object, e As DataRowChangeEventArgs)
        Try
            ' The handler is detached while listeners redraw so that any deletion they cause does
            ' not re-enter this method, and it is attached again afterwards.
            RemoveHandler dt_ground.RowDeleted, AddressOf DeletedRow
            RaiseEvent RedrawNow()
            Me.Focus()
            AddHandler dt_ground.RowDeleted, AddressOf DeletedRow
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub SetupGridColumns()

        Try
            Dim hiddenColumns As String()
            ' Starts as an empty array, so type 2 or any unlisted type hides no columns and every
            ' column gets width 100.
            ReDim hiddenColumns(-1)
            Select Case clsProfileCommon.ProfileCommon.gndType
                Case 1
                    hiddenColumns = {"distance", "slope"}
                    Me.Title = "Groundline - Chainage/Level"
                    ' Types 1 and 2 lose the grid's context menu, so the insert before/after items
                    ' are offered only for types 3 and 4.
                    grdGnd.ContextMenu = Nothing
                Case 2
                    Me.Title = "Easting/Northing/Elevation"
                    grdGnd.ContextMenu = Nothing
                Case 3
                    hiddenColumns = {"chainage", "level", "easting", "northing"}
                    Me.Title = "Groundline - Distance along slope/Angle"
                Case 4
                    hiddenColumns = {"chainage", "level", "easting", "northing"}
                    Me.Title = "Groundline - Chainage/Angle"
            End Select
            For Each col As DataGridColumn In grdGnd.Columns
                If hiddenColumns.Contains(col.Header.tolower) Then
                    col.Visibility = Visibility.Hidden
                Else
                    col.Width = 100
                End If
                Select Case col.Header.tolower
                    Case "easting", "northing"
                        ' Easting and northing are editable only for type 2; for type 1
                        ' GndRowChangedEX fills them from the chainage.
                        col.IsReadOnly = clsProfileCommon.ProfileCommon.gndType <> 2
                    Case Else

                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub NewRowInGnd(sender As Object, e As DataTableNewRowEventArgs)
        Try
            Dim r As DataRow = e.Row
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub GndRowChanged(sender As Object, e As DataRowChangeEventArgs)
        ' The handler is detached first because GndRowChangedEX writes easting, northing and
        ' default values into the changed row, and each of those assignments raises RowChanged
        ' again; without the detach this method would recurse. Focus then returns to the window
        ' before the handler is attached again.
        RemoveHandler dt_ground.RowChanged, AddressOf GndRowChanged
        GndRowChangedEX(sender, e)
        RaiseEvent RedrawNow()
        Me.Focus()
        AddHandler dt_ground.RowChanged, AddressOf GndRowChanged

    End Sub
    Private Sub MnuBefore_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' CurrentItem is a DataRowView from dvGridSource and its row is read late-bound; if
            ' there is no current item, the exception is shown in the message box.
            Dim gndRow As DataRow = grdGnd.CurrentItem.row
            ' Relativ 0 places the copy before the current row.
            CopyAndInsertGndDataPoint(0, gndRow)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub MnuAfter_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim gndRow As DataRow = grdGnd.CurrentItem.row
            ' Relativ 1 places the copy after the current row.
            CopyAndInsertGndDataPoint(1, gndRow)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    Private Sub GroundForm_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        HasBeenClosed = True
        RemoveHandler dt_ground.RowChanged, AddressOf GndRowChanged
        RemoveHandler dt_ground.RowDeleted, AddressOf DeletedRow
    End Sub
End Class
