''' <summary>
''' Shows the wait cursor over the program's windows from its creation until it is disposed:
''' Using New WaitCursor ... End Using.
''' </summary>
Public Class WaitCursor
    Implements IDisposable

    Public Sub New()
        Application.UseWaitCursor = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Application.UseWaitCursor = False
    End Sub

End Class
