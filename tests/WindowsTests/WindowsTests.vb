Imports PnWModel
Imports System.Web.Script.Serialization

''' <summary>
''' The jobs of the database, options and editing windows. The WPF windows do not run under Mono,
''' so each test drives the model calls its window makes, in the window's order.
''' </summary>
Public Class WindowsTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    ''' <summary>Backs up the files a test changes in the data folder and puts them back afterwards.</summary>
    Private Shared Sub Restoring(files As String(), body As Action)
        Dim saved = files.Select(Function(f) IO.File.ReadAllText(f)).ToArray
        Try
            body()
        Finally
            For i = 0 To files.Length - 1
                IO.File.WriteAllText(files(i), saved(i))
            Next
            ModelSetup.Api().LoadOpts()
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseWindowTablesUnlockSearchAndSaveBack()
        Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
        Dim custom = IO.Path.Combine(api.CustomPolespath, "pnwdata-custom-poles.xml")
        Restoring({db, custom, CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))},
            Sub()
                ' DBUI lists a table only when its name matches tables_actual exactly.
                Dim ds = api.GetDatasetFromSource()
                Dim names = ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName).ToList
                For Each t In {"CONDUCT", "Structures1", "Poles", "PoleMountedPlant", "Constructions", "SoilConditions", "Stays"}
                    Assert.Contains(t, names)
                Next
                ' Search: the filter frmLibraryFilter_x builds for field code, LIKE, "aaac".
                Assert.Equal(1, New DataView(ds.Tables("CONDUCT")) With {.RowFilter = "code LIKE '*aaac*'"}.Count)

                ' Unlock: a database named without a folder needs no password; one in a folder does.
                Assert.False(DataTablesFunctions.NeedToGetPassword())
                clspnwmodel.SetPnWOpt("misc", "database", IO.Path.Combine(ModelSetup.DataDir, "pnwdata.xml"))
                api.LoadOpts()
                Assert.True(DataTablesFunctions.NeedToGetPassword())
                IO.File.WriteAllText(IO.Path.Combine(ModelSetup.DataDir, "dbpassword.res"), DBPasswd.modEncry.Encrypt("password=secret" & vbCrLf))
                Try
                    ' The password window reads the licence type from pnw.ini in the program's data folder.
                    WithDataFolderIni(IO.File.ReadAllText(CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))),
                        Sub()
                            Assert.True(Answering("secret", AddressOf DataTablesFunctions.DBpasswordIsOK))
                            Assert.False(Answering("wrong", AddressOf DataTablesFunctions.DBpasswordIsOK))
                        End Sub)
                Finally
                    IO.File.Delete(IO.Path.Combine(ModelSetup.DataDir, "dbpassword.res"))
                End Try

                ' Edit the temporary poles (AddTempPolesTable's copy) and a conductor, then save as
                ' Window_Closing does: the temporary poles go back to the custom file.
                Dim custds As New DataSet
                custds.ReadXml(custom)
                ds.Tables.Add(custds.Tables("poles-temp").Copy)
                ds.Tables("poles-temp").Rows(0)("description") = "edited"
                ds.Tables("CONDUCT").Select("code='AAAC7/4.50'")(0)("Name1") = "edited"
                Call New DataTablesFunctions().SaveTablestoXML(ds, "", "")
                Dim back As New DataSet
                back.ReadXml(custom)
                Assert.Equal("edited", back.Tables("poles-temp").Rows(0)("description"))
                back = api.GetDatasetFromSource()
                Assert.Equal("edited", back.Tables("CONDUCT").Select("code='AAAC7/4.50'")(0)("Name1"))
                Assert.False(back.Tables.Contains("poles-temp"))
            End Sub)
    End Sub

    ''' <summary>Runs ask, answering the input box it opens with answer.</summary>
    Private Shared Function Answering(answer As String, ask As Func(Of Boolean)) As Boolean
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault
                                       If box IsNot Nothing Then
                                           box.Text = answer
                                           f.AcceptButton.PerformClick()
                                       End If
                                   Next
                               End Sub
            t.Start()
            Return ask()
        End Using
    End Function

    <Fact>
    Public Sub OptionsDialogBuiltFromOptionsJsonSavedAndExported()
        ' options.json as API.Initiate reads it from the OptionsWPF assembly.
        Dim asm = GetType(OptionsWPF.frmOptsSave).Assembly
        Dim json As String
        Using res As New Resources.ResourceReader(asm.GetManifestResourceStream("OptionsWPF.g.resources"))
            Dim type As String = Nothing, data As Byte() = Nothing
            res.GetResourceData("options.json", type, data)
            json = Text.Encoding.UTF8.GetString(data, 4, data.Length - 4)
        End Using
        Dim sections As Object() = New JavaScriptSerializer().DeserializeObject(json)("sections")
        ' The report callers (clsPoleStrength, PoleStrength, Profile, TiploadModel, TipLoadModele) pick sections by title.
        For Each title In {"General", "Sag Tension", "Tiploads", "Conductor Windage", "poles", "Span reduction Factor", "Load Combinations", "Pole Strength", "Profiler"}
            Assert.True(sections.Any(Function(s) String.Equals(s("title"), title, StringComparison.OrdinalIgnoreCase)), title)
        Next
        ' Each tab's options carry what Controls and GetOptRep read; each fixed choice list holds
        ' the shipped value, and every shipped option but the data folder, licence type and
        ' circuit colours (setdefcolours) is on a tab.
        Dim shipped As Dictionary(Of String, Object) = New JavaScriptSerializer().DeserializeObject(IO.File.ReadAllText(CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))))
        Dim onTabs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each sect In sections
            For Each subsect In sect("subsections")
                For Each opt In subsect("options")
                    Dim key As String = opt("ini")(1) & "/" & opt("id")
                    Assert.True(onTabs.Add(key), key)
                    Assert.NotEmpty(CStr(opt("description")))
                    If opt("type") = "radio" AndAlso Not TypeOf opt("options") Is String AndAlso shipped.ContainsKey(opt("ini")(1)) AndAlso shipped(opt("ini")(1)).ContainsKey(opt("id")) Then
                        Dim value As String = shipped(opt("ini")(1))(opt("id"))
                        Assert.True(CType(opt("options"), Object()).Any(Function(c) c(0) = value), key)
                    End If
                Next
            Next
        Next
        For Each sect In shipped
            For Each k As KeyValuePair(Of String, Object) In sect.Value
                If sect.Key <> "profilerccttemp" AndAlso Not {"datadirectory", "licencetype"}.Contains(k.Key) Then Assert.Contains(sect.Key & "/" & k.Key, onTabs)
            Next
        Next
        ' The design standards list beside pnw.ini, one "value,label" a line.
        For Each line In IO.File.ReadAllLines(IO.Path.Combine(ModelSetup.DataDir, "standards.res"))
            Assert.Equal(2, line.Split(",").Length)
        Next

        ' Save an option as the dialog does, then export the option set (Export options).
        Dim optionsini = CStr(clspnwmodel.CommonInfo("optionsinipath"))
        Dim optset = IO.Path.Combine(ModelSetup.DataDir, "site.ini")
        Restoring({CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))},
            Sub()
                clspnwmodel.SetPnWOpt("misc", "printoptions", "1")
                Using f As New OptionsWPF.frmOptsSave With {.aFile = optset}
                    f.Show()
                End Using
                Assert.Contains("""printoptions"": ""1""", IO.File.ReadAllText(optset))
                Dim ini As New iniReader.Inireader(optionsini)
                Assert.Equal("site", ini.ReadString("misc", "currentoptionsfile"))
                Assert.Equal(optset, ini.ReadString("misc", "currentoptionsfilepath"))
            End Sub)
        IO.File.Delete(optset)
        IO.File.Delete(optionsini)
    End Sub

    <Fact>
    Public Sub WorkingSetListHoldsEachSetNameOnce()
        Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
        Dim custom = IO.Path.Combine(api.CustomPolespath, "pnwdata-custom-poles.xml")
        Restoring({db, custom},
            Sub()
                Dim ds = api.GetDatasetFromSource()
                ds.Tables("CONDUCT").Rows(0)("setName") = "Urban"
                ds.Tables("Stays").Rows(0)("setname") = "URBAN"
                Dim custds As New DataSet
                custds.ReadXml(custom)
                ds.Tables.Add(custds.Tables("poles-temp").Copy)
                ds.Tables("poles-temp").Rows(0)("setName") = "Rural"
                Call New DataTablesFunctions().SaveTablestoXML(ds)
                ' FilterNameWindow puts "All" before this list.
                Dim sets = api.WorkingSetList()
                Assert.Equal(2, sets.Count)
                Assert.Contains("Rural", sets)
                Assert.Equal(1, sets.Where(Function(s) s.ToLower = "urban").Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub TopographicMultiplierSavedAndReadBack()
        Restoring({CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))},
            Sub()
                ' As the topomult window saves: the eight sectors, then windonly 1 (all wind) or 2.
                For i = 1 To 8
                    clspnwmodel.SetPnWOpt("topomult", i.ToString, If(i = 3, "1.2", If(i = 1, "1.3", "1")))
                Next
                clspnwmodel.SetPnWOpt("topomult", "windonly", "1")
                api.LoadOpts()
                ' East (90 degrees) is sector 3.
                Assert.Equal(1.2F, modTopo.TopographicMult(90, True))
                clspnwmodel.SetPnWOpt("topomult", "windonly", "2")
                api.LoadOpts()
                Assert.Equal(1.0F, modTopo.TopographicMult(90, True))
                Assert.Equal(1.2F, modTopo.TopographicMult(90, False))
                ' North's sector 1 runs to 22.5 degrees.
                Assert.Equal(1.3F, modTopo.TopographicMult(22, False))
            End Sub)
    End Sub

    <Fact>
    Public Sub Version6OptionsAreConvertedIntoPnwIni()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "pnwv6_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.Copy(IO.Path.Combine(ModelSetup.DataDir, "pnw.ini"), IO.Path.Combine(dir, "pnw.ini"))
        Dim v6 = IO.Path.Combine(dir, "v6options.ini")
        IO.File.WriteAllText(v6, "[polesnwires_sagten]" & vbCrLf & "stdtemp=20" & vbCrLf & "tensiontype=tension" & vbCrLf &
                                 "[polesnwires_loading2]" & vbCrLf & "name=Storm" & vbCrLf & "windcond=950" & vbCrLf)
        Dim saved = mdb2xml.Module1.path1
        mdb2xml.Module1.path1 = dir & IO.Path.DirectorySeparatorChar
        Try
            Using f As New mdb2xml.Form1, closer As New ModalCloser
                f.Show()
                f.txtOpt1.Text = v6
                f.Button1.PerformClick()
                Assert.Equal("Migrate", closer.Titles.Single())
            End Using
        Finally
            mdb2xml.Module1.path1 = saved
        End Try
        Dim ini = New JavaScriptSerializer().DeserializeObject(IO.File.ReadAllText(IO.Path.Combine(dir, "pnw.ini")))
        Assert.Equal("20", ini("sagten")("stdtemp"))
        Assert.Equal("tension", ini("sagten")("tensiontype"))
        Assert.Equal("Storm", ini("loading2")("name"))
        Assert.Equal("950", ini("loading2")("windcond"))
        ' Options the list does not name keep their values.
        Assert.Equal("pnwdata.xml", ini("misc")("database"))
        Assert.Equal("-65536", ini("profilerccttemp")("colour1"))
    End Sub

    <Fact>
    Public Sub ManualGroundRowsTakeSlopeDistanceAndAreRecalculated()
        ' The ground window on a slope/distance survey: its row handler on the profile's ground
        ' table, its insert-after command, then the profile's redraw giving the ground line the table.
        ProfileFunctions.modCreateDTs.CreateProfileDBTables(False)
        Dim gnd = ProfileFunctions.modCommonStuff.dt_ground
        clsProfileCommon.ProfileCommon.gndType = clsProfileCommon.module2.GroundType.SlopeDistanceAngle
        Using closer As New ModalCloser
            AddHandler gnd.RowChanged, AddressOf GroundForm.modGroundForm.GndRowChangedEX
            Dim r = gnd.NewRow
            r("distance") = 100 : r("slope") = 30
            gnd.Rows.Add(r)
            gnd.Rows.Add(gnd.NewRow)
            GroundForm.modGroundForm.CopyAndInsertGndDataPoint(1, r)
            RemoveHandler gnd.RowChanged, AddressOf GroundForm.modGroundForm.GndRowChangedEX
            Assert.Empty(closer.Titles)
        End Using
        ' A blank row gets distance and slope 0; the inserted copy follows its row with 0 too.
        Assert.Equal({100.0F, 0, 0}, gnd.Rows.Cast(Of DataRow).Select(Function(x) CSng(x("distance"))))
        ProfileFunctions.modCommonStuff.GroundLine.GlTable = gnd
        Dim ground = ProfileFunctions.modCommonStuff.GroundLine.GlTable
        Assert.Equal(86.603F, CSng(ground.Rows(2)("chainage")), 3)
        Assert.Equal(50.0F, CSng(ground.Rows(2)("level")), 3)
    End Sub
End Class
