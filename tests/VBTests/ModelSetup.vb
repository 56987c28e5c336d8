''' <summary>
''' Test helper: copies the shipped data folder to a temporary folder and creates the model there in
''' the order Start_WPF uses (options path, model, options, metric flag, database path, database
''' load), once for the test run.
''' </summary>
Public Module ModelSetup
    Private _api As PnWModel.clspnwmodel
    Public DataDir As String

    Public Function Api() As PnWModel.clspnwmodel
        If _api Is Nothing Then
            Dim src = AppDomain.CurrentDomain.BaseDirectory
            Do Until IO.Directory.Exists(IO.Path.Combine(src, "data", "polesnwires"))
                src = IO.Path.GetDirectoryName(src.TrimEnd(IO.Path.DirectorySeparatorChar))
            Loop
            src = IO.Path.Combine(src, "data", "polesnwires")
            DataDir = IO.Path.Combine(IO.Path.GetTempPath, "pnwtest_" & Guid.NewGuid.ToString("N"))
            IO.Directory.CreateDirectory(DataDir)
            For Each f In IO.Directory.GetFiles(src)
                IO.File.Copy(f, IO.Path.Combine(DataDir, IO.Path.GetFileName(f)))
            Next
            Dim info = PnWModel.clspnwmodel.CommonInfo
            info("polesnwiresinipath") = IO.Path.Combine(DataDir, "pnw.ini")
            _api = New PnWModel.clspnwmodel("blah")
            _api.LoadOpts()
            PnWModel.modCommonAPI_model.ReloadAndResetOptions()
            PnWModel.clspnwmodel.Metric = CBool(PnWModel.clspnwmodel.GetPnWOpt("misc", "metric"))
            PnWModel.clspnwmodel.StressStrain = Not PnWModel.clspnwmodel.Metric
            info("optionsinipath") = IO.Path.Combine(DataDir, "options.ini")
            info("dbpath") = IO.Path.Combine(DataDir, CStr(PnWModel.clspnwmodel.GetPnWOpt("misc", "database")))
            LoadDatabase()
        End If
        Return _api
    End Function

    ''' <summary>Sets the database path as Start_WPF does, which loads it on a thread, and waits for it.</summary>
    Public Sub LoadDatabase()
        PnWModel.clspnwmodel.PnWDB = CStr(PnWModel.clspnwmodel.CommonInfo("dbpath"))
        APICommon.clsAPICommon.LoadDBThread.Join()
    End Sub

    ''' <summary>Runs body with pnw.ini in the program's data folder holding json, then puts back the file that was there.</summary>
    Public Sub WithDataFolderIni(json As String, body As Action)
        Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SylaVia", "polesnwires")
        IO.Directory.CreateDirectory(dir)
        Dim ini = IO.Path.Combine(dir, "pnw.ini")
        Dim saved = If(IO.File.Exists(ini), IO.File.ReadAllText(ini), Nothing)
        Try
            IO.File.WriteAllText(ini, json)
            body()
        Finally
            If saved Is Nothing Then IO.File.Delete(ini) Else IO.File.WriteAllText(ini, saved)
        End Try
    End Sub
End Module
