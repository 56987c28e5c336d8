''' <summary>
''' The main window. Its Modules menu opens the module windows with the model that Start_WPF set
''' up: Forms windows with Show, WPF windows through modFns.WPFWindow, programs of their own from
''' the program's folder.
''' </summary>
Public Class frmMain
    Inherits Form
    Private ReadOnly Api As PnWModel.clspnwmodel
    Private ReadOnly mnuModules As New ToolStripMenuItem("&Modules")

    Public Sub New(ByVal TheApi As PnWModel.clspnwmodel)
        Api = TheApi
        Text = Application.ProductName & " " & CStr(PnWModel.clspnwmodel.CommonInfo("version_full"))
        Size = New Size(800, 600)
        Dim menu As New MenuStrip
        menu.Items.Add(mnuModules)
        MainMenuStrip = menu
        Controls.Add(menu)
        AddModuleMenuItems()
    End Sub

    ''' <summary>
    ''' One line per module window; each part adds its own here when it joins the build.
    ''' </summary>
    Private Sub AddModuleMenuItems()
        AddItem("Topographic multipliers", Sub() ShowWPF(New TopoMult.topomult(Api)))
        AddItem("Profile circuit colours", Sub() StartProgram("setdefcolours.exe"))
        AddItem("Database password", Sub() StartProgram("DBPasswd.exe"))
        AddItem("Activation", Sub() modMain.ShowActivation())
    End Sub

    Private Sub AddItem(ByVal Title As String, ByVal Open As Action)
        mnuModules.DropDownItems.Add(Title, Nothing, Sub() Open())
    End Sub

    Private Sub ShowWPF(ByVal w As System.Windows.Window)
        PnWModel.modFns.WPFWindow(CObj(w))
        w.Show()
    End Sub

    Private Sub StartProgram(ByVal ExeName As String)
        Process.Start(IO.Path.Combine(Application.StartupPath, ExeName))
    End Sub
End Class
