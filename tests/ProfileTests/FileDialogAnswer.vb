''' <summary>
''' Test helper: answers each file dialog that opens on the test's thread with a file name, as a
''' user who types it and presses Open or Save. Mono's dialog needs the desktop folder, which a
''' bare machine lacks, so it is made first.
''' </summary>
Public Class FileDialogAnswer
    Implements IDisposable
    Private ReadOnly t As New Timer With {.Interval = 100}
    Public Sub New(FileName As String)
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   Dim all = Controls(f).ToList()
                                   Dim name = all.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                                   Dim ok = all.OfType(Of Button).FirstOrDefault(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", "")))
                                   If name IsNot Nothing AndAlso ok IsNot Nothing Then
                                       name.Text = FileName
                                       ok.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub
    Private Shared Function Controls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        t.Dispose()
    End Sub
End Class
