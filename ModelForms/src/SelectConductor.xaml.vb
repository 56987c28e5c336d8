''' <summary>
''' Conductor picker: lists the conductors of the database, narrowed by the text typed in Find
''' (code or names). The caller sets SelectedConductorCode to the current code, shows the window
''' modally and reads SelectedConductorCode back: the picked code, or "" when cancelled.
''' </summary>
Public Class SelectConductor
    Private ReadOnly dvConds As New DataView
    Public Property SelectedConductorCode As String = ""

    Public Sub New(api As clspnwmodel)
        InitializeComponent()
        Dim dt As New DataTable
        For Each col As String In {"Code", "Name", "Description", "Material", "Set"}
            dt.Columns.Add(col)
        Next
        For Each cond As CondParameters In clspnwmodel.CondDB
            dt.Rows.Add(cond.Code, cond.Name1, cond.Name2, cond.Material, cond.SetName)
        Next
        dvConds.Table = dt
        grdConds.ItemsSource = dvConds
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' The current code is shown selected.
        For Each drv As DataRowView In dvConds
            If String.Equals(CStr(drv("Code")), SelectedConductorCode, StringComparison.OrdinalIgnoreCase) Then
                grdConds.SelectedItem = drv
                grdConds.ScrollIntoView(drv)
                Exit For
            End If
        Next
        txtFind.Focus()
    End Sub

    Private Sub txtFind_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim s As String = txtFind.Text.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
        dvConds.RowFilter = If(s = "", "", $"Code LIKE '%{s}%' OR Name LIKE '%{s}%' OR Description LIKE '%{s}%'")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        If grdConds.SelectedItem Is Nothing Then Exit Sub
        SelectedConductorCode = CStr(CType(grdConds.SelectedItem, DataRowView)("Code"))
        DialogResult = True
    End Sub

    Private Sub grdConds_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        btnOK_Click(sender, Nothing)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        SelectedConductorCode = ""
        DialogResult = False
    End Sub
End Class
