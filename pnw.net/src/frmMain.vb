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
        Dim info = PnWModel.clspnwmodel.CommonInfo
        Try
            InitiateOptions()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Options")
        End Try
        BririRex.clsBririRex.Metric = PnWModel.clspnwmodel.Metric
        AddItem("Options", Sub() OptionsWPF.API.Display())
        AddItem("Database", Sub() ShowWPF(New DatabaseUI_WPF.DBUI(Api)))
        AddItem("Tip loads", Sub() Call New TipLoadModele.frmTipLoad().Show())
        AddItem("Batch tip loads", Sub() Call New batchtipload.frmBatchTip(Api).Show())
        AddItem("Sag and tension", Sub() Call New SagTensionModule.frmSagTenAlone(New BririRex.clsBririRex, BririRex.clsBririRex.CondDB, 603, PnWModel.GlobalProperties.Trialmode, 0, New SagFromField.SagFromField("SagTen"), New With {.clspnwmodel = Api}).Show())
        AddItem("Stress-strain sag and tension", Sub() Call New clsCTConn.clsCT1(PnWModel.GlobalProperties.Trialmode, Api).ShowTheUI(False))
        AddItem("Stringing tables", Sub()
                                        Dim st As New clsStringTables.StringingTables(Api)
                                    End Sub)
        AddItem("Stored stringing tables", Sub() Call New clsstrtable3.frmMain().Show())
        AddItem("Conductor spacing", Sub() ShowWPF(New ConductorSpacing.conductorSpacing(Api)))
        AddItem("Pole strength", Sub() ShowWPF(New PoleStrength.PoleStrengthWPF(Api)))
        AddItem("Pole foundations", Sub() ShowFoundations())
        AddItem("Stays", Sub()
                             cls2Stays.Settings.GetData("Stays;" & CStr(info("optionsinipath")) & ";;" & CStr(info("version")))
                             Call New cls2Stays.frmStaysModule().Show()
                         End Sub)
        AddItem("Topographic multipliers", Sub() ShowWPF(New TopoMult.topomult(Api)))
        AddItem("Profile", Sub() ShowProfile())
        AddItem("Profile (WPF)", Sub() ShowWPF(New Profiler_WPF.Profiler(Api, CStr(PnWModel.clsGlobalProperties.LicenceFileValues("serial")), PnWModel.GlobalProperties.Trialmode)))
        AddItem("Profile circuit colours", Sub() StartProgram("setdefcolours.exe"))
        AddItem("Database password", Sub() StartProgram("DBPasswd.exe"))
        AddItem("Activation", Sub() modMain.ShowActivation())
    End Sub

    ''' <summary>
    ''' The options dialog (WPF) reads its options.json once; the reports' options pages use it too.
    ''' </summary>
    Private Sub InitiateOptions()
        OptionsWPF.API.Initiate(CStr(PnWModel.clspnwmodel.CommonInfo("optionsinipath")), CStr(PnWModel.clspnwmodel.CommonInfo("version")))
    End Sub

    ''' <summary>
    ''' The foundation window takes its pole from the default pole length, diameter (a percentage of
    ''' the length) and the sinking rule of the options (depth = length × sinka + sinkb), and the soil
    ''' types from the database.
    ''' </summary>
    Private Sub ShowFoundations()
        PoleFoundations.modValues.Length = CSng(PnWModel.clspnwmodel.GetPnWOpt("poles", "defaultpolelen", "12.5"))
        PoleFoundations.modValues.DefPoleDiam = CSng(PnWModel.clspnwmodel.GetPnWOpt("poles", "defpolediam", "2.5"))
        PoleFoundations.modValues.Sunk = CSng(Math.Round(PoleFoundations.modValues.Length * CSng(PnWModel.clspnwmodel.GetPnWOpt("poles", "sinka", ".1")) + CSng(PnWModel.clspnwmodel.GetPnWOpt("poles", "sinkb", ".6")), 2))
        PoleFoundations.modValues.SoilsTable = Structures.modDBs.Soil_table
        ShowFoundationsWindow()
    End Sub

    ''' <summary>
    ''' Apart from the inputs, so that they are set where the window can't load (Mono fails a method
    ''' that names a WPF window when it compiles it).
    ''' </summary>
    Private Sub ShowFoundationsWindow()
        ShowWPF(New PoleFoundations.PoleFoundations())
    End Sub

    ''' <summary>
    ''' One profile window at a time, as the profile parts share its tables: the menu brings an open one
    ''' forward, and its closing lets the next one open.
    ''' </summary>
    Private ProfileWindow As Profile.frmProfile
    Private Sub ShowProfile()
        If ProfileWindow Is Nothing Then
            ProfileWindow = New Profile.frmProfile(Api)
            AddHandler ProfileWindow.ProfileIsClosed, Sub() ProfileWindow = Nothing
            ProfileWindow.Show()
        Else
            ProfileWindow.Activate()
        End If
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
