''' <summary>Helpers shared by the WPF module windows.</summary>
Public Class clsWPFcommon
    ''' <summary>Empties every TextBox set visible inside parent (a window or panel), at any depth.</summary>
    Public Shared Sub ClearAllVisibleTextboxes(parent As DependencyObject)
        For Each child In LogicalTreeHelper.GetChildren(parent)
            If TypeOf child Is TextBox AndAlso CType(child, TextBox).Visibility = Visibility.Visible Then CType(child, TextBox).Clear()
            If TypeOf child Is DependencyObject Then ClearAllVisibleTextboxes(child)
        Next
    End Sub
End Class
