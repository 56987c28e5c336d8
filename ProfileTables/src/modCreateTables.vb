' Builds the empty table layout of a profile DataSet. CreateProfileDBTables clears the DataSet the
' caller passes in, creates eleven DataTables and adds them in a fixed order. It also stores each
' new table in a property of the Tables module, so other code can reach a table through that
' property without looking it up in the DataSet. The private helpers add their tables through the
' module field ds_Prof, so they only work once CreateProfileDBTables has set that field. After
' every table exists, each non-unique column gets a zero, False or empty-string default, and then
' a few columns get specific defaults.
Option Compare Text
Imports PnWModel

Public Module modCreateTables
    ''' <summary>
    ''' CreateProfileDBTables sets this and every helper below reads it. It refers to the caller's
    ''' DataSet object, so a table added through it appears in the caller's DataSet.
    ''' </summary>
    Private ds_Prof As System.Data.DataSet

    ''' <summary>
    ''' Rebuilds the caller's DataSet and returns the name the DataSet gave Dt_conds (see cct
    ''' below). On any exception it shows a message box and returns Nothing, and the DataSet keeps
    ''' whatever tables were added before the failure. The parameter is never reassigned, so passing
    ''' it ByRef does not change the result.
    ''' </summary>
    Public Function CreateProfileDBTables(ByRef _ds_Prof As DataSet) As String
        Dim dc As DataColumn()
        ds_Prof = _ds_Prof
        Try
            ' Reset removes all existing tables and constraints, so calling this again discards
            ' any loaded profile data and the default table numbering starts again.
            ds_Prof.Reset()

            ' Each table is stored in its Tables module property and also added to the DataSet.
            ' Both refer to the same object, so a row added through one is visible through the
            ' other.
            Dt_ground = SetUpGroundTable()
            ds_Prof.Tables.Add(Dt_ground)


            Dt_profpoles = SetupProfPolesTable()
            ds_Prof.Tables.Add(Dt_profpoles)


            ' Columns for Dt_segments. A fresh array of new DataColumn objects is built for every
            ' table because a DataColumn can belong to only one DataTable, and adding it to a
            ' second table throws.
            dc = New DataColumn() {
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
                            New DataColumn("NumConditions", GetType(Short)),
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
                            New DataColumn("Suspension", GetType(Boolean))}


            Dt_segments = New DataTable
            Dim c As DataColumn
            For Each c In dc
                Dt_segments.Columns.Add(c)
            Next
            ds_Prof.Tables.Add(Dt_segments)

            ' Column lookup by name ignores case, so strainsect finds StrainSect. With Unique set,
            ' adding a second segment row with the same StrainSect raises a ConstraintException,
            ' and the default-value loop below skips this column.
            Dt_segments.Columns("strainsect").Unique = True

            ' Columns for Dt_conds. Units are carried only in column names such as Mass_kg_m or
            ' CBL_kN, and no values are converted here.
            dc = New DataColumn() {
            New DataColumn("Code", GetType(String)),
                New DataColumn("Name1", GetType(String)),
                New DataColumn("Name2", GetType(String)),
                New DataColumn("Material", GetType(String)),
                New DataColumn("Strands", GetType(Short)),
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
                             New DataColumn("stayWire", GetType(String))}

            Dt_conds = New DataTable
            For Each c In dc
                Dt_conds.Columns.Add(c)
            Next
            ds_Prof.Tables.Add(Dt_conds)

            ' A table added without a name is named Table followed by a number, starting at
            ' Table1. Dt_conds is the fourth table added, so Count is 4, cct becomes Table4, and
            ' that is the name Dt_conds received.
            Dim cct As String = "Table" + ds_Prof.Tables.Count.ToString

            ' Columns for Dt_CCTs. Each row names a left and a right pole with an attachment
            ' height for each.
            dc = New DataColumn() {
                            New DataColumn("Name", GetType(String)),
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
            For Each c In dc
                Dt_CCTs.Columns.Add(c)
            Next
            ds_Prof.Tables.Add(Dt_CCTs)


            ' These helpers add their own tables through ds_Prof, so the DataSet order continues
            ' with Dt_seg_attpt, Dt_seg_temps and Dt_constr, and Dt_remarks comes after them.
            CreateSegTables()
            SetUpConstructionsTable()

            dc = New DataColumn() {
                New DataColumn("id", GetType(Short)),
                New DataColumn("text", GetType(String)),
                New DataColumn("x", GetType(Single)),
                New DataColumn("y", GetType(Single)),
                New DataColumn("wrapwidth", GetType(Single)),
                New DataColumn("align", GetType(Integer)),
                New DataColumn("rotangle", GetType(Single)),
                New DataColumn("H", GetType(Single)),
                 New DataColumn("wscale", GetType(Single))}

            Dt_remarks = New DataTable
            For Each c In dc
                Dt_remarks.Columns.Add(c)
            Next
            ds_Prof.Tables.Add(Dt_remarks)

            ' Dt_cctLabels and then Dt_profobject are added last, giving eleven tables in all.
            SetUpCCTlabels()
            SetUpObjectsTable()

            ' Runs only after all eleven tables exist. Each column that is not unique gets 0,
            ' False or an empty string according to its type, so a row from NewRow starts with
            ' that value instead of DBNull. This overwrites defaults the helpers set earlier; for
            ' example New on Dt_profpoles becomes False, which is why the specific defaults are
            ' set again after the loop.
            For Each dt As DataTable In ds_Prof.Tables
                For Each dtc As DataColumn In dt.Columns
                    ' Unique columns keep DBNull as their default. A fixed default would make any
                    ' two rows that keep it break the constraint.
                    If dtc.Unique Then Continue For
                    ' If a column rejects the new default (an auto-increment column such as unique
                    ' in Dt_constr, for example), the exception is swallowed here and the loop
                    ' moves on instead of aborting the whole build.
                    Try

                        ' Select Case can compare Type objects because Type defines the =
                        ' operator. Long (Int64) falls in the numeric case; String and every other
                        ' type go to Case Else.
                        Select Case dtc.DataType
                            Case GetType(Short), GetType(Integer), GetType(Single), GetType(Double), GetType(Long)
                                ' A new DataColumn starts with DBNull.Value as its default, not
                                ' Nothing, so this test passes for a column whose default was
                                ' never set.
                                If dtc.DefaultValue IsNot Nothing Then dtc.DefaultValue = 0
                            Case GetType(Boolean)
                                If dtc.DefaultValue IsNot Nothing Then dtc.DefaultValue = False
                            Case Else
                                If dtc.DefaultValue IsNot Nothing Then dtc.DefaultValue = ""
                        End Select

                    Catch ex As Exception
                    End Try
                Next
            Next

            ' Set after the generic loop so that the loop's zero does not replace these values.
            Dt_ground.Columns("clearance1").DefaultValue = clspnwmodel.GetPnWOpt("profiler", "clear1", 6.5) 'global clearances (usually in profiler menu name
            Dt_ground.Columns("clearance2").DefaultValue = clspnwmodel.GetPnWOpt("profiler", "clear2", 5)
            ' Puts back the True defaults the loop turned into False. Suspension and useConstr are
            ' already False after the loop, so those two assignments leave the values unchanged.
            Dt_segments.Columns("new").DefaultValue = True
            Dt_segments.Columns("Suspension").DefaultValue = False
            Dt_segments.Columns("useConstr").DefaultValue = False
            Dt_profpoles.Columns("new").DefaultValue = True
            Dt_profpoles.Columns("plantisNew").DefaultValue = True
            Dt_constr.Columns("new").DefaultValue = True

            Return cct

        Catch ex As Exception
            ' The error is shown but not rethrown, so execution leaves the function without a
            ' Return and the caller receives Nothing instead of a table name.
            MsgBox(ex.Message, , "CreateDB")
        End Try


    End Function

    ''' <summary>
    ''' Unlike most helpers, this one only returns the table; the caller stores it in Dt_ground and
    ''' adds it to the DataSet. Easting and Northing are Double, while the other numeric columns are
    ''' Single.
    ''' </summary>
    Private Function SetUpGroundTable() As DataTable
        Dim dtProfGround As DataTable
        dtProfGround = New DataTable
        Dim dc As DataColumn() = New DataColumn() {
        New DataColumn("Distance", GetType(Single)),
            New DataColumn("Slope", GetType(Single)),
            New DataColumn("Chainage", GetType(Single)),
            New DataColumn("Level", GetType(Single)),
            New DataColumn("Clearance1", GetType(Single)),
            New DataColumn("Clearance2", GetType(Single)),
            New DataColumn("Easting", GetType(Double)),
            New DataColumn("Northing", GetType(Double)),
            New DataColumn("Comment", GetType(String))}
        Dim c As DataColumn
        For Each c In dc
            dtProfGround.Columns.Add(c)
        Next

        Return dtProfGround
    End Function


    ''' <summary>
    ''' Each call returns new DataColumn objects, so the array can be added to a new table without
    ''' clashing with columns another table already owns.
    ''' </summary>
    Private Function GetProfPolesColumns() As DataColumn()
        Dim dc As DataColumn()


        dc = New DataColumn() {
                                New DataColumn("ID", GetType(String)),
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
                                New DataColumn("dwghdl", GetType(Integer)),
                                New DataColumn("photo", GetType(String)),
                                New DataColumn("stayed", GetType(Boolean)),
                                New DataColumn("staydir", GetType(Single)),
                                New DataColumn("stayht", GetType(Single)),
                                New DataColumn("stayangle", GetType(Single)),
                                New DataColumn("diam", GetType(Single)),
                                New DataColumn("externalTiploadCalc", GetType(Boolean)),
                                New DataColumn("New", GetType(Boolean)),
                                New DataColumn("EastingPrevious", GetType(Double)),
                                New DataColumn("NorthingPrevious", GetType(Double))
             }

        Return dc
    End Function

    ''' <summary>
    ''' Builds the table for Dt_profpoles and returns it without adding it to the DataSet. If an
    ''' exception occurs, it shows a message and the result stays Nothing.
    ''' </summary>
    Private Function SetupProfPolesTable() As DataTable
        SetupProfPolesTable = Nothing
        Try

            Dim dtProfPoles As DataTable
            dtProfPoles = New DataTable


            Dim dcProfPoles As DataColumn() = GetProfPolesColumns()

            For Each Cx As DataColumn In dcProfPoles
                ' Option Compare Text makes these string cases ignore case. That is how the
                ' lowercase labels new, plantisnew, externaltiploadcalc and id match New,
                ' plantisNew, externalTiploadCalc and ID.
                Select Case Cx.ColumnName
                    ' The loop in CreateProfileDBTables replaces these defaults later. The zero
                    ' and False values come out the same, but New and plantisNew become False
                    ' there and are set back to True afterwards.
                    Case "stayht", "stayangle", "staydir"
                        Cx.DefaultValue = 0
                    Case "stayed", "externaltiploadcalc"
                        Cx.DefaultValue = False
                    Case "new", "plantisnew"
                        Cx.DefaultValue = True
                    Case "photo"
                        Cx.DefaultValue = ""
                    ' With Unique set, adding a pole whose ID or Distance already exists raises a
                    ' ConstraintException, and the later default loop leaves both columns at
                    ' DBNull.
                    Case "id", "Distance" 'only one of each with the same pole
                        Cx.Unique = True
                End Select
                dtProfPoles.Columns.Add(Cx)
            Next


            Return dtProfPoles
        Catch ex As Exception
            ' The message box title joins the calling assembly's name and this method's name with
            ' a colon.
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetCallingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Function

    ''' <summary>
    ''' Creates Dt_constr and adds it to ds_Prof directly, so ds_Prof must already be set.
    ''' </summary>
    Private Sub SetUpConstructionsTable()
        Dim dc As DataColumn() = New DataColumn() {
        New DataColumn("unique", GetType(Short)),
            New DataColumn("code", GetType(String)),
            New DataColumn("attht", GetType(Single)),
            New DataColumn("pole", GetType(String)),
            New DataColumn("segment", GetType(String)),
            New DataColumn("label", GetType(String)),
            New DataColumn("voltage", GetType(Single)),
            New DataColumn("descr", GetType(String)),
            New DataColumn("attachHt", GetType(String)),
            New DataColumn("attachOutreach", GetType(String)),
            New DataColumn("attachOrder", GetType(String)),
            New DataColumn("New", GetType(Boolean))}

        Dt_constr = New DataTable
        Dim c As DataColumn
        For Each c In dc
            Dt_constr.Columns.Add(c)
        Next
        ' AutoIncrement gives each new row the next number, starting at 0 and stepping by 1 by
        ' default, within the range of Short. Despite its name, this column has no Unique
        ' constraint.
        Dt_constr.Columns("unique").AutoIncrement = True
        ' The later loop turns New back to False until CreateProfileDBTables sets it to True
        ' again. It sets segment to an empty string, the same value given here.
        Dt_constr.Columns("new").DefaultValue = True
        Dt_constr.Columns("segment").DefaultValue = ""

        ds_Prof.Tables.Add(Dt_constr)
    End Sub

    ''' <summary>
    ''' Creates Dt_profobject with an ID, a distance and a height above ground, and adds it to
    ''' ds_Prof.
    ''' </summary>
    Private Sub SetUpObjectsTable()
        Dim dc As DataColumn() = New DataColumn() {
        New DataColumn("ID", GetType(String)),
        New DataColumn("Distance", GetType(Single)),
        New DataColumn("HeightAG", GetType(Single))}


        Dt_profobject = New DataTable
        Dim c As DataColumn
        For Each c In dc
            Select Case c.ColumnName
                ' Under Option Compare Text, "id" matches the column ID, so no two objects can
                ' share an ID and that column keeps DBNull as its default.
                Case "id"
                    c.Unique = True
            End Select
            Dt_profobject.Columns.Add(c)
        Next
        ds_Prof.Tables.Add(Dt_profobject)
    End Sub

    ''' <summary>
    ''' Creates Dt_cctLabels and adds it to ds_Prof. None of its columns is unique, so the later
    ''' loop gives every one of them a default.
    ''' </summary>
    Private Sub SetUpCCTlabels()
        Dim dc As DataColumn() = New DataColumn() {
        New DataColumn("lpole", GetType(String)),
            New DataColumn("rpole", GetType(String)),
            New DataColumn("segment", GetType(String)),
            New DataColumn("temp", GetType(Single)),
            New DataColumn("Xrel", GetType(Single)),
            New DataColumn("Yrel", GetType(Single))
            }


        Dt_cctLabels = New DataTable
        Dim c As DataColumn
        For Each c In dc
            Dt_cctLabels.Columns.Add(c)
        Next
        ds_Prof.Tables.Add(Dt_cctLabels)
    End Sub

    ''' <summary>
    ''' Builds two tables that each hold a strsection column, Dt_seg_attpt and Dt_seg_temps, and
    ''' adds each to ds_Prof as soon as it is built. If either step throws, a message is shown, any
    ''' table already added stays in the DataSet, and CreateProfileDBTables carries on.
    ''' </summary>
    Private Sub CreateSegTables()

        Try

            Dim dc As DataColumn() = New DataColumn() {
        New DataColumn("strsection", GetType(String)),
            New DataColumn("include", GetType(Boolean)),
            New DataColumn("id", GetType(String)),
            New DataColumn("chain", GetType(Single)),
            New DataColumn("attht", GetType(Single)),
            New DataColumn("constr", GetType(String)),
            New DataColumn("useconstr", GetType(Boolean)),
            New DataColumn("deviation", GetType(String))}


            Dt_seg_attpt = New DataTable
            For Each c As DataColumn In dc
                Dt_seg_attpt.Columns.Add(c)
            Next
            ' These match what the later loop would set anyway: False for useconstr and an empty
            ' string for constr.
            Dt_seg_attpt.Columns("useconstr").DefaultValue = False
            Dt_seg_attpt.Columns("constr").DefaultValue = ""

            Dt_seg_attpt.Columns("deviation").AllowDBNull = True

            ds_Prof.Tables.Add(Dt_seg_attpt)


            ' No unique or foreign-key constraint is set on strsection, and no DataRelation is
            ' created. A strain section can therefore have several temperature rows, and a row
            ' here can name a strain section that has no row in Dt_segments.
            Dim dc_temps As DataColumn() = New DataColumn() {
         New DataColumn("strsection", GetType(String)),
             New DataColumn("include", GetType(Boolean)),
             New DataColumn("label", GetType(String)),
             New DataColumn("temp", GetType(Single)),
             New DataColumn("colour", GetType(Integer)),
                             New DataColumn("wt", GetType(Single)),
                              New DataColumn("diam", GetType(Single))}

            Dt_seg_temps = New DataTable
            For Each c As DataColumn In dc_temps
                Dt_seg_temps.Columns.Add(c)
            Next
            ds_Prof.Tables.Add(Dt_seg_temps)

        Catch ex As Exception
            MsgBox(ex.Message, , "Create SegTables")
        End Try

    End Sub

End Module

''' <summary>
''' Module-level state shared by the whole program. Each property is a plain get/set over its field,
''' CreateProfileDBTables fills them all, and they stay Nothing until it runs. Each later run
''' replaces them with new table objects.
''' </summary>
Public Module Tables

    Private _dt_ground As DataTable
    ''' <summary>
    ''' Assigning one of these properties only changes the reference kept here. It does not add the
    ''' table to the DataSet or remove the old one from it.
    ''' </summary>
    Public Property Dt_ground() As DataTable
        Get
            Return _dt_ground
        End Get
        Set(ByVal value As DataTable)
            _dt_ground = value
        End Set
    End Property

    Private _dt_profpoles As DataTable
    Public Property Dt_profpoles() As DataTable
        Get
            Return _dt_profpoles
        End Get
        Set(ByVal value As DataTable)
            _dt_profpoles = value
        End Set
    End Property

    Private _dt_segments As DataTable
    ''' <summary>
    ''' Holds the table whose StrainSect column is unique, so a strain section name can appear in
    ''' only one segment row.
    ''' </summary>
    Public Property Dt_segments() As DataTable
        Get
            Return _dt_segments
        End Get
        Set(ByVal value As DataTable)
            _dt_segments = value
        End Set
    End Property

    Private _dt_seg_attpt As DataTable
    Public Property Dt_seg_attpt() As DataTable
        Get
            Return _dt_seg_attpt
        End Get
        Set(ByVal value As DataTable)
            _dt_seg_attpt = value
        End Set
    End Property

    Private _dt_seg_temps As DataTable
    ''' <summary>
    ''' Holds the segment temperature rows that SetUpCCTlabels does not touch; CreateSegTables
    ''' creates this table together with Dt_seg_attpt.
    ''' </summary>
    Public Property Dt_seg_temps() As DataTable
        Get
            Return _dt_seg_temps
        End Get
        Set(ByVal value As DataTable)
            _dt_seg_temps = value
        End Set
    End Property

    Private _dt_constr As DataTable
    ''' <summary>
    ''' Holds the constructions table, whose unique column numbers rows automatically.
    ''' </summary>
    Public Property Dt_constr() As DataTable
        Get
            Return _dt_constr
        End Get
        Set(ByVal value As DataTable)
            _dt_constr = value
        End Set
    End Property

    Private _dt_conds As DataTable
    Public Property Dt_conds() As DataTable
        Get
            Return _dt_conds
        End Get
        Set(ByVal value As DataTable)
            _dt_conds = value
        End Set
    End Property

    Private _dt_CCTs As DataTable
    ''' <summary>
    ''' Holds the table whose name is not returned; the name CreateProfileDBTables returns belongs
    ''' to Dt_conds, not to this table.
    ''' </summary>
    Public Property Dt_CCTs() As DataTable
        Get
            Return _dt_CCTs
        End Get
        Set(ByVal value As DataTable)
            _dt_CCTs = value
        End Set
    End Property

    Private _dt_remarks As DataTable
    Public Property Dt_remarks() As DataTable
        Get
            Return _dt_remarks
        End Get
        Set(ByVal value As DataTable)
            _dt_remarks = value
        End Set
    End Property

    Private _dt_cctLabels As DataTable
    Public Property Dt_cctLabels() As DataTable
        Get
            Return _dt_cctLabels
        End Get
        Set(ByVal value As DataTable)
            _dt_cctLabels = value
        End Set
    End Property

    ''' <summary>
    ''' SetUpObjectsTable fills this with a table whose ID column is unique.
    ''' </summary>
    Private _dt_profobject As DataTable
    ''' <summary>
    ''' notable objects
    ''' </summary>
    Public Property Dt_profobject() As DataTable
        Get
            Return _dt_profobject
        End Get
        Set(ByVal value As DataTable)
            _dt_profobject = value
        End Set
    End Property

End Module
