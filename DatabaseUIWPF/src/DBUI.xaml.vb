' Provides a WPF window for browsing and editing library tables held in a DataSet taken from the
' model object, plus an optional temporary poles table and an optional stress-strain wire table
' read from XML files. Window_Loaded fills dsTables and the table chooser. Each chooser change
' runs LoadaTable, which binds the matching table to grdTables, relocks the grid and calls
' SetColumnHeadersEtc to rename, hide and freeze columns and set the units label. Search and
' clear-filter requests go through ApplyFilter, which filters the table's default view and
' rebuilds the columns. Construction rows get an Attachments button column whose clicks open a
' dialog and write attachment values back into the row. Option Compare Text makes the string
' comparisons and Select Case matches here case-insensitive, and the lowercase table and header
' cases rely on that.
Option Compare Text
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Xml
Imports PnWModel

Partial Public Class DBUI

    ''' <summary>
    ''' Model object passed into the constructor; Window_Loaded takes the dataset from it and
    ''' AddTempPolesTable takes the custom poles folder from it.
    ''' </summary>
    Property api As clspnwmodel

    ''' <summary>
    ''' Holds every table the window can show: the tables from the model, plus "poles-temp" and
    ''' "wirefiles" when their XML files load. Window_Closing passes this whole set to the save
    ''' routine, so edits in any table are saved together.
    ''' </summary>
    Dim dsTables As New DataSet

    ''' <summary>
    ''' Set by unlocking or by writing back attachment points and cleared on a table change when
    ''' no changes are pending.
    ''' Window_Closing offers a save only when this is set.
    ''' </summary>
    Dim HasBeenUnlocked As Boolean

    ''' <summary>
    ''' Keyed by actual table name and returning the display name; Window_Loaded uses it to put a
    ''' readable chooser entry for each known table found in dsTables. VB Collection keys ignore
    ''' case.
    ''' </summary>
    Dim Tbls As New Collection
    ''' <summary>
    ''' The reverse map, keyed by display name and returning the actual table name; LoadaTable and
    ''' ApplyFilter use it to find the table in dsTables for the chosen entry.
    ''' </summary>
    Dim Tbls2 As New Collection
    ''' <summary>
    ''' Parallel to tables_actual: entry i here is shown for table i there, so both arrays must keep
    ''' the same length and order. Example: index 1 shows "Poles" for the table named "Structures1",
    ''' and index 2 shows "Species" for the table named "Poles".
    ''' </summary>
    Dim tables_display() As String = {"Conductors", "Poles", "Species", "Plant", "Constructions", "Soil Types", "Stays", "US wire files", "Poles (Temporary)"}
    ''' <summary>
    ''' Table names as they appear in dsTables; a table whose name is not listed here never gets a
    ''' chooser entry from the Window_Loaded loop.
    ''' </summary>
    Dim tables_actual() As String = {"CONDUCT", "Structures1", "Poles", "PoleMountedPlant", "Constructions", "SoilConditions", "Stays", "wirefiles", "poles-temp"}
    ''' <summary>
    ''' File name joined to the folder of the model's ini path to locate the stress-strain table.
    ''' </summary>
    Const StressStrainFilename = "wirefilesdata.xml"

    ''' <summary>
    ''' Full path of the stress-strain XML, filled only when StressStrain is on; it is also passed
    ''' to the save routine when the window closes.
    ''' </summary>
    Dim USfilename As String = ""

    Dim selectedRowCount As Int16 = 0
    Dim iRet As MsgBoxResult

    ''' <summary>
    ''' Holds the chooser text, which is the display name, and Tbls2 maps it to the table name in
    ''' dsTables; ApplyFilter relies on it to find the table being filtered.
    ''' </summary>
    Dim TableDisplaying As String           ' the actual name
    Dim tmr As New System.Windows.Threading.DispatcherTimer
    ''' <summary>
    ''' Stores the model reference before the window is shown; Window_Loaded depends on api being
    ''' set here.
    ''' </summary>
    Public Sub New(ByRef TheApi As clspnwmodel)

        ' This call is required by the designer.
        InitializeComponent()

        api = TheApi

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Keeps the table last bound to the grid; Window_Loaded and LoadaTable assign it.
    ''' </summary>
    Private WithEvents dtSource As DataTable


    ''' <summary>
    ''' Order matters here: the placeholder is added and selected first, so the resulting
    ''' SelectionChanged reaches LoadaTable with text that is not a display name and binds nothing.
    ''' The temporary poles table is added before the loop so that it gets its own chooser entry.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try

            ' Replaces the empty dataset created with the field, so every later lookup works on
            ' the model's tables.
            dsTables = api.GetDatasetFromSource()

            cmbTable.Items.Add("Choose Table to display...")
            Dim n As Int16 = tables_actual.Length
            ' Fills both maps. Collection.Add takes the item first and the key second, so Tbls
            ' maps actual to display and Tbls2 maps display to actual. A repeated name in either
            ' array would make Add throw and end loading in the catch.
            For ii = 0 To n - 1
                Tbls.Add(tables_display(ii), tables_actual(ii))
                Tbls2.Add(tables_actual(ii), tables_display(ii))
            Next

            cmbTable.SelectedIndex = 0

            AddTempPolesTable()

            For Each dt As DataTable In dsTables.Tables
                ' Only tables named in tables_actual get an entry, in the order they sit in
                ' dsTables; wirefiles is not in dsTables yet, so its entry is added by hand below.
                If tables_actual.Contains(dt.TableName) Then
                    cmbTable.Items.Add(Tbls(dt.TableName))
                End If
            Next

            If clspnwmodel.StressStrain Then
                ' handle the US stress-strain xml
                cmbTable.Items.Add("US wire files")
                ' The XML is expected beside the model's ini file: the folder of that path, then a
                ' backslash, then StressStrainFilename.
                USfilename = IO.Path.GetDirectoryName(clspnwmodel.CommonInfo!polesnwiresinipath)
                USfilename = USfilename & "\" & StressStrainFilename

                Dim dt As New DataTable
                dt.ReadXml(USfilename)
                ' Renamed to wirefiles so Tbls2 finds it under the "US wire files" entry.
                dt.TableName = "wirefiles"
                dsTables.Tables.Add(dt)
            End If

            dtSource = grdTables.DataContext

            lblVers.Content = "Build " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()

        Catch ex As Exception
            ' Any failure stops loading at that step and is only reported, so the chooser may hold
            ' fewer entries than usual.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the custom poles XML from the folder that api.CustomPolespath names. When its
    ''' "poles-temp" table has rows, a copy is added to dsTables so it can be picked as "Poles
    ''' (Temporary)". A missing file adds nothing; a file without that table makes the Rows lookup
    ''' fail, and the catch reports it.
    ''' </summary>
    Private Sub AddTempPolesTable()

        Try
            Dim pfolder As String = api.CustomPolespath
            pfolder = pfolder & "\pnwdata-custom-poles.xml"
            If File.Exists(pfolder) Then
                Dim ds As New DataSet
                Using xmlFile As XmlReader = XmlReader.Create(pfolder, New XmlReaderSettings())
                    ds.ReadXml(xmlFile)
                End Using

                If ds.Tables("poles-temp").Rows.Count > 0 Then

                    Dim dt As New DataTable
                    ' Copy is needed because a DataTable that already belongs to one DataSet
                    ' cannot be added to another.
                    dt = ds.Tables("poles-temp").Copy

                    dsTables.Tables.Add(dt)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub cmbTable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbTable.SelectionChanged
        Try
            ' Every chooser change runs LoadaTable, including the placeholder selection in
            ' Window_Loaded.
            LoadaTable()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Window_GotFocus(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' The window always closes. Answering No discards pending edits without saving, and answering
    ''' Yes saves the whole dataset before closing.
    ''' </summary>
    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        Try
            If dsTables.HasChanges And HasBeenUnlocked Then

                Select Case MsgBox("Do you want to save changes?", MsgBoxStyle.YesNo, "Databases")
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Yes

                        ' thre may be multiple changes

                        If dsTables.Tables.Contains("wirefiles") Then
                            ' The stress-strain table is renamed to conductors before saving, so
                            ' it reaches the save routine under that name along with USfilename.
                            dsTables.Tables("wirefiles").TableName = "conductors"
                        End If
                        Dim PnWDBTablesFunctions As New DataTablesFunctions
                        PnWDBTablesFunctions.SaveTablestoXML(dsTables, USfilename, "")
                        MsgBox("Data has been saved. You will need to restart the program" & vbCrLf &
                               "in order to use the updated data", MsgBoxStyle.Information, "Databases")
                End Select
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the chosen table to the grid and resets the grid to a locked state. The chooser text
    ''' must be one of tables_display; the placeholder or any other text leaves the grid as it is.
    ''' </summary>
    Private Sub LoadaTable()
        TableDisplaying = cmbTable.SelectedItem     ' user-displayable string
        ' load data table.
        ' don't query database if LoadDBintoDataTables.has been run
        Try

            If tables_display.Contains(TableDisplaying) Then
                grdTables.Columns.Clear()

                ' Clearing the default view's filter drops any search left from an earlier visit
                ' to this table before it is shown again.
                dsTables.Tables.Item(Tbls2(TableDisplaying)).DefaultView.RowFilter = ""
                grdTables.DataContext = dsTables.Tables.Item(Tbls2(TableDisplaying))

                ' Columns are generated from the table here and are then renamed and hidden by
                ' SetColumnHeadersEtc.
                grdTables.AutoGenerateColumns = True
                btnUnlock.Content = "Unlock"
                grdTables.IsReadOnly = True
                grdTables.CanUserDeleteRows = False
                grdTables.CanUserAddRows = False
                ' Every table change relocks the grid and, unless changes are pending, clears
                ' HasBeenUnlocked, which Window_Closing checks before offering a save.
                If Not dsTables.HasChanges Then HasBeenUnlocked = False

                ' Passes the display name, which the Select Case there matches case-insensitively
                ' under Option Compare Text.
                SetColumnHeadersEtc(TableDisplaying)

                dtSource = dsTables.Tables.Item(Tbls2(TableDisplaying))
            End If

        Catch ex As Exception
            MsgBox("Error in LoadaTable" & vbCrLf & "" & ex.Message)
        End Try
    End Sub

    Private Sub SetColumnHeadersEtc(TblName As String)
        Try

            Dim cols As New Collection

            ' The first column stays in view when scrolling sideways; the US wire files case
            ' raises this to three.
            grdTables.FrozenColumnCount = 1

            Select Case TblName
                Case "conductors"
                    cols.Clear()
                    ' Both branches use the same column keys with their metric suffixes, and only
                    ' the header text changes. Example: StrDia_mm is headed "Strand Diam mm" when
                    ' Metric is on and "Strand Diam in" when it is off, while the stored column
                    ' name stays the same.
                    If clspnwmodel.Metric Then
                        cols.Add("Code", "Code")
                        cols.Add("Name 1", "Name1")
                        cols.Add("Name 2", "Name2")
                        cols.Add("Material", "Material")
                        cols.Add("No. Strands", "Strands")
                        cols.Add("Strand Diam mm", "StrDia_mm")
                        cols.Add("Insulation", "Insulation")
                        cols.Add("Mass kg/m", "Mass_kg_m")
                        cols.Add("Nom. Diam mm", "NomDia_mm")
                        cols.Add("Mod Elast. Gpa", "ModElast_Gpa")
                        cols.Add("CSA mm²", "CSA_mm2")
                        cols.Add("Exp. Coeff/°C", "ExpCoeff__C")
                        cols.Add("CBL kN", "CBL_kN")
                        cols.Add("Favourite", "Favourite")
                        cols.Add("Resistance", "Resistance")
                        cols.Add("Temp Coeff", "TempCoef")
                        cols.Add("Set Name", "setName")
                        cols.Add("Stay wire", "stayWire")
                        cols.Add("Bundled", "bundled")
                        cols.Add("Drag Coefficient", "drag")
                        lblUnits.Content = "Units: Length:meters; Diameter:mm; Mass:kg; Strength:kN"
                    Else
                        cols.Add("Code", "Code")
                        cols.Add("Name 1", "Name1")
                        cols.Add("Name 2", "Name2")
                        cols.Add("Material", "Material")
                        cols.Add("No. Strands", "Strands")
                        cols.Add("Strand Diam in", "StrDia_mm")
                        cols.Add("Insulation", "Insulation")
                        cols.Add("Mass lb/1000ft", "Mass_kg_m")
                        cols.Add("Nom. Diam in", "NomDia_mm")
                        cols.Add("Mod Elast. psi", "ModElast_Gpa")
                        cols.Add("CSA in²", "CSA_mm2")
                        cols.Add("Exp. Coeff/°F", "ExpCoeff__C")
                        cols.Add("RBS lb", "CBL_kN")
                        cols.Add("Favourite", "Favourite")
                        cols.Add("Resistance", "Resistance")
                        cols.Add("Temp Coeff", "TempCoef")
                        cols.Add("Set Name", "setName")
                        cols.Add("Stay wire", "stayWire")
                        cols.Add("Bundled", "bundled")
                        cols.Add("Drag Coefficient", "drag")
                        lblUnits.Content = "Units: Length:ft; Diameter:in; Strength:lb"
                    End If
                    ' Unlike the other tables, this loop has no Contains check, so every conductor
                    ' column must have a key in cols. A missing key makes the lookup throw, and
                    ' the catch reports it with the remaining columns left unchanged.
                    For ii As Int16 = 0 To grdTables.Columns.Count - 1
                        Dim dc = grdTables.Columns(ii)

                        dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                        Dim t As String = dc.Header.ToString.ToLower()
                        ' Hides columns by lowercased header text, so these cases must match the
                        ' headers chosen above rather than the column names.
                        Select Case t
                            Case "stay wire", "resistance", "temp coeff"
                                dc.Visibility = Visibility.Collapsed
                            Case Else
                        End Select

                    Next

                ' The Poles and Poles (Temporary) entries share one header set.
                Case "poles", "Poles (Temporary)"

                    ColumnHeadersPoles()

                Case "plant"

                    ' Plant units are fixed in metres and kg whatever the Metric setting.
                    lblUnits.Content = "Units: Length:metres; Weight:kg"
                    cols.Clear()
                    cols.Add("Code", "code")
                    cols.Add("Weight", "weight")
                    cols.Add("Attach Ht", "attachHt")
                    cols.Add("Offset", "Offset")
                    cols.Add("Orientation", "orientation")
                    cols.Add("Area Face", "areaFace")
                    cols.Add("Area Side", "areaSide")
                    cols.Add("force", "force")
                    cols.Add("calcType", "calcType")
                    cols.Add("Set Name", "setName")
                    cols.Add("force1", "force1")
                    cols.Add("nwforce", "nwforce")
                    cols.Add("dforce", "dforce")
                    For ii As Int16 = 0 To grdTables.Columns.Count - 1
                        Dim dc As DataGridColumn

                        ' Columns without a key here keep their generated header and stay visible.
                        If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                            dc = grdTables.Columns(ii)

                            dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                            Dim t As String = dc.Header.ToString.ToLower()
                            Select Case t
                                ' Keeps the force and calculation columns hidden; for these the
                                ' lowercased headers equal the column names, so they match.
                                Case "force", "calctype", "force1", "nwforce", "dforce"
                                    dc.Visibility = Visibility.Collapsed
                                Case Else
                            End Select
                        End If
                    Next

                Case "species"
                    ColHeadersSpecies()

                Case "constructions"
                    ColumnHeadersConstructions()

                ' Only renames columns: listed ones get a header, and all others keep their
                ' generated names and stay visible.
                Case "Soil Types"
                    lblUnits.Content = "Units: lengths: m; diameter: mm"
                    cols.Clear()
                    cols.Add("Code", "code")
                    cols.Add("Description", "Desc")
                    cols.Add("k (kPa/m)", "kMax_kPa_m")
                    cols.Add("Set name", "setname")
                    For ii As Int16 = 0 To grdTables.Columns.Count - 1
                        Dim dc As DataGridColumn

                        If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                            dc = grdTables.Columns(ii)
                            dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                            Dim t As String = dc.Header.ToString.ToLower()
                            Select Case t
                                Case Else
                            End Select
                        End If
                    Next
                ' Same pattern as Soil Types; nothing in this table is hidden.
                Case "Stays"
                    lblUnits.Content = "Units: lengths: m,ft; strength: kN,lb"
                    cols.Clear()
                    cols.Add("Code", "code")
                    cols.Add("Description", "Desc")
                    cols.Add("Strength", "Strength")
                    cols.Add("Set name", "setname")
                    cols.Add("Wire code", "wire")
                    For ii As Int16 = 0 To grdTables.Columns.Count - 1
                        Dim dc As DataGridColumn

                        If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                            dc = grdTables.Columns(ii)
                            dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                            Dim t As String = dc.Header.ToString.ToLower()
                            Select Case t
                                Case Else
                            End Select
                        End If
                    Next


                    ' stress-strain file
                    ' not from Access, but from XML file.

                Case "us wire files"
                    cols.Clear()
                    cols.Add("Conductor", "Conductor")
                    cols.Add("Conductor Size", "ConductorSize")
                    cols.Add("Code", "ConcantenatedConductorName")
                    cols.Add("Diameter", "NominalOd_in")
                    cols.Add("RTS", "TotalRTS_lbf")
                    cols.Add("Weight/kft", "TotalNominalWeight_lbpkft")
                    cols.Add("Area Al", "AreaAL_in2")
                    cols.Add("Area core", "AreaCore_in2")
                    cols.Add("Area total", "TotalArea_in2")
                    cols.Add("% Core Area", "PctCoreAreaTotalArea")
                    cols.Add("% Al Area", "PctALAreaTotalArea")
                    cols.Add("Mod Elast Core", "FinalElasticityCore_psiNet")
                    cols.Add("Mod Elast Al", "FinalElasticityAL_psiNet")
                    cols.Add("Exp. Coeff Al/°C", "ThermalExpansionAL_F")
                    cols.Add("Exp. Coeff Core/°C", "ThermalExpansionCore_F")
                    cols.Add("Max Op Temp", "MaxOpTemp_C")
                    cols.Add("Rated Op Temp", "RatedOpTemp_C")
                    cols.Add("Wire file ref Temp", "WireFileRefTemp_C")
                    cols.Add("A0_PSI", "A0_PSI")
                    cols.Add("A1_PSI", "A1_PSI")
                    cols.Add("A2_PSI", "A2_PSI")
                    cols.Add("A3_PSI", "A3_PSI")
                    cols.Add("A4_PSI", "A4_PSI")
                    cols.Add("B0_PSI", "B0_PSI")
                    cols.Add("B1_PSI", "B1_PSI")
                    cols.Add("B2_PSI", "B2_PSI")
                    cols.Add("B3_PSI", "B3_PSI")
                    cols.Add("B4_PSI", "B4_PSI")
                    cols.Add("C0_PSI", "C0_PSI")
                    cols.Add("C1_PSI", "C1_PSI")
                    cols.Add("C2_PSI", "C2_PSI")
                    cols.Add("C3_PSI", "C3_PSI")
                    cols.Add("C4_PSI", "C4_PSI")
                    cols.Add("D0_PSI", "D0_PSI")
                    cols.Add("D1_PSI", "D1_PSI")
                    cols.Add("D2_PSI", "D2_PSI")
                    cols.Add("D3_PSI", "D3_PSI")
                    cols.Add("D4_PSI", "D4_PSI")


                    ' Every column is hidden first and only those with a key in cols are shown
                    ' again with their header, so unlisted columns of the wire file never appear.
                    For ii As Int16 = 0 To grdTables.Columns.Count - 1
                        Dim dc = grdTables.Columns(ii)
                        dc.Visibility = Visibility.Collapsed
                        If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                            dc.Visibility = Visibility.Visible

                            dc.Header = cols(grdTables.DataContext.columns(ii).columnname)
                        End If
                    Next

                    lblUnits.Content = "Units: Length:ft; Diameter:in; Strength:lb"

                    Me.grdTables.FrozenColumnCount = 3

                Case Else

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the construction columns, hides any column without a key in cols, and appends a
    ''' button column for editing attachment points.
    ''' </summary>
    Private Sub ColumnHeadersConstructions()

        Dim cols As New Collection
        Try
            lblUnits.Content = "Units: lengths:m"
            cols.Clear()
            cols.Add("Code", "code")
            cols.Add("Description", "description")
            cols.Add("Strain construction", "strain")
            cols.Add("Default distance below tip", "refDBT")
            cols.Add("Def. distance below supercct", "refDBSCct")
            cols.Add("Def. attachment height", "refDNomHt")
            cols.Add("Voltage line-line", "nomVoltLL")
            cols.Add("Voltage line-ground", "nomVoltLG")
            cols.Add("Set Name", "setName")
            cols.Add("Remarks", "remarks")
            cols.Add("Reference file", "filename")

            For ii As Int16 = 0 To grdTables.Columns.Count - 1
                Dim dc = grdTables.Columns(ii)
                If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                    dc = grdTables.Columns(ii)

                    dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                    Dim t As String = dc.Header.ToString.ToLower()
                    ' Matching is against the lowercased header and is case-insensitive under
                    ' Option Compare Text. Of the listed values, only "Strain construction" equals
                    ' a header from cols, so that is the only column this case hides. The other
                    ' values are column names, and those columns are already hidden by the Else
                    ' branch because cols has no key for them.
                    Select Case t
                        Case "Strain construction", "insuLength", "insuWeight", "limitMaxWindSpan", "limitMaxWeightSpan", "limitMaxTorsionalForce",
                            "limitMinDevAngle", "limitMaxDevAngle",
                            "numAttachPts", "attachHt",
                            "attachOutreach",
                            "favourite", "attachLongDisplace",
                            "limitMaxHorForcePerCond", "limitMaxHorForcePerCond", "limitMaxDownForcePerCond", "limitMaxDownForcePerCond",
                            "limitMaxUpliftForcePerCond", "refDefault", "suspenInsu"
                            dc.Visibility = Visibility.Collapsed
                        Case Else
                    End Select
                Else
                    ' Columns without a key are hidden here, attachHt and attachOutreach among
                    ' them; those two values are what the Attachments dialog receives.
                    dc.Visibility = Visibility.Collapsed
                End If
            Next

            ' Now add the column to display the edit the attachment points
            Dim col As New DataGridTemplateColumn()
            ' The template holds a bare Button with no click handler; grdTables_PreviewMouseUp
            ' catches the click and reads the row from the button's DataContext.
            Dim tmp As New DataTemplate
            Dim a As New FrameworkElementFactory(GetType(Button))

            tmp.VisualTree = a
            col.CellTemplate = tmp


            With col
                .Header = "Attachments"
                .Width = 70
            End With
            ' Added after the generated columns, so it is the last column. LoadaTable and
            ' ApplyFilter clear all columns, and this method adds the button column again each
            ' time.
            grdTables.Columns.Add(col)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Renames pole columns, hides helper columns by header as well as any column without a key,
    ''' and sets the units by Metric. Used for both the permanent and the temporary poles tables.
    ''' </summary>
    Private Sub ColumnHeadersPoles()

        Dim cols As New Collection

        Try

            cols.Clear()
            cols.Add("Code", "code")
            cols.Add("Description", "description")
            cols.Add("Length", "defLength")
            cols.Add("soilType", "soilType")
            cols.Add("Default Sinking", "defSunk1")
            cols.Add("defSunk2", "defSunk2")
            cols.Add("defSunk3", "defSunk3")
            cols.Add("defSunk4", "defSunk4")
            cols.Add("Default Height", "defHeight")
            cols.Add("Material", "material")
            cols.Add("Weight", "weightTotal")
            cols.Add("widthLong", "widthLong")
            cols.Add("widthTrans", "widthTrans")
            ' New fields 2019
            cols.Add("Diameter: tip", "diamTipLong")
            cols.Add("Diameter: tip transverse", "diamTipTrans")
            cols.Add("Diameter: average", "diamAvLong")
            cols.Add("Diameter: ave transverse", "diamAvTrans")
            cols.Add("Diameter: groundline", "diamGLLong")
            cols.Add("Diameter: groundline transverse", "diamGLTrans")
            cols.Add("Diameter: butt", "diamButtLong")
            cols.Add("Diameter: butt transverse", "diamButtTrans")
            cols.Add("Strength: transverse", "limitultimatetrans")

            cols.Add("limitDownload", "limitDownload")
            cols.Add("limitTorsional", "limitTorsional")
            cols.Add("limitUplift", "limitUplift")
            cols.Add("Strength: no wind", "limitnowind")
            cols.Add("Strength: wind 1", "limitwind1")
            cols.Add("Strength: wind 2", "limitwind2")
            cols.Add("Strength: ultimate", "limitultimate")
            cols.Add("Strength: vertical", "limitdownult")

            cols.Add("Favourite", "Favourite")
            cols.Add("Set Name", "setName")
            cols.Add("maxDevAngle", "maxDevAngle")
            cols.Add("Round", "geometry")
            cols.Add("Remarks", "remarks")
            cols.Add("Strength Group", "strgroup")

            Dim dc As DataGridColumn
            For ii As Int16 = 0 To grdTables.Columns.Count - 1
                dc = grdTables.Columns(ii)
                If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                    dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                    Dim t As String = dc.Header.ToString.ToLower()
                    ' Cases match the lowercased headers case-insensitively, so "widthlong"
                    ' matches the header "widthLong". Names not in cols, such as otherDesc, never
                    ' reach this point, because the Else branch below already hides those columns.
                    Select Case t
                        Case "soilType", "defSunk2", "defSunk3", "defSunk4", "limitDownload", "limitTorsional", "limitUplift",
                             "otherDesc", "maxDevAngle", "favourite", "limitLong", "limitTrans"
                            dc.Visibility = Visibility.Collapsed
                        Case "widthTrans", "widthlong"
                            dc.Visibility = Visibility.Collapsed
                        Case Else
                    End Select
                Else
                    dc.Visibility = Visibility.Collapsed
                End If
            Next

            Dim units As String = ""
            If clspnwmodel.Metric Then
                units = "Units: Length:metres; Diameter:mm; Strength:kN"
            Else
                units = "Units: Length:ft; Diameter:in; Strength:lb"

            End If
            lblUnits.Content = units
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Renames species columns only. The units are fixed, and columns without a key keep their
    ''' generated names and stay visible.
    ''' </summary>
    Private Sub ColHeadersSpecies()
        Dim cols As New Collection

        Try
            lblUnits.Content = "Units: MOR:MPa; Taper:mm/m"
            cols.Add("Code", "code")

            cols.Add("MOR", "MOR")

            cols.Add("Description", "Desc")

            cols.Add("MSF no wind", "MSF_No_W")
            cols.Add("MSF Wind", "MSF_W")

            cols.Add("fc", "fc")
            cols.Add("fb", "fb")
            cols.Add("fs", "fs")
            cols.Add("Density", "gammat")
            cols.Add("Material constant", "rhoc")
            cols.Add("Diam Taper", "diamtaper")
            cols.Add("Mid Taper", "midtaper")

            cols.Add("Softwood", "softwood")
            cols.Add("Strength Group", "strengthgroup")
            cols.Add("Mod. Elasticity", "modelast")


            For ii As Int16 = 0 To grdTables.Columns.Count - 1
                Dim dc As DataGridColumn

                If cols.Contains(grdTables.DataContext.columns(ii).columnname) Then
                    dc = grdTables.Columns(ii)
                    dc.Header = cols(grdTables.DataContext.columns(ii).columnname)

                    Dim t As String = dc.Header.ToString.ToLower()
                    Select Case t
                        Case Else
                    End Select
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' The button's text is the lock state: "Lock" means the grid is currently editable. Unlocking
    ''' asks for the password only when NeedToGetPassword says so; a failed check leaves the grid
    ''' read-only and HasBeenUnlocked untouched.
    ''' </summary>
    Private Sub btnUnlock_Click(sender As Object, e As RoutedEventArgs) Handles btnUnlock.Click
        Try

            If btnUnlock.Content = "Lock" Then
                ' Relocking does not clear HasBeenUnlocked, so edits made while unlocked are still
                ' offered for saving on close.
                btnUnlock.Content = "Unlock"
                grdTables.IsReadOnly = True
                grdTables.CanUserDeleteRows = False
                grdTables.CanUserAddRows = False

            Else

                If DataTablesFunctions.NeedToGetPassword() Then
                    If Not DataTablesFunctions.DBpasswordIsOK Then
                        MsgBox("Invalid password. Database will remain in read only mode", MsgBoxStyle.Information, "Database")
                        Exit Sub
                    End If
                End If


                btnUnlock.Content = "Lock"
                grdTables.IsReadOnly = False
                HasBeenUnlocked = True
                grdTables.CanUserDeleteRows = True
                grdTables.CanUserAddRows = True
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation when Delete is pressed while the grid is unlocked. A Delete inside a
    ''' cell's TextBox is left alone so that text editing works. On a selected cell, answering No
    ''' marks the key handled, so the grid does not delete the row.
    ''' </summary>
    Private Sub grdTables_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles grdTables.PreviewKeyDown
        Try
            ' is unlocked?
            If btnUnlock.Content = "Lock" Then
                ' ignored pressing delete on text boxes
                If e.Key = Key.Delete Then
                    Dim a = e.OriginalSource
                    If TypeOf (a) Is TextBox Then

                    ElseIf TypeOf (a) Is DataGridCell Then
                        Dim i As MsgBoxResult = MsgBox("Are you sure you want to delete this row?", MsgBoxStyle.YesNo, "Delete row")
                        If i = MsgBoxResult.Yes Then
                        Else
                            e.Handled = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handles clicks on the Attachments buttons of the Constructions table. The row's
    ''' attachOutreach and attachHt are sent to the dialog joined by "^", and the dialog's
    ''' ReturnValue is read back in the same outreach^height order.
    ''' </summary>
    Private Sub grdTables_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles grdTables.PreviewMouseUp
        Try

            Select Case cmbTable.Text
                Case "Constructions"
                    ' check the clicked object
                    If TypeOf e.OriginalSource Is Button Then

                        ' OriginalSource is late-bound: its DataContext is the row view, and .row
                        ' is the DataRow under it, so the writes below go straight into dsTables.
                        Dim objButton As DataRow = e.OriginalSource.datacontext.row

                        ' obtain details of the current construction

                        Dim frm As New BririRex.frmConstructions
                        ' The dialog is told whether the grid is editable.
                        frm.IsUnlocked = Not grdTables.IsReadOnly

                        ' check it isn't a blank row
                        If Not IsDBNull(objButton("code")) AndAlso objButton("code").ToString.Length > 0 Then
                            frm.ConstrCode = objButton("code")
                            frm.aString = objButton("attachOutreach") & "^" & objButton("attachHt")
                        Else
                            frm.ConstrCode = ""
                            frm.aString = ""
                        End If

                        frm.ShowDialog()

                        ' split the return string into parts
                        Dim str = frm.ReturnValue
                        ' ReturnValue must contain a "^". Without one, parts(1) throws and the
                        ' catch reports it, leaving the row unchanged.
                        Dim parts = str.Split("^")

                        ' Example: sending "0.5^10.2" and getting back "0.6^10.2" gives different
                        ' strings, so attachHt becomes "10.2" and attachOutreach becomes "0.6". An
                        ' identical return writes nothing.
                        If frm.aString <> frm.ReturnValue Then

                            ' transfer back to row
                            objButton("attachHt") = parts(1)
                            objButton("attachOutreach") = parts(0)
                            ' Setting the flag makes Window_Closing offer a save for this change.
                            HasBeenUnlocked = True

                        End If


                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the filter dialog with the bound table's column names and the relations = and LIKE,
    ''' then hands the dialog's sFilter to ApplyFilter. Nothing happens while no table is bound.
    ''' </summary>
    Private Sub SearchDB()
        Try
            ' get the data view from the datasource of the grid
            If Not IsNothing(grdTables.DataContext) Then
                Dim dv As DataView = GetGridDV()
                ' Get the filter parameters
                Dim frm As New frmLibraryFilter_x
                Dim initialFilter As String = GetInitialFilter()
                ' add the fields in the datacolumn to the cmpField 
                For Each dc As DataColumn In dv.Table.Columns
                    frm.cmbField.Items.Add(dc.ColumnName)
                Next
                ' Add the relation
                frm.cmbLike.Items.Add("=")
                frm.cmbLike.Items.Add("LIKE")
                ' LIKE starts selected, and the first column is the default field.
                frm.cmbLike.SelectedIndex = 1
                frm.cmbField.SelectedIndex = 0
                frm.ShowDialog()
                ApplyFilter(dv, frm.sFilter)

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Function GetGridDV() As DataView
        Dim dv As New DataView
        ' The grid holds a DataTable whether filtered or not. ApplyFilter combines a second
        ' search with the filter already applied, so it filters rows that are already filtered.
        If TypeOf grdTables.DataContext Is DataTable Then
            dv.Table = grdTables.DataContext
        Else
            dv = DirectCast(grdTables.DataContext, DataView)
        End If
        Return dv
    End Function
    ''' <summary>
    ''' Does nothing when FilterString is Nothing, so the grid is untouched if the dialog leaves
    ''' sFilter unset.
    ''' </summary>
    Private Sub ApplyFilter(dv As DataView, FilterString As String)
        Try
            If Not IsNothing(FilterString) Then
                ' "clear" is the value btnClearFilter_Click sends, and it removes the filter from
                ' the table in dsTables. A filter string reading "clear" in any case is treated the
                ' same way.
                Dim dt As DataTable = dsTables.Tables.Item(Tbls2(TableDisplaying))
                If FilterString = "clear" Then
                    dt.DefaultView.RowFilter = ""
                Else
                    ' The default view of the table in dsTables is filtered, so edits in the grid
                    ' stay in dsTables.
                    If dt.DefaultView.RowFilter <> "" Then FilterString = "(" & dt.DefaultView.RowFilter & ") AND (" & FilterString & ")"
                    ' Example: with "Code LIKE 'A%'" already set and "Material = 'Al'" requested,
                    ' the view filter becomes "(Code LIKE 'A%') AND (Material = 'Al')". Searches
                    ' keep narrowing until the filter is cleared or another table is chosen.
                    dt.DefaultView.RowFilter = FilterString
                End If
                ' Clear also removes the Attachments column, and resetting the source makes the
                ' grid regenerate its columns.
                grdTables.Columns.Clear()
                grdTables.DataContext = Nothing
                grdTables.DataContext = dt
                ' Rebuilds the headers, the hidden columns and the Attachments column for the new
                ' binding.
                SetColumnHeadersEtc(TableDisplaying)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Function GetInitialFilter() As String
        Return ""
    End Function

    ''' <summary>
    ''' Removes this window from the shared OpenForms list kept on clspnwmodel.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs)
        clspnwmodel.OpenForms.Remove(Me)
    End Sub

    ''' <summary>
    ''' Sends the "clear" value, which ApplyFilter takes as removing the filter rather than as a
    ''' filter expression.
    ''' </summary>
    Private Sub btnClearFilter_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim dv As DataView = GetGridDV()
            ApplyFilter(dv, "clear")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As RoutedEventArgs) Handles btnSearch.Click
        ' Errors are reported inside SearchDB, so none escapes the click handler.
        SearchDB()
    End Sub

End Class
