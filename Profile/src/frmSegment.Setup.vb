' Sets up the segment editing form. On load it builds the poles and temperatures grids, each
' filtered to the current strain section, and fills the start pole, voltage, tension unit and
' function dropdowns. It then binds the segment columns of dt_segments to the input controls
' through BindS1, and locks all input when there are no segments yet. Order matters in the Load
' handler: the grids are configured before the construction column is added and before the
' stress-strain branch renames columns, and bindings are created only after BindS1 has its data
' source. NewSegment writes stored defaults into the controls and calls their handlers directly.
' The pole combo handlers set the shared clsSeg.bUserChanged flag, which FormClosing checks to
' decide whether to save.
Imports System.Linq
Imports PnWModel
Imports APICommon
Partial Public Class frmSegment
    Inherits System.Windows.Forms.Form
    Implements System.ComponentModel.INotifyPropertyChanged

    Public WithEvents txtTens As System.Windows.Forms.TextBox
    Public WithEvents lblConstrVoltage As System.Windows.Forms.Label
    Public WithEvents lblSSRS As System.Windows.Forms.Label

    ''' <summary>
    ''' Packs the three radio options into one number so callers can store and restore the choice as
    ''' a single value.
    ''' </summary>
    Public Property MESChoice As Single
        Get
            'Returns -2 if MES is selected, -1 if individual spans are selected, or calculated MES value if Spec has been selected.

            If radInd.Checked = True Then
                Return -1
            ElseIf radMES.Checked = True Then
                Return -2
            Else
                ' If Spec is selected but the text does not parse as a Single, control falls
                ' through and the getter yields 0.
                If txtSpecMES.ValidSingle = True Then Return txtSpecMES.ToSingle
            End If
            Return 0

        End Get
        Set(value As Single)
            ' The setter reverses the getter's encoding: -2 and -1 pick their radio button and
            ' clear the spec box.
            Select Case value
                Case -2
                    radMES.Checked = True
                    txtSpecMES.Text = ""
                Case -1
                    radInd.Checked = True
                    txtSpecMES.Text = ""
                    radMES.Text = "Span lengths"

                ' Any other value, including 0, is taken as a specified MES, so setting 35.5
                ' checks Spec and shows "35.5".
                Case Else
                    radSpec.Checked = True
                    txtSpecMES.Text = CStr(value)
                    radMES.Text = "Span lengths"
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Notifies INotifyPropertyChanged listeners, passing the given name through as the changed
    ''' property.
    ''' </summary>
    Protected Sub OnPropertychanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(name))
    End Sub


    ''' <summary>
    ''' Saves only when the shared flag shows an edit. Load resets the flag to False, and closing
    ''' the start pole dropdown sets it True.
    ''' </summary>
    Private Sub frmSegment_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If clsSeg.bUserChanged Then SaveChanges()
    End Sub

    Private Sub SetUpPolesGrid()
        Try

            With dgPoles
                ' Shows only the attachment points of the current strain section. Quotes are
                ' doubled so a section such as A'1 becomes the valid filter literal 'A''1'.
                dvPoles = New DataView(dt_seg_attpt)
                dvPoles.RowFilter = "strsection='" & txtStrSect.Text.Replace("'", "''") & "'"
                ' Chainage order lists the poles in their order along the line.
                dvPoles.Sort = "chain ASC"
                .DataSource = dvPoles

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = True
                .AllowUserToResizeRows = False
                ' The raw construction field is hidden because Load adds a combo column bound to
                ' the same field.
                .Columns("constr").Visible = False
                If .Columns.Count > 0 Then .Columns("strsection").Visible = False
                .Columns("deviation").Visible = False
                ' arRead and arText are parallel arrays, so the header at index i belongs to the
                ' column at index i, and both must stay the same length.
                Dim arRead As String() = {"include", "id", "chain", "attht", "useconstr"}
                Dim arText As String() = {"Include", "Pole ID", "Chainage", "Attach Ht", "Use Constr"}
                For i As Int16 = 0 To arRead.Length - 1
                    .Columns(arRead(i)).HeaderText = arText(i)
                    .Columns(arRead(i)).Width = 70
                Next

            End With
        Catch ex As Exception
            ' A missing column name throws here, which skips the rest of the grid setup and
            ' reports the error by method name.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    'Because binding source is linked to Form's modProfile.dt_segments, following sub fires when segment is changed in binding navigator or m1/m2 selectors
    Public Sub frmSegment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Me.Icon = ApiModel.FormIcon
            ' Cleared so that setup done during loading does not count as a user edit.
            clsSeg.bUserChanged = False
            SetUpPolesGrid()
            ' Added after SetUpPolesGrid so it binds to "constr" in place of the hidden raw column
            ' and appears last.
            Dim colConstrList As New DataGridViewComboBoxColumn

            With colConstrList
                .DataPropertyName = "constr"
                .HeaderText = "Constructions"
                .Width = 100
                .Name = "construct"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            dgPoles.Columns.Add(colConstrList)

            ' With no constructions, the construction columns and voltage filter are hidden, and
            ' the attachment height column takes up the freed width.
            If dt_constr.Rows.Count <= 0 Then
                dgPoles.Columns("construct").Visible = False    'if no construction
                dgPoles.Columns("useconstr").Visible = False
                dgPoles.Columns("attht").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                lblConstrVoltage.Visible = False
                cmbVoltage.Visible = False

            Else
                ' Every control to the right of the grid moves 170 pixels, and the form, grid and
                ' button grow by the same amount, so the layout stays aligned.
                Dim WidthOfConstr As Int16 = 170
                For Each cnt As Control In New Control() {GroupBox1, frmAttachDetail, dgTemps, lblTemps, lblSSRS}
                    cnt.Left += WidthOfConstr
                Next
                Width += WidthOfConstr
                dgPoles.Width += WidthOfConstr
                btnConstr.Width += WidthOfConstr

                ' Populate voltage combobox

                Dim view = New DataView()
                view.Table = clspnwmodel.Constructions_table.Copy
                Dim distinctValues As DataTable
                distinctValues = New DataTable()
                ' ToTable with distinct set drops repeats, so voltages 11, 11 and 33 give two
                ' rows; "All" is added first and selected at index 0.
                distinctValues = view.ToTable(True, "nomvoltLL")

                cmbVoltage.Items.Add("All")
                For Each row As DataRow In distinctValues.Rows
                    cmbVoltage.Items.Add(row("nomvoltLL"))
                Next
                cmbVoltage.SelectedIndex = 0
            End If

            InitialiseTempsGrid()
            Dim StressStrainModuleonly = UsingStressStrainModule

            ' In stress-strain mode the tension entry is hidden and the temperatures grid lists
            ' load conditions instead.
            If StressStrainModuleonly Then
                With dgTemps
                    .Columns("temp").HeaderText = "Tens"
                End With

                lblTemps.Text = "Select load conditions"
                cmbTens.Enabled = False
                txtTens.Enabled = False
                cmbTens.Visible = False
                txtTens.Visible = False
                Label5.Visible = False
                btnSetLimits.Visible = True
                txtCondCode.Width = 200
                txtCondCode.TextAlign = HorizontalAlignment.Left
                lblDesc.Text = ""
                lblDesc.Visible = True
                lblSSRS.Visible = True

            Else
                lblDesc.Visible = False
                lblSSRS.Visible = False
            End If

            lblCodeName.Text = ""

            ' All profile poles sorted by distance. The first is added before the loop, so an
            ' empty pole table throws at drStart(0) and the error is reported.
            Dim drStart As DataRow() = dt_profpoles.Select(Nothing, "distance")
            cmbStartPole.Items.Add(clsSeg.CmbString(drStart(0).Item("id"), drStart(0).Item("distance")))
            For i As Int16 = 1 To drStart.Count - 1
                cmbStartPole.Items.Add(clsSeg.CmbString(drStart(i).Item("id"), drStart(i).Item("distance")))
            Next

            clsSeg.GetCondsintoList()

            ' The segment count is stored before the defaults are applied.
            clsSeg.IsegCnt = dt_segments.Rows.Count
            SetDefaultsUp()
            SEtUpTensionUnits()
            With txtCondCode
                .AutoCompleteCustomSource = clsSeg.CondSource
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.CustomSource
            End With

            BindS1.DataSource = dt_segments         ' Binding source links to control properties below.

            BindingNavigator1.BindingSource = BindS1
            ' Bindings need BindS1 to already have its data source, so this call must come after
            ' the line above.
            CreateBindings()



            ' Populates itemlist for user to select segment(if any) to attach pole etc to.

            PopulateSegDropdown()

            If dt_segments.Rows.Count <= 0 Then
                LockEverything()                ' No segments yet, so disables all input.
            End If
            SetUpDefAttSpacing()


            With cmbFns
                .Items.Add("Select Function:")
                .Items.Add("Copy segment")
                .Items.Add("Split segment")
                .Items.Add("Combine segments")
                .Text = "Select Function:"
            End With
            ' Reads only the first pole row. If that row uses a construction, attachment heights
            ' become read-only and the default attachment details are disabled; a DBNull value
            ' leaves everything editable.
            If dt_segments.Rows.Count > 0 AndAlso dgPoles.Rows.Count > 0 Then
                If IsDBNull(dgPoles.Item("useconstr", 0).Value) = False Then
                    If dgPoles.Item("useconstr", 0).Value Then
                        dgPoles.Columns("attht").ReadOnly = True
                        frmAttachDetail.Enabled = False
                        For Each x As Control In frmAttachDetail.Controls
                            x.Enabled = False
                        Next
                    End If
                End If
            End If
            If PNWCommon.modVarious.TrialMode = False Then Me.BackgroundImage = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' The below-tip default fills boxes 0 and 3. Box 2 is 60% of the default pole length rounded
    ''' to one place, so the default 6 gives 3.6.
    ''' </summary>
    Private Sub SetUpDefAttSpacing()
        _txtOptBelow_0.Text = clspnwmodel.GetPnWOpt("profiler", "defbelowtip", ".15")
        _txtOptBelow_3.Text = _txtOptBelow_0.Text
        _txtOptBelow_1.Text = clspnwmodel.GetPnWOpt("profiler", "defcctspacing", "2")
        _txtOptBelow_2.Text = CStr(System.Math.Round(CSng(clspnwmodel.GetPnWOpt("poles", "defaultpolelen", "6")) * 0.6, 1))
    End Sub

    ''' <summary>
    ''' Lists every tension type, then selects the stored option, which defaults to %CBL.
    ''' </summary>
    Private Sub SEtUpTensionUnits()
        With cmbTens
            For Each i In clsTensionObject.TensionTypes
                .Items.Add(i)
            Next
            .Text = clspnwmodel.GetPnWOpt("sagten", "tensiontype", "%CBL")  ' Set tension units type
        End With
    End Sub

    ''' <summary>
    ''' Sets the unit label used elsewhere in this form, kN for metric and lbs otherwise, and picks
    ''' option 4 when segments exist.
    ''' </summary>
    Private Sub SetDefaultsUp()
        If dt_segments.Rows.Count > 0 Then
            _optBelow_4.Checked = True
        End If

        If clspnwmodel.Metric Then
            frmAttachDetail.Text = "Attachment Details - DEFAULT (m)"
            knlb = "kN"
        Else
            frmAttachDetail.Text = "Attachment Details - DEFAULT (ft)"
            knlb = "lbs"
        End If
    End Sub

    ''' <summary>
    ''' Columns 0 to 4 are addressed by position, so this depends on the column order of
    ''' Dt_seg_temps; wt and diam are hidden by name.
    ''' </summary>
    Private Sub InitialiseTempsGrid()

        Try
            With dgTemps
                clsSeg.DvTemps = New DataView(Dt_seg_temps)
                ' The same strain section filter and quote doubling as the poles grid.
                clsSeg.DvTemps.RowFilter = "strsection='" & txtStrSect.Text.Replace("'", "''") & "'"
                .DataSource = clsSeg.DvTemps

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = True
                .AllowUserToResizeRows = False

                If .Columns.Count > 0 Then .Columns(0).Visible = False
                .Columns(1).HeaderText = "Include"
                .Columns(1).Width = 50
                .Columns(2).HeaderText = "Label"
                .Columns(2).Width = 80
                .Columns(3).HeaderText = "Temp"
                .Columns(3).Width = 50
                .Columns(4).HeaderText = "Colour"
                .Columns(4).Width = 80
                .Columns("wt").Visible = False
                .Columns("diam").Visible = False
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each entry pairs a control, one of its properties and a dt_segments column. The loop then
    ''' binds each entry through BindS1 with formatting enabled.
    ''' </summary>
    Private Sub CreateBindings()
        Try
            Dim colBinds = New Collection
            Dim oneBind As BindsS
            oneBind.ctl = txtCondCode
            oneBind.Prop = "text"
            oneBind.Fld = "conductor"
            colBinds.Add(oneBind)

            oneBind.ctl = txtNumConds
            oneBind.Prop = "text"
            oneBind.Fld = "numconds"
            colBinds.Add(oneBind)

            oneBind.ctl = txtTens
            oneBind.Prop = "text"
            oneBind.Fld = "tension"
            colBinds.Add(oneBind)

            oneBind.ctl = chkUseConstr
            oneBind.Prop = "checked"
            oneBind.Fld = "useconstr"
            colBinds.Add(oneBind)

            oneBind.ctl = chkNew
            oneBind.Prop = "checked"
            oneBind.Fld = "new"
            colBinds.Add(oneBind)

            oneBind.ctl = chkSuspension
            oneBind.Prop = "checked"
            oneBind.Fld = "suspension"
            colBinds.Add(oneBind)

            ' Tension units are bound only outside stress-strain mode, where cmbTens is shown.
            If Not UsingStressStrainModule Then
                oneBind.ctl = cmbTens
                oneBind.Prop = "text"
                oneBind.Fld = "tensionunits"
                colBinds.Add(oneBind)
            End If

            oneBind.ctl = txtMEStype
            oneBind.Prop = "text"
            oneBind.Fld = "mestype"
            colBinds.Add(oneBind)


            ' Binding to BindS1 means moving the navigator to another segment repopulates every
            ' control listed above.
            For Each bind As BindsS In colBinds
                bind.ctl.DataBindings.Add(New Binding(bind.Prop, BindS1, bind.Fld, True))
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Uses late binding. Controls without a Locked or Enabled property throw, and those errors are
    ''' swallowed. Only the form's top-level controls are visited.
    ''' </summary>
    Private Sub LockEverything()
        For Each ctrl In Me.Controls
            Try
                ctrl.locked = True
            Catch ex As Exception

            End Try
            Try
                ctrl.enabled = False
            Catch ex As Exception

            End Try
        Next
        ' The navigator and its add button are turned back on so the user can create the first
        ' segment, while saving stays off.
        BindingNavigator1.Enabled = True
        BindingNavigatorAddNewItem.Enabled = True
        SaveToolStripButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds the list of strain section names from dt_segments, so calling it again leaves no
    ''' duplicate entries.
    ''' </summary>
    Private Sub PopulateSegDropdown()

        Try
            cmbSegs.Items.Clear()
            For Each rsg As DataRow In dt_segments.Rows
                cmbSegs.Items.Add(rsg.Item("strainsect"))
            Next rsg
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses LockEverything. In stress-strain mode the tension inputs stay disabled, as Load set
    ''' them.
    ''' </summary>
    Private Sub UnlockEverything()
        For Each ctrl In Me.Controls
            Try
                ctrl.locked = False
            Catch ex As Exception

            End Try
            Try
                ctrl.enabled = True
            Catch ex As Exception

            End Try
        Next
        SaveToolStripButton.Enabled = True
        If UsingStressStrainModule Then
            cmbTens.Enabled = False
            txtTens.Enabled = False
        End If

    End Sub

    Private Sub NewSegment()

        ' User clicked on the New Segment button.
        ' Users & more ordinary defaults sent to controls.

        Try
            radMES.Checked = True           ' Default set for MES
            ' Handlers are called directly with Nothing arguments so their dependent logic runs as
            ' if the user had clicked.
            radMES_Click(Nothing, Nothing)
            txtTens.Text = clspnwmodel.GetPnWOpt("sagten", "deftension", "10")

            txtCondCode.Text = clspnwmodel.GetPnWOpt("misc", "defcond", "MO")
            txtCondCode_TextChanged(Nothing, Nothing)
            txtNumConds.Text = clspnwmodel.GetPnWOpt("tiploads", "numconds", "3")

            cmbTens.Text = clspnwmodel.GetPnWOpt("sagten", "tensiontype", "%CBL")

            ' A new segment defaults to the whole profile, from the first pole to the last finish
            ' pole.
            cmbStartPole.SelectedIndex = 0
            cmbStartPole_DropDownClosed(Nothing, Nothing)
            cmbFinishPole.SelectedIndex = cmbFinishPole.Items.Count - 1
            cmbFinishPole_DropDownClosed(Nothing, Nothing)
            ' Resets the flag so this segment is not treated as having come back from the limits
            ' dialog.
            ReturnedFromLimits = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ' Mono raises no TextChanged when the selected pole changes, only SelectedIndexChanged.
    Private Sub cmbStartPole_TextChanged(sender As Object, e As EventArgs) Handles cmbStartPole.TextChanged, cmbStartPole.SelectedIndexChanged
        ' Handles both events so Cmb1Clicked runs whichever event the platform raises.
        Cmb1Clicked()
    End Sub

    ''' <summary>
    ''' Closing the dropdown counts as a user edit, so closing the form will save. The chosen text
    ''' becomes the first pole's ID and chainage before Cmb1Clicked runs.
    ''' </summary>
    Private Sub cmbStartPole_DropDownClosed(sender As Object, e As EventArgs) Handles cmbStartPole.DropDownClosed
        clsSeg.bUserChanged = True
        clsSeg.FirstPoleIDChainage = cmbStartPole.Text
        clsSeg.bUserChanged = True
        Cmb1Clicked()
    End Sub

End Class
