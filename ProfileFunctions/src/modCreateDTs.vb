' Builds the in-memory schema for a profile. CreateProfileDBTables either makes a new DataSet or
' resets the project dataset ds_Prof, then creates the ground, pole, segment, conductor, CCT,
' attachment-point, temperature, construction, remark, CCT-label and object tables. Each table is
' stored in a shared table variable and added to the module field dsToUse, so the helpers only
' work when called from CreateProfileDBTables after that field is set. Once every table exists,
' one pass gives each non-unique column a default based on its type, unless a default was already
' set, and a few defaults are then overridden. Every table's RowChanged event is wired to
' TableChanged to mark unsaved changes.
Imports ProfileDataCalcs
Imports ProfilerTables.DBTables
Imports PNWCommon
Imports PnWModel
Public Module modCreateDTs

    ''' <summary>
    ''' Target of every table Add in this module. The helper subs read it rather than taking a
    ''' parameter, so it must be assigned before any of them runs, and it keeps referring to the
    ''' last dataset built.
    ''' </summary>
    Dim dsToUse As DataSet

    ''' <summary>
    ''' Create all the data tables for a dataset dfferent to the ID Project dataset
    ''' </summary>
    ''' <param name="GenerateDS">Should we create a new DS or use the Projects DS</param>
    ''' <returns></returns>
    Public Function CreateProfileDBTables(Optional GenerateDS As Boolean = False) As DataSet
        ' Any exception during the build is shown in a message box and the function returns
        ' Nothing, so callers must handle a Nothing result.
        Try
            '1. Are we using the common stuff DS or Projects
            If GenerateDS Then
                dsToUse = New DataSet
            Else
                ' Reuses the shared project dataset, so the Reset below throws away whatever
                ' tables and rows it already held.
                dsToUse = ds_Prof
            End If

            ' Reset removes all existing tables and relations, so a repeat call rebuilds from
            ' nothing instead of adding a second set of tables beside the first.
            dsToUse.Reset()
            'Ground table
            Dim ColArray() As DataColumn =
                {
                   New DataColumn("Distance", GetType(Single)),
                   New DataColumn("Slope", GetType(Single)),
                   New DataColumn("Chainage", GetType(Single)),
                   New DataColumn("Level", GetType(Single)),
                   New DataColumn("Clearance1", GetType(Single)),
                   New DataColumn("Clearance2", GetType(Single)),
                   New DataColumn("Easting", GetType(Double)),
                   New DataColumn("Northing", GetType(Double)),
                   New DataColumn("Comment", GetType(String))
                   }
            ' The table is created without a name; the DataSet assigns one automatically when the
            ' table is added.
            dt_ground = New DataTable
            For Each cc As DataColumn In ColArray
                dt_ground.Columns.Add(cc)
            Next
            dsToUse.Tables.Add(dt_ground)
            'Profile poles table
            dt_profpoles = SetupProfPolesTable()

            dsToUse.Tables.Add(dt_profpoles)
            'Segment table
            ColArray =
            {
                New DataColumn("ID", GetType(Integer)),
                   New DataColumn("poles", GetType(String)),
                 New DataColumn("NumPoles", GetType(Integer)),
                   New DataColumn("StrainType", GetType(Integer)),
                   New DataColumn("MES", GetType(Single)),
                   New DataColumn("StrainSect", GetType(String)),
                   New DataColumn("Conductor", GetType(String)),
                   New DataColumn("CBL", GetType(Single)),
                   New DataColumn("kN", GetType(Single)),
                   New DataColumn("Table", GetType(String)),
                   New DataColumn("Conditions", GetType(String)),
                   New DataColumn("NumConditions", GetType(Int16)),
                   New DataColumn("AttachDetails", GetType(String)),
                   New DataColumn("Attach1", GetType(Single)),
                   New DataColumn("Attach2", GetType(Single)),
                   New DataColumn("Wind1", GetType(Single)),
                   New DataColumn("Wind2", GetType(Single)),
                   New DataColumn("Modify", GetType(Single)),
                   New DataColumn("SagType", GetType(Single)),
                   New DataColumn("SagValue", GetType(Single)),
                   New DataColumn("numconds", GetType(Single)),
                   New DataColumn("useConstr", GetType(Boolean)),
                   New DataColumn("condMappings", GetType(String)),
                   New DataColumn("Wind3", GetType(Single)),
                   New DataColumn("atthts", GetType(String)),
                   New DataColumn("Tension", GetType(String)),
                   New DataColumn("TensionUnits", GetType(String)),
                   New DataColumn("MEStype", GetType(Single)),
                   New DataColumn("New", GetType(Boolean)),
                   New DataColumn("Suspension", GetType(Boolean)),
                   New DataColumn("OffsetDistance", GetType(Single))
                   }

            dt_segments = New DataTable
            For Each cc As DataColumn In ColArray
                dt_segments.Columns.Add(cc)
            Next
            dsToUse.Tables.Add(dt_segments)
            ' Column lookup falls back to a case-insensitive match, so "strainsect" finds
            ' StrainSect. Because the column is marked unique before the default pass runs, that
            ' pass gives it no default.
            dt_segments.Columns("strainsect").Unique = True
            dt_segments.Columns("OffsetDistance").DefaultValue = 0
            'Conductors Table
            ColArray =
                {
                    New DataColumn("Code", GetType(String)),
                    New DataColumn("Name1", GetType(String)),
                    New DataColumn("Name2", GetType(String)),
                    New DataColumn("Material", GetType(String)),
                    New DataColumn("Strands", GetType(Int16)),
                    New DataColumn("StrDia_mm", GetType(Single)),
                    New DataColumn("Insulation", GetType(String)),
                    New DataColumn("Mass_kg_m", GetType(Single)),
                    New DataColumn("NomDia_mm", GetType(Single)),
                    New DataColumn("ModElast_Gpa", GetType(Single)),
                    New DataColumn("CSA_mm2", GetType(Single)),
                    New DataColumn("ExpCoeff__C", GetType(Single)),
                    New DataColumn("CBL_kN", GetType(Single)),
                    New DataColumn("Favourite", GetType(Boolean)),
                    New DataColumn("Resistance", GetType(Single)),
                    New DataColumn("TempCoef", GetType(Single)),
                    New DataColumn("setName", GetType(String)),
                    New DataColumn("stayWire", GetType(String))
                   }
            Dt_conds = New DataTable

            For Each cc As DataColumn In ColArray
                Dt_conds.Columns.Add(cc)
            Next
            ' The automatic table name exists only after this Add, so CondTableName must be read
            ' after it. Adding another unnamed table earlier would change the name that gets
            ' recorded.
            dsToUse.Tables.Add(Dt_conds)
            'work out the name of the table just created
            CondTableName = Dt_conds.TableName
            'CCT data
            ColArray =
                {New DataColumn("Name", GetType(String)),
                   New DataColumn("LeftPole", GetType(String)),
                   New DataColumn("LeftAttHt", GetType(Single)),
                   New DataColumn("RightPole", GetType(String)),
                   New DataColumn("RightAttHt", GetType(Single)),
                   New DataColumn("Conductor", GetType(String)),
                   New DataColumn("Sag", GetType(Single)),
                   New DataColumn("Span", GetType(Single)),
                   New DataColumn("Temp", GetType(Single)),
                   New DataColumn("MES", GetType(Single)),
                   New DataColumn("%CBL", GetType(Single)),
                   New DataColumn("Std Tens", GetType(Single)),
                   New DataColumn("Table", GetType(String)),
                   New DataColumn("UniID", GetType(Long)),
                   New DataColumn("StrSect", GetType(String)),
                   New DataColumn("Colour", GetType(Long)),
                   New DataColumn("Ice", GetType(Integer)),
                   New DataColumn("ActWindTen", GetType(Single)),
                   New DataColumn("ActNoWindTen", GetType(Single)),
                   New DataColumn("TransForce", GetType(Single)),
                   New DataColumn("ID", GetType(Single)),
                   New DataColumn("isSegment", GetType(Boolean)),
                   New DataColumn("Wind1", GetType(Single)),
                   New DataColumn("Wind2", GetType(Single)),
                   New DataColumn("SagType", GetType(Long)),
                   New DataColumn("SagValue", GetType(Single)),
                   New DataColumn("Wind3", GetType(Single)),
                   New DataColumn("Cons", GetType(String))
                   }
            Dt_CCTs = New DataTable
            For Each cc As DataColumn In ColArray
                Dt_CCTs.Columns.Add(cc)
            Next
            dsToUse.Tables.Add(Dt_CCTs)
            ' These helpers add their own tables to dsToUse. They must stay after dsToUse is
            ' assigned and before the default pass and handler wiring below, which only reach
            ' tables already in the dataset.
            CreateSegTables()

            'Constructions table
            SetUpConstructionsTable()

            'Remarks
            '======== new table for remarks etc 16/4/2015
            'Remarks
            'id	text	x	y	wrapwidth	align	rotangle	H	wscale

            ColArray =
                    {
                        New DataColumn("id", GetType(Int16)),
                        New DataColumn("text", GetType(String)),
                        New DataColumn("x", GetType(Single)),
                        New DataColumn("y", GetType(Single)),
                        New DataColumn("wrapwidth", GetType(Single)),
                        New DataColumn("align", GetType(Integer)),
                        New DataColumn("rotangle", GetType(Single)),
                        New DataColumn("H", GetType(Single)),
                        New DataColumn("wscale", GetType(Single))
                    }

            Dt_remarks = New DataTable
            For Each cc As DataColumn In ColArray
                Dt_remarks.Columns.Add(cc)
            Next
            dsToUse.Tables.Add(Dt_remarks)
            '================
            SetUpCCTlabels()

            SetUpObjectsTable()
            'cycle through all datatables and change nulls for numerics
            For Each t As DataTable In dsToUse.Tables
                ' Default pass: each column whose default is still DBNull gets 0 if numeric, False
                ' if Boolean, and an empty string otherwise (only String columns reach Case Else
                ' here). Defaults set earlier, such as OffsetDistance or the pole structure, are
                ' left as they are.
                For Each col As DataColumn In t.Columns
                    ' Unique columns are skipped because a shared default would give every row
                    ' added without a value the same key, so the second such row would violate the
                    ' constraint.
                    If col.Unique Then
                        'nothing
                    Else
                        ' The per-column Try stops a column whose DefaultValue setter throws from
                        ' halting the pass. The error is ignored, and that column keeps DBNull as
                        ' its default.
                        Try
                            Select Case col.DataType
                                Case GetType(Int16), GetType(Integer), GetType(Single), GetType(Double), GetType(Long)
                                    'search for default value
                                    If col.DefaultValue Is DBNull.Value Then
                                        ' Assigned as an Integer 0. DataColumn converts it to the
                                        ' column's own type, so a Single column such as Level gets
                                        ' 0.0F.
                                        col.DefaultValue = 0
                                    End If
                                Case GetType(Boolean)
                                    If col.DefaultValue Is DBNull.Value Then
                                        col.DefaultValue = False
                                    End If
                                Case Else
                                    If col.DefaultValue Is DBNull.Value Then
                                        col.DefaultValue = ""
                                    End If
                            End Select
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next
            '============
            dt_ground.Columns("clearance1").DefaultValue = clspnwmodel.GetPnWOpt("profiler", "clear1", 6.5)
            ' Runs after the default pass, so these override its 0. The option values are read
            ' once here and stored as fixed defaults, so a later change to the option reaches new
            ' ground rows only after this method runs again.
            dt_ground.Columns("clearance2").DefaultValue = clspnwmodel.GetPnWOpt("profiler", "clear2", 5)
            ' Overwrites the False the default pass gave, so new segment rows start flagged as
            ' new. The Suspension and useConstr lines restate the pass's False.
            dt_segments.Columns("new").DefaultValue = True
            dt_segments.Columns("Suspension").DefaultValue = False
            dt_segments.Columns("useConstr").DefaultValue = False

            'Add eventhander
            For Each t As DataTable In dsToUse.Tables
                ' Every RowChanged event on every table, including rows added while loading, marks
                ' the data unsaved. The parameterless TableChanged is accepted through VB's
                ' relaxed delegate conversion.
                AddHandler t.RowChanged, AddressOf TableChanged
            Next
            '=====================
            LoadConstructionRulesFile()
            ' Returns the same object held in dsToUse, which is ds_Prof itself when GenerateDS is
            ' False.
            Return dsToUse
        Catch ex As Exception
            ' The caption joins the assembly name and this method's name, so the message shows
            ' where it came from.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Column list for the pole table, kept separate from the per-column defaults and uniqueness
    ''' set in SetupProfPolesTable. Each call creates new DataColumn objects, which matters because
    ''' a column can belong to only one table.
    ''' </summary>
    Private Function GetProfPolesColumns() As DataColumn()
        Dim ColArray() As DataColumn =
        {   New DataColumn("ID", GetType(String)),
            New DataColumn("Distance", GetType(Single)),
            New DataColumn("HeightAG", GetType(Single)),
            New DataColumn("Length", GetType(Single)),
            New DataColumn("Sunk", GetType(Single)),
            New DataColumn("Easting", GetType(Double)),
            New DataColumn("Northing", GetType(Double)),
            New DataColumn("structure", GetType(String)),
            New DataColumn("strOrient", GetType(Single)),
            New DataColumn("foundationCode", GetType(String)),
            New DataColumn("soilCode", GetType(String)),
            New DataColumn("glDiameter", GetType(Single)),
            New DataColumn("poleMountPlant", GetType(String)),
            New DataColumn("numConstructions", GetType(Long)),
            New DataColumn("constrCode", GetType(String)),
            New DataColumn("attachHt", GetType(String)),
            New DataColumn("constrOrient", GetType(String)),
            New DataColumn("constrVoltage", GetType(String)),
            New DataColumn("remarks", GetType(String)),
            New DataColumn("plantAttachHt", GetType(Single)),
            New DataColumn("plantOrient", GetType(Single)),
            New DataColumn("plantisNew", GetType(Boolean)),
            New DataColumn("colour", GetType(Long)),
            New DataColumn("dwghdl", GetType(Int32)),
            New DataColumn("photo", GetType(String)),
            New DataColumn("stayed", GetType(Boolean)),
            New DataColumn("staydir", GetType(Single)),
            New DataColumn("stayht", GetType(Single)),
            New DataColumn("stayangle", GetType(Single)),
            New DataColumn("diam", GetType(Single)),
            New DataColumn("externalTiploadCalc", GetType(Boolean)),
            New DataColumn("New", GetType(Boolean)),
            New DataColumn("EastingPrevious", GetType(Double)),
            New DataColumn("NorthingPrevious", GetType(Double)),
            New DataColumn("staycode", GetType(String))
        }
        Return ColArray
    End Function
    ''' <summary>
    ''' Builds the pole table with per-column defaults and uniqueness. The generic loop in
    ''' CreateProfileDBTables only fills defaults left unset here.
    ''' </summary>
    Private Function SetupProfPolesTable() As DataTable
        Try
            Dim dt As New DataTable
            'PW columns
            Dim ColArray() As DataColumn = GetProfPolesColumns()
            'Add extra pole diagram columns
            For Each cc As DataColumn In ColArray
                ' Defaults set in this Select survive the generic pass. Unlisted numeric columns
                ' such as HeightAG or Length get 0 there, and unlisted string columns get an empty
                ' string.
                Select Case cc.ColumnName.ToLower
                    Case "stayht", "stayangle", "staydir"
                        cc.DefaultValue = 0
                    Case "stayed", "externaltiploadcalc"
                        cc.DefaultValue = False
                    Case "new", "plantisnew"
                        cc.DefaultValue = True
                    Case "photo"
                        cc.DefaultValue = ""
                    Case "id", "Distance"
                        ' Marking the column unique means the generic pass in
                        ' CreateProfileDBTables gives it no default.
                        cc.Unique = True
                    Case "structure"
                        ' Poles start with "User Defined" as their structure instead of the empty
                        ' string the generic pass would give.
                        cc.DefaultValue = "User Defined"
                End Select
                dt.Columns.Add(cc)
            Next
            ' The table is returned unattached; CreateProfileDBTables adds it to dsToUse.
            Return dt
        Catch ex As Exception
            ' After the message the function ends without a Return, so its result is Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Columns in this table need to contain  lots of equipment stuffs
    ''' </summary>
    Private Sub SetUpConstructionsTable()
        'SUMMARY TABLE
        Dim ColArray() As DataColumn =
            {New DataColumn("unique", GetType(Int16)),
             New DataColumn("code", GetType(String)),
             New DataColumn("attht", GetType(Single)),
             New DataColumn("pole", GetType(String)),
             New DataColumn("segment", GetType(String)),
             New DataColumn("label", GetType(String)),
             New DataColumn("voltage", GetType(Single)),
            New DataColumn("descr", GetType(String)), ' only transferred with newCross
             New DataColumn("attachHt", GetType(String)), 'needed when we upsize 
             New DataColumn("attachOutreach", GetType(String)), 'needed when we upsize 
             New DataColumn("attachOrder", GetType(String)), 'needed when we upsize 
             New DataColumn("New", GetType(Boolean))
            }

        dt_constr = New DataTable
        For Each cc As DataColumn In ColArray
            dt_constr.Columns.Add(cc)
        Next
        ' AutoIncrement with the default seed 0 and step 1 numbers rows 0, 1, 2 and so on within
        ' Int16. The column is not marked Unique, so the generic pass still visits it.
        dt_constr.Columns("unique").AutoIncrement = True
        ' Set before the table joins dsToUse, so the generic pass keeps this default and new
        ' construction rows start with New = True.
        dt_constr.Columns("new").DefaultValue = True
        dt_constr.Columns("segment").DefaultValue = ""
        dsToUse.Tables.Add(dt_constr)
    End Sub
    ''' <summary>
    ''' Set up the table that will contain the objects from the profile file - normally only 1 but I am sure whatshisname will want to add loads of them - so they will be names object 001, object 002.........
    ''' </summary>
    Private Sub SetUpObjectsTable()
        Dim ColArray() As DataColumn =
            {   New DataColumn("ID", GetType(String)),
                New DataColumn("Distance", GetType(Single)),
                New DataColumn("HeightAG", GetType(Single))}
        Dt_profobject = New DataTable
        For Each cc As DataColumn In ColArray
            Select Case cc.ColumnName.ToLower
                Case "id"
                    ' ID is the only unique column here, so Distance and HeightAG get 0 from the
                    ' generic pass while ID gets no default.
                    cc.Unique = True
            End Select
            Dt_profobject.Columns.Add(cc)
        Next
        ' Relies on dsToUse having been assigned by CreateProfileDBTables before this sub runs.
        dsToUse.Tables.Add(Dt_profobject)
    End Sub
    Private Sub SetUpCCTlabels()
        Dim ColArray() As DataColumn =
                    {   New DataColumn("lpole", GetType(String)),
                       New DataColumn("rpole", GetType(String)),
                       New DataColumn("segment", GetType(String)),
                       New DataColumn("temp", GetType(Single)),
                       New DataColumn("Xrel", GetType(Single)),
                       New DataColumn("Yrel", GetType(Single))
                       }
        ' No defaults are set here. Because this runs before the generic pass, temp, Xrel and Yrel
        ' later default to 0 and lpole, rpole and segment to an empty string.
        Dt_cctLabels = New DataTable
        For Each cc As DataColumn In ColArray
            Dt_cctLabels.Columns.Add(cc)
        Next
        dsToUse.Tables.Add(Dt_cctLabels)
    End Sub
    ''' <summary>
    ''' Builds the attachment-point and temperature tables. An error is shown under the caption
    ''' "Create SegTables" and then swallowed, so CreateProfileDBTables carries on even if one of
    ''' these tables was not added.
    ''' </summary>
    Private Sub CreateSegTables()
        Try
            'Segment PDF data
            Dim ColArray() As DataColumn =
                {
                    New DataColumn("strsection", GetType(String)),
                    New DataColumn("include", GetType(Boolean)),
                    New DataColumn("id", GetType(String)),
                    New DataColumn("chain", GetType(Single)),
                    New DataColumn("attht", GetType(Single)),
                   New DataColumn("constr", GetType(String)),
                   New DataColumn("useconstr", GetType(Boolean)),
                   New DataColumn("deviation", GetType(String))
                   }

            dt_seg_attpt = New DataTable
            For Each cc As DataColumn In ColArray
                dt_seg_attpt.Columns.Add(cc)
            Next
            ' The generic loop only fills defaults left unset, so these hold as set here.
            dt_seg_attpt.Columns("useconstr").DefaultValue = False
            dt_seg_attpt.Columns("constr").DefaultValue = ""
            ' A new column already allows DBNull. The generic pass still gives it an empty-string
            ' default, so DBNull appears only when a caller stores it explicitly.
            dt_seg_attpt.Columns("deviation").AllowDBNull = True
            dsToUse.Tables.Add(dt_seg_attpt)
            'temps
            ColArray =
                {
                    New DataColumn("strsection", GetType(String)),
                    New DataColumn("include", GetType(Boolean)),
                    New DataColumn("label", GetType(String)),
                    New DataColumn("temp", GetType(Single)),
                    New DataColumn("colour", GetType(Int32)),
                    New DataColumn("wt", GetType(Single)),
                    New DataColumn("diam", GetType(Single))
                   }

            ' Defaults come later from the generic pass, so include starts as False, colour as 0,
            ' and the string columns as empty.
            Dt_seg_temps = New DataTable
            For Each cc As DataColumn In ColArray
                Dt_seg_temps.Columns.Add(cc)
            Next
            dsToUse.Tables.Add(Dt_seg_temps)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Create SegTables")
        End Try
    End Sub
    ''' <summary>
    ''' Handler shared by every table's RowChanged event, wired in CreateProfileDBTables. It only
    ''' ever sets the flag to True and never clears it.
    ''' </summary>
    Private Sub TableChanged()
        DatatablesChangedSinceLastSave = True
    End Sub
End Module
