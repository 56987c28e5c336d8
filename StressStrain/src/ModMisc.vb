' Supports the stress-strain screens by moving data between shared module state, XML files,
' dialogs and an Excel sheet. Conductor rows load into conductorPopertyDataTable, and rows marked
' SI are converted to inch/pound units. MatList and GEtCondList fill pickers from that table, and
' ChooseCondEX turns a picked name into a summary string. Load cases are listed from the loadings
' folder, read by GetaLoadCaseEX, saved back by SaveLoadings and flattened into item/value rows by
' SaveLoadTables. GenerateStringingTable builds a sag table from dtTotalReport and passes it to
' WriteStrTable2Excel. Option Compare Text makes string "=" tests ignore case, so "all" matches
' "All" and "si" matches "SI".
Option Compare Text
Imports ExcelWrapper
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Styles
Imports MigraDoc.Rendering
Imports System.IO
Imports ACCCSagLib
Imports ACCCSagLib.clsACCCCalcs
Imports PnWModel
Module modMisc

    ''' <summary>
    ''' Writes SaveInfoTbl, with its schema, to an XML file the user picks. The table must not
    ''' already belong to another DataSet, because DataSet.Tables.Add rejects such a table; that
    ''' exception goes to the message box.
    ''' </summary>
    Public Sub SaveModel(ProjectName As String, Descrip As String, SaveInfoTbl As DataTable)
        Try
            Dim ldt As New DataTable()

            ldt = SaveInfoTbl

            Dim ds As New DataSet
            ds.Tables.Add(ldt)

            Dim myDTpicker As New System.Windows.Forms.SaveFileDialog
            With myDTpicker
                .Filter = "*.xml|*.xml"
                ' The dialog suggests the project name, falling back to Descrip when the project
                ' name is empty.
                .FileName = IIf(ProjectName.Length > 0, ProjectName, Descrip)
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso .FileName <> "" Then
                    ' WriteSchema stores column types with the data so the file can be read back
                    ' as typed columns.
                    ds.WriteXml(.FileName, XmlWriteMode.WriteSchema)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Writes dtTable to the "Stringing" sheet and returns True once saved, or False on an empty
    ''' path or an error. Row indexes 0 to 4 and the last row are written as one cell, because
    ''' GenerateStringingTable puts its title, mode, RS, spacer, "SPANS" and units text there. Every
    ''' other row is written cell by cell.
    ''' </summary>
    Private Function WriteStrTable2Excel(ByVal dtTable As DataTable, SaveFile As String) As Boolean

        Dim s As String = ""

        Try
            s = SaveFile
            If Not s = "" Then

                Dim ef As New ExcelWrapper.ExcelFile(s)


                Dim ws As New WBSheet("Stringing")
                ef.AddSheet(ws)
                ws.HeaderBackColour = System.Drawing.Color.Lavender

                Dim arr(dtTable.Columns.Count - 1) As String
                Dim c As Int16
                For c = 0 To dtTable.Columns.Count - 1
                    arr(c) = dtTable.Columns(c).ColumnName
                Next
                ' The header row comes from the column names, so it shows the "(row n) tc°F"
                ' labels.
                ws.AddRow(0, arr, True, ExcelWrapper.ExcelCell.ExcelAlignment.Center)

                Dim r As Int16
                Dim row As DataRow
                Dim cl As Int16
                r = 0
                ' c indexes input rows and r indexes sheet rows, so skipped rows leave no gap.
                ' Example with three span rows: input rows 0 to 4 go to sheet rows 1 to 5, spans 5
                ' to 7 go to 6 to 8, the blank row 8 is skipped, and units row 9 goes to sheet row
                ' 9.
                For c = 0 To dtTable.Rows.Count - 1
                    row = dtTable.Rows(c)
                    ' A row is skipped when its first cell is null or "". The single-space spacer
                    ' row passes this test and is still written.
                    If IsDBNull(row.Item(0)) OrElse row.Item(0).ToString.Length = 0 Then
                        'do nothing
                    ElseIf c <= 4 Or c = dtTable.Rows.Count - 1 Then
                        r += 1
                        ws.AddRow(r, {row.Item(0)}, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
                    Else
                        Dim arr2(dtTable.Columns.Count - 1) As String
                        For cl = 0 To dtTable.Columns.Count - 1
                            arr2(cl) = row.Item(cl).ToString
                        Next
                        r += 1
                        ws.AddRow(r, arr2, False, ExcelWrapper.ExcelCell.ExcelAlignment.Left)
                    End If

                Next
                ef.Save()
                Return True
            End If
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Sets the helper's TW flag and finds the conductor whose concatenated name equals Cond. It
    ''' then builds an Area/Diameter/Weight/RBS summary and returns it together with the name. If no
    ''' row matches, conductor_selected(0) throws, and the catch returns a tuple of two Nothing
    ''' strings.
    ''' </summary>
    Public Function ChooseCondEX(Cond As String, TwPair As Boolean) As (String, String)

        Try
            If Not IsNothing(helper) Then
                If TwPair Then
                    helper.CalcParamsOrig.Conductor.ConductorProperty.IsTW = True
                Else
                    helper.CalcParamsOrig.Conductor.ConductorProperty.IsTW = False
                End If
            End If
            Dim cond_id As String = Cond

            ' Single quotes are doubled so a name containing an apostrophe stays a valid filter
            ' literal.
            conductor_selected = conductorPopertyDataTable.Select("ConcantenatedConductorName='" & Replace(cond_id, "'", "''") & "'")


            initUTSetc(cond_id)
            If InterfaceIsMetric Then
                ' Stored values are always in inch/pound units (see ConvertMetricIfNeeded), so the
                ' metric display converts them here.
                CondBasicParams = "Area: " & Math.Round(Conv_in22mm2(conductor_selected(0).Item("TotalArea_in2")), 4) & "" & "mm" &
                    ChrW(178) & vbNewLine & "Diameter: " & Math.Round(Conv_in2mm(conductor_selected(0).Item("NominalOd_in")), 3) & "mm" & vbNewLine & "Weight: " &
                                   Math.Round(Conv_lbsp10002kgpm(conductor_selected(0).Item("TotalNominalWeight_lbpkft")), 3) & " kg/m" & vbNewLine & "RBS: " &
                                   Math.Round(Conv_lbs2kN(conductor_selected(0).Item("TotalRTS_lbf")), 1) & "kN"
            Else
                ' Weight is stored per thousand feet, so dividing by 1000 gives lb/ft.
                CondBasicParams = "Area: " & Math.Round(conductor_selected(0).Item("TotalArea_in2"), 4) & "in" & ChrW(178) &
                    vbNewLine & "Diameter: " & Math.Round(conductor_selected(0).Item("NominalOd_in"), 3) & "in" & vbNewLine & "Weight: " &
                                   Math.Round(conductor_selected(0).Item("TotalNominalWeight_lbpkft") / 1000, 3) & " lb/ft" & vbNewLine & "RBS: " &
                                   Math.Round(conductor_selected(0).Item("TotalRTS_lbf"), 1) & "lb"
            End If
            Return (CondBasicParams, cond_id)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Replaces the shared loadings DataSet with the contents of
    ''' datapath\loadings\&lt;Loadname&gt;.xml, as listed by GetLoadCases. The "limits" and "temps"
    ''' tables are copied for display before ConvertDT runs. The display copies therefore keep the
    ''' file's values, while dtLoadings and dtLoadTemps receive the converted values.
    ''' </summary>
    Public Sub GetaLoadCaseEX(Loadname As String)


        Try
            Dim File2open As String = datapath & "\loadings\" & Loadname & ".xml"

            ' Tables are cleared first so ReadXml fills a fresh set rather than merging into the
            ' previous case's tables.
            dataSetLoadings.Tables.Clear()
            dataSetLoadings.ReadXml(File2open)

            dtLoadings = dataSetLoadings.Tables("limits")
            dtLoadTemps = dataSetLoadings.Tables("temps")
            dtLoadingsForDisplay = dtLoadings.Copy
            dtLoadTempsForDisplay = dtLoadTemps.Copy

            ' The array holds the same table objects as dtLoadings and dtLoadTemps, so ConvertDT
            ' changes the shared tables in place.
            For Each dtt As DataTable In {dtLoadings, dtLoadTemps}
                ConvertDT(dtt)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' For each row whose "metric" flag is false, runs the non-null temp, ice and wind values
    ''' through Conv_C2F, Conv_mm2in and Conv_pa2lbsft2. An error stops the rest of this table only;
    ''' the caller's loop still goes on to the next table.
    ''' </summary>
    Private Sub ConvertDT(ByRef dtt As DataTable)
        Try
            For Each nrow As DataRow In dtt.Rows
                If Not nrow.Item("metric") Then
                    If Not IsDBNull(nrow.Item("temp")) Then nrow.Item("temp") = Conv_C2F(CSng(nrow.Item("temp")))
                    If Not IsDBNull(nrow.Item("ice")) Then nrow.Item("ice") = Conv_mm2in(CSng(nrow.Item("ice")), False)
                    If Not IsDBNull(nrow.Item("wind")) Then nrow.Item("wind") = Conv_pa2lbsft2(CSng(nrow.Item("wind")))
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a target file in the loadings folder beside the ini file, records the current unit
    ''' mode, and writes the whole loadings DataSet. Returns the file name without extension, in the
    ''' form GetLoadCases lists, or "" when no file was chosen.
    ''' </summary>
    Public Function SaveLoadings() As String
        Try
            Dim prfile As String = ""

            Dim myDTpicker As New System.Windows.Forms.SaveFileDialog
            With myDTpicker
                .Filter = "*.xml|*.xml"
                .FileName = prfile
                Dim initpath As String = clspnwmodel.CommonInfo("PolesnwiresIniPath")
                initpath = Path.GetDirectoryName(initpath)
                .InitialDirectory = initpath & "\loadings"
                .ShowDialog()
            End With
            ' The "metric" row in "misc" is updated or added whether or not the dialog was
            ' cancelled. The shared DataSet therefore always ends up tagged with the current
            ' interface mode.
            Dim drys As DataRow() = dataSetLoadings.Tables("misc").Select("field='metric'")
            If Not drys.Count > 0 Then
                Dim drm As DataRow = dataSetLoadings.Tables("misc").NewRow
                drm.Item("field") = "metric"
                drm.Item("value") = InterfaceIsMetric.ToString
                dataSetLoadings.Tables("misc").Rows.Add(drm)
            Else
                drys(0).Item("value") = InterfaceIsMetric.ToString
            End If
            With myDTpicker
                ' FileName starts as "", so a cancelled dialog leaves it empty and nothing is
                ' written.
                If Not .FileName = "" Then
                    dataSetLoadings.WriteXml(.FileName, XmlWriteMode.WriteSchema)
                    Return Path.GetFileNameWithoutExtension(.FileName)
                Else
                    Return ""
                End If

            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Builds a table with one "Spans" column and one Single column per dtTotalReport row. For each
    ''' span length it fills one sag or sag-time value per report row, then hands the table to
    ''' WriteStrTable2Excel. IncLen must be positive, because a zero or negative step never reaches
    ''' MaxLen.
    ''' </summary>
    Public Sub GenerateStringingTable(CondName As String, ShowSag As Boolean, ShowTime As Boolean, RS As String, MinLen As Single, MaxLen As Single, IncLen As Single, ShowInit As Boolean, Units As String, SaveFile As String)

        Dim dtStr As New DataTable
        Dim dr As DataRow
        Dim stemp As String = ""


        Dim Sag As Single, TgtT As Single, Sn As Single, WReduce As Single, Wx As Single, T2 As Single, wx2 As Single, dr2 As DataRow
        Dim sagtime As Single, condwt As Single, lincr As Boolean, Lspans As Single, i As Int16, OnBar As Single, Init As Boolean
        Try
            Init = True
            dtStr.TableName = "ExcelOut"
            dtStr.Columns.Add("Spans", GetType(System.String))
            For i = 0 To dtTotalReport.Rows.Count - 1
                dr = dtTotalReport.Rows(i)
                ' Column order follows dtTotalReport row order, which the span loop relies on when
                ' it fills columns by index.
                dtStr.Columns.Add("(row " & i.ToString & ") " & dr.Item("tc").ToString & "°F", GetType(System.Single))
            Next


            stemp = "Stringing table for " & CondName
            dr = dtStr.NewRow()
            dr.Item(0) = stemp
            dtStr.Rows.Add(dr)
            ' When neither ShowSag nor ShowTime is set, stemp keeps the title text, so the second
            ' row repeats the title.
            If ShowSag Then
                stemp = "Displaying SAG (distance)"
            ElseIf ShowTime Then
                stemp = "Displaying SAG (time in seconds for 3 waves)"
            End If
            dr = dtStr.NewRow()
            dr.Item(0) = stemp
            dtStr.Rows.Add(dr)
            stemp = "RS: " & RS
            dr = dtStr.NewRow()
            dr.Item(0) = stemp
            dtStr.Rows.Add(dr)
            dr = dtStr.NewRow()
            dr.Item(0) = " "
            dtStr.Rows.Add(dr)
            dr = dtStr.NewRow()
            dr.Item(0) = "SPANS"
            dtStr.Rows.Add(dr)
            ' Example: MinLen 100, MaxLen 300 and IncLen 100 give span rows for 100, 200 and 300.
            For Lspans = MinLen To MaxLen Step IncLen
                dr = dtStr.NewRow()
                i = 0
                ' DataRow lookup by name falls back to a case-insensitive match, so "spans" finds
                ' the "Spans" column. The Single is stored as text in that String column.
                dr.Item("spans") = Lspans
                Sn = CSng(RS.Replace("feet", ""))
                For Each dr2 In dtTotalReport.Rows
                    ' ShowInit picks the initial horizontal tension column "h" over "h final".
                    If ShowInit Then
                        OnBar = CSng(dr2.Item("h"))
                    Else
                        OnBar = CSng(dr2.Item("h final"))
                    End If
                    WReduce = CSng(dr2.Item("effectiveweight"))

                    ' Sag is rounded to 2 decimals before any time conversion, so the time values
                    ' come from the rounded sag.
                    Sag = Math.Round(apim.SagCalc(OnBar, WReduce, Lspans, 0.0), 2)
                    If ShowSag Then

                    Else
                        ' Any case other than ShowSag reports the time for 3 waves from Sag2Time.
                        Sag = apim.Sag2Time(Sag, 3)
                    End If
                    ' i is reset to 0 for each span, so the report rows fill columns 1, 2, … in
                    ' the same order they were created.
                    i += 1
                    dr.Item(i) = Sag
                Next
                dtStr.Rows.Add(dr)
            Next
            ' This empty row is dropped by WriteStrTable2Excel, and the Units row after it lands
            ' in the last-row single-cell slot.
            dr = dtStr.NewRow()
            dr.Item(0) = ""
            dtStr.Rows.Add(dr)
            dr = dtStr.NewRow()
            dr.Item(0) = Units
            dtStr.Rows.Add(dr)

            Dim b As Boolean = WriteStrTable2Excel(dtStr, SaveFile)
            If b Then
                MsgBox("File saved", MsgBoxStyle.Information, "Stringing tables")
            Else
                MsgBox("Error saving file", MsgBoxStyle.Information, "Stringing tables")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens every non-null cell of dtLoadings and dtLoadTemps into item/value rows of dt, which
    ''' must have "item" and "value" columns. Keys use the form table_row_column; for example, row
    ''' 2, column 3 of dtLoadings becomes "dtloadings_2_3". Null cells produce no row, so a missing
    ''' key stands for a null cell.
    ''' </summary>
    Public Sub SaveLoadTables(ByRef dt As DataTable)
        Try
            Dim row As DataRow
            Dim r As Int16, c As Int16

            For r = 0 To dtLoadings.Rows.Count - 1
                row = dtLoadings.Rows(r)
                For c = 0 To dtLoadings.Columns.Count - 1
                    If Not IsDBNull(row(c)) Then dt.Rows.Add(aRow(dt, "dtloadings_" & r.ToString & "_" & c.ToString, row(c)))
                Next
            Next
            For r = 0 To dtLoadTemps.Rows.Count - 1
                row = dtLoadTemps.Rows(r)
                For c = 0 To dtLoadTemps.Columns.Count - 1
                    If Not IsDBNull(row(c)) Then dt.Rows.Add(aRow(dt, "dtloadtemps_" & r.ToString & "_" & c.ToString, row(c)))
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Only creates the row. The caller must add it to tb, and sValue is stored as text.
    ''' </summary>
    Public Function aRow(tb As DataTable, sItem As String, sValue As String) As DataRow
        Dim row As DataRow
        row = tb.NewRow
        row("item") = sItem
        row("value") = sValue
        Return row
    End Function

    ''' <summary>
    ''' Uses a copy of the model's WireFiles when that table has rows, so later conversions leave
    ''' WireFiles unchanged. Otherwise it reads the dbName XML into the existing table. It then
    ''' renames the table and converts the rows marked SI.
    ''' </summary>
    Friend Sub LoadCondsfromFile()
        Try

            If Not IsNothing(clspnwmodel.WireFiles) AndAlso clspnwmodel.WireFiles.Rows.Count > 0 Then
                conductorPopertyDataTable = clspnwmodel.WireFiles.Copy
            Else
                conductorPopertyDataTable.ReadXml(dbName)
            End If

            conductorPopertyDataTable.TableName = "Conductors"
            ConvertMetricIfNeeded()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps an unconverted copy in conductorPopertyDataTable_original, then rewrites each "SI" row
    ''' in place into the inch/pound/psi/°F units the rest of the module expects. Only the area and
    ''' coefficient columns are checked for null. A null in another converted column throws, and the
    ''' catch then leaves all later rows unconverted.
    ''' </summary>
    Private Sub ConvertMetricIfNeeded()
        Try
            conductorPopertyDataTable_original = conductorPopertyDataTable.Copy
            For Each nrow As DataRow In conductorPopertyDataTable.Rows
                If nrow.Item("units") = "SI" Then
                    Dim x As Integer
                    If nrow.Item("conductorsize") = "OXLIP_A1_GCC" Then
                        x = 1
                    End If
                    Dim al() As String = {"AreaAL_in2", "AreaCore_in2", "TotalArea_in2", "PctCoreAreaTotalArea", "PctALAreaTotalArea"}
                    For Each s As String In al
                        If Not IsDBNull(nrow.Item(s)) Then nrow.Item(s) = Conv_mm22in2(CSng(nrow.Item(s)), True)
                    Next
                    Dim mm As String() = {"NominalOd_in"}
                    For Each s As String In mm
                        nrow.Item(s) = Conv_mm2in(CSng(nrow.Item(s)), True)
                    Next
                    Dim nn As String() = {"TotalRTS_lbf"}

                    For Each s As String In nn
                        ' The stored strength is divided by 100 before the kN-to-pound conversion.
                        nrow.Item(s) = Conv_kN2lbs(CSng(nrow.Item(s) / 100), True)
                    Next
                    Dim bb As String() = {"TotalNominalWeight_lbpkft"}

                    For Each s As String In bb
                        ' The converter gives pounds per thousand feet, and dividing by 1000
                        ' stores pounds per foot in this column.
                        nrow.Item(s) = Conv_kgpm2lbsp1000(CSng(nrow.Item(s)), True) / 1000
                    Next

                    Dim pp1 As String() = {"FinalElasticityCore_psiNet", "FinalElasticityAL_psiNet"}

                    For Each s As String In pp1
                        ' Elasticity values are multiplied by 10000 before Conv_pa2psi.
                        nrow.Item(s) = Conv_pa2psi(CSng(nrow.Item(s) * 10000), True)
                    Next
                    Dim pp2 As String() = {"ThermalExpansionAL_F", "ThermalExpansionCore_F"}

                    For Each s As String In pp2
                        nrow.Item(s) = Conv_perC2perF(CSng(nrow.Item(s)), True)
                    Next
                    Dim pst As String() = {"A0_PSI", "A1_PSI", "A2_PSI", "A3_PSI", "A4_PSI", "B0_PSI", "B1_PSI", "B2_PSI", "B3_PSI", "B4_PSI", "C0_PSI", "C1_PSI", "C2_PSI", "C3_PSI", "C4_PSI", "D0_PSI", "D1_PSI", "D2_PSI", "D3_PSI", "D4_PSI"}
                    For Each s As String In pst
                        ' Each non-null coefficient is multiplied by 1450.38 and rounded to one
                        ' decimal.
                        If Not IsDBNull(nrow.Item(s)) Then nrow.Item(s) = Math.Round(nrow.Item(s) * 1450.38, 1)
                    Next
                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try


    End Sub


    ''' <summary>
    ''' Returns "All" followed by the distinct conductor material names in sorted order. GEtCondList
    ''' treats "All" as no filter because of text comparison. Returns Nothing after an error.
    ''' </summary>
    Public Function MatList() As List(Of String)
        Try
            Dim lret As New List(Of String)
            Dim dv As New DataView
            dv.Table = conductorPopertyDataTable
            dv.Sort = "conductor"
            Dim dt As New DataTable
            ' ToTable with distinct set to True keeps one row per material and preserves the
            ' view's sort order.
            dt = dv.ToTable(True, "conductor")
            lret.Add("All")
            For Each dr In dt.Rows
                lret.Add(dr.Item("conductor"))
            Next
            Return lret
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the sorted concatenated names of conductors of one material, or of all conductors
    ''' for "all" in any letter case. These names are the keys ChooseCondEX looks up.
    ''' </summary>
    Public Function GEtCondList(MatType As String) As List(Of String)


        Try
            Dim lret As New List(Of String)
            Dim dv As New DataView
            dv.Table = conductorPopertyDataTable
            dv.Sort = "ConcantenatedConductorName"
            If Not MatType = "all" Then
                dv.RowFilter = "conductor ='" & Replace(MatType, "'", "''") & "'"
            End If

            For i As Int16 = 0 To dv.Count - 1
                Dim dr As DataRow
                dr = dv(i).Row
                lret.Add(dr.Item("ConcantenatedConductorName"))
            Next
            Return lret
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the base names of the XML files in datapath\loadings, sorted, which are the names
    ''' GetaLoadCaseEX accepts. A missing folder shows the error and returns Nothing.
    ''' </summary>
    Public Function GetLoadCases() As List(Of String)
        Try
            Dim List As New List(Of String)
            Dim f As String = ""
            Dim dinfo As New DirectoryInfo(datapath & "\loadings")
            Dim fileinfo As System.IO.FileInfo

            Dim files() As FileInfo = dinfo.GetFiles("*.xml")
            For Each fileinfo In files
                List.Add(Path.GetFileNameWithoutExtension(fileinfo.FullName))
            Next
            List.Sort()
            Return List
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads a whole file, either the one named or one picked in a dialog, into memory and returns
    ''' a StringReader over it. The file is closed before return. Cancelling the dialog leaves the
    ''' path empty; StreamReader then throws, and the catch returns Nothing.
    ''' </summary>
    Public Function OpenFile(Optional Filenm As String = "") As StringReader
        Try
            Dim dt As New DataTable()
            Dim ds As New DataSet
            Dim prfile As String = ""

            Dim myDTpicker As New System.Windows.Forms.OpenFileDialog
            If Filenm = "" Then
                With myDTpicker
                    .Filter = "*.xml|*.xml"
                    .FileName = ""
                    .ShowDialog()
                    If Not .FileName = "" Then prfile = .FileName
                End With
            Else
                prfile = Filenm
            End If
            Dim sr As New StreamReader(prfile)
            Dim s As String = sr.ReadToEnd
            sr.Close()

            Return New StringReader(s)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function
End Module
