''' <summary>Helpers shared by the WPF module windows.</summary>
Public Class clsWPFcommon
    ''' <summary>Empties every TextBox set visible inside parent (a window or panel), at any depth.</summary>
    Public Shared Sub ClearAllVisibleTextboxes(parent As DependencyObject)
        For Each child In LogicalTreeHelper.GetChildren(parent)
            If TypeOf child Is TextBox AndAlso CType(child, TextBox).Visibility = Visibility.Visible Then CType(child, TextBox).Clear()
            If TypeOf child Is DependencyObject Then ClearAllVisibleTextboxes(child)
        Next
    End Sub

    ''' <summary>The row index ("row") and column ("col", -1 off a cell) of the data grid row clicked; Nothing when the click is on no row.</summary>
    Public Function GetRowColValue(e As System.Windows.Input.MouseButtonEventArgs) As Dictionary(Of String, String)
        Dim dep As DependencyObject = TryCast(e.OriginalSource, DependencyObject)
        Dim col As Integer = -1
        While dep IsNot Nothing AndAlso Not TypeOf dep Is DataGridRow
            If TypeOf dep Is DataGridCell Then col = CType(dep, DataGridCell).Column.DisplayIndex
            dep = System.Windows.Media.VisualTreeHelper.GetParent(dep)
        End While
        If dep Is Nothing Then Return Nothing
        Dim row As DataGridRow = CType(dep, DataGridRow)
        Return New Dictionary(Of String, String) From {{"row", row.GetIndex.ToString}, {"col", col.ToString}}
    End Function
End Class
