''' <summary>
''' Test helper: a message box under Xvfb waits for a click for ever, so a test that takes a path
''' which shows one starts this first. It answers each message box that opens on the test's thread
''' with OK and keeps its title for the test to read.
''' </summary>
Public Class ModalCloser
    Implements IDisposable
    Private ReadOnly t As New Timer With {.Interval = 100}
    Public ReadOnly Titles As New List(Of String)
    Public Sub New()
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       Titles.Add(f.Text)
                                       f.DialogResult = DialogResult.OK
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        t.Dispose()
    End Sub
End Class
