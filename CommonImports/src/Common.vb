''' <summary>
''' Table set-up and pole rows shared by the ground-import plug-ins. The tables are handed back to
''' the profile, which copies each row by position, so the column order follows the profile's own
''' tables.
''' </summary>
Public Class Common

    ''' <summary>
    ''' Builds new, empty tables: ground, poles, segments, segment attach points, segment
    ''' temperatures and constructions, in that order.
    ''' </summary>
    Public Function CreateDB() As (DataTable, DataTable, DataTable, DataTable, DataTable, DataTable)
        ' Any failure in the set-up shows a message box titled with the assembly and method name
        ' and returns Nothing, which for this value tuple means all six tables come back as
        ' Nothing, so callers must check before using them.
        Try
            ' The same array variable is refilled for each table, always with newly built
            ' DataColumn objects, because a DataColumn can belong to only one DataTable and adding
            ' one already owned by another table throws.
            Dim dtargs() As DataColumn
            ' Measurements are Single, but Easting and Northing are Double, since Single keeps
            ' only about seven significant digits and grid coordinates can need more.
            dtargs = {New DataColumn("Distance", GetType(Single)),
                     New DataColumn("Slope", GetType(Single)),
                     New DataColumn("Chainage", GetType(Single)),
                     New DataColumn("Level", GetType(Single)),
                     New DataColumn("Clearance1", GetType(Single)),
                     New DataColumn("Clearance2", GetType(Single)),
                     New DataColumn("Easting", GetType(Double)),
                     New DataColumn("Northing", GetType(Double)),
                     New DataColumn("Comment", GetType(String))}
            Dim dt_ground As New DataTable
            ' AddRange keeps the array order, so the ground table's column positions are exactly
            ' the order listed above.
            dt_ground.Columns.AddRange(dtargs)
            ' PutinPole fills these columns by name, but the table itself is still copied by
            ' position, so a column inserted or moved here shifts every later value in the
            ' profile.
            dtargs = {New DataColumn("ID", GetType(String)),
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
                     New DataColumn("NorthingPrevious", GetType(Double)),
                     New DataColumn("staycode", GetType(String))
                     }
            ' Pole columns are added one at a time so that each can get its default value or
            ' constraint from the loop below before it joins the table.
            Dim dt_pole As New DataTable
            ' Names are lowered before matching, so "ID" meets the "id" case and
            ' "externalTiploadCalc" meets "externaltiploadcalc".
            For Each dcol As DataColumn In dtargs
                ' The copied rows carry these values into the profile, so they get the profile's
                ' defaults.
                Select Case dcol.ColumnName.ToLower
                    ' Defaults fill any cell still unset when a row is created with NewRow, so a
                    ' pole added without a stay reads 0 for all three stay measures.
                    Case "stayht", "stayangle", "staydir"
                        dcol.DefaultValue = 0
                    Case "stayed", "externaltiploadcalc"
                        dcol.DefaultValue = False
                    Case "new", "plantisnew"
                        dcol.DefaultValue = True
                    Case "photo"
                        dcol.DefaultValue = ""
                    ' With ID unique, adding a second pole with the same ID throws a
                    ' ConstraintException at Rows.Add, so the duplicate is rejected.
                    Case "id"
                        dcol.Unique = True
                End Select
                dt_pole.Columns.Add(dcol)
            Next
            dtargs = {New DataColumn("ID", GetType(System.Int32)),
                     New DataColumn("poles", GetType(System.String)),
                     New DataColumn("NumPoles", GetType(System.Int32)),
                     New DataColumn("StrainType", GetType(System.Int32)),
                     New DataColumn("MES", GetType(Single)),
                     New DataColumn("StrainSect", GetType(System.String)),
                     New DataColumn("Conductor", GetType(System.String)),
                     New DataColumn("CBL", GetType(Single)),
                     New DataColumn("kN", GetType(Single)),
                     New DataColumn("Table", GetType(System.String)),
                     New DataColumn("Conditions", GetType(System.String)),
                     New DataColumn("NumConditions", GetType(System.Int16)),
                     New DataColumn("AttachDetails", GetType(System.String)),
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
                     New DataColumn("MEStype", GetType(Short))}
            Dim dt_segs As New DataTable
            dt_segs.Columns.AddRange(dtargs)
            ' The column indexer matches "strainsect" to "StrainSect" without regard to case;
            ' Unique then stops two segments from sharing one strain section text.
            dt_segs.Columns("strainsect").Unique = True
            ' Attach points and temperatures name their segment through the strsection text; no
            ' DataRelation joins them to the segments table.
            dtargs = {New DataColumn("strsection", GetType(String)),
                     New DataColumn("include", GetType(Boolean)),
                     New DataColumn("id", GetType(String)),
                     New DataColumn("chain", GetType(Single)),
                     New DataColumn("attht", GetType(Single)),
                     New DataColumn("constr", GetType(String)),
                     New DataColumn("useconstr", GetType(Boolean))}
            Dim dt_seg_attpt As New DataTable
            dt_seg_attpt.Columns.AddRange(dtargs)
            dtargs = {New DataColumn("strsection", GetType(String)),
                     New DataColumn("include", GetType(Boolean)),
                     New DataColumn("label", GetType(String)),
                     New DataColumn("temp", GetType(Single)),
                     New DataColumn("colour", GetType(Int32))}
            Dim dt_seg_temps As New DataTable
            dt_seg_temps.Columns.AddRange(dtargs)
            dtargs = {New DataColumn("unique", GetType(Short)),
                     New DataColumn("code", GetType(String)),
                     New DataColumn("attht", GetType(Single)),
                     New DataColumn("pole", GetType(String)),
                     New DataColumn("segment", GetType(String)),
                     New DataColumn("label", GetType(String)),
                     New DataColumn("voltage", GetType(Single)),
                     New DataColumn("descr", GetType(String)),
                     New DataColumn("attachHt", GetType(String)),
                     New DataColumn("attachOutreach", GetType(String))}
            ' The "unique" column is Short, so its auto-numbered values start at the default seed
            ' 0 and rise by the default step 1.
            Dim dt_constr As New DataTable
            dt_constr.Columns.AddRange(dtargs)
            ' Filled as soon as a row is created, so a new row's "unique" can be read before it is
            ' added.
            dt_constr.Columns("unique").AutoIncrement = True
            Return (dt_ground, dt_pole, dt_segs, dt_seg_attpt, dt_seg_temps, dt_constr)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds one pole row. A structure code found in StructuresDB_orig supplies the length, and the
    ''' height and sunk depth unless Sinking is given; otherwise PoleHt and PoleLength are used.
    ''' Stay holds height, direction, angle and code; a stay height above 0 marks the pole stayed,
    ''' and Nothing leaves it unstayed.
    ''' </summary>
    Public Sub PutinPole(ByRef dt_p As DataTable, ch As Single, E As Double, N As Double, stuID As String, Sinking As Single, Struct As String, PoleHt As Single, PoleLength As Single,
                         Stay As (Ht As Single, Dirn As Single, Angle As Single, Code As String))
        ' The row is declared outside the Try so that the Catch block can name the pole in its
        ' message.
        Dim dr As DataRow = Nothing
        Try
            ' NewRow gives a row with the pole table's columns and its defaults already set: stay
            ' measures 0, stayed False, New and plantisNew True and photo empty.
            dr = dt_p.NewRow
            dr("ID") = stuID
            ' Distance and the coordinates are kept to two decimals, so a chainage of 103.4567 is
            ' stored as 103.46.
            dr("Distance") = Math.Round(ch, 2)
            ' A structure code that is a key of StructuresDB_orig takes its figures from there,
            ' and PoleHt and PoleLength are then ignored.
            If StructuresDB_orig.Contains(Struct) Then
                Dim stdbPP As StructParameters = StructuresDB_orig(Struct)
                dr("Length") = stdbPP.defLength
                If Sinking > 0 Then
                    ' Height above ground is the catalogue length less the given sinking, so a
                    ' length of 11 with Sinking 1.8 gives HeightAG 9.2 and Sunk 1.8.
                    dr("HeightAG") = stdbPP.defLength - Sinking
                    dr("Sunk") = Sinking
                Else
                    ' A Sinking of 0 or below counts as not given, so the catalogue's own height
                    ' and defSunk1 depth are used.
                    dr("HeightAG") = stdbPP.defHeight
                    dr("Sunk") = stdbPP.defSunk1
                End If
            Else
                If Sinking > 0 Then
                    ' Here PoleHt is reduced by the sinking, so PoleHt 10 with Sinking 1.5 gives
                    ' HeightAG 8.5, and Length is still taken from PoleLength.
                    dr("HeightAG") = PoleHt - Sinking
                    dr("Sunk") = Sinking
                Else
                    dr("HeightAG") = PoleHt
                    ' With no sinking given, the whole PoleHt is above ground and the sunk depth
                    ' is 0.
                    dr("Sunk") = 0
                End If
                dr("Length") = PoleLength
            End If
            dr("Easting") = Math.Round(E, 2)
            dr("Northing") = Math.Round(N, 2)
            dr("structure") = Struct
            ' A Nothing stay tuple has Ht 0, so it takes the else path and the stay columns keep
            ' their defaults, while staycode, which has no default, stays DBNull.
            If Stay.Ht > 0 Then
                dr("stayed") = True
                dr("stayht") = Stay.Ht
                dr("staydir") = Stay.Dirn
                dr("stayangle") = Stay.Angle
                dr("staycode") = Stay.Code
            End If

            ' Rows.Add is where the unique ID is enforced; when it throws, the row is never added
            ' and the pole is absent from the table.
            dt_p.Rows.Add(dr)
        Catch ex As Exception
            ' A failed pole is reported in a message box and not passed to the caller, so an
            ' import loop calling this goes on with the next pole.
            MsgBox("There was a problem importing pole " & dr("ID") & vbCrLf & ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
End Class
