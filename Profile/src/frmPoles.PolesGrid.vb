' Keeps each pole's height above ground, total length and sunk depth consistent as the poles grid
' is edited, and applies a structure's default dimensions when a pole type is picked. With Option
' Compare Text, every header, column-name and "User Defined" comparison in Select Case and If is
' case-insensitive. CellEnter records the column the user is in (CurrCol), and CellValueChanged
' only recalculates when the changed column is that one. Cells written in code therefore do not
' set off further recalculation. Form load builds the data, then the pole type combo column (which
' sets PoleTypeCol), and only then attaches the binding and row-change handlers.
Option Compare Text

Imports ProfileFunctions
Imports Structures

Partial Public Class frmPoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when col is the pole type column. A named structure fills height, length, sunk and
    ''' diameter from its parameters and locks those cells. A blank type or "User Defined" unlocks
    ''' them for manual entry. Writing height, length and sunk here raises CellValueChanged, but
    ''' CurrCol is still the pole type column, so those cases skip their recalculation.
    ''' </summary>
    Private Sub DoStru(ByVal rw As Integer, ByVal col As Integer)
        Try
            Dim struType As String
            Dim Pars As Structures.modStructures.StructParameters
            'Get the structure name from the combo cell in the current row
            'If the type has been changed to a normal structure then default the 
            'sunk and height values
            Select Case col
                Case PoleTypeCol
                    struType = CStr(dgPoles.Item(PoleTypeCol, rw).Value & "")
                    If struType.Length > 0 And struType <> "User Defined" Then
                        'Put the struType into structure col
                        dgPoles.Item("structure", rw).Value = struType
                        ' GetPoleStructure returns a tuple; only its first item, the structure
                        ' parameters, is used here.
                        Pars = GetPoleStructure(struType, True).Item1
                        'Set the default values for this structure
                        If IsDBNull(dgPoles.Item("heightag", rw).Value) = False Then
                            HtOldValue = CSng(dgPoles.Item("heightag", rw).Value)
                        Else
                            HtOldValue = 0
                        End If
                        dgPoles.Item("heightag", rw).Value = Pars.defHeight
                        dgPoles.Item("length", rw).Value = Pars.defLength
                        dgPoles.Item("sunk", rw).Value = Pars.defSunk1
                        dgPoles.Item("heightag", rw).ReadOnly = True
                        dgPoles.Item("length", rw).ReadOnly = True
                        dgPoles.Item("diam", rw).ReadOnly = True
                        ' Only structures flagged with geometry supply an average diameter; the
                        ' others leave the diameter cell empty.
                        If Pars.geometry = True Then
                            dgPoles.Item("diam", rw).Value = Pars.diamAvLong
                        Else
                            dgPoles.Item("diam", rw).Value = DBNull.Value
                        End If
                    Else
                        dgPoles.Item("heightag", rw).ReadOnly = False
                        dgPoles.Item("length", rw).ReadOnly = False
                        dgPoles.Item("diam", rw).ReadOnly = False
                    End If
                    ' AdjustAttHts runs in both branches with the height now in the row, so a type
                    ' change is handled like a height edit.
                    AdjustAttHts(dgPoles.Item("id", rw).Value, CSng(dgPoles.Item("heightag", rw).Value))
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub dgPoles_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgPoles.CellDoubleClick
        Try
            ' The column is chosen by header text, not column name.
            Dim rw As Short = CShort(e.RowIndex)
            Dim hdr As String = dgPoles.Columns(e.ColumnIndex).HeaderText

            Select Case hdr
                Case Is = "chainage"
                    Dim frm As New frmRelativeDistance
                    frm.ThisPole = CStr(dgPoles.Item("id", rw).Value)
                    frm.ShowDialog()
                    ' A ReturnValue of -9999 or less is read as "no distance chosen", and the grid
                    ' is left untouched.
                    If frm.ReturnValue > -9999 Then
                        ' Writing the distance column raises CellValueChanged, whose "distance"
                        ' case passes the new chainage to UpdateSegmentPoleChainage.
                        dgPoles.Item("distance", rw).Value = frm.ReturnValue
                        dgpoles_CellEndEdit(sender, e)
                    End If
                    frm.Dispose()
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps length = height above ground + sunk, rounded to two decimals, after the user leaves an
    ''' edited cell, then passes the resulting height to AdjustAttHts. Cases match header text, not
    ''' column names.
    ''' </summary>
    Private Sub dgpoles_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgPoles.CellEndEdit
        Try
            Dim ht, len, sunks As Single
            Dim rw As Int16 = CShort(e.RowIndex)
            Dim poleid As String = dgPoles.Item("id", rw).Value
            Dim hdr As String = dgPoles.Columns(e.ColumnIndex).HeaderText
            Select Case hdr
                Case "ht above ground"
                    ht = CSng(dgPoles.CurrentCell.Value)
                    ' Example: length 12 and a new height of 10.2 give sunk 1.8. With no positive
                    ' length, the pole is taken as fully above ground: length = height and sunk =
                    ' 0.
                    If dgPoles.Item("length", rw).Value > 0 Then
                        dgPoles.Item("sunk", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - ht, 2)
                    Else
                        dgPoles.Item("length", rw).Value = ht
                        dgPoles.Item("sunk", rw).Value = 0
                    End If
                    AdjustAttHts(poleid, CSng(dgPoles.Item("heightag", rw).Value))

                Case "length"
                    len = CSng(dgPoles.CurrentCell.Value)
                    ' Example: sunk 1.5 and a new length of 9 give a height above ground of 7.5.
                    dgPoles.Item("heightag", rw).Value = Math.Round(len - dgPoles.Item("sunk", rw).Value, 2)
                    AdjustAttHts(poleid, CSng(dgPoles.Item("heightag", rw).Value))
                Case "sunk"
                    sunks = CSng(dgPoles.CurrentCell.Value)
                    dgPoles.Item("heightag", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - sunks, 2)
                    AdjustAttHts(poleid, CSng(dgPoles.Item("heightag", rw).Value))
                Case Else
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Cell edit")
        End Try
    End Sub

    Private Sub dgpoles_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgPoles.CellEnter
        Try
            ' CurrCol lets CellValueChanged tell a change the user made in this column apart from
            ' values written into other columns by code.
            CurrCol = CShort(e.ColumnIndex)
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Cell enter")
        End Try
    End Sub

    ''' <summary>
    ''' Runs before a cell's new value is committed, so the current grid values are still the old
    ''' ones and can be saved for later comparison.
    ''' </summary>
    Private Sub dgPoles_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgPoles.CellValidating
        Try
            Dim s = dgPoles.Columns(e.ColumnIndex).HeaderText
            'Keep track of old values if heights have changed
            Select Case s
                Case "ht above ground", "length", "sunk"
                    If IsDBNull(dgPoles.Item("heightag", e.RowIndex).Value) = False Then
                        HtOldValue = CSng(dgPoles.Item("heightag", e.RowIndex).Value)
                    Else
                        ' -1 marks "no previous height" here, while DoStru stores 0 in the same
                        ' case.
                        HtOldValue = -1
                    End If
                Case "pole id"
                    Dim NewValue = e.FormattedValue
                    ' If CleanInput would alter the typed ID, it has characters that are not
                    ' allowed. Cancelling keeps the user in the cell until they are replaced.
                    If NewValue <> CleanInput(NewValue) Then
                        MsgBox("Replace invalid characters in Pole ID", vbInformation, "segment ID")
                        e.Cancel = True
                    End If

                    If IsDBNull(dgPoles.Item("id", e.RowIndex).Value) = False Then
                        IDOldValue = CStr(dgPoles.Item("id", e.RowIndex).Value)
                    Else
                        IDOldValue = ""
                    End If
                Case Else

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub dgpoles_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgPoles.CellValueChanged
        Try
            Dim rw As Short = CShort(e.RowIndex)
            ' Row index -1 is the header row and is ignored.
            If rw >= 0 Then
                Select Case dgPoles.Columns(e.ColumnIndex).Name
                    Case "sunk"
                        ' Each height case runs only for the column the user entered, so the
                        ' writes below into sibling columns fall through these checks and cannot
                        ' loop.
                        If e.ColumnIndex = CurrCol Then
                            ' If length is blank, it is rebuilt from height + sunk; otherwise the
                            ' height is recalculated from the length. Results are rounded to three
                            ' decimals.
                            If IsDBNull(dgPoles.Item("length", rw).Value) Then
                                If IsDBNull(dgPoles.Item("heightag", rw).Value) = False Then
                                    dgPoles.Item("length", rw).Value = Math.Round(CDbl(dgPoles.Item("heightag", rw).Value) + CDbl(dgPoles.Item("sunk", rw).Value), 3)
                                End If
                            Else
                                dgPoles.Item("heightag", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - dgPoles.Item("sunk", rw).Value, 3)
                            End If
                        End If
                    Case "length"
                        If e.ColumnIndex = CurrCol Then
                            ' With no sunk value and no height, the whole length is treated as
                            ' above ground: height = length and sunk = 0.
                            If IsDBNull(dgPoles.Item("sunk", rw).Value) Then
                                If IsDBNull(dgPoles.Item("heightag", rw).Value) = False Then
                                    dgPoles.Item("sunk", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - dgPoles.Item("heightag", rw).Value, 3)
                                Else
                                    dgPoles.Item("heightag", rw).Value = dgPoles.Item("length", rw).Value
                                    dgPoles.Item("sunk", rw).Value = 0
                                End If
                            Else
                                dgPoles.Item("heightag", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - dgPoles.Item("sunk", rw).Value, 3)
                            End If
                        End If
                    Case "heightag"
                        ' Example: length 11 and a typed height of 9.25 give sunk 1.75. A blank
                        ' length becomes height + sunk, or equals the height when sunk is also
                        ' blank.
                        If e.ColumnIndex = CurrCol Then
                            If IsDBNull(dgPoles.Item("length", rw).Value) Then
                                If IsDBNull(dgPoles.Item("sunk", rw).Value) = False Then
                                    dgPoles.Item("length", rw).Value = Math.Round(CDbl(dgPoles.Item("heightag", rw).Value) + CDbl(dgPoles.Item("sunk", rw).Value), 3)
                                Else
                                    dgPoles.Item("length", rw).Value = dgPoles.Item("heightag", rw).Value
                                    dgPoles.Item("sunk", rw).Value = 0
                                End If
                            Else
                                dgPoles.Item("sunk", rw).Value = Math.Round(dgPoles.Item("length", rw).Value - dgPoles.Item("heightag", rw).Value, 3)
                            End If
                        End If
                    Case "distance"
                        Call UpdateSegmentPoleChainage(CStr(dgPoles.Item("id", rw).Value), CSng(dgPoles.Item("distance", rw).Value))
                    Case "pole type"
                        DoStru(rw, e.ColumnIndex)
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MsgBox("Error in Cell" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A combo cell does not normally commit until the user leaves it. Committing as soon as the
    ''' pole type cell is dirty makes CellValueChanged, and so DoStru, run the moment a type is
    ''' picked.
    ''' </summary>
    Private Sub dgpoles_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgPoles.CurrentCellDirtyStateChanged
        If dgPoles.IsCurrentCellDirty Then
            If dgPoles.CurrentCell.ColumnIndex = PoleTypeCol Then
                dgPoles.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the conversion or format error the grid raised and sets Cancel on the event.
    ''' </summary>
    Private Sub dgpoles_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgPoles.DataError
        MsgBox("Data error" & vbCrLf & e.Exception.Message, vbInformation, "Poles")
        e.Cancel = True
    End Sub

    Private Sub dgpoles_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgPoles.RowEnter
        Try
            ' A new row defaults to "User Defined", which leaves its height cells editable. -1000
            ' as OldChainage marks a row with no stored distance yet.
            If dgPoles.Rows(e.RowIndex).IsNewRow Then
                dgPoles.Item("pole type", e.RowIndex).Value = "User Defined"
                OldChainage = -1000
            Else
                ' The current ID and distance are remembered on entering a row. Any failure to
                ' convert them is swallowed without a message.
                IDOldValue = CStr(dgPoles.Item("id", e.RowIndex).Value)
                OldChainage = CSng(dgPoles.Item("distance", e.RowIndex).Value)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmPoles_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Pushes any pending edit in the bound current row to the data source before the form
        ' closes.
        BindS1.EndEdit()
    End Sub

    Private Sub frmPoles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' FormLoading stays True for the whole setup sequence and is cleared only if every
            ' step succeeds.
            FormLoading = True
            Icon = ApiModel.FormIcon

            SetupSomeData()
            SetupDataStuff()

            ' The string returned here is later used as the working-set filter for the
            ' constructions combo.
            Dim pt As String = modPolesStuff.AddPoleTypeToDS()

            'pole type column stuff
            Call SetupPoleTypeCombo()

            HideColumnsInMainGrid()
            TabControl1.SelectedIndex = 0

            SetupBindings()
            SetupTooltips()
            ' These handlers are attached only after bindings and combos exist, so the setup
            ' itself does not call them.
            AddHandler BindS1.PositionChanged, AddressOf BindS1PosnChanged

            AddHandler dt_profpoles.RowChanged, AddressOf PoleRowChanged
            Call DoConstructionsCombo(pt)

            SetUpAveDiameters()

            PutPolesListIntoCombo()
            FormLoading = False
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub DoConstructionsCombo(ByVal WorkingSetFilter As String)
        Try
            ' With no constructions, the constructions grid is disabled, a notice is shown and the
            ' spacing rules button is hidden, instead of building an empty combo.
            If Not ConstrDB.Count > 0 Then
                'no constructions exist
                'so no constructions combo
                dgvConstr.Enabled = False
                Label1.Text = "There are no constructions in the database"
                btnSpacRules.Visible = False
            Else
                Call SetupConstructionsCombo(WorkingSetFilter)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SetupPoleTypeCombo()
        Try
            'now do pole type

            Dim CCDGVtxt As New DataGridViewComboBoxColumn
            ' The combo reads and writes the row's "structure" field, offering the code column of
            ' dt_stru as both stored and shown value.
            With CCDGVtxt
                .DataSource = dt_stru
                .DataPropertyName = "structure"
                .HeaderText = "Pole type"
                .ValueMember = "code"
                .DisplayMember = .ValueMember
                .Width = 180
                .Name = "pole type"
            End With
            dgPoles.Columns.Add(CCDGVtxt)

            ' PoleTypeCol is set from the column just added, so DoStru and the dirty-state handler
            ' depend on this running first.
            PoleTypeCol = CShort(dgPoles.Columns("pole type").Index)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
