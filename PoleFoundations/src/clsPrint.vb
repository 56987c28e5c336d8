''' <summary>
''' Prints a window's content on the printer the user picks, under the given title.
''' </summary>
Friend Class clsPrint
    Private ReadOnly mWindow As Window

    Public Sub New(aWindow As Window)
        mWindow = aWindow
    End Sub

    Public Sub Printout(title As String)
        Dim pd As New PrintDialog
        If pd.ShowDialog() = True Then pd.PrintVisual(CType(mWindow.Content, Media.Visual), title)
    End Sub
End Class
