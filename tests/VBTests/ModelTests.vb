Imports PnWModel
Imports Structures

Public Class ModelOptionsTests
    ''' <summary>
    ''' ModelSetup.Api builds the model only on its first call and caches it. Every test class here
    ''' therefore shares one model, one temporary data folder, and the static options and
    ''' collections. That is why tests that change any of them put them back in a Finally block.
    ''' </summary>
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    <Fact>
    Public Sub SetPnWOptIsWrittenToPnwIniAndReadBackAfterLoadOpts()
        Try
            ' SetPnWOpt is expected to succeed and to write straight to the pnw.ini that
            ' ModelSetup pointed into the temporary folder, so the file text can be checked on the
            ' next line.
            Assert.True(clspnwmodel.SetPnWOpt("sagten", "defspan", "120"))
            Assert.Contains("""defspan"": ""120""", IO.File.ReadAllText(CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))))
            ' The options are reloaded before reading, so GetPnWOpt sees the file as it now
            ' stands.
            api.LoadOpts()
            ' The default's type decides the result's type; a missing key gives the default.
            Assert.Equal(120.0F, clspnwmodel.GetPnWOpt("sagten", "defspan", 0.0F))
            Assert.Equal(2.5F, clspnwmodel.GetPnWOpt("sagten", "nosuchkey", 2.5F))
            ' A missing section falls back to the default in the same way as a missing key.
            Assert.Equal("x", clspnwmodel.GetPnWOpt("nosuchsection", "key", "x"))
        Finally
            ' Puts defspan back to 100 and reloads, because the ini and the loaded options are
            ' shared by every test in the run.
            clspnwmodel.SetPnWOpt("sagten", "defspan", "100")
            api.LoadOpts()
        End Try
    End Sub
End Class

Public Class ModelDatabaseTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    <Fact>
    Public Sub TheXmlDatabaseLoadsIntoTheCollections()
        ' The collections are keyed by code, and their items come back as Object. The values
        ' checked below come from the copied XML database that ModelSetup loaded.
        Dim aaac As modStructures.CondParameters = modDBs.CondDB("AAAC7/4.50")
        Assert.Equal(24.4F, aaac.CBL)
        Assert.Equal(13.5F, aaac.Diam)
        Assert.True(CType(modDBs.CondDB("SCGZ7/4.00"), modStructures.CondParameters).Staywire)
        Assert.Equal("-1.1;0.3;1.1", CType(modDBs.ConstrDB("11F-INT"), modStructures.aConstr).attachOutreach)
        Assert.Equal(20.0F, CType(modDBs.StructuresDB("12.5/8"), modStructures.StructParameters).limitultimate)
        Assert.Equal(80.0F, CType(modDBs.SpeciesDB("S2"), modStructures.aSpecies).MOR)
        Dim stay As modStructures.aStayItemFromDB = modDBs.StaysDB("STAY1")
        Assert.Equal("SCGZ7/4.00", stay.WireCode)
        Assert.Equal(550.0F, CType(modDBs.PlantDB("TX100"), modStructures.aPlant).weight)
        ' Soil_table is a DataTable rather than a keyed collection; the shipped data gives it
        ' three rows.
        Assert.Equal(3, modDBs.Soil_table.Rows.Count)
        ' StructuresDB_temp holds pole types that StructuresDB does not have until
        ' GetPoleStructure copies one across, as the next test shows.
        Assert.True(modDBs.StructuresDB_temp.Contains("9.5/4"))
    End Sub

    <Fact>
    Public Sub GetPoleStructureCopiesACustomPoleTypeOnce()
        Try
            ' With the second argument True, a code found only in StructuresDB_temp is copied into
            ' StructuresDB. Item2 reports whether the copy happened on this call, and the copied
            ' entry carries AddedFromTemp.
            Dim first = modDBs.GetPoleStructure("9.5/4", True)
            Assert.True(first.Item2)
            Assert.True(first.Item1.Value.AddedFromTemp)
            ' The second call finds the code already in StructuresDB, so nothing is copied and the
            ' same pole data comes back.
            Dim second = modDBs.GetPoleStructure("9.5/4", True)
            Assert.False(second.Item2)
            Assert.Equal(first.Item1.Value.diamButtLong, second.Item1.Value.diamButtLong)
            Assert.True(modDBs.GetPoleStructure("user defined").Item1.Value.geometry)
        Finally
            ' Removes the copied entry so that StructuresDB is as loaded for the other tests;
            ' StructuresDB_temp keeps its own entry.
            If modDBs.StructuresDB.Contains("9.5/4") Then modDBs.StructuresDB.Remove("9.5/4")
        End Try
    End Sub

    <Fact>
    Public Sub SaveTablestoXMLWritesTheDatabaseBack()
        ' dbpath points at the XML file in the temporary data folder, so the test may overwrite it
        ' but must restore the text afterwards.
        Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
        Dim original = IO.File.ReadAllText(db)
        Try
            Dim ds = api.GetDatasetFromSource()
            ' Changes CBL_kn of one conductor row in the DataSet only; SaveTablestoXML then writes
            ' every table back to the file.
            ds.Tables("conduct").Select("code='AAAC7/4.50'")(0)("CBL_kn") = 25.0F
            Call New DataTablesFunctions().SaveTablestoXML(ds)
            Dim back As New DataSet
            back.ReadXml(db)
            Assert.Equal(25.0F, CSng(back.Tables("conduct").Select("code='AAAC7/4.50'")(0)("CBL_kn")))
            ' The info table must survive the save with exactly one row.
            Assert.Equal(1, back.Tables("info").Rows.Count)
        Finally
            IO.File.WriteAllText(db, original)
        End Try
    End Sub

    <Fact>
    Public Sub AMissingDatabaseFileLoadsNothing()
        Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
        Try
            ' Empties the collections first, so a count of zero proves that nothing was loaded
            ' from the missing file.
            modCommonAPI_model.ClearCollections()
            ' Setting PnWDB starts the load on a background thread, which ModelSetup.LoadDatabase
            ' also relies on. Join waits for that thread to finish.
            clspnwmodel.PnWDB = db & ".missing"
            APICommon.clsAPICommon.LoadDBThread.Join()
            Assert.Equal(0, modDBs.CondDB.Count)
            ' The conductors-loaded flag is still set when the file does not exist.
            Assert.True(APICommon.clsAPICommon.CondsAreLoaded)
        Finally
            ' Clears the collections and reloads the real file so the shared collections are whole
            ' again. The count after Finally checks that this reload restored the three
            ' conductors.
            modCommonAPI_model.ClearCollections()
            ModelSetup.LoadDatabase()
        End Try
        Assert.Equal(3, modDBs.CondDB.Count)
    End Sub
End Class

Public Class SagTensionTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()
    Private Const Aaac As String = "AAAC7/4.50"

    <Fact>
    Public Sub MetricChangeOfStateSagAndTension()
        ' 5 kN at the standard 15 °C on a 100 m span. The expected tensions solve the change-of-
        ' state cubic independently: 2.523 kN at 50 °C, 7.920 kN at 5 °C under 500 Pa of wind.
        Assert.Equal(5.0F, api.ActTensCalc(5, 100, 15, Aaac, 0, 100))
        ' A hotter conductor lengthens and sags more, so the tension falls from 5 to 2.523 kN.
        Assert.Equal(2.523F, api.ActTensCalc(5, 100, 50, Aaac, 0, 100), 2)
        Assert.Equal(7.92F, api.ActTensCalc(5, 100, 5, Aaac, 500, 100), 2)
        ' The same conductor, given by its property values instead of its code, must give the same
        ' 2.523 kN.
        Assert.Equal(2.523F, api.ActTensCalc(5, 100, 50, 111.3F, 0.000023F, 59, 0.302F, 13.5F, 0.302F, 0, 100), 2)
        ' Weight 0.302 kg/m × g; with 500 Pa on 13.5 mm the resultant is 7.37 N/m.
        Assert.Equal(2.96F, api.CondLoad(Aaac, 0, 100), 2)
        Assert.Equal(7.37F, api.CondLoad(Aaac, 500, 100), 2)
        ' Weight per metre in N/m: 0.302 kg/m × g = 2.962 N/m, the same figure CondLoad gives with
        ' no wind.
        Dim w = 0.302F * 9.80665F
        ' Parabolic sag w·L²/8T = 2.962 × 100² / (8 × 5000) = 0.74 m. So SagCalc takes tension in
        ' kN, weight in N/m and span in m.
        Assert.Equal(0.74F, api.SagCalc(5, w, 100, 0), 2)
        ' TensCalc inverts SagCalc: the 0.7404 m sag gives back 5 kN.
        Assert.Equal(5.0F, api.TensCalc(0.7404F, w, 100, 0), 2)
        ' 1 m of sag at the standard temperature: w·L²/8s = 3.702 kN, a little less as a catenary.
        Assert.Equal(3.699F, clspnwmodel.StrTensfromSag(1, 15, 100, Aaac, 100, 0), 2)
        ' Swing of the 1.309 m sag under wind, at the wind's angle to the weight.
        Assert.Equal(1.199F, api.CalcBlowout(0, 100, 15, 5, 100, Aaac, 500), 2)
        ' The two support reactions of a sloped span together carry the whole conductor weight.
        Dim u = api.CalcUplift(100, 5, 0.74, 5, 0.302)
        ' The reactions come out as downward (negative) loads. Their sum is minus w times about
        ' 100.2 m of conductor, in kN.
        Assert.Equal(-w * 100.2F / 1000, u.TotalUplift + u.StayUplift, 3)
        ' Because the sum is negative while TotalUplift is positive, StayUplift must be negative
        ' and larger in size.
        Assert.True(u.TotalUplift > 0)
        ' The equivalent span is √(ΣL³/ΣL) = √((512000 + 1000000 + 1728000) / 300) = √10800 =
        ' 103.92 m.
        Assert.Equal(103.92F, api.CalcMES({80, 100, 120}))
        Assert.Equal(1.8F, api.Sag2Time(1, 1))
        Assert.Equal(2.0F, api.SagFromMeas(10, 10, 50, 8, 100, 0))
        ' When both first readings are 7, the method returns -1 instead of a sag.
        Assert.Equal(-1.0F, api.SagFromMeas(7, 7, 50, 8, 100, 0))
    End Sub

    <Fact>
    Public Sub ImperialInputsGiveTheMetricResultsConverted()
        Try
            ' As Start_WPF sets them for misc/metric = 0.
            clspnwmodel.Metric = False
            clspnwmodel.StressStrain = True
            ' 14.5939 N/m is 1 lbf/ft, so the conductor weighs about 0.203 lb/ft.
            Dim w = 0.302F * 9.80665F / 14.5939F ' lb/ft
            ' 1124.045 lb is 5 kN and 328.084 ft is 100 m. The expected 2.428 ft is the 0.74 m
            ' metric sag converted.
            Assert.Equal(2.428F, api.SagCalc(1124.045F, w, 328.084F, 0), 2)
            Assert.Equal(1124.0F, api.TensCalc(2.4278F, w, 328.084F, 0), 0)
            ' 6.562 ft is 2 m, the metric SagFromMeas case converted.
            Assert.Equal(6.562F, api.SagFromMeas(32.8084F, 32.8084F, 164.042F, 26.2467F, 328.084F, 0), 2)
            ' The same arguments give 1.8 in metric, so Sag2Time depends on the unit setting.
            Assert.Equal(1.0F, api.Sag2Time(1, 1))
            ' In stress-strain mode the change of state is left to the stress-strain module.
            Assert.Equal(1124.045F, api.ActTensCalc(1124.045F, 328.084F, 122, 0.1725F, 0.0000128F, 8557000, 0.203F, 0.531F, 0.203F, 0, 328.084F), 1)
        Finally
            ' Restores the metric settings the model was set up with, because Metric and
            ' StressStrain are shared static state.
            clspnwmodel.Metric = True
            clspnwmodel.StressStrain = False
        End Try
    End Sub
End Class

Public Class TipLoadTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    ''' <summary>
    ''' Two circuits of three AAAC conductors at 5 kN, spans leaving at first and first + 90°, attached at
    ''' 10.8 m; stays (at 180° unless given) at 45° to the ground, attached at 10.5 m; weight (lb/ft) as
    ''' the stress-strain module hands it over.
    ''' </summary>
    Private Function Calc(windOnConductors As Single, stays As Short, Optional first As Short = 0,
                          Optional stayDirs As Short() = Nothing, Optional weight As Single = 0) As Dictionary(Of String, Object)
        ' The pole's wind pressure is 1.4 times the conductors', plant wind is zero, and every
        ' factor is 1, so the results are the raw loads.
        api.WindPressOnPole = windOnConductors * 1.4F : api.WindPressOnConductors = windOnConductors : api.WindPressPlant = 0
        api.Ftfactor = 1 : api.Wnfactor = 1 : api.Gsfactor = 1 : api.Gcfactor = 1 : api.Temp = 15 : api.Loading = "None"
        api.NumStays = stays
        ' Without given directions, the first stay points to 180° and the second to 0°.
        Dim dirs = If(stayDirs, {180S, 0S})
        api.Stay1_dir = dirs(0) : api.Stay1_angle = 45 : api.Stay1_attht = 10.5 : api.Stay1Code = "STAY1"
        ' When only one stay is asked for, the second stay's attach height is zero.
        api.Stay2_dir = dirs(1) : api.Stay2_angle = 45 : api.Stay2_attht = If(stays = 2, 10.5F, 0) : api.Stay2Code = "STAY1"
        ' The 11 m height above ground is the lever arm that the expected tip loads divide by.
        Dim pole As New modStructures.PoleData With {.ID = "P1", .HtAG = 11, .Length = 12.5, .Sinking = 1.85, .AveDiam = 300, .GndDiam = 300, ._Class = "", .Type = "12.5/8", .Round = True}
        Dim c As New Collection
        For n = 1 To 2
            ' Each circuit's keys are prefixed "01_" or "02_", and the row count is added under
            ' "rowcount" after the loop.
            Dim p = Format(n, "00") & "_"
            c.Add(True, p & "Include") : c.Add("C" & n, p & "Circuit ID") : c.Add(first + (n - 1) * 90, p & "Angle")
            c.Add("AAAC7/4.50", p & "Conductor") : c.Add(3, p & "Num Conductors") : c.Add(10.8, p & "Attach Ht")
            c.Add(100, p & "Span Length") : c.Add(100, p & "MES") : c.Add(0, p & "vertical")
            c.Add("S" & n, p & "strsect") : c.Add(100, p & "sectlen") : c.Add(0, p & "iceperc")
            c.Add("tension", p & "tenstype") : c.Add(5, p & "tensvalue")
            ' Weight and diameter are added only when a weight is passed, which only the
            ' stress-strain test does.
            If weight > 0 Then c.Add(weight, p & "weight") : c.Add(0.531F, p & "diam")
        Next
        c.Add(2, "rowcount")
        ' LoadTipData must run before CalcTipLoad, which returns a dictionary keyed by names such
        ' as "load", "direction" and "stayloads".
        api.LoadTipData(pole, c)
        Return api.CalcTipLoad()
    End Function

    <Fact>
    Public Sub TwoCircuitsGiveTheResultantTipLoad()
        ' Each circuit: 15 kN × 10.8 / 11 m lever arm = 14.73 kN, at right angles: 20.83 kN at 45°.
        Dim r = Calc(0, 0)
        Assert.Equal(20.83F, CSng(r("load")), 2)
        Assert.Equal(45.0F, CSng(r("direction")))
        Assert.Equal(366, CType(r("array"), Array).Length)
        ' Wind adds the conductors' side load, so the worst case grows and turns.
        Dim windy = Calc(900, 0)
        Assert.True(CSng(windy("load")) > 25)
        Assert.NotEqual(45.0F, CSng(windy("direction")))
    End Sub

    <Fact>
    Public Sub AStayTakesTheLoadOppositeIt()
        ' The stay at 180° takes the 0° circuit: 14.73 × 11 / 10.5 / cos 45° = 21.82 kN in the stay,
        ' leaving the 90° circuit on the pole.
        Dim r = Calc(0, 1)
        ' With the 0° circuit taken by the stay, only the 90° circuit's 14.73 kN is left on the
        ' pole.
        Assert.Equal(14.73F, CSng(r("load")), 2)
        Assert.Equal(90.0F, CSng(r("direction")))
        ' stayloads is text that begins with each stay's direction and its load.
        Assert.StartsWith("Stay @ 180°: 21.82 kN", CStr(r("stayloads")))
        ' The unstayed resultant is still reported: 20.83 kN, as in the first tip-load test.
        Assert.Equal(20.83F, CSng(r("worst load unstayed")), 2)
    End Sub

    <Fact>
    Public Sub TwoStaysEitherSideOfNorthActAsOneMidwayBetweenThem()
        ' Circuits at 133° and 223° pull 20.83 kN toward 178°; stays at 354° and 2° act as one at 358°,
        ' straight behind the load, so none is left on the pole.
        Dim r = Calc(0, 2, 133, {354S, 2S})
        ' Precision 2 means the remaining load must round to 0.00 kN.
        Assert.Equal(0.0F, CSng(r("load")), 2)
    End Sub

    <Fact>
    Public Sub StressStrainTensionsAreCheckedAgainstTheConductorsBreakingLoad()
        ' As Start_WPF sets them for misc/metric = 0; 5 lb is far under half the CBL.
        Try
            clspnwmodel.Metric = False
            clspnwmodel.StressStrain = True
            ' The named argument leaves first and stayDirs at their defaults and passes a weight
            ' in lb/ft.
            Dim r = Calc(0, 0, weight:=0.203F)
            ' No "overlimit" key may appear in the result.
            Assert.DoesNotContain("overlimit", r.Keys)
        Finally
            clspnwmodel.Metric = True
            clspnwmodel.StressStrain = False
        End Try
    End Sub
End Class

Public Class DatabaseImportTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    ''' <summary>
    ''' Imports the file into the shared database, reads the XML back into its own DataSet, then
    ''' restores the original text. The returned table is already in memory, so the restore does not
    ''' touch it.
    ''' </summary>
    Private Function PolesAfterImport(file As String) As DataTable
        Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
        Dim original = IO.File.ReadAllText(db)
        Try
            ' ImporttoDatabase shows a message box. ModalCloser answers it so the test cannot
            ' hang, and it records the title "Import".
            Using closer As New ModalCloser
                api.ImporttoDatabase(file)
                Assert.Contains("Import", closer.Titles)
            End Using
            Dim back As New DataSet
            back.ReadXml(db)
            Return back.Tables("structures1")
        Finally
            IO.File.WriteAllText(db, original)
        End Try
    End Function

    <Fact>
    Public Sub AnExcelPoleListIsAddedToStructures1()
        ' GetTempFileName creates an empty file; adding ".xlsx" gives a different, new path.
        Dim file = IO.Path.GetTempFileName & ".xlsx"
        Dim x As New ExcelWrapper.ExcelFile(file)
        Dim sheet As New ExcelWrapper.WBSheet("poles")
        x.AddSheet(sheet)
        ' Cells map by zero-based position: position 11 (350) lands in diamGLLong and position 17
        ' (12.5) in limitultimate.
        sheet.AddRow(0, {"15.5/10", "15.5 m wood pole", 15.5, 2.15, 13.35, "Wood", 1100, 190, 0, 300, 0, 350, 0, 370, 0,
                         6, 10, 12.5, 25, 0, 25, 0, 0, 180, "imported", "True", "", "True"}, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
        x.Save()
        ' Single fails unless exactly one row carries the new code.
        Dim row = PolesAfterImport(file).Select("code='15.5/10'").Single()
        ' Column 17 fills both limitwind2 and limitultimate.
        Assert.Equal(12.5F, CSng(row("limitultimate")))
        Assert.Equal(350.0F, CSng(row("diamGLLong")))
    End Sub

    <Fact>
    Public Sub AnOldPnwPoleFileIsAddedToStructures1()
        Dim file = IO.Path.GetTempFileName & ".pnw"
        ' Keys 2 to 22 fill columns 1 to 21 of structures1 by position.
        Dim keys As New List(Of String) From {"[general]", "type=settingsFile", "structures=1", "[structures]", "1=10/5",
            "2=10 m pole", "3=10", "4=", "5=1.6", "6=", "7=", "8=", "9=8.4", "10=Wood", "11=", "12=600", "13=", "14=",
            "15=170", "16=0", "17=230", "18=0", "19=260", "20=0", "21=290", "22=0"}
        ' These later keys must yield limitultimate 12.5, limitdownult 90, geometry False and
        ' Favourite True.
        keys.AddRange({"23=3,5,12.5", "24=,,11", "25=,,90", "29=y", "30=old", "32=1"})
        IO.File.WriteAllLines(file, keys)
        Dim row = PolesAfterImport(file).Select("code='10/5'").Single()
        Assert.Equal("10 m pole", CStr(row("description")))
        Assert.Equal(12.5F, CSng(row("limitultimate")))
        Assert.Equal(90.0F, CSng(row("limitdownult")))
        Assert.False(CBool(row("geometry")))
        Assert.True(CBool(row("Favourite")))
    End Sub
End Class

Public Class ConversionTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    <Fact>
    Public Sub ConversionsFollowTheUnitSettingAndAveDiamComesFromLength()
        ' In metric mode CalcAveDiam gives 2.5 % of 12 m = 0.3 m = 300 mm.
        Assert.Equal(10.0F, api.Convft2m(10))
        ' With the second argument True, 25.4 mm converts to 1 in even while Metric is on.
        Assert.Equal(1.0F, api.Convmm2in(25.4F, True))
        Assert.Equal(300.0F, api.CalcAveDiam(12))
        Try
            clspnwmodel.Metric = False
            ' 3.28084 ft is 1 m and 224.809 lb is 1 kN, so the conversions below round-trip
            ' through these factors.
            Assert.Equal(1.0F, api.Convft2m(3.28084F), 3)
            Assert.Equal(25.4F, api.Convin2mm(1), 3)
            Assert.Equal(1.0F, api.Convlbs2kN(224.809F), 3)
            Assert.Equal(224.809F, api.ConvkN2lbs(1), 2)
            ' 2.5 % of 40 ft, in inches.
            Assert.Equal(12.0F, api.CalcAveDiam(40))
        Finally
            clspnwmodel.Metric = True
        End Try
    End Sub
End Class

Public Class DBPasswordTests
    <Fact>
    Public Sub ThePasswordIsReadFromTheFileBesideTheDatabase()
        ' A fresh, empty folder guarantees that no dbpassword.res exists at first.
        Dim dbDir = IO.Path.Combine(IO.Path.GetTempPath, "pnwpw_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dbDir)
        ' The licence setting is written to pnw.ini in the machine-wide data folder, and the file
        ' that was there is put back afterwards.
        ModelSetup.WithDataFolderIni("{""misc"":{""licencetype"":""0""}}",
            Sub()
                Dim props As New DBPasswd.Props With {.DBpath = IO.Path.Combine(dbDir, "pnwdata.xml")}
                ' With no password file beside the database, CurrentPassword gives "invalid
                ' attempt".
                Assert.Equal("invalid attempt", props.CurrentPassword)
                ' CurrentPassword reads dbpassword.res from the database's folder, decrypts it,
                ' and returns the value after "password=".
                IO.File.WriteAllText(IO.Path.Combine(dbDir, "dbpassword.res"), DBPasswd.modEncry.Encrypt("password=secret" & vbCrLf))
                Assert.Equal("secret", props.CurrentPassword)
            End Sub)
    End Sub
End Class
