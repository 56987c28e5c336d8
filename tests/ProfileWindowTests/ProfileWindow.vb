''' <summary>
''' Test helper: frmProfile shown on a sample profile saved as a .pnwx and opened through its own
''' OpenFile, as File > Open does; closing it answers its save question.
''' </summary>
Public Class ProfileWindow
    Implements IDisposable
    Public ReadOnly Form As Profile.frmProfile
    Public ReadOnly File As String = IO.Path.Combine(IO.Path.GetTempPath, "profilewindow.pnwx")
    Public ReadOnly Messages As New ModalCloser

    Public Sub New()
        ProfileSample.Make()
        ProfileSample.Save(File)
        Form = New Profile.frmProfile(ModelSetup.Api())
        Form.Show()
        ' Opening asks whether the profile made before is to be saved first.
        Form.OpenFile(File)
        Application.DoEvents()
        Messages.Titles.Clear()
    End Sub

    ''' <summary>Clicks a menu item of the window, named as its field.</summary>
    Public Sub Click(item As String)
        CType(GetType(Profile.frmProfile).GetField("_" & item, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), ToolStripItem).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs the window's messages until done, at most a minute.</summary>
    Public Shared Sub WaitFor(done As Func(Of Boolean))
        Dim t = Now
        While Not done() AndAlso (Now - t).TotalSeconds < 60
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>Closes the window and any other the test left open.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Messages.Dispose()
    End Sub
End Class
