''' <summary>
''' Test helper: frmProfile shown on a sample profile saved as a .pnwx and opened through its own
''' OpenFile, as File > Open does; closing it answers its save question.
''' </summary>
Public Class ProfileWindow
    Implements IDisposable
    Public ReadOnly Form As Profile.frmProfile
    Public ReadOnly File As String = IO.Path.Combine(IO.Path.GetTempPath, "profilewindow.pnwx")
    Public ReadOnly Messages As New ModalCloser

    ''' <summary>The timer by which Messages answers message boxes OK: a test that answers them itself stops it meanwhile.</summary>
    Public ReadOnly Property MessagesTimer As Timer
        Get
            Return CType(GetType(ModalCloser).GetField("t", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Messages), Timer)
        End Get
    End Property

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

''' <summary>Test helper: runs an action, from a Forms timer, on each window other than the profile (message boxes too) while it lives.</summary>
Friend Class OnForms
    Implements IDisposable
    Private ReadOnly t As New Timer With {.Interval = 50}
    Public Sub New(act As Action(Of Form))
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not TypeOf f Is Profile.frmProfile Then act(f)
                               Next
                           End Sub
        t.Start()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        t.Dispose()
    End Sub
End Class
