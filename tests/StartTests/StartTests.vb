Imports PnWModel

Public Class StartTests
    ''' <summary>
    ''' Start_WPF as the host runs it, on a copy of the data folder that pnw.ini in the program's data
    ''' folder names. No file made here could pass: none has an activation code ("hd") or a version.
    ''' </summary>
    <Fact>
    Public Sub StartRefusesWithoutALicenceAndRefusesBadAndExpiredFiles()
        ModelSetup.Api()
        Dim ini = IO.Path.Combine(DataDir, "pnw.ini")
        Dim json = IO.File.ReadAllText(ini).Replace("/usr/share/SylaVia/polesnwires", DataDir)
        IO.File.WriteAllText(ini, json)
        Dim licence = IO.Path.Combine(DataDir, "licence.dat")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            WithDataFolderIni(json,
                Sub()
                    Using closer As New ModalCloser
                        ' No licence file: the options and the database load, the trial values
                        ' are set, and the start refuses without a message.
                        Assert.False(StartOnce())
                        Assert.True(GlobalProperties.Trialmode)
                        Assert.Equal("TRIAL MODE", clsGlobalProperties.LicenceFileValues("company"))
                        Assert.Equal(IO.Path.Combine(DataDir, "pnw.ini"), CStr(clspnwmodel.CommonInfo("polesnwiresinipath")).Replace("\", "/"))
                        Assert.True(Structures.modDBs.CondDB.Contains("AAAC7/4.50"))
                        Assert.Empty(closer.Titles)
                        ' A file that does not decrypt gives no values and is refused.
                        IO.File.WriteAllText(licence, "this is not a licence file")
                        Assert.False(StartOnce())
                        Assert.False(GlobalProperties.Trialmode)
                        Assert.Empty(clsGlobalProperties.LicenceFileValues)
                        ' One whose expiry date is past is refused with the expiry message.
                        closer.Titles.Clear()
                        IO.File.WriteAllText(licence, modEncry.Encrypt(Join({"", "program=pnw", "company=test", "serial=test", "licenceexpires=01/01/2000", ""}, vbCrLf)))
                        Assert.False(StartOnce())
                        Assert.Equal("01/01/2000", clsGlobalProperties.LicenceFileValues("licenceexpires"))
                        Assert.Equal({clsStartup.Start_WPF.AppName}, closer.Titles)
                    End Using
                End Sub)
        Finally
            IO.File.Delete(licence)
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Function StartOnce() As Boolean
        clsGlobalProperties.LicenceFileValues.Clear()
        ' each start loads the database again, into the collections of the one before
        modCommonAPI_model.ClearCollections()
        Dim ok = New clsStartup.Start_WPF("7;0;0").OnStart()
        APICommon.clsAPICommon.LoadDBThread.Join()
        Return ok
    End Function

    ''' <summary>
    ''' The floating-licence client reads the server from client.ini (127.0.0.1) and the stand-in
    ''' server there refuses it.
    ''' </summary>
    <Fact>
    Public Sub FloatingLicenceClientIsRefusedByTheServer()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim server = licenceserver.LicenceServer.Start(CInt(IO.File.ReadAllLines("client.ini")(1)))
        Try
            Dim answered As New Threading.ManualResetEventSlim
            Dim client As New clsNetworkClient.LicenceClient
            AddHandler client.InitialResponseFromServerReceived, Sub() answered.Set()
            Assert.Equal("127.0.0.1", client.ServerHostName)
            client.InitialSend()
            Assert.True(answered.Wait(10000))
            Assert.False(client.LicenceAvailable)
            Assert.Contains("sending:start^", client.MsgText.Text)
        Finally
            server.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The activation request carries this machine's drive code, and the start checks a licence's
    ''' code against it: here there is no drive serial, so no code passes (licence type 0), and no
    ''' removable drive holds a licence (types 1 and 7).
    ''' </summary>
    <Fact>
    Public Sub ActivationCodesBindToNoMachineHere()
        ModelSetup.Api()
        Assert.ThrowsAny(Of Exception)(Function() LicenceTypes.modTypeChecks.GetCodeFromHardDrive(IO.Path.GetPathRoot(AppDomain.CurrentDomain.BaseDirectory)))
        Assert.False(LicenceTypes.modTypeChecks.CheckLicenceByType(""))
        Assert.Equal("", LicenceTypes.modTypeChecks.USBLicence())
    End Sub

    ''' <summary>
    ''' Behind the check: the main window's Modules menu opens the Forms module windows with the model
    ''' and the dialogs they call, and sets the inputs of a WPF one.
    ''' </summary>
    <Fact>
    Public Sub TheMainMenuOpensTheFormsModuleWindows()
        Using closer As New ModalCloser, f As New PnwNet.frmMain(ModelSetup.Api())
            f.Show()
            Dim menu = CType(f.MainMenuStrip.Items(0), ToolStripMenuItem)
            For Each item In {("Tip loads", "frmTipLoad"), ("Batch tip loads", "frmBatchTip"), ("Sag and tension", "frmSagTenAlone"),
                              ("Stored stringing tables", "frmMain"), ("Stays", "frmStaysModule")}
                menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = item.Item1).PerformClick()
                Application.DoEvents()
                Dim opened = Application.OpenForms.Cast(Of Form).Where(Function(w) w IsNot f AndAlso w.GetType.Name = item.Item2).ToList
                Assert.True(opened.Count = 1, item.Item1)
                opened(0).Close()
            Next
            ' Sag and tension's Sag from Field, twice: the sag worked out in its dialog lands in the sag
            ' box (poles 10 m, span 100 m, measured at mid span 8 m, then 7.5 m).
            Dim inSpan = "8"
            Using t As New Timer With {.Interval = 200}
                AddHandler t.Tick, Sub()
                                       Dim d = Application.OpenForms.OfType(Of SagFromField.SagFromField).FirstOrDefault
                                       If d Is Nothing OrElse Not d.Visible Then Return
                                       For Each b In {("txtLAttHt", "10"), ("txtRAttHt", "10"), ("txtSpan", "100"), ("txtDistFromLeft", "50"), ("txtMidClearance", inSpan)}
                                           d.Controls.Find(b.Item1, False)(0).Text = b.Item2
                                       Next
                                       d.AcceptButton.PerformClick()
                                   End Sub
                t.Start()
                menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Sag and tension").PerformClick()
                Dim sagTen = Application.OpenForms.OfType(Of SagTensionModule.frmSagTenAlone).Single
                sagTen.btnSagField.PerformClick()
                Assert.Equal("2", sagTen.txtSag.Text)
                inSpan = "7.5"
                sagTen.btnSagField.PerformClick()
                Assert.Equal("2.5", sagTen.txtSag.Text)
                ' The MES box's double-click adds MEScalc's window to the model's open windows through what the
                ' host handed in, as its line is written (the window itself is WPF, which Mono can't load).
                Dim handed As Object = GetType(SagTensionModule.frmSagTenAlone).GetField("_PnwModel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(sagTen)
                handed.clspnwmodel.OpenForms.Add(sagTen)
                Assert.True(PnWModel.clspnwmodel.OpenForms.Remove(sagTen))
                sagTen.Close()
            End Using
            ' No window showed an error; the one message is the options dialog's, WPF, which Mono can't load.
            Assert.Equal({"Options"}, closer.Titles)

            ' The foundation window (WPF) starts from the pole the options give: 12.5 m, sunk 12.5 × 0.1 + 0.6,
            ' its footing 2.5 % of its length. Mono can't load the window: the click ends in its exception,
            ' after the host has set the window's inputs.
            Assert.ThrowsAny(Of Exception)(Sub() menu.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Pole foundations").PerformClick())
            Assert.Equal({12.5F, 1.85F}, {PoleFoundations.modValues.Length, PoleFoundations.modValues.Sunk})
            Assert.Equal(312, Math.Round(PoleFoundations.modValues.Length * PoleFoundations.modValues.DefPoleDiam / 100 * 1000, 0))
        End Using
    End Sub

End Class
