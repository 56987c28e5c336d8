' Edits and saves strain-section segments on the form. The binding source BindS1 walks the segment
' rows. Each time its position changes, the section label goes into txtStrSect, the pole and
' temperature views are filtered by that label, and the pole combos, intermediates and temperature
' grid are reloaded. The height-below option buttons and their text boxes are copied into clsSeg
' before clsSeg recalculates heights. Across calls the code shares the clsSeg flags MakingNew,
' bUserChanged and Binds1JustMoving, and the CurrentSeg field, which holds the label as it was
' loaded so that a rename can be carried to related tables on save.
Option Compare Text
Option Strict Off
Option Explicit On
Imports PnWModel
Imports ProfileFunctions
Imports Structures
Imports System.ComponentModel
Imports System.Windows
Imports ModelForms
Partial Public Class frmSegment
    Inherits System.Windows.Forms.Form
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' The finish-pole list is rebuilt from the chosen start pole first, then heights are
    ''' recalculated.
    ''' </summary>
    Private Sub Cmb1Clicked()
        LoadCmbFinish()
        HtsSetup()
    End Sub
    Private Sub LoadCmbFinish()
        Dim drs(), drs2() As DataRow
        Dim i As Integer
        Try
            If cmbStartPole.Text <> "" Then

                ' The pole id is the text before the character that precedes "{". For "P12
                ' {340.5}", IndexOf("{") is 4 and Substring(0, 3) gives "P12". With no brace the
                ' length is -2, which throws and is reported by the catch below.
                drs = dt_profpoles.Select("id='" & cmbStartPole.Text.Substring(0, (cmbStartPole.Text.IndexOf("{") - 1)).Trim & "'")

                ' Only poles with a distance strictly greater than the start pole's are offered,
                ' sorted by distance. InvariantCulture keeps a "." decimal point so the filter
                ' expression parses under any locale. drs(0) throws if the start id matched no
                ' row.
                drs2 = dt_profpoles.Select("distance>" & Convert.ToString(drs(0)("distance"), System.Globalization.CultureInfo.InvariantCulture), "distance")
                cmbFinishPole.Items.Clear()
                For i = 0 To drs2.Count - 1
                    cmbFinishPole.Items.Add(clsSeg.CmbString(drs2(i)("id"), drs2(i)("distance")))
                Next
                ' For an existing segment, the finish pole defaults to the attachment point with
                ' the largest chain in this section, which is the last row after sorting by chain.
                If Not clsSeg.MakingNew Then
                    drs = dt_seg_attpt.Select("strsection='" & txtStrSect.Text & "'", "chain")
                    If drs.Count > 0 Then
                        cmbFinishPole.Text = clsSeg.CmbString(drs(drs.Count - 1)("id"), drs(drs.Count - 1)("chain"))
                    End If
                End If
            End If

            ' Runs even when no start pole is chosen, so the intermediates are refreshed in every
            ' case.
            LoadInterm()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Records the chosen finish pole on clsSeg and marks the segment as user-changed, so later
    ''' navigation offers a save.
    ''' </summary>
    Public Sub cmbFinishPole_DropDownClosed(sender As Object, e As System.EventArgs) Handles cmbFinishPole.DropDownClosed
        clsSeg.LastPoleIDChainage = cmbFinishPole.Text
        clsSeg.bUserChanged = True
        LoadInterm()
        HtsSetup()
    End Sub
    Private Sub HtsSetup()
        CopyHtBelowToClass()
        clsSeg.HtsSetup()
    End Sub
    ''' <summary>
    ''' Copies five option-button states and four text values into clsSeg. clsSeg.HtsSetup works
    ''' from these copies, so this must run before it.
    ''' </summary>
    Private Sub CopyHtBelowToClass()
        Try
            With clsSeg
                .OptBelow0 = _optBelow_0.Checked
                .OptBelow1 = _optBelow_1.Checked
                .OptBelow2 = _optBelow_2.Checked
                .OptBelow3 = _optBelow_3.Checked
                .OptBelow4 = _optBelow_4.Checked

                .TxtOptBelow0 = _txtOptBelow_0.Text
                .TxtOptBelow1 = _txtOptBelow_1.Text
                .TxtOptBelow2 = _txtOptBelow_2.Text
                .TxtOptBelow3 = _txtOptBelow_3.Text
            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub txtCondCode_DoubleClick(sender As Object, e As System.EventArgs) Handles txtCondCode.DoubleClick
        Dim str As String
        ' The conductor picker is a WPF window opened modally and preloaded with the current code.
        ' A blank result leaves the text box unchanged.
        Dim f As New SelectConductor(ApiModel)
        WPFWindow(f)
        f.SelectedConductorCode = txtCondCode.Text
        f.ShowDialog()
        str = f.SelectedConductorCode

        If Not str.Trim = "" Then
            txtCondCode.Text = str
            ' Called directly because assigning the same text does not raise TextChanged, yet the
            ' label and bundle count still need refreshing.
            txtCondCode_TextChanged(Nothing, e)
        End If
    End Sub

    Private Sub txtCondCode_TextChanged(sender As Object, e As System.EventArgs) Handles txtCondCode.TextChanged
        Dim Params As CondParameters
        ErrorProvider1.Clear()
        If txtCondCode.Text <> "" Then
            ' Reassigning Text raises TextChanged again. The nested call finds the text already
            ' upper case, so it assigns an equal value and stops. The caret is moved to the end
            ' because reassignment resets it.
            txtCondCode.Text = txtCondCode.Text.ToUpper
            txtCondCode.SelectionStart = txtCondCode.Text.Length
            If CondsDB.Contains(txtCondCode.Text) Then
                Params = CondsDB(txtCondCode.Text)
                ' A bundled conductor forces the conductor count to 1.
                If Params.Bundled Then
                    txtNumConds.Text = "1"
                End If
                lblCodeName.Text = Params.Name1
            Else
                lblCodeName.Text = ""
            End If
        Else
            lblCodeName.Text = ""
        End If
    End Sub

    Private Sub _txtOptBelow_1_TextChanged(sender As Object, e As System.EventArgs) Handles _txtOptBelow_1.TextChanged
        Dim s As String = _txtOptBelow_1.Text
        ' A lone ".", "," or "-" is a number still being typed, so heights are not recalculated
        ' for it.
        If s = "." Or s = "," Or s = "-" Then Exit Sub
        HtsSetup()
    End Sub

    Private Sub BindingNavigatorAddNewItem_Click(sender As Object, e As System.EventArgs) Handles BindingNavigatorAddNewItem.Click
        AddNewSegment()
    End Sub
    Private Sub AddNewSegment()
        Try
            ' MakingNew is set first so SaveChangesA, SaveChanges and LoadCmbFinish treat this as
            ' a new segment while the row is created.
            clsSeg.MakingNew = True
            ' The new label must exist before AddNew. AddNew moves the position, and the position
            ' handler puts NewSegLabel into txtStrSect for a row whose strainsect is empty.
            NewSegLabel = clsSeg.GetNewSegmentID

            UnlockEverything()
            BindingNavigatorAddNewItem.Enabled = False

            _optBelow_0.Checked = True
            BindS1.AddNew()
            NewSegment()
            BindS1.EndEdit()
            ' With MakingNew still True, SaveChangesA skips validation and returns True.
            ' bUserChanged is then set so that leaving the row offers a save.
            SaveChangesA()
            clsSeg.bUserChanged = True
            clsSeg.MakingNew = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Add new")
        End Try
    End Sub

    Private Sub BindS1_PositionChanged(sender As Object, e As System.EventArgs) Handles BindS1.PositionChanged
        Try
            If BindS1.Position >= 0 Then
                ' Set while the controls are being reloaded for the new current row, and cleared
                ' at the end.
                clsSeg.Binds1JustMoving = True
                Dim drc As DataRow = BindS1.Current.row
                ' An empty strainsect marks a row that is not yet labelled. It shows the pending
                ' new label and option 0. A labelled row shows option 4.
                If drc("strainsect").ToString.Length = 0 Then
                    txtStrSect.Text = NewSegLabel
                    _optBelow_0.Checked = True
                Else
                    txtStrSect.Text = drc("strainsect")
                    _optBelow_4.Checked = True
                End If

                If Not IsNothing(dvPoles) Then
                    dvPoles.RowFilter = "strsection='" & txtStrSect.Text & "'"
                    clsSeg.DvTemps.RowFilter = "strsection='" & txtStrSect.Text & "'"
                End If
                CurrentSeg = txtStrSect.Text
                LoadPoles()
                LoadInterm()
                SetTempGrid()
                clsSeg.Binds1JustMoving = False
            End If
            ' When a data source is bound but has no rows, the editing controls are locked.
            If BindS1.Count <= 0 AndAlso BindS1.DataSource IsNot Nothing Then LockEverything()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Binds1 position")
        End Try
    End Sub
    Private Sub LoadPoles()
        Dim g() As DataGridView
        Dim h() As DataRow

        Try
            g = New DataGridView() {}
            For Each dg As DataGridView In g
                For Each dr As DataGridViewRow In dg.Rows
                    If IsDBNull(dr.Cells("strsection").Value) OrElse dr.Cells("strsection").Value <> txtStrSect.Text Then
                        dr.Visible = False
                    Else
                        dr.Visible = True
                    End If
                Next
            Next
            ' The attachment points of this section, sorted by chain, give the start pole (first)
            ' and the finish pole (last).
            h = dt_seg_attpt.Select("strsection='" & txtStrSect.Text & "'", "chain")
            If h.Count > 0 Then
                cmbStartPole.Text = clsSeg.CmbString(h(0)("id"), h(0)("chain"))
                clsSeg.Binds1JustMoving = False
                cmbFinishPole.Text = clsSeg.CmbString(h(h.Count - 1)("id"), h(h.Count - 1)("chain"))
            Else
                ' With no attachment points, the first start item and the last finish item are
                ' selected. An empty start combo makes SelectedIndex = 0 throw, which the catch
                ' reports.
                cmbStartPole.SelectedIndex = 0
                cmbFinishPole.SelectedIndex = cmbFinishPole.Items.Count - 1
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ReloadPoles")
        End Try
    End Sub
    ''' <summary>
    ''' Builds "label,temp,R;G;B" for each selected row among the first four rows, joined by commas.
    ''' For example, rows ("Hot", 75, red 255;0;0) and ("Cold", 5, blue 0;0;255) give
    ''' "Hot,75,255;0;0,Cold,5,0;0;255". The grid must hold at least four rows.
    ''' </summary>
    Private Function UpdateTempString0() As String
        Dim res As String = ""
        Dim cntr As Int16 = 0
        Dim s As String
        dgTemps.EndEdit()
        Dim i As Int16 = 0
        Do
            If dgTemps.Rows(i).Cells("selected").Value Then
                cntr = cntr + 1
                s = dgTemps.Rows(i).Cells("colour").Style.BackColor.R.ToString & ";" _
                    & dgTemps.Rows(i).Cells("colour").Style.BackColor.G.ToString & ";" _
                    & dgTemps.Rows(i).Cells("colour").Style.BackColor.B.ToString
                res = res & dgTemps.Rows(i).Cells("templabel").Value & "," _
                    & dgTemps.Rows(i).Cells("temp").Value.ToString & "," _
                    & s & ","
            End If
            i += 1
        Loop Until i = 4

        ' Removes the trailing comma. With nothing selected the result is "".
        If res.Length > 0 Then Return res.Substring(0, Len(res) - 1) Else Return ""
    End Function

    Private Sub SetTempGrid()
        Dim dr() As DataRow
        Try
            dr = Dt_seg_temps.Select("strsection='" & txtStrSect.Text & "'", "temp")
            ' The rows are checked first, so defaults are only created for a section that has no
            ' temperature rows.
            If dr.Count > 0 Then
                clsSeg.DvTemps.RowFilter = "strsection='" & txtStrSect.Text & "'"
            Else
                ' A segment with no temperature rows gets default rows under the current label.
                clsSeg.SetupTempsForNewSegment(txtStrSect.Text)
                clsSeg.DvTemps.RowFilter = "strsection='" & txtStrSect.Text & "'"
            End If
            SetgridColours()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "SetTempGrid")
        End Try
    End Sub
    ''' <summary>
    ''' Adds up to four temperature rows for NewSegLabel from the stored options, with only the
    ''' first row marked as included. Under the stress-strain module the labels come from the names
    ''' of loading1 to loading7, and j carries over between rows so each loading is used at most
    ''' once.
    ''' </summary>
    Private Sub SetupTempsForNewSegment0()
        Dim stemp As Single
        Dim drT As DataRow
        Dim s As String
        Dim i, j As Int16
        Dim st As String
        Dim nColour As Integer

        For i = 1 To 4
            ' Once j has reached 7, the remaining rows are skipped.
            If j < 7 Then
                stemp = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & i.ToString, "0")
                nColour = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & i.ToString, "0")
                drT = dt_seg_temps.NewRow
                If i = 1 Then
                    drT("include") = True
                Else
                    drT("include") = False
                End If
                If Not UsingStressStrainModule Then
                    s = PnWModel.clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & i.ToString, "")
                Else

                    ''use loading names as condition labels
redo:
                    j += 1
                    st = PnWModel.clspnwmodel.GetPnWOpt("loading" & j.ToString, "name", "")
                    ' Advances j past unnamed loadings, but never beyond 7. For example, if only
                    ' loadings 1 and 3 are named, row 1 takes loading1, row 2 skips 2 and takes 3,
                    ' and row 3 runs j up to 7, finds it blank and exits, leaving two rows.
                    If st.Length <= 0 And j <> 7 Then GoTo redo
                    If st.Length = 0 Then Exit Sub
                    s = st

                End If
                drT("colour") = nColour
                drT("label") = s
                If Not UsingStressStrainModule Then
                    drT("temp") = stemp
                    ' Without the module, the fourth row takes the loading7 name and temperature
                    ' when loading7 has a name.
                    If i = 4 Then
                        ''use temp name in 7
                        st = PnWModel.clspnwmodel.GetPnWOpt("loading7", "name", "")
                        If st.Length > 0 Then
                            drT("label") = st
                            drT("temp") = CSng(PnWModel.clspnwmodel.GetPnWOpt("loading7", "temp", "0"))
                        Else
                        End If
                    End If
                End If
                drT("strsection") = NewSegLabel
                dt_seg_temps.Rows.Add(drT)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The colour column holds an ARGB integer. Setting the back and fore colours to it turns the
    ''' cell into a plain swatch with its text hidden. The current cell is moved to the temp column,
    ''' ending on the last coloured row.
    ''' </summary>
    Private Sub SetgridColours()
        Dim c As Color
        Dim cnt As Int16
        Try
            For cnt = 0 To dgTemps.RowCount - 1
                If Not IsDBNull(dgTemps.Rows(cnt).Cells("colour").Value) Then
                    c = Color.FromArgb(dgTemps.Rows(cnt).Cells("colour").Value)
                    dgTemps.Rows(cnt).Cells("colour").Style.BackColor = c
                    dgTemps.Rows(cnt).Cells("colour").Style.ForeColor = c
                    dgTemps.CurrentCell = dgTemps.Item("temp", cnt)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SaveToolStripButton_Click(sender As Object, e As System.EventArgs) Handles SaveToolStripButton.Click
        Try
            ErrorProvider1.Clear()
            'insert error from solve tensions if using 'tensions - weather' as input
            If UsingStressStrainModule And ReturnedFromLimits Then
                Select Case MsgBox("Confirm you have calculated tensions using the correct Ruling Span." & vbCrLf &
                   "Click OK to Save segment, or Cancel", vbOKCancel, "Save segment")
                    Case MsgBoxResult.Ok
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
            ' Pending edits in the binding source and both grids are committed before the change
            ' check and validation, so they read the latest values.
            BindS1.EndEdit()
            HasAnythingChanged()
            dgPoles.EndEdit()
            dgTemps.EndEdit()
            If ValidateData() Then
                If SaveChangesA() Then
                    ' After a successful save, only this section is redrawn on the profile form.
                    Common_Variables.TheProfForm.DrawPic({txtStrSect.Text}, "")
                    Me.Focus()
                    PopulateSegDropdown()
                End If
                ' Adding is re-enabled after any valid save attempt, whatever SaveChangesA
                ' returned.
                BindingNavigatorAddNewItem.Enabled = True
            Else
                MsgBox("Error - check data", MsgBoxStyle.Information, "Segments")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Save button")
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        Try
            ErrorProvider1.Clear()
            If btnConstr.Enabled Then

            End If

            ' As a side effect, this ticks chkUseConstr when any pole row uses constructions.
            CheckUseContructions()
            If Not CondsDB.Contains(txtCondCode.Text) Then
                ErrorProvider1.SetError(Me.txtCondCode, "Conductor code " & txtCondCode.Text & " is not valid")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Validate data")
            Return False
        End Try
    End Function

    Private Sub CheckUseContructions()
        Try
            For i As Int16 = 0 To dgPoles.Rows.Count - 1
                ' AndAlso skips the Boolean test for DBNull values.
                If Not IsDBNull(dgPoles.Item("useconstr", i).Value) AndAlso dgPoles.Item("useconstr", i).Value Then
                    chkUseConstr.Checked = True
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub HasAnythingChanged()
        Try
            ' Me.Controls holds only direct children of the form, so text boxes inside containers
            ' are not checked. Modified reflects user edits, not values set by code.
            For Each c As Control In Me.Controls
                If TypeOf (c) Is TextBox Then
                    If CType(c, TextBox).Modified Then
                        clsSeg.bUserChanged = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Error in Changed" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Segments")
        End Try
    End Sub
    Private Sub SaveChanges()
        ' No prompt is shown while a new segment is being created. Otherwise the flag is cleared
        ' whichever answer is given.
        If clsSeg.MakingNew Then Exit Sub
        If clsSeg.bUserChanged Then
            Select Case MsgBox("Do you want to save changes to this segment?", MsgBoxStyle.YesNoCancel, "Segments")
                Case MsgBoxResult.Yes
                    SaveChangesA()
                Case MsgBoxResult.Cancel
                Case MsgBoxResult.No
            End Select
            clsSeg.bUserChanged = False
        End If
    End Sub

    Private Function SaveChangesA() As Boolean
        Try
            Dim str As String = txtStrSect.Text
            ' When the tension combo is disabled, the row's tension units are stored as "Set".
            If Not cmbTens.Enabled Then BindS1.Current.row.item("tensionunits") = "Set"
            If Not clsSeg.MakingNew Then
                If AllValid() Then
                    ' If the label was edited since the row was loaded, clsSeg relabels the
                    ' related rows from the old label to the new one. The pole view is then
                    ' refiltered, because its old filter would match nothing.
                    If str <> CurrentSeg Then
                        'ie if we change the string section label need to change all the others
                        clsSeg.UpdateTablesWithNewSegID(CurrentSeg, str)
                        CurrentSeg = str
                        dvPoles.RowFilter = "strsection='" & str & "'"

                    End If

                    BindS1.Current.row.item("strainsect") = str
                    BindS1.EndEdit()
                    clsSeg.bUserChanged = False
                Else
                End If
            Else
            End If
            ' Returns False only when an exception is caught. A new segment or a failed AllValid
            ' still returns True without writing.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Save changes")
            Return False
        End Try
    End Function

    Private Function AllValid() As Boolean
        Try
            ErrorProvider1.Clear()
            ' Only checks that a conductor code was entered. Whether the code exists is checked in
            ' ValidateData.
            If Not txtCondCode.Text.Length > 0 Then
                ErrorProvider1.SetError(Me.txtCondCode, "Invalid value")
                Return False
            End If
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' One handler serves all four navigation buttons and offers a save when the segment is flagged
    ''' as changed.
    ''' </summary>
    Private Sub BindingNavigatorMoveFirstItem_Click(sender As Object, e As System.EventArgs) Handles BindingNavigatorMoveFirstItem.Click, BindingNavigatorMovePreviousItem.Click, BindingNavigatorMoveNextItem.Click, BindingNavigatorMoveLastItem.Click
        If clsSeg.bUserChanged Then
            SaveChanges()
        End If
    End Sub

    Private Sub _txtOptBelow_0_TextChanged(sender As Object, e As System.EventArgs) Handles _txtOptBelow_0.TextChanged

        ' Recalculates only when option 0 is selected and the text parses as a Single.
        If _txtOptBelow_0.Text.Length > 0 And _optBelow_0.Checked And _txtOptBelow_0.ValidSingle Then
            clsSeg.bUserChanged = True
            HtsSetup()
        End If
    End Sub

    Private Sub dgTemps_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgTemps.CellDoubleClick
        Dim d As DialogResult
        ' Reacts only to double-clicks in the colour column. The header row, with RowIndex -1, is
        ' excluded.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = Dt_seg_temps.Columns("colour").Ordinal Then
            d = Color1.ShowDialog
            If d = Windows.Forms.DialogResult.Cancel Then Exit Sub
            dgTemps.Rows(e.RowIndex).Cells("colour").Style.BackColor = Color1.Color
            dgTemps.Rows(e.RowIndex).Cells("colour").Style.ForeColor = Color1.Color
            ' The colour is stored as ARGB, the same form SetgridColours reads back.
            dgTemps.Rows(e.RowIndex).Cells("colour").Value = Color1.Color.ToArgb
            dgTemps.CurrentCell = dgTemps.Item("temp", e.RowIndex)
        End If
    End Sub

    Private Sub dgTemps_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgTemps.CellEndEdit
        Try
            clsSeg.bUserChanged = True
            ' Editing a temperature resets the wt and diam cells of that row to 0.
            If e.ColumnIndex = Dt_seg_temps.Columns("temp").Ordinal Then
                dgTemps.Rows(e.RowIndex).Cells("wt").Value = 0
                dgTemps.Rows(e.RowIndex).Cells("diam").Value = 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "CellendEdit")
        End Try
    End Sub

    Private Sub cmbSegs_TextChanged(sender As Object, e As System.EventArgs) Handles cmbSegs.TextChanged
        ' Jumps to the segment whose strainsect matches the typed or picked text. With no match
        ' the position is left unchanged.
        Dim pos As Integer = BindS1.Find("strainsect", cmbSegs.Text)
        If pos >= 0 Then BindS1.Position = pos
    End Sub

    Private Sub txtMEStype_TextChanged(sender As Object, e As System.EventArgs) Handles txtMEStype.TextChanged
        If txtMEStype.Text.Length > 0 Then
            ' The type code works as follows: -2 selects radMES, -1 selects radInd, and any value
            ' of 0 or more selects radSpec and copies the value, so "12" shows 12 as the specific
            ' value. Values below -2 change nothing. The text must parse as an integer.
            Select Case CInt(txtMEStype.Text)
                Case -2
                    radMES.Checked = True
                Case -1
                    radInd.Checked = True
                Case Is >= 0
                    radSpec.Checked = True
                    txtSpecMES.Text = txtMEStype.Text
                    radMES.Text = "Span Lengths"
            End Select
        End If
    End Sub

    Private Sub radMES_Click(sender As Object, e As System.EventArgs) Handles radMES.Click
        txtMEStype.Text = "-2"
    End Sub

    Private Sub radSpec_Click(sender As Object, e As System.EventArgs) Handles radSpec.Click
        If txtSpecMES.ValidSingle Then
            txtMEStype.Text = txtSpecMES.Text
        Else
            ' A specific value that is not a valid Single falls back to code "0".
            txtMEStype.Text = "0"
        End If
    End Sub

    Private Sub radInd_Click(sender As Object, e As System.EventArgs) Handles radInd.Click
        txtMEStype.Text = "-1"
    End Sub

    Private Sub BindingNavigatorDeleteItem_Click(sender As Object, e As System.EventArgs) Handles BindingNavigatorDeleteItem.Click
        Try
            If dt_segments.Rows.Count > 0 Then
                Select Case MsgBox("Are you sure you want to delete this segment?", MsgBoxStyle.YesNoCancel, "Segments")
                    Case MsgBoxResult.Yes
                        ' The attachment points and temperatures are deleted while the row is
                        ' still current, before the row itself is removed.
                        clsSeg.DeleteCurrentSegmentAttptsTemps()
                        BindS1.RemoveCurrent()
                        PopulateSegDropdown()
                    Case MsgBoxResult.Cancel
                    Case MsgBoxResult.No
                End Select
            End If
            ' Adding is re-enabled whatever the answer was.
            BindingNavigatorAddNewItem.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Delete")
        End Try
    End Sub

End Class
