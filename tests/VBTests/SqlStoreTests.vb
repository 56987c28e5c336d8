Imports PnWModel
Imports Structures

''' <summary>
''' The SQL data store (misc/licencetype 6) against the MariaDB server that .ci/run starts on this
''' machine (SQLconnect's defaults: localhost, database pnwdata, user pnw).
''' </summary>
Public Class SqlStoreTests
    Private ReadOnly api As clspnwmodel = ModelSetup.Api()

    ''' <summary>Runs body with licence type 6 in the model's pnw.ini and in the server's options, then goes back to the file.</summary>
    Private Sub WithSqlStore(body As Action)
        ' The ini text is kept so the Finally can put it back even when body fails.
        Dim ini = CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))
        Dim saved = IO.File.ReadAllText(ini)
        Try
            ' Licence type 6 goes to both the server's options and the local pnw.ini before
            ' options are reloaded.
            Call New SQLconnect.SQLconnect().WriteOptionToSQL("misc", "licencetype", "6")
            clspnwmodel.SetPnWOpt("misc", "licencetype", "6")
            api.LoadOpts()
            body()
        Finally
            IO.File.WriteAllText(ini, saved)
            api.LoadOpts()
            modCommonAPI_model.ClearCollections()
            ModelSetup.LoadDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub TheDatabaseTablesAreSavedToSqlAndLoadedBack()
        WithSqlStore(
            Sub()
                Dim db = CStr(clspnwmodel.CommonInfo("dbpath"))
                Dim xml = IO.File.ReadAllText(db)
                Dim ds As New DataSet
                ds.ReadXml(db)
                ds.Tables("conduct").Select("code='AAAC7/4.50'")(0)("CBL_kn") = 26.0F
                Call New DataTablesFunctions().SaveTablestoXML(ds)
                ' The XML file is unchanged, so the save went to SQL rather than the file.
                Assert.Equal(xml, IO.File.ReadAllText(db))
                modCommonAPI_model.ClearCollections()
                ModelSetup.LoadDatabase()
                ' A fresh load returns the edited 26, so it was read back from SQL.
                Assert.Equal(26.0F, CType(modDBs.CondDB("AAAC7/4.50"), modStructures.CondParameters).CBL)
                Assert.Equal(20.0F, CType(modDBs.StructuresDB("12.5/8"), modStructures.StructParameters).limitultimate)
                Assert.Equal(3, modDBs.Soil_table.Rows.Count)
            End Sub)
        Assert.Equal(24.4F, CType(modDBs.CondDB("AAAC7/4.50"), modStructures.CondParameters).CBL)
    End Sub

    <Fact>
    Public Sub AnOptionIsWrittenToSqlAndReadBack()
        WithSqlStore(
            Sub()
                Dim ini = CStr(clspnwmodel.CommonInfo("polesnwiresinipath"))
                Dim file = IO.File.ReadAllText(ini)
                ' A fresh value each run means a value left from an earlier run can't pass the
                ' check.
                Dim value = Guid.NewGuid.ToString("N")
                clspnwmodel.SetPnWOpt("sagten", "sqltest", value)
                ' The ini is unchanged, so the option was stored in SQL.
                Assert.Equal(file, IO.File.ReadAllText(ini))
                api.LoadOpts()
                Assert.Equal(value, clspnwmodel.GetPnWOpt("sagten", "sqltest", ""))
            End Sub)
        ' With the file store back, the option is missing and the default "" is returned.
        Assert.Equal("", clspnwmodel.GetPnWOpt("sagten", "sqltest", ""))
    End Sub

    <Fact>
    Public Sub TheSavePasswordIsReadFromTheSecurityTable()
        Dim security As New DataTable("Security")
        security.Columns.Add("purpose")
        security.Columns.Add("password")
        security.Rows.Add("save to sql", "sqlsecret")
        Dim ds As New DataSet
        ds.Tables.Add(security)
        Call New SQLconnect.SQLconnect().WriteDatatablesToSQL(ds)
        ' Under licence type 6, Props reads the password from the "save to sql" row written above.
        ModelSetup.WithDataFolderIni("{""misc"":{""licencetype"":""6""}}",
            Sub() Assert.Equal("sqlsecret", New DBPasswd.Props().CurrentPassword))
    End Sub
End Class
