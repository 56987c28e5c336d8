' Drives a form that gathers conductor, span, creep, ice and extra-wire inputs, passes them to a
' shared load-and-calculation object and shows the resulting tension report in grids. SetupForm
' runs on Load and builds the combos, grids and defaults in a fixed order, then restores any form
' state left in the module-level XML string. The calculate button copies every input onto
' clsLoadCalc, converting metric entries first, then fills the result grids and colours the
' limiting cell. In segment or tipload mode the grids gain Include and Label columns, and
' ReturntoSeg packs the ticked rows and the form state into shared variables before the form
' closes. Text comparison makes string equality and Select Case here case-insensitive, but not
' String.Contains.
Option Compare Text

Imports PnWModel
Imports StressStrain
Imports PNWCommon

Public Class frmSagTenUS

    Dim ds As New DataSet
    ''' <summary>
    ''' Creep temperature exactly as stored in the misc table, in that row's own units, before any
    ''' conversion for display.
    ''' </summary>
    Dim crp As Single
    ''' <summary>
    ''' Replaced by the "misc" table of dataSetLoadings in _DisplayCreepSettings, so the New table
    ''' is only a placeholder until then.
    ''' </summary>
    Dim dtMisc As New DataTable
    ''' <summary>
    ''' Hand-off dictionary rebuilt by ReturntoSeg: one aLine per ticked result row, keyed by its
    ''' label, plus the "condcode" and "descript" strings; it is then handed to TempTens.
    ''' </summary>
    Dim dDict As New Dictionary(Of String, Object)
    Dim MaxLoadk As Single

    ''' <summary>
    ''' Wraps the module-level InterfaceIsMetric flag so the setting is shared outside this form;
    ''' the label text and every unit conversion on this form read it through here.
    ''' </summary>
    Public Property _InterfaceIsMetric As Boolean
        Get
            Return InterfaceIsMetric
        End Get
        Set(value As Boolean)
            InterfaceIsMetric = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters. clsLoadCalc must exist before anything uses it. The load-case combo must
    ''' be bound before Items(0) is read. The conductor handler is attached only after the list is
    ''' bound, so the first binding does not run _ChooseCond, but _SetupDefaults then sets the
    ''' conductor text and does. An exception in any step jumps to the catch, and the remaining
    ''' steps are skipped.
    ''' </summary>
    Private Sub SetupForm()
        Try

            clsLoadCalc = New clsLoadAndCalc
            clsLoadCalc.Setup()

            cmbType.DataSource = MatList()
            concantenated_Conductor_NameComboBox.DataSource = GEtCondList(cmbType.Text)

            Call _SetupPropertiesGrid()
            Call _PutLoadCasesInCombo()
            ' With no load cases, Items(0) throws and the remaining setup is skipped.
            Call _GetaLoadCase(cmbLoadNames.Items(0))
            initUTSetc(concantenated_Conductor_NameComboBox.Text)
            SetUpDTs()

            AddHandler concantenated_Conductor_NameComboBox.SelectedIndexChanged, AddressOf ConductorNameSelectedIndexChanged

            Call _SetupDefaults()

            Call _SetUpStringingTables()

            Call _SetupDGVs()

            Call _SetupForConnectionToSegmentsOrTiploads()

            ' Trial mode fixes the conductor to the default and blocks PDF output.
            If modVarious.TrialMode Then
                chkShowPdf.Enabled = False
                concantenated_Conductor_NameComboBox.Enabled = False
            End If

            ' State passed in as XML (see ReturntoSeg) is applied after the grids and defaults
            ' exist, because OpenFile writes into those controls and into dtLoadings. It is then
            ' cleared so it is applied only once.
            If mXMLcontents.Length > 0 Then
                Dim str0 As New IO.StringReader(mXMLcontents)
                OpenFile(str0)
                mXMLcontents = ""
            End If

            ' Attached after the restore, so any LoadingsCustomised raised while restoring is not
            ' handled and the load label keeps the restored name.
            AddHandler LoadingsCustomised, AddressOf ResetLoadName

            ' Called directly because setting chkIsMetric below raises CheckedChanged only when
            ' the value actually changes.
            Call SetUpForMetric()

            chkIsMetric.Checked = _InterfaceIsMetric
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only relabels the span and inclination captions; the numbers in the text boxes are left as
    ''' typed and are converted at calculation time in _DoTheCalcAndShowResults.
    ''' </summary>
    Private Sub SetUpForMetric()
        Try
            If _InterfaceIsMetric Then
                Label3.Text = "Ruling Span (m)"
                Label4.Text = "Inclination (m)"
            Else
                Label3.Text = "Ruling Span (ft)"
                Label4.Text = "Inclination (ft)"
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for LoadingsCustomised; marks that the loadings in use no longer match a named case.
    ''' </summary>
    Private Sub ResetLoadName()
        lblLoad.Text = "Load case in use: Custom"
    End Sub


    ''' <summary>
    ''' Reads the "usecreep" and "creep" rows of the misc table. The creep row carries a metric
    ''' flag, and the value is converted only when that flag differs from the interface units. For
    ''' example, a stored value with metric False shown in a metric interface takes the Else branch
    ''' through Conv_F2C. If a row is missing, the checkbox or text box keeps its earlier state.
    ''' </summary>
    Private Sub _DisplayCreepSettings()
        Dim crTemp As String = ""
        Try
            dtMisc = dataSetLoadings.Tables("misc")
            If dtMisc.Rows.Count > 0 Then
                Dim arRow() As DataRow = dtMisc.Select("field='usecreep'")
                If arRow.Count > 0 Then
                    ' The value cell is used as a Boolean through late binding; a value that
                    ' cannot convert throws to the catch.
                    If arRow(0).Item("value") Then
                        chkCreep.Checked = True
                        arRow = dtMisc.Select("field='creep'")
                        If arRow.Count > 0 Then
                            crp = arRow(0).Item("value")

                            ' Same-unit test: stored and shown units are both metric or both
                            ' imperial, so the value is shown unchanged.
                            If (arRow(0).Item("metric") AndAlso _InterfaceIsMetric) Or (Not arRow(0).Item("metric") AndAlso Not _InterfaceIsMetric) Then
                                crTemp = crp
                            ElseIf arRow(0).Item("metric") AndAlso Not _InterfaceIsMetric Then
                                crTemp = Conv_C2F(crp)
                            Else
                                crTemp = Conv_F2C(crp)
                            End If

                            txtCreepTemp.Text = crTemp
                        End If

                    Else
                        chkCreep.Checked = False
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub _SetupForConnectionToSegmentsOrTiploads()
        If mUseForSegment Or mUseforTipload Then
            Dim newcol0 As New DataGridViewCheckBoxColumn
            With newcol0
                .Name = "include"
                .HeaderText = "Include"
                .Width = 60
            End With
            dgvResults.Columns.Add(newcol0)

            newcol0 = New DataGridViewCheckBoxColumn
            With newcol0
                .Name = "include"
                .HeaderText = "Include"
                .Width = 60
            End With
            dgvResults2.Columns.Add(newcol0)

            Dim newcol1 As New DataGridViewTextBoxColumn
            With newcol1
                .Name = "label"
                .HeaderText = "Label"
            End With
            dgvResults.Columns.Add(newcol1)

            newcol1 = New DataGridViewTextBoxColumn
            With newcol1
                .Name = "label"
                .HeaderText = "Label"
            End With
            dgvResults2.Columns.Add(newcol1)

            ' Span and inclination come from the caller (mMES, mInclinedFt) in this mode, so
            ' editing them is blocked.
            btntoSeg.Visible = True
            InclinedFtTxtBox.Enabled = False
            SPanFtTxtBox.Enabled = False

            ' Stays hidden until a messenger calculation binds data to it.
            dgvResults2.Visible = False
        End If
        If mUseforTipload Then
            btntoSeg.Text = "Return to Tipload window"
        End If
    End Sub

    ''' <summary>
    ''' Setting the conductor text fires the attached selection handler, which loads that
    ''' conductor's properties. SelectedIndex 0 throws if the conductor list is empty. Creep
    ''' settings are shown after the conductor choice, because _ChooseCond clears nothing they
    ''' depend on.
    ''' </summary>
    Private Sub _SetupDefaults()
        Try
            SPanFtTxtBox.Text = mMES.ToString
            InclinedFtTxtBox.Text = mInclinedFt.ToString
            If mDefCond.Length > 0 Then
                concantenated_Conductor_NameComboBox.Text = mDefCond
            Else
                concantenated_Conductor_NameComboBox.SelectedIndex = 0
            End If
            lblLimiting.Text = ""
            lblGoverning.Text = ""
            txtIceDens.Text = StdDensity.ToString
            lblGrids.Text = My.Resources.button1

            Call _DisplayCreepSettings()
            radsag10_4.Checked = True
            radkAll.Checked = True
            radBefore.Checked = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' dgvResultsGrid and dgvStrTableGrid are module-level references that _LoadUpResults writes
    ''' through, so this must run before any calculation.
    ''' </summary>
    Private Sub _SetupDGVs()
        Try
            dgvResultsGrid = dgvResults
            dgvStrTableGrid = dgvStrTemps

            Dim DGVs As DataGridView() = {dgvResults, dgvResults2}
            For Each d As DataGridView In DGVs
                With d
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToOrderColumns = False
                    .RowHeadersVisible = False
                End With
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Two unsortable columns; _ChooseCond fills one row per conductor property.
    ''' </summary>
    Private Sub _SetupPropertiesGrid()
        Try
            With dgvProps
                .Columns.Add("Property", "Property")
                .Columns.Add("Value", "Value")
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .RowHeadersVisible = False
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                For Each c As DataGridViewColumn In .Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' An empty name falls back to the combo's current text. The display tables are rebound after
    ''' GetaLoadCaseEX, so the grids show whatever it left in dtLoadingsForDisplay and
    ''' dtLoadTempsForDisplay. Widths are set again on every call because rebinding regenerates the
    ''' columns.
    ''' </summary>
    Private Sub _GetaLoadCase(Optional LoadName As String = "")
        Try
            If LoadName = "" Then
                GetaLoadCaseEX(cmbLoadNames.Text)
            Else
                GetaLoadCaseEX(LoadName)
            End If

            dgLoadings.DataSource = dtLoadingsForDisplay

            With dgLoadings
                .AllowUserToAddRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToDeleteRows = False
                ' Requires a "usage" column in the bound table; without one, the lookup returns
                ' Nothing and the catch reports it.
                .Columns("usage").ReadOnly = True
                For Each c As DataGridViewColumn In .Columns
                    c.Width = 60
                Next
            End With

            dgTemps.DataSource = dtLoadTempsForDisplay
            With dgTemps
                .AllowUserToOrderColumns = False
                For Each c As DataGridViewColumn In .Columns
                    c.Width = 70
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinding changes the selected conductor, which runs _ChooseCond through the handler once
    ''' SetupForm has attached it.
    ''' </summary>
    Private Sub _ReloadCondCombo()
        Try
            concantenated_Conductor_NameComboBox.DataSource = GEtCondList(cmbType.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Unbinds all three result grids and blanks the summary labels, so results are never shown
    ''' beside inputs they were not computed from. Conductor changes, the calculate button and
    ''' failed calculations all use it.
    ''' </summary>
    Private Sub _ClearResults()
        dgvResults.DataSource = Nothing
        dgvStrTemps.DataSource = Nothing
        lblLimiting.Text = ""
        lblGoverning.Text = ""
        dgvResults2.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Drops the shared helper reference; chkTW_CheckedChanged reads it and its catch absorbs any
    ''' error after this.
    ''' </summary>
    Private Sub frmSagTenUS_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        helper = Nothing
    End Sub


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetupForm()
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        Try
            Call _ReloadCondCombo()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Wired by AddHandler in SetupForm rather than by Handles, so it responds only after the
    ''' conductor list has been bound.
    ''' </summary>
    Private Sub ConductorNameSelectedIndexChanged(sender As Object, e As EventArgs)
        Call _ChooseCond()
    End Sub

    ''' <summary>
    ''' ChooseCondEX returns a pair: Item1 goes to lblCondProp, and Item2 (the description) goes to
    ''' lblCond and txtDesc. Each column of conductorPopertyDataTable is then listed with its value
    ''' from the first row of Conductor_selected. Results are cleared first because they belong to
    ''' the previous conductor.
    ''' </summary>
    Private Sub _ChooseCond()
        Dim result As (String, String)

        Try
            dgvProps.Rows.Clear()
            Call _ClearResults()
            result = ChooseCondEX(concantenated_Conductor_NameComboBox.Text, chkTW.Checked)
            For Each c As DataColumn In conductorPopertyDataTable.Columns
                dgvProps.Rows.Add(c.ColumnName, Conductor_selected(0)(c.ColumnName))
            Next
            lblCond.Text = result.Item2
            lblCondProp.Text = result.Item1
            txtDesc.Text = result.Item2
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' DoEvents lets the cleared grids repaint before the wait cursor appears and the calculation
    ''' starts.
    ''' </summary>
    Private Sub btnCalc_Click(sender As Object, e As EventArgs) Handles btnCalc.Click
        Try
            Call _ClearResults()
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor
            Call _DoTheCalcAndShowResults()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub btnLoadLoadings_Click(sender As Object, e As EventArgs) Handles btnLoadLoadings.Click
        Try
            With OpenFileDialog1
                .FileName = ""
                .Filter = "*.xml|*.xml"
                .CheckFileExists = True
                .ShowDialog()
            End With
            If OpenFileDialog1.FileName <> "" Then
                MsgBox("not finsihed")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads and reselects the case list only when SaveLoadings returns a name; an empty result
    ''' leaves the combo untouched.
    ''' </summary>
    Private Sub btnSaveLoadings_Click(sender As Object, e As EventArgs) Handles btnSaveLoadings.Click
        Try
            Dim fn As String = SaveLoadings()
            If fn <> "" Then
                Dim loadlist As List(Of String) = GetLoadCases()
                cmbLoadNames.DataSource = loadlist
                cmbLoadNames.SelectedIndex = 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Also fires when _PutLoadCasesInCombo binds the list, so the first case is loaded and
    ''' labelled then.
    ''' </summary>
    Private Sub cmbLoadNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLoadNames.SelectedIndexChanged
        lblLoad.Text = "Load case in use: " + cmbLoadNames.Text
        Call _GetaLoadCase()
    End Sub

    ''' <summary>
    ''' lblRS mirrors the span text and is the ruling span passed to GenerateStringingTable.
    ''' </summary>
    Private Sub SPanFtTxtBox_TextChanged(sender As Object, e As EventArgs) Handles SPanFtTxtBox.TextChanged
        lblRS.Text = SPanFtTxtBox.Text
    End Sub

    ''' <summary>
    ''' Only picks the .xlsx path; the file itself is written by GenerateStringingTable from
    ''' txtSave.
    ''' </summary>
    Private Sub cmdBr_Click(sender As Object, e As EventArgs) Handles cmdBr.Click
        With SaveFileDialog1
            .FileName = ""
            .Filter = "*.xlsx|*.xlsx"
            .OverwritePrompt = True
            .ShowDialog()
            If .FileName <> "" Then
                txtSave.Text = .FileName
            End If
        End With
    End Sub


    ''' <summary>
    ''' Passes the range txtMin to txtMax in steps of txtInc (defaults 20, 200 and 10 from
    ''' _SetUpStringingTables), the sag/time and initial choices, the units text and the save path.
    ''' </summary>
    Private Sub btnStringing_click(sender As Object, e As EventArgs) Handles btnGenerateStringingTable.Click
        Try
            If modVarious.TrialMode = False Then
                GenerateStringingTable(lblCond.Text, radSag.Checked, radTime.Checked, lblRS.Text, txtMin.ToSingle, txtMax.ToSingle, txtInc.ToSingle, radInit.Checked, lblUnits.Text, txtSave.Text)
            Else
                MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ReturntoSeg must run before Close so TempTens and mXMLcontents are filled while the controls
    ''' still hold their values.
    ''' </summary>
    Private Sub btntoSeg_Click(sender As Object, e As EventArgs) Handles btntoSeg.Click
        ReturntoSeg()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the flag straight into helper's original parameters; _ChooseCond also passes
    ''' chkTW.Checked to ChooseCondEX on the next conductor choice or calculation. Any error here,
    ''' such as helper being Nothing, is ignored.
    ''' </summary>
    Private Sub chkTW_CheckedChanged(sender As Object, e As EventArgs) Handles chkTW.CheckedChanged
        Try
            If chkTW.Checked Then
                helper.CalcParamsOrig.Conductor.ConductorProperty.IsTW = True
            Else
                helper.CalcParamsOrig.Conductor.ConductorProperty.IsTW = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The dialog is modal. A non-empty selection is written into the combo, which fires the
    ''' conductor handler when it changes the selected item.
    ''' </summary>
    Private Sub btnCondsearch_Click(sender As Object, e As EventArgs) Handles btnCondsearch.Click
        Dim frm As New frmCondSearch
        frm.ShowDialog()
        Try
            If frm.SelectedCond.Length > 0 Then
                concantenated_Conductor_NameComboBox.Text = frm.SelectedCond
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the project name, the description and the item/value table built by SaveInfoToDT.
    ''' </summary>
    Private Sub _SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        SaveModel(txtProjname.Text, txtDesc.Text, SaveInfoToDT())
    End Sub

    ''' <summary>
    ''' A String argument selects the file-name overload, which obtains the reader from
    ''' StressStrain.OpenFile.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFile("")
    End Sub

    Private Sub txtProjname_TextChanged(sender As Object, e As EventArgs) Handles txtProjname.TextChanged
        ProjName = txtProjname.Text
    End Sub

    ''' <summary>
    ''' In tipload mode only one Include box may be ticked. A click in column 0 clears column 0 on
    ''' every other row: with rows 0 to 4, clicking row 2 sets rows 0, 1, 3 and 4 to False while the
    ''' grid toggles row 2 itself. A header click has RowIndex -1, so every row is cleared.
    ''' </summary>
    Private Sub dgvResults_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvResults.CellClick
        Try
            If dgvResults.Columns.Contains("include") Then
                If e.ColumnIndex = 0 Then
                    If mUseforTipload Then
                        Dim ri As Int16
                        For ri = 0 To dgvResults.RowCount - 1
                            If e.RowIndex <> ri Then
                                dgvResults(0, ri).Value = False
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub chkMessenger_CheckedChanged(sender As Object, e As EventArgs) Handles chkMessenger.CheckedChanged
        IsMessenger = chkMessenger.Checked
    End Sub

    ''' <summary>
    ''' Every input is copied onto clsLoadCalc. In metric mode each value is first converted to the
    ''' form the imperial branch passes unchanged: span in feet, creep temperature through Conv_C2F,
    ''' extra-wire weight, diameter and ice density through their converters. Empty or non-numeric
    ''' text throws during the copy and the catch reports it before anything is calculated.
    ''' </summary>
    Private Sub _DoTheCalcAndShowResults()
        Try
            With clsLoadCalc
                .CreepIsTicked = chkCreep.Checked
                .Sag10_2_compatible = radsag10_2.Checked
                .NumExtraWires = txtNumExtras.ToSingle
                .KonAll = radkAll.Checked
                .ShowPDF = chkShowPdf.Checked
                .DatabaseFile = StressStrain.dbName
                If _InterfaceIsMetric Then
                    .IceDens = Conv_kgm32lbft3(txtIceDens.ToSingle)
                    .CreepTemperature = Conv_C2F(txtCreepTemp.Text)
                    .WtExtraWires = Conv_kgm2lbft(txtWtExtras.ToSingle)
                    .DiamExtraWires = Conv_mm2in(txtDiamExtra.ToSingle, True)
                    .SpanFT = Conv_m2ft(SPanFtTxtBox.Text)
                Else
                    .IceDens = txtIceDens.ToSingle
                    .CreepTemperature = txtCreepTemp.Text
                    .WtExtraWires = txtWtExtras.ToSingle
                    .DiamExtraWires = txtDiamExtra.ToSingle
                    .SpanFT = SPanFtTxtBox.Text
                End If
                ' The messenger flag must be set in StressStrain before LoadandCalcEX runs.
                StressStrain.IsMessenger = chkMessenger.Checked

                .ConcantenatedConductorName = concantenated_Conductor_NameComboBox.Text
                ' Reloads the conductor named in the combo and clears old results, so the
                ' calculation always uses that conductor's current row.
                Call _ChooseCond()

                dgvResults.DataSource = Nothing
                ' When LoadandCalcEX returns True, the results are bound and the limiting and
                ' governing texts shown; otherwise everything is cleared.
                If .LoadandCalcEX Then
                    Call _LoadUpResults()
                    lblLimiting.Text = Reportingcase
                    lblGoverning.Text = "Governing load limit: " & GovLoadCase

                    If IsMessenger Then
                        ' The shared array is sized to exactly the count, so GetSelectedTemps can
                        ' read Conductor_fake(0) for second-grid rows.
                        ReDim Conductor_fake(.conductor_fake.Count - 1)
                        .conductor_fake.CopyTo(Conductor_fake, 0)
                        dgvResults2.Visible = True
                        If _InterfaceIsMetric Then
                            dgvResults2.DataSource = .tblReportWithExtraWires_metric
                        Else
                            dgvResults2.DataSource = .tblReportWithExtraWires
                        End If

                        Call _SetUpsecondGrid()
                    End If
                Else
                    Call _ClearResults()
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Renames each column listed in colname to the header at the same index in colDisplayName, so
    ''' the two lists must pair by index. A name missing from the grid returns Nothing, and setting
    ''' its header throws to the catch. All columns are made read-only, and then Include and Label
    ''' are reopened in segment or tipload mode.
    ''' </summary>
    Private Sub _SetUpsecondGrid()
        Dim c As DataGridViewColumn
        Dim j As Short
        Try
            Dim DGVs As DataGridView() = {dgvResults2}
            For Each d As DataGridView In DGVs
                For i As Int16 = 0 To colname.Count - 1
                    c = d.Columns(colname(i))
                    c.HeaderText = colDisplayName(i)
                    c.Width = 60
                Next
            Next

            For j = 0 To dgvResults2.Columns.Count - 1
                dgvResults2.Columns(j).ReadOnly = True
            Next

            If mUseForSegment Or mUseforTipload Then
                dgvResults2.Columns(0).ReadOnly = False
                dgvResults2.Columns(1).ReadOnly = False
                For j = 0 To dgvResults2.Rows.Count - 1
                    ' Each label is the row's TC value with "d" appended; for example, a TC of 60
                    ' becomes "60d".
                    dgvResults2("label", j).Value = dgvResults2("TC", j).Value.ToString & "d"
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name + ":" + Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when dtTotalReport has no rows; this imperial table is checked in both unit
    ''' modes. The same table is bound to the results grid and the stringing-temperature grid, and
    ''' both get the colname headers.
    ''' </summary>
    Friend Sub _LoadUpResults()
        Try
            If dtTotalReport.Rows.Count > 0 Then
                If _InterfaceIsMetric Then
                    dgvResultsGrid.DataSource = dtTotalReport_metric
                    dgvStrTableGrid.DataSource = dtTotalReport_metric
                Else
                    dgvResultsGrid.DataSource = dtTotalReport
                    dgvStrTableGrid.DataSource = dtTotalReport
                End If
                Dim c As DataGridViewColumn
                Dim j As Short
                Dim DGVs As DataGridView() = {dgvResultsGrid, dgvStrTableGrid}

                For Each d As DataGridView In DGVs
                    For i As Int16 = 0 To colname.Count - 1
                        c = d.Columns(colname(i))
                        c.HeaderText = colDisplayName(i)
                        c.Width = 60
                    Next
                Next

                ' Every column is locked first, including Include and Label, which is why those
                ' two are unlocked again below.
                For j = 0 To dgvResultsGrid.Columns.Count - 1
                    dgvResultsGrid.Columns(j).ReadOnly = True
                Next
                Call ColourTheLimitingCell()

                If mUseForSegment Or mUseforTipload Then
                    dgvResultsGrid.Columns(0).ReadOnly = False
                    dgvResultsGrid.Columns(1).ReadOnly = False
                    For j = 0 To dgvResultsGrid.Rows.Count - 1
                        dgvResultsGrid("label", j).Value = dgvResultsGrid("TC", j).Value.ToString & "d"
                    Next
                End If
                ' Runs last so it acts on the final bound values after labelling and colouring.
                _TrialModeLimitations()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the cell to highlight from the text of Reportingcase and GovLoadCase: an "initial"
    ''' case colours the last column and a "final" case the third from last. A "Loading" or "not
    ''' considered" case with "initial" always colours row 0. The other cases colour the first row
    ''' whose temperature column equals C2F of the install or creep temperature and whose load
    ''' columns are zero. Contains is case-sensitive despite Option Compare Text. If no branch
    ''' matches, nothing is coloured.
    ''' </summary>
    Private Sub ColourTheLimitingCell()
        Try
            Dim NC As Int16 = dgvResultsGrid.ColumnCount
            Dim r As Int16
            Dim limitingcellColour As Color = Color.LightBlue
            Dim inc As Int16
            If mUseForSegment Or mUseforTipload Then
                ' Skips the Include and Label columns, so in segment mode the temperature is read
                ' from column 2 and the load columns from 3 to 5.
                inc = 2
            Else
                inc = 0
            End If
            If (Reportingcase.Contains("Loading") Or Reportingcase.Contains("not considered")) AndAlso GovLoadCase.Contains("initial") Then
                dgvResultsGrid(NC - 1, 0).Style.BackColor = limitingcellColour
            ElseIf (Reportingcase.Contains("Loading") Or Reportingcase.Contains("not considered")) AndAlso GovLoadCase.Contains("final") Then
                For r = 0 To dgvResultsGrid.RowCount - 1
                    If dgvResultsGrid(0 + inc, r).Value = C2F(collCases("installT")) And dgvResultsGrid(3 + inc, r).Value = 0 Then
                        dgvResultsGrid(NC - 3, r).Style.BackColor = limitingcellColour
                        Exit For
                    End If
                Next
            ElseIf Reportingcase.Contains("Creep governs") AndAlso GovLoadCase.Contains("initial") Then
                For r = 0 To dgvResultsGrid.RowCount - 1
                    If dgvResultsGrid(0 + inc, r).Value = C2F(collCases("creept")) And dgvResultsGrid(1 + inc, r).Value = 0 And dgvResultsGrid(2 + inc, r).Value = 0 And dgvResultsGrid(3 + inc, r).Value = 0 Then
                        dgvResultsGrid(NC - 1, r).Style.BackColor = limitingcellColour
                        Exit For
                    End If
                Next
            ElseIf Reportingcase.Contains("Creep governs") AndAlso GovLoadCase.Contains("final") Then
                For r = 0 To dgvResultsGrid.RowCount - 1
                    If dgvResultsGrid(0 + inc, r).Value = C2F(collCases("creept")) And dgvResultsGrid(1 + inc, r).Value = 0 And dgvResultsGrid(2 + inc, r).Value = 0 And dgvResultsGrid(3 + inc, r).Value = 0 Then
                        dgvResultsGrid(NC - 3, r).Style.BackColor = limitingcellColour
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' In trial mode it walks the last four columns in pairs: with 12 columns, c takes 8 and then
    ''' 10, zeroing columns 8 and 9, then 10 and 11. Each row's pair is zeroed with a 0.6 chance,
    ''' using a new Random on each call, so which cells are zeroed differs between runs.
    ''' </summary>
    Private Sub _TrialModeLimitations()
        Try
            If TrialMode Then
                Dim r As New Random
                Dim c As Short
                Dim first As Int16 = dgvResultsGrid.Columns.Count - 4
                Dim last As Int16 = dgvResultsGrid.Columns.Count - 1
                Dim ro As Int16
                For c = first To last Step 2
                    For ro = 0 To dgvResultsGrid.Rows.Count - 1
                        If r.NextDouble < 0.6 Then
                            dgvResultsGrid(c, ro).Value = 0
                            dgvResultsGrid(c + 1, ro).Value = 0
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Binding the list fires cmbLoadNames_SelectedIndexChanged, which loads that case;
    ''' SelectedIndex 0 throws to the catch if no cases exist.
    ''' </summary>
    Private Sub _PutLoadCasesInCombo()
        Try
            cmbLoadNames.Items.Clear()
            Dim loadlist As List(Of String) = GetLoadCases()
            cmbLoadNames.DataSource = loadlist
            cmbLoadNames.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The numeric defaults are converted to text. The units label is fixed to imperial units
    ''' whatever the interface setting is.
    ''' </summary>
    Private Sub _SetUpStringingTables()
        Try
            txtMin.Text = 20
            txtMax.Text = 200
            txtInc.Text = 10

            With dgvStrTemps
                .DataSource = dtTotalReport
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToAddRows = False
                .RowHeadersVisible = False
                .ReadOnly = True
            End With

            lblUnits.Text = "Units:" & vbNewLine & "Distances: feet" & vbNewLine & "Pressures: lb/ft²" & vbNewLine & "Temperatures: °F" & vbNewLine & "Tensions: lb"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Clears dDict, adds the ticked rows first, then "condcode" and "descript"; a row whose label
    ''' equals either key makes the later Add throw. TempTens receives this same dictionary object.
    ''' The form state is serialised to mXMLcontents, which SetupForm reads back the next time the
    ''' form opens.
    ''' </summary>
    Friend Sub ReturntoSeg()
        dDict.Clear()
        Call GetSelectedTemps()
        dDict.Add("condcode", concantenated_Conductor_NameComboBox.Text)
        dDict.Add("descript", txtDesc.Text)
        TempTens = dDict
        Dim myTable As New DataTable
        myTable = SaveInfoToDT()

        Dim sw As New IO.StringWriter()
        myTable.WriteXml(sw)
        Dim result As String = sw.ToString()
        mXMLcontents = result

    End Sub

    ''' <summary>
    ''' A value type, so each Add boxes a copy, and reusing one daLine for every row does not change
    ''' entries already stored.
    ''' </summary>
    Private Structure aLine

        Dim label As String
        Dim tension As Single
        Dim weight As Single
        Dim diam As Single
    End Structure

    ''' <summary>
    ''' For each ticked row, the label, the "H final" tension and the effective weight are taken,
    ''' and the diameter is the nominal OD plus twice the ice thickness: an OD of 1.0 with ice 0.5
    ''' gives 2.0. A repeated label throws on Add, and the catch skips the remaining rows. Without
    ''' an Include column, reading it throws.
    ''' </summary>
    Private Sub GetSelectedTemps()
        Try

            Dim dg As DataGridView = dgvResults
            Dim dr As DataGridViewRow
            Dim daLine As New aLine

            Dim diam As Single = Conductor_selected(0)("nominalod_in")

            For Each dr In dg.Rows
                If dr.Cells("include").Value Then
                    daLine.label = dr.Cells("label").Value
                    daLine.tension = dr.Cells("H final").Value
                    daLine.weight = dr.Cells("effectiveWeight").Value
                    daLine.diam = 2 * dr.Cells("ice").Value + diam
                    dDict.Add(daLine.label, daLine)
                End If
            Next
            ' The second grid uses the messenger conductor's OD from Conductor_fake, which is read
            ' only when rows exist.
            dg = dgvResults2
            For Each dr In dg.Rows
                diam = Conductor_fake(0)("nominalod_in")
                If dr.Cells("include").Value Then
                    daLine.label = dr.Cells("label").Value
                    daLine.tension = dr.Cells("H final").Value
                    daLine.weight = dr.Cells("effectiveWeight").Value
                    daLine.diam = 2 * dr.Cells("ice").Value + diam
                    dDict.Add(daLine.label, daLine)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a two-column item/value table named "saveddata". Its keys must match the Select Case
    ''' cases in OpenFile. Check states go in as Boolean values. SaveLoadTables is then given the
    ''' table to add the loading data.
    ''' </summary>
    Private Function SaveInfoToDT() As DataTable
        Try
            Dim savedDT As New DataTable
            savedDT.TableName = "saveddata"
            savedDT.Columns.Add("item")
            savedDT.Columns.Add("value")
            'createss the first table
            savedDT.Rows.Add(aRow(savedDT, "condname", concantenated_Conductor_NameComboBox.Text))
            savedDT.Rows.Add(aRow(savedDT, "rs", SPanFtTxtBox.Text))
            savedDT.Rows.Add(aRow(savedDT, "vert", InclinedFtTxtBox.Text))
            savedDT.Rows.Add(aRow(savedDT, "creeptemp", txtCreepTemp.Text))
            savedDT.Rows.Add(aRow(savedDT, "usecreep", chkCreep.Checked))
            savedDT.Rows.Add(aRow(savedDT, "loading", cmbLoadNames.Text))
            savedDT.Rows.Add(aRow(savedDT, "asmess", chkMessenger.Checked))
            savedDT.Rows.Add(aRow(savedDT, "xtranum", txtNumExtras.Text))
            savedDT.Rows.Add(aRow(savedDT, "xtradiam", txtDiamExtra.Text))
            savedDT.Rows.Add(aRow(savedDT, "xtrawt", txtWtExtras.Text))
            savedDT.Rows.Add(aRow(savedDT, "twinned", chkTW.Checked))
            savedDT.Rows.Add(aRow(savedDT, "before", radBefore.Checked))
            savedDT.Rows.Add(aRow(savedDT, "messonly", radkMess.Checked))
            savedDT.Rows.Add(aRow(savedDT, "sag10v2", radsag10_2.Checked))
            savedDT.Rows.Add(aRow(savedDT, "descript", txtDesc.Text))
            SaveLoadTables(savedDT)
            Return savedDT
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function


    Friend Sub OpenFile(Optional Filenm As String = "")
        Dim str0 As IO.StringReader = StressStrain.OpenFile(Filenm)
        OpenFile(str0)
    End Sub

    ''' <summary>
    ''' Reads the first table of the XML and applies each row by its key. Any other key is split on
    ''' "_", so "dtloadings_2_3" sets dtLoadings.Rows(2)(3), and any other prefix writes dtLoadTemps
    ''' the same way. Rows are applied in file order, so the "condname" row fires _ChooseCond, which
    ''' overwrites txtDesc before the later "descript" row restores it. The "loading" row reloads
    ''' its case before rows added after it by SaveLoadTables are applied.
    ''' </summary>
    Friend Sub OpenFile(Optional str0 As IO.StringReader = Nothing)

        Try
            Dim savedDT As New DataTable
            ' A local DataSet, separate from the class field of the same name.
            Dim ds As New DataSet()
            ds.ReadXml(str0)
            savedDT = ds.Tables(0)

            Dim sa As String()

            For Each dr As DataRow In savedDT.Rows
                Select Case dr("item")
                    Case "condname"
                        concantenated_Conductor_NameComboBox.Text = dr("value")
                    Case "rs"
                        SPanFtTxtBox.Text = dr("value")
                    Case "vert"
                        InclinedFtTxtBox.Text = dr("value")
                    Case "creeptemp"
                        txtCreepTemp.Text = dr("value")
                    Case "usecreep"
                        chkCreep.Checked = dr("value")
                    Case "loading"
                        cmbLoadNames.Text = dr("value")
                    Case "asmess"
                        chkMessenger.Checked = dr("value")
                    Case "xtranum"
                        txtNumExtras.Text = dr("value")
                    Case "xtradiam"
                        txtDiamExtra.Text = dr("value")
                    Case "xtrawt"
                        txtWtExtras.Text = dr("value")
                    Case "twinned"
                        chkTW.Checked = dr("value")
                    Case "before"
                        radBefore.Checked = dr("value")
                    Case "messonly"
                        radkMess.Checked = dr("value")
                    Case "sag10v2"
                        radsag10_2.Checked = dr("value")
                    Case "descript"
                        txtDesc.Text = dr("value")
                    Case Else
                        sa = dr("item").ToString.Split("_")
                        If sa(0) = "dtloadings" Then
                            dtLoadings.Rows(Convert.ToInt16(sa(1)))(Convert.ToInt16(sa(2))) = dr("value")
                        Else
                            dtLoadTemps.Rows(Convert.ToInt16(sa(1)))(Convert.ToInt16(sa(2))) = dr("value")
                        End If
                End Select
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only relabels the captions; grids already bound keep their units until the next calculation
    ''' rebinds them.
    ''' </summary>
    Private Sub chkIsMetric_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsMetric.CheckedChanged
        _InterfaceIsMetric = chkIsMetric.Checked
        Call SetUpForMetric()

    End Sub

End Class
