' Sets up and runs the tip-load screen. SetupForm reads the options file and data tables, binds
' the circuits grid to dt_Tip, adds a tension-type combo column and fills the loads grid and the
' pole, plant and stay combos, filtered by the default working set. Grid events add conductor-code
' autocomplete while editing, and double-clicks open helper dialogs or a stress-strain run that
' writes tension, weight and diameter back into the row and caches its XML in TipXML by circuit
' ID. DotheTiploadCalc needs SetupForm to have run first, because TiploadObject is only created at
' SetupForm's end.
Option Compare Text
Imports Microsoft.VisualBasic.FileIO
Imports PNWCommon.modVarious
Imports BririRex

Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in order inside one Try, so any exception shows "Error in Load" and skips every
    ''' later step, including creating TiploadObject.
    ''' </summary>
    Public Sub SetupForm()
        Dim pParam As Structures.modStructures.CondParameters
        Try
            Dim column1 = New DataGridViewComboBoxColumn()
            Dim coll As Collection = New Collection
            PNWCommon.Util.SetFonts(Me, 0)
            ' Maps each shown column key to its header by matching position in cols_Showing and
            ' cols_headers; a repeated key makes Collection.Add throw and ends setup early.
            For Each col As String In cols_Showing
                coll.Add(cols_headers(Array.IndexOf(cols_Showing, col)), col)
            Next
            optINI = New PNWCommon.IniReader(clsBririRex.CommonInfo("optionsinipath"))
            CreateDB()  'gather baselines for all cables in database

            LoadDataTables()
            ' The result columns are added only when LoadDataTables left dtResult with none, so
            ' they are defined once and never duplicated.
            If dtResult.Columns.Count <= 0 Then
                With dtResult
                    .Columns.Add(New DataColumn("poleID", GetType(System.String)))
                    .Columns.Add(New DataColumn("attht", GetType(System.Single)))
                    .Columns.Add(New DataColumn("load", GetType(System.Single)))
                    .Columns.Add(New DataColumn("direction", GetType(System.Single)))
                    .Columns.Add(New DataColumn("loadname", GetType(System.String)))
                End With

            End If
            'set up cmb datasource with LoadSetName
            Dim ProposedWorkingSet As String = api.GetPnWOpt("misc", "defworkingset", "")
            ' Builds the conductor-code autocomplete list. With no working set every code is used.
            ' With a working set, only codes of that set are used, but if no CondsDB entry has
            ' that set name, for example a misspelt set "X", every code is used again.
            If ProposedWorkingSet = "" Then
                For Each pParam In clsBririRex.CondDB_orig
                    CondSource.Add(pParam.Code.ToUpper())
                Next
            Else
                'check if valid
                Dim ctr As Int16
                ' ctr only acts as a found flag: the loop exits on the first match, so it is 0 or
                ' 1.
                For Each p1 In CondsDB
                    If p1.setname = ProposedWorkingSet Then
                        ctr += 1
                        Exit For
                    End If
                Next
                If ctr > 0 Then
                    For Each pParam In clsBririRex.CondDB_orig
                        If pParam.SetName = ProposedWorkingSet Then CondSource.Add(pParam.Code.ToUpper())
                    Next
                Else
                    For Each pParam In clsBririRex.CondDB_orig
                        CondSource.Add(pParam.Code.ToUpper())
                    Next
                End If
            End If


            ' Mono's grid binds again when its window is made, dropping the column set-up below, so
            ' the window is made first.
            Dim GridWindow As IntPtr = dgCcts.Handle
            ' The grid is bound through BS1 rather than straight to dt_Tip.
            BS1.DataSource = dt_Tip '<-- refers to datatable which I want to bind my dgv.
            dgCcts.DataSource = BS1
            ' The code names the grid's columns in lower case; Mono's grid finds a column only by
            ' its exact name.
            For Each c As DataGridViewColumn In dgCcts.Columns : c.Name = c.Name.ToLower : Next

            ' Copying cells to the clipboard always includes the header row.
            dgCcts.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

            'create combobox for tension type
            dt_type.Columns.Add(New DataColumn("tensiontype", GetType(String)))
            ' dt_type holds one row per tension type and serves as the combo column's list.
            For Each p As String In clsTensionObject.TensionTypes
                Dim dr As DataRow = dt_type.Rows.Add
                dr("tensiontype") = p
            Next
            ' DataPropertyName ties the combo to dt_Tip's tenstype field, and the stored and shown
            ' values are both the type string itself.
            With column1
                .DataSource = dt_type
                .DataPropertyName = "tenstype"
                .HeaderText = "Tension type"
                .ValueMember = "tensiontype"
                .DisplayMember = "tensiontype"
                .Width = 100
                .Name = "tension spec"
                ' The "mes" lookup relies on the lower-case renaming above; the combo is placed
                ' right after that column.
                .DisplayIndex = dgCcts.Columns("mes").DisplayIndex + 1
            End With
            dgCcts.Columns.Add(column1)
            TensionTypecol = dgCcts.Columns("tension spec").Index


            ' Option Compare Text makes Select Case on names case-insensitive, so the lower-cased
            ' names still match "Circuit ID", "MES" and the rest. Any bound column not listed
            ' falls to Case Else and is hidden.
            For Each col As DataGridViewColumn In dgCcts.Columns
                'the column headers
                If coll.Contains(col.Name) Then col.HeaderText = coll(col.Name)

                Select Case col.Name

                    Case "Circuit ID", "Conductor", "Num Conductors", "Attach Ht", "Span Length", "MES", "vertical", "sectlen"
                        col.Visible = True
                        col.Width = 70
                    Case "include"
                        col.Visible = True
                        col.Width = 85
                        col.HeaderText = "            Include"
                        col.Resizable = DataGridViewTriState.[False]
                    Case "Circuit ID", "Conductor"
                        col.Visible = True
                        col.Width = 100
                    Case "tension spec"
                        col.Visible = True
                    Case "tensvalue"
                        With col
                            .Visible = True
                            .Width = 80
                            ' Keeps the tension value beside the tension-type combo, whatever
                            ' order the table's columns come in.
                            .DisplayIndex = dgCcts.Columns("tension spec").DisplayIndex + 1
                        End With
                    Case "angle"
                        With col
                            .Visible = True
                            .Width = 70
                        End With
                    Case "iceperc"
                        With col
                            .Visible = True
                            .Width = 100
                        End With
                    Case Else
                        col.Visible = False
                End Select

            Next
            ' In stress-strain mode the tension type is not picked by hand; tension comes from the
            ' double-click calculation on tensvalue instead.
            If clsBririRex.StressStrain Then
                dgCcts.Columns("tension spec").Visible = False
            End If
            Clear()
            lblStdTemp.Text = clsBririRex.StandardTemperature
            'display distance and pressure units
            SetUplblUnits()
            ' dgLoads columns by index are 0 = selected checkbox, 1 = load name (fixed 130 wide)
            ' and 2 = strength reduction factor, which fills the rest of the width.
            With dgLoads
                Dim col As New DataGridViewCheckBoxColumn
                col.HeaderText = "Select"
                col.Name = "selected"
                col.Width = 50
                .Columns.Add(col)
                .Columns.Add("loadname", "Load")

                .Columns.Add("strf", "Strength reduction factor")
                .Columns("strf").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(1).Width = 130
                .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True
                .AllowUserToOrderColumns = False
            End With


            'add loads to the loads grid
            For Each sect In loadsect
                ' Each section adds exactly one row, so row i always matches loadsect entry i. A
                ' named section is selected by default ("-1" converts to True) with factor "1". An
                ' unnamed one still gets a hidden "blank" row to keep the positions aligned.
                Dim Plabel As String = api.GetPnWOpt(sect, "name", "")

                If Plabel.Length > 0 Then
                    dgLoads.Rows.Add(CBool(api.GetPnWOpt(sect, "selected", "-1")), Plabel, api.GetPnWOpt(sect, "srf", "1"))
                Else
                    dgLoads.Rows.Add(False, "blank")
                    dgLoads.Rows(dgLoads.RowCount - 1).Visible = False
                End If



            Next
            'add pole types to combo
            If clsBririRex.StructuresDB.Count > 0 Then

                ' "User defined" is always the first pole item. Poles are filtered by working set
                ' with no fall-back, so a set with no poles leaves only that item.
                cmbPoles.Items.Add("User defined") 'allows the user to define anything else in structures.ini
                Dim pole As Structures.modStructures.StructParameters
                For Each pole In clsBririRex.StructuresDB
                    If ProposedWorkingSet = "" Or pole.setName = ProposedWorkingSet Then cmbPoles.Items.Add(pole.code)
                Next
            End If
            'add plants
            If clsBririRex.PlantDB.Count > 0 Then
                ' cmbPlant has three fixed items before the plant codes and cmbPlant2 has two, so
                ' the same plant sits one index lower in cmbPlant2. For example, the first plant
                ' code is at index 3 in cmbPlant and index 2 in cmbPlant2.
                With cmbPlant
                    .Items.Add("Select one")
                    .Items.Add("")
                    .Items.Add("Fixed Load") '<----
                End With
                With cmbPlant2
                    .Items.Add("Select one")
                    .Items.Add("")
                End With
                Dim plant As Structures.modStructures.aPlant
                For Each plant In clsBririRex.PlantDB
                    If ProposedWorkingSet = "" Or plant.setName = ProposedWorkingSet Then
                        cmbPlant.Items.Add(plant.code)
                        cmbPlant2.Items.Add(plant.code)
                    End If
                Next

            End If
            Icon = api.FormIcon
            If Not TrialMode Then BackgroundImage = Nothing
            ' Stays start as none, with zero attachment heights, before the stay combos are
            ' filled.
            api.NumStays = 0
            api.Stay1_attht = 0.0
            api.Stay2_attht = 0.0
            PutStaysIntoCombos()
            'hide the fixed load
            lblFixed.Visible = False
            ' The fixed-load entry starts hidden and at zero, so it adds nothing unless it is
            ' shown and filled in.
            txtFixedLoad.Visible = False
            txtFixedLoad.Text = "0"

            ' The foundation tab is only used in metric mode; otherwise the page is removed from
            ' the tab control by its key.
            If clsBririRex.Metric Then
                LoadFoundationTab()
            Else
                TabControl1.TabPages.RemoveByKey("tabfound")
            End If
            ' Created last, so a failure earlier in setup leaves it unset. Later calculation calls
            ' then fail inside their own Try blocks.
            TiploadObject = New clsTiploadObject.clsTiploadObject(api)
        Catch ex As Exception
            MsgBox("Error in Load" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Tipload")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the same upper-cased stay codes to both stay combos without clearing them first.
    ''' </summary>
    Private Sub PutStaysIntoCombos()
        Try
            Dim stayItem As Structures.modStructures.aStayItemFromDB

            For Each stayItem In clsBririRex.StaysDB
                cmbStay1.Items.Add(stayItem.code.ToUpper)
                cmbStay2.Items.Add(stayItem.code.ToUpper)
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Selecting index 0 throws when Soil_table has no rows; the message is shown and the footing
    ''' factor of 1.8 is then not set.
    ''' </summary>
    Private Sub LoadFoundationTab()
        Try
            For Each r As DataRow In clsBririRex.Soil_table.rows
                cmbSoil.items.add(r("code"))
            Next
            cmbSoil.SelectedIndex = 0
            txtFootingFactor.text = "1.8"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Builds the units note from the Metric flag. The pressure unit in metric mode comes from
    ''' api.WU.
    ''' </summary>
    Private Sub SetUplblUnits()
        Dim pstr As String

        If clsBririRex.Metric Then
            pstr = "Units:" & vbCrLf & "Distances: metres/mm" & vbCrLf & "Pressures: " & api.WU & vbCrLf & "Temperatures: °C" & vbCrLf & "Tensions: kN"
        Else
            pstr = "Units:" & vbCrLf & "Distances: feet/in" & vbCrLf & "Pressures: lb/ft²" & vbCrLf & "Temperatures: °F" & vbCrLf & "Tensions: lb"
        End If


        ' The pointflex option is 1-based: "1" gives the sinking-depth fraction and "3" the
        ' distance below ground. Any other value throws here. With no Try in this method, that
        ' exception reaches SetupForm's handler.
        Dim pointflex As String() = {"Fraction of sinking depth, below ground", "% of pole length, from butt", "Distance below ground"}
        pstr += vbCrLf & vbCrLf & "Point of contraflexure method:" & vbCrLf & pointflex(CType(api.GetPnWOpt("tiploads", "pointflex"), Short) - 1)
        lblUnits.Text = pstr

    End Sub
    Private Sub checkboxHeader231_CheckedChanged(sender As Object, e As EventArgs)
        ' Finds the header checkbox by name in the grid's child controls, searching recursively,
        ' and copies its state into column 0 of every row.
        Dim header = CType(dgCcts.Controls.Find("checkboxHeader1", True)(0), CheckBox)

        For Each r As DataGridViewRow In dgCcts.Rows
            r.Cells(0).Value = header.Checked
        Next
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)

    End Sub
    ''' <summary>
    ''' Only edits to the tension spec column act, branching on the row's "table value" cell. For
    ''' "tension", %CBL is column 17's tension over the conductor's CBL times 100, rounded to one
    ''' decimal; for example, 12 against a CBL of 80 gives 15.0.
    ''' </summary>
    Private Sub TensChanged(ByVal e As DataGridViewCellEventArgs)
        Dim colName = dgCcts.Columns(e.ColumnIndex).Name
        Select Case colName
            Case "tension spec"
                Select Case dgCcts("table value", e.RowIndex).Value
                    Case "tension"
                        If Not (IsDBNull(dgCcts("conductor", e.RowIndex).Value)) Then
                            Dim cnd = CondsDB.Item(dgCcts("conductor", e.RowIndex).Value)
                            Dim pParam = CType(cnd, Structures.modStructures.CondParameters)
                            Dim cblpc As Single = (dgCcts(17, e.RowIndex).Value / pParam.CBL) * 100
                            dgCcts("%CBL", e.RowIndex).Value = Math.Round(cblpc, 1)
                        End If

                    Case "%cbl"
                        If Not (IsDBNull(dgCcts("conductor", e.RowIndex).Value)) Then
                        End If
                    Case "table value"
                        If Not (IsDBNull(dgCcts("conductor", e.RowIndex).Value)) Then

                        End If
                    Case "% span length"
                        If Not (IsDBNull(dgCcts("spanlen", e.RowIndex).Value)) Then


                        End If
                End Select

            Case Else

        End Select
    End Sub
    Private Sub dgCcts_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgCcts.CellValueChanged
        Try

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' The grid reuses one editing TextBox across columns, so autocomplete is switched on for the
    ''' conductor column and explicitly off for other text columns. Otherwise conductor suggestions
    ''' would follow into them.
    ''' </summary>
    Private Sub dgCcts_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgCcts.EditingControlShowing

        Try
            If Not e.Control Is Nothing Then
                tb = New TextBox
                If dgCcts.Columns(dgCcts.CurrentCell.ColumnIndex).Name = "conductor" Then
                    'give the editing TextBox autocomplete on conductor codes
                    tb = CType(e.Control, TextBox)
                    With tb
                        .AutoCompleteCustomSource = CondSource
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.CustomSource
                    End With

                ElseIf TypeOf e.Control Is TextBox Then
                    CType(e.Control, TextBox).AutoCompleteMode = AutoCompleteMode.None
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking opens a helper for the clicked column and writes its result back into that
    ''' cell.
    ''' </summary>
    Private Sub dgccts_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgCcts.CellDoubleClick
        Try
            Select Case dgCcts.Columns(e.ColumnIndex).Name
                Case "conductor"
                    If e.RowIndex = dgCcts.NewRowIndex Then
                        MsgBox("Enter a Circuit ID or Direction first", MsgBoxStyle.Information, "Conductor")
                        Exit Sub
                    End If
                    ' An empty string from SelCond means nothing was chosen, and the cell is left
                    ' as it was.
                    Dim cond As String = api.SelCond
                    If cond.Length > 0 Then
                        dgCcts(e.ColumnIndex, e.RowIndex).Value = cond
                        dgCcts("conductor", e.RowIndex).Value = dgCcts("conductor", e.RowIndex).Value.ToString.ToUpper
                    End If
                Case "Attach Ht"
                    Dim f As New frmAttHt
                    f.PoleHt = txtHt.ToSingle
                    f.ShowDialog()
                    ' The dialog result is written whatever way the dialog was closed.
                    dgCcts(e.ColumnIndex, e.RowIndex).Value = f.RetVal
                    f.Dispose()
                Case "MES"
                    Dim f As New LoadMESform.frmMESfromSag
                    f.ShowDialog()
                    dgCcts(e.ColumnIndex, e.RowIndex).Value = f.MES
                    f.Dispose()
                Case "tensvalue"
                    ' Tension is calculated here only in stress-strain mode; otherwise the
                    ' double-click does nothing.
                    If clsBririRex.StressStrain = False Then
                    Else
                        Dim L2ccid As String
                        ' The circuit ID is the TipXML key, so one is asked for when the row has
                        ' none.
                        If IsDBNull(dgCcts("circuit id", e.RowIndex).Value) OrElse dgCcts("circuit id", e.RowIndex).Value = "" Then
                            L2ccid = InputBox("Enter a unique ID for this circuit", "ID")
                            dgCcts("circuit id", e.RowIndex).Value = L2ccid
                        Else
                            L2ccid = dgCcts("circuit id", e.RowIndex).Value
                        End If
                        ' The calculator is seeded from the row and, when this circuit was
                        ' calculated before, from its cached XML, so a recalculation resumes from
                        ' that earlier input.
                        Dim ctlocal As clsCTConn.clsCT1 = New clsCTConn.clsCT1(TrialMode)
                        ctlocal.MES = dgCcts("mes", e.RowIndex).Value
                        ctlocal.InclinedFt = dgCcts("vertical", e.RowIndex).Value
                        ctlocal.DefCond = dgCcts("conductor", e.RowIndex).Value


                        ctlocal.UseForTipload = True
                        If TipXML.Contains(L2ccid) Then
                            ctlocal.XMLcontents = TipXML(L2ccid).filecontents
                        End If
                        ctlocal.DoCalcs(True)
                        'Take tens 
                        Dim dthis As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                        dthis = ctlocal.Temp_Tens
                        If Not IsNothing(dthis) Then
                            Dim wt, dm As Single
                            dgCcts("conductor", e.RowIndex).Value = dthis("condcode").ToString.ToUpper
                            Dim ctr As Short = 0
                            ' Every entry except condcode and descript is treated as a tension
                            ' result; each one overwrites the cell and the weight and diameter, so
                            ' the last entry's values are the ones kept.
                            For Each pair As KeyValuePair(Of String, Object) In dthis
                                Select Case pair.Key
                                    Case "condcode", "descript"

                                    Case Else
                                        dgCcts("tensvalue", e.RowIndex).Value = pair.Value.tension
                                        wt = pair.Value.weight
                                        dm = pair.Value.diam

                                End Select

                            Next
                            dthis.Add("weight", wt)
                            dthis.Add("diam", dm)
                            dgCcts("weight", e.RowIndex).Value = wt
                            dgCcts("diam", e.RowIndex).Value = dm

                            '---------- add this ctlocal to TipXML collection
                            Dim temp As String = ctlocal.XMLcontents
                            Dim pXML As New PNWCommon.modVarious.XMLfilecontents
                            pXML.ID = L2ccid
                            pXML.filecontents = temp
                            pXML.aDict = dthis
                            ' Collection.Add throws on an existing key, so any earlier entry for
                            ' this circuit is removed first and the newest result replaces it.
                            If TipXML.Contains(L2ccid) Then TipXML.Remove(L2ccid)
                            TipXML.Add(pXML, L2ccid)
                        End If

                        ctlocal = Nothing
                    End If

                Case Else
            End Select

        Catch ex As Exception
            MsgBox("Error in doubleclick" & vbCrLf & ex.Message, MsgBoxStyle.OkCancel, "Tiploads")
        End Try
    End Sub
    ''' <summary>
    ''' The returned report text is discarded here; the button only refreshes the panel.
    ''' </summary>
    Private Sub btnCalc_Click(sender As Object, e As EventArgs) Handles btnCalc.Click
        DotheTiploadCalc()
    End Sub


    ''' <summary>
    ''' The report is cleared first, so stale text is never returned. Selected loads are saved
    ''' before validation. CalcTipload runs only when ValidEntries passes, and the panel's text at
    ''' the end is the return value.
    ''' </summary>
    Public Function DotheTiploadCalc() As String
        'calculates the stress analysis. Returns as a string, the contents of the report panel
        Try
            HtmlPanel1.Text = ""
            PNWCommon.Util.ReloadSpanReductionFactor2()
            TiploadObject.IntermediateSuspension = False
            SaveSelectedLoads()
            If ValidEntries() Then
                CalcTipload()
            Else

            End If
            Return HtmlPanel1.Text
        Catch ex As Exception
            ' Any failure is shown and returns "", the same result as an empty report.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
            Return ""
        End Try
    End Function
End Class
