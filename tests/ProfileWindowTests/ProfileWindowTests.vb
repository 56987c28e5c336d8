''' <summary>
''' Opens the sample profile, checks its poles, its circuit segments and the drawn block's entity
''' count, then runs Save As with FileDialogAnswer supplying the path and waits up to 20 seconds for
''' the file to appear.
''' </summary>
Public Class ProfileWindowTests
    <Fact>
    Public Sub OpenedProfileIsDrawnAndSavedAs()
        Using w As New ProfileWindow
            ' Ground, three poles and the circuits of two spans at their temperatures.
            Assert.Equal(3, dt_profpoles.Rows.Count)
            Assert.Equal(6, Profile.Common_Variables.CCTSegs.Count)
            Dim n As Integer = 0
            Dim h = Lcad.BlockGetFirstEnt(Global.GUI.GUIcommon.hBLock)
            While h <> 0
                n += 1 : h = Lcad.BlockGetNextEnt(Global.GUI.GUIcommon.hBLock, h)
            End While
            ' More than ten entities must be drawn, and the count is the failure message.
            Assert.True(n > 10, n.ToString)
            Dim saveAs = IO.Path.Combine(IO.Path.GetTempPath, "profilewindow-saveas.pnwx")
            ' The old file is deleted first, so the wait ends only on the new save.
            IO.File.Delete(saveAs)
            Using New FileDialogAnswer(saveAs)
                w.Click("SaveAsToolStripMenuItem")
                Dim t = Now
                While Not IO.File.Exists(saveAs) AndAlso (Now - t).TotalSeconds < 20
                    Application.DoEvents()
                End While
            End Using
            Assert.True(IO.File.Exists(saveAs))
            Assert.Empty(w.Messages.Titles)
        End Using
    End Sub
End Class
