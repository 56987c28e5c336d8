' Option Compare Text makes every string comparison in this file ignore case, including the Select
' Case matches on combo text and the conductor and tension checks. The code copies, splits and
' combines strain segments, and handles the pole grid's construction and span-length events. A
' segment is one row in dt_segments, plus attachment rows in dt_seg_attpt and temperature rows in
' Dt_seg_temps, all linked by the segment name (strainsect or strsection). Split calls copy first
' and then trims the pole rows of both segments. Combine merges the pole rows into the surviving
' segment and deletes the other segment. Both split and combine get the user's choice from the
' frmGrid0 dialog through frmGrid0Return, then refresh the segment dropdown and redraw the
' profile.
Option Compare Text
Imports Profile.clsPole
Imports Profile.Common_Variables
Imports Profile.modProfile
Imports Profile.modDocument
Imports System.ComponentModel
Imports System.Reflection
Partial Public Class frmSegment
    Inherits System.Windows.Forms.Form
    Implements INotifyPropertyChanged

#Region "constr"
    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so HtsSetup runs when the first grid row's useconstr is
    ''' False or DBNull and is skipped when it is True. Only row 0 is checked, and any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub _optBelow_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optBelow_4.Click, _optBelow_0.Click, _optBelow_1.Click, _optBelow_2.Click, _optBelow_3.Click
        Try
            If Not IsDBNull(dgPoles.Item("useconstr", 0).Value) AndAlso (Not dgPoles.Item("useconstr", 0).Value) OrElse IsDBNull(dgPoles.Item("useconstr", 0).Value) Then  '210312 changed to isdbnull from "".. several pl
                HtsSetup() 'ignore if useconstr already set
                clsSeg.bUserChanged = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picking the "% span length" tension mode forces the individual option on and runs its click
    ''' handler directly, because setting Checked in code does not raise Click.
    ''' </summary>
    Private Sub cmbTens_TextChanged(sender As Object, e As EventArgs) Handles cmbTens.TextChanged
        If cmbTens.Text = "% span length" Then
            radInd.Checked = True
            radInd_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmbFns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFns.SelectedIndexChanged
        'these  functions apply to even segments/pole spans.. e.g. insert/detach or split segment
        'the corresp odd segments probably involve different no of poles & conditions 
        Try
            ' After a copy the binding moves to its last row. Split and combine handle their own
            ' refresh.
            Select Case cmbFns.Text
                Case "copy segment" : CopyCurrentSeg() : BindS1.MoveLast()
                Case "split segment" : SplitSegment()
                Case "combine segments" : CombineSegments()
            End Select
        Catch ex As Exception
            MsgBox("Error in functions." & vbCrLf & ex.Message, MsgBoxStyle.Information, "Segments")
        End Try

    End Sub
    ''' <summary>
    ''' Offers only segments that share an end pole with the current one at the same attachment
    ''' height and have the same conductor and tension. The chosen segment is then merged into the
    ''' current one.
    ''' </summary>
    Private Sub CombineSegments()
        'combines segments where end of one is the start of the next & attachment ht is same & conductor & tension is the same
        Try
            '2 sets of poles...1 before & after split
            'dgPLes seems a better option .. BindS1 as it gives conductor

            'strSect is the cur seg, currseg is the combined seg
            'get end of currseg... compare with other seg ... get id of other seg

            Dim dr As DataRow = BindS1.Current.row
            Dim strSect As String = dr("strainsect")

            Dim thePoles As DataRow()
            ' The current segment's poles are sorted by chain, so the first and last rows are its
            ' two end poles. A segment with no poles fails here and the outer Catch shows the
            ' message.
            thePoles = dt_seg_attpt.Select("strsection='" & strSect.Replace("'", "''") & "'", "Chain")
            Dim idx As String = thePoles(0)("id")
            Dim ht As Single = thePoles(0)("attht")
            Dim indx As String = thePoles(thePoles.Length - 1)("id")
            Dim finaht As Single = thePoles(thePoles.Length - 1)("attht")

            ' The heights are formatted with the invariant culture so the filter expression always
            ' gets a point decimal separator. For example, if the current segment ends at pole P5
            ' with attht 12, another segment's row with id P5 and attht 12 matches. A row with id
            ' P5 and attht 11 does not.
            thePoles = dt_seg_attpt.Select("strsection<>'" & strSect.Replace("'", "''") & "' AND ((attht=" & ht.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND id='" & idx & "') " & "OR (attht=" & finaht.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND id='" & indx & "'))")

            Dim poleatts As New List(Of String)

            If thePoles.Count > 0 Then
                For Each dRow As DataRow In thePoles
                    Dim strSect_p As String = dRow("strsection")

                    ' The candidate must match the current segment's conductor and tension as
                    ' text. A segment that touches both ends of the current one is added once per
                    ' matching row, so it can appear twice in the list.
                    Dim theSeg = dt_segments.Select("strainsect='" & strSect_p.Replace("'", "''") & "'")
                    Dim conduc_run As String = theSeg(0)("conductor")
                    If conduc_run = dr("conductor") Then
                        Dim tens_run As String = theSeg(0)("tension")
                        If tens_run = dr("tension") Then
                            poleatts.Add(strSect_p)
                        End If
                    End If

                Next
            End If

            Dim frmGrid0 = New frmGrid0
            Try
            frmGrid0.Text = "Select segment to combine"
            With frmGrid0.DataGridView1
                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .Columns.Add("segs", "Segment")
                .Columns(0).Width = .Width - 3

                For i As Int16 = 0 To poleatts.Count - 1
                    .Rows.Add(poleatts(i))
                Next
            End With
            ' The dialog lists the candidate names. The picked name comes back through
            ' frmGrid0Return and is read only when the dialog is not cancelled.
            Dim res As DialogResult = frmGrid0.ShowDialog

            If Not res = System.Windows.Forms.DialogResult.Cancel Then  '180410 fix for combining when one seg
                Dim strSectDel As String = frmGrid0Return
                thePoles = dt_seg_attpt.Select("strsection='" & strSectDel.Replace("'", "''") & "'", "chain")

                '1st poles of deleted seg are attached to the end ... delete 1st pole or last pole
                Dim currterm() As DataRow = dt_seg_attpt.Select("strsection='" & strSect.Replace("'", "''") & "' AND id='" & thePoles(0)("id") & "'")
                If currterm.Count > 0 Then
                    dt_seg_attpt.Rows.Remove(currterm(0))
                Else
                    currterm = dt_seg_attpt.Select("strsection='" & strSect.Replace("'", "''") & "' AND id='" & thePoles(thePoles.Count - 1)("id") & "'")
                    dt_seg_attpt.Rows.Remove(currterm(0))
                End If

                'delete poles in strSectDel from .Net table first
                BindS1.Position = BindS1.Find("strainsect", strSectDel)
                ' The deleted segment's row is removed through the binding so the bound controls
                ' see the removal before its poles are reassigned.
                BindS1.RemoveCurrent()   '200601 was .remove 1036 

                'change strainsect of the deleted seg to that remaining seg
                For Each dRow As DataRow In dt_seg_attpt.Rows
                    If dRow("strsection") = strSectDel Then
                        dRow.BeginEdit()
                        dRow("strsection") = strSect
                        dRow.EndEdit()
                    End If
                Next

                ' Only the surviving segment's temperature rows are kept. The deleted segment's
                ' temperature rows are discarded, not merged.
                Dim Dt_seg_temps_delcurr() As DataRow = Dt_seg_temps.Select("strsection='" & strSectDel.Replace("'", "''") & "'")
                For Each dRow In Dt_seg_temps_delcurr
                    Dt_seg_temps.Rows.Remove(dRow)
                Next
                ' RemoveCurrent moved the position, so the surviving segment is selected again. Mono
                ' raises no PositionChanged when RemoveCurrent leaves the last row, hence the call.
                BindS1.Position = BindS1.Find("strainsect", strSect)
                BindS1_PositionChanged(Nothing, Nothing)

                PopulateSegDropdown()
                TheProfForm.DrawPic(Nothing, "")

            End If '180410 fix
            Finally
            ' The Finally block disposes the dialog whether it was cancelled, completed or failed.
            frmGrid0.Dispose()
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Combine segments")
        End Try
    End Sub
    ''' <summary>
    ''' Clones the current segment row and all its attachment and temperature rows under a new,
    ''' unused name. Returns that name, or Nothing when any step throws.
    ''' </summary>
    Private Function CopyCurrentSeg() As String
        'this copies the current seg
        Try
            Dim drcurr As DataRow
            Dim dr As DataRow

            drcurr = (BindS1.Current.row)
            dr = dt_segments.NewRow

            ' The clone is renamed before Rows.Add, so the table never holds two segment rows with
            ' the same name.
            dr.ItemArray = drcurr.ItemArray.Clone  '(3)

            _optBelow_4.Checked = True
            'get a new segment name
            Dim str As String = dr("strainsect")
            Dim str_new As String = GetaNewSegmentName(str)
            ' Names are tried until one is unused. For "A", if "A_copy1" exists the loop moves on
            ' to "A_copy2", and so on.
            Do While dt_segments.Select("strainsect='" & str_new.Replace("'", "''") & "'").Length > 0
                str_new = GetaNewSegmentName(str_new)
            Loop

            dr("strainsect") = str_new
            dt_segments.Rows.Add(dr)

            'add poles details
            Dim drss() As DataRow = dt_seg_attpt.Select("strsection='" & str.Replace("'", "''") & "'")
            ' Each attachment row is cloned item by item and given the new segment name. The
            ' source rows are left unchanged.
            For Each drs As DataRow In drss
                dr = dt_seg_attpt.NewRow
                dr.ItemArray = drs.ItemArray.Clone  '(10)

                dr.BeginEdit()
                dr("strsection") = str_new
                dr.EndEdit()
                dt_seg_attpt.Rows.Add(dr)

            Next
            'temps
            drss = Dt_seg_temps.Select("strsection='" & str.Replace("'", "''") & "'")
            ' Temperature rows are cloned the same way, so the copy starts with the full
            ' temperature set of the original.
            For Each drs As DataRow In drss
                dr = Dt_seg_temps.NewRow
                dr.ItemArray = drs.ItemArray.Clone  '(14)

                dr.BeginEdit()
                dr("strsection") = str_new
                dr.EndEdit()
                Dt_seg_temps.Rows.Add(dr)

            Next
            ' On any error the Catch exits with Nothing, and the split caller then stops before
            ' deleting any poles.
            Return str_new
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "CopySeg")
            Exit Function
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' Derives the next copy name. "Main" gives "Main_copy1", and "Main_copy1" splits into "Main"
    ''' and "1", giving "Main_copy2". If the text after "_copy" is not a number, "_copy2" is
    ''' appended, so "Main_copyX" gives "Main_copyX_copy2".
    ''' </summary>
    Private Function GetaNewSegmentName(ByVal sSeg As String) As String
        Try
            If sSeg.Contains("_copy") Then
                Dim astr = Split(sSeg, "_copy")
                ' Only the text between the first and second "_copy" is parsed, so "A_copy1_copy3"
                ' gives "A_copy2".
                Dim part0 As String = astr(0), part1 = astr(1).Replace("_copy", "")
                Dim n As Int16
                If Int16.TryParse(part1, n) Then
                    ' The counter is Int16, so incrementing 32767 throws. The Catch shows the
                    ' message and the function returns Nothing.
                    n = n + 1
                    Return (part0 & "_copy" & n.ToString)
                Else : Return sSeg & "_copy2"
                End If
            Else : Return sSeg & "_copy1"
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
            Exit Function
        End Try
        Exit Function
    End Function
    ''' <summary>
    ''' The user picks an interior pole. The current segment keeps its poles up to and including
    ''' that pole, and the copy keeps the poles from that pole onward, so the split pole belongs to
    ''' both segments.
    ''' </summary>
    Private Sub SplitSegment()
        'this splits the current seg.. copies the current seg & retains the bottom section
        Dim strdeleteBelow As String = "", strSectCurr As String
        Try
            Dim dr As DataRow
            dr = (BindS1.Current.row)
            strSectCurr = dr("strainsect")
            Dim thePoles As DataRow()
            thePoles = dt_seg_attpt.Select("strsection='" & strSectCurr.Replace("'", "''") & "'", "chain")
            Dim poleIds(thePoles.Count - 1) As String
            Dim i, j As Int16
            For i = 0 To thePoles.Count - 1
                poleIds(i) = thePoles(i)("id")
            Next

            Dim frmGrid0 = New frmGrid0

            With frmGrid0.DataGridView1
                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .Columns.Add("id", "Pole ID")
                .Columns(0).Width = .Width - 3

                ' Only interior poles are offered, so neither part can be a single pole. Poles P1
                ' to P5 list P2, P3 and P4, and a segment with fewer than three poles gives an
                ' empty list.
                For i = 1 To poleIds.Length - 2  'changed from -1-1 210412
                    .Rows.Add(poleIds(i))
                Next
            End With
            Dim res As DialogResult = frmGrid0.ShowDialog
            If res = System.Windows.Forms.DialogResult.Cancel Then
                'just return if cancel was pressed
            Else
                Dim strsectCopy As String
                strdeleteBelow = frmGrid0Return
                strsectCopy = CopyCurrentSeg()
                ' If the copy failed, the method returns before any pole is deleted, so the
                ' original segment stays whole.
                If strsectCopy Is Nothing Then frmGrid0.Dispose() : Exit Sub
                'delete the poles below .. for both segments
                thePoles = dt_seg_attpt.Select("strsection='" & strSectCurr.Replace("'", "''") & "'", "chain")
                For i = 0 To thePoles.Count - 1
                    If thePoles(i)("id") = strdeleteBelow Then
                        ' Rows after the chosen pole are deleted from the end backwards. For P1 to
                        ' P5 split at P3, P5 and P4 go from the current segment.
                        For j = thePoles.Count - 1 To i + 1 Step -1
                            thePoles(j).Delete()
                        Next
                        Exit For
                    End If
                Next
                'other segment
                thePoles = dt_seg_attpt.Select("strsection='" & strsectCopy.Replace("'", "''") & "'", "chain")
                For i = 0 To thePoles.Count - 1
                    If thePoles(i)("id") = strdeleteBelow Then
                        ' In the copy, the rows before the chosen pole are deleted, so for the
                        ' same example P1 and P2 go and P3 to P5 remain.
                        For j = i - 1 To 0 Step -1
                            thePoles(j).Delete()        '110712 fixed
                        Next
                        Exit For
                    End If
                Next

                TheProfForm.DrawPic(Nothing, "")
                Me.Focus()
                PopulateSegDropdown()
            End If


            frmGrid0.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Split segment")
            Exit Sub
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' The edit mode follows the column under the mouse. The "construct" cell opens its editor as
    ''' soon as it is entered, while other cells need a keystroke or F2.
    ''' </summary>
    Private Sub dgPoles_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgPoles.CellMouseMove
        'this set the edit type depending on the col header
        Try
            If e.ColumnIndex < 0 Then Exit Sub
            System.Diagnostics.Debug.Print("col index {0}", e.ColumnIndex)
            Dim strField As String = dgPoles.Columns(e.ColumnIndex).Name
            Select Case strField
                Case "construct" : dgPoles.EditMode = DataGridViewEditMode.EditOnEnter
                Case Else : dgPoles.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "cellmousemove")
        End Try
    End Sub
    ''' <summary>
    ''' The handler reacts by column. Switching construction use on or off, choosing a construction,
    ''' and changing a span's include flag are each handled separately.
    ''' </summary>
    Private Sub dgPoles_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgPoles.CellValueChanged
        'accounts for attht changes if a construction is being used
        'the actual possibility of switching a seg from 1 construction to another has been eliminated in the form loading
        'this allows any changes to attht in the passed in seg to automatically be updated by SegmentAttptChanged to the construction table

        Try
            Dim Irw, Icol As Int16

            Irw = e.RowIndex
            Icol = e.ColumnIndex
            If Irw < 0 Then Exit Sub

            Select Case Icol
                Case dgPoles.Columns("useconstr").Index
                    Dim strconstr As String
                    ' The attachment height is copied from the construction row whose descr
                    ' matches, and that construction is tagged with this segment's name. If no
                    ' construction matches, roConstr(0) throws and the message is shown.
                    If (Not IsDBNull(dgPoles.Item("useconstr", Irw).Value)) AndAlso (dgPoles.Item("useconstr", Irw).Value) AndAlso (Not IsDBNull(dgPoles.Item("constr", Irw).Value)) Then
                        'calculate ht if useconstr is true & constr is somthing

                        'change constr ht  
                        'note that use of AddSpan method on construct table caused problems.. changes ids of all other rows
                        'hence add row directly
                        strconstr = dgPoles.Item("constr", Irw).Value
                        Dim roConstr() As DataRow = dt_constr.Select("descr='" & strconstr & "'")
                        Dim d As Single = roConstr(0)("attht")
                        dgPoles.Item("attht", Irw).Value = d
                        roConstr(0)("segment") = txtStrSect.Text

                        dgPoles.EndEdit()
                    End If

                    ' Construction use is all or nothing. Turning it on needs a construction on
                    ' every row, after which every row is set on and manual height editing is
                    ' locked. Turning it off clears every row and unlocks height editing. Each
                    ' value set in these loops raises this event again for that row.
                    If (Not IsDBNull(dgPoles.Item("useconstr", Irw).Value)) AndAlso (dgPoles.Item("useconstr", Irw).Value) Then
                        'when turning back to useconstr being true.. useconstr on all becomes true
                        For i As Int16 = 0 To dgPoles.Rows.Count - 1
                            If (dgPoles.Item("constr", i).Value & "").ToString.Length = 0 Then
                                MsgBox("Please select constructions before continuing", MsgBoxStyle.Information, "Constructions")
                                Exit Sub
                            End If
                        Next
                        For i As Int16 = 0 To dgPoles.Rows.Count - 1
                            dgPoles.Item("useconstr", i).Value = True
                        Next
                        chkUseConstr.Checked = True
                        btnConstr.Enabled = True
                        txtNumConds.Enabled = False
                        dgPoles.Columns("attht").ReadOnly = True
                        frmAttachDetail.Enabled = False
                        For Each ctrl As Control In frmAttachDetail.Controls
                            ctrl.Enabled = False    'just ensuring
                        Next

                    Else
                        For i As Int16 = 0 To dgPoles.Rows.Count - 1
                            dgPoles.Item("useconstr", i).Value = False
                        Next
                        chkUseConstr.Checked = False
                        btnConstr.Enabled = False
                        txtNumConds.Enabled = True
                        dgPoles.Columns("attht").ReadOnly = False
                        frmAttachDetail.Enabled = True
                        For Each ctrl As Control In frmAttachDetail.Controls
                            ctrl.Enabled = True    'just ensuring
                        Next

                    End If

                    'renumbering .. done in useconstraint event
                    dgPoles.EndEdit()


                ' Choosing a construction refreshes the height from the construction table. The
                ' segment tag is first cleared from any construction already tagged for this pole
                ' and segment, and only then set on the chosen one, so the chosen one ends up
                ' tagged even if it was among those cleared.
                Case dgPoles.Columns("construct").Index
                    If (Not IsDBNull(dgPoles.Item("useconstr", Irw).Value)) AndAlso (dgPoles.Item("useconstr", Irw).Value) _
                        AndAlso (Not IsDBNull(dgPoles.Item("constr", Irw).Value)) Then

                        'change constr ht 
                        Dim strconstr As String = dgPoles.Item("constr", Irw).Value
                        Dim roConstr() As DataRow = dt_constr.Select("descr='" & strconstr & "'")
                        Dim d As Single = roConstr(0)("attht")
                        dgPoles.Item("attht", Irw).Value = d
                        dgPoles.EndEdit()
                        Dim roConstrSeg() As DataRow = dt_constr.Select("pole='" & dgPoles.Item("id", Irw).Value _
                            & "' AND " & "segment='" & txtStrSect.Text & "'")
                        If roConstrSeg.Count > 0 Then
                            For Each dr In roConstrSeg
                                dr.BeginEdit()
                                dr("segment") = ""
                                dr.EndEdit()
                            Next

                        End If
                        roConstr(0).BeginEdit()
                        roConstr(0)("segment") = txtStrSect.Text
                        roConstr(0).EndEdit()


                    End If

                ' The mean span shown in the MES radio label is recalculated from the grid's data
                ' source, only while that option is selected.
                Case dgPoles.Columns("include").Index
                    'recalculate MES
                    '180610 segment to change name of MES radio button
                    If radMES.Checked Then
                        radMES.Text = "Span lengths (" & clsSeg.GetnewMES(dgPoles.DataSource).ToString & ")"
                    End If

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    Private Sub dgPoles_ColumnAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgPoles.ColumnAdded
        Try
            ' Sorting is disabled so the grid rows stay in the order given by the data source.
            e.Column.SortMode = DataGridViewColumnSortMode.NotSortable  'disable spl sorting method

            Select Case e.Column.DataPropertyName
                ' The id and chain columns are read-only because the pole id is used as a key in
                ' the table filters.
                Case "id", "chain" : e.Column.ReadOnly = True
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Committing as soon as a cell becomes dirty makes checkbox and combo changes raise
    ''' CellValueChanged at once, instead of when the cell loses focus.
    ''' </summary>
    Private Sub dgPoles_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPoles.CurrentCellDirtyStateChanged
        If dgPoles.IsCurrentCellDirty Then
            dgPoles.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Grid data errors are shown in a message box with the handler's name.
    ''' </summary>
    Private Sub dgPoles_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgPoles.DataError
        MsgBox(e.Exception.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
    End Sub

    ''' <summary>
    ''' Opens the construction attachment form modally for the current segment name.
    ''' </summary>
    Private Sub btnConstr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConstr.Click
        Try
            Dim oFrmShConstr As New frmConAtt
            With oFrmShConstr
                .Strsect = txtStrSect.Text
            End With
            oFrmShConstr.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Constr show")
        End Try
    End Sub

    ''' <summary>
    ''' The MES form runs modally. Its MES value is copied into the specified-MES box however the
    ''' form was closed.
    ''' </summary>
    Private Sub btnCalcMES_Click(sender As Object, e As EventArgs) Handles btnCalcMES.Click
        Try
            '050618 added.. user via form can calc average MES of the seg
            Dim f As New LoadMESform.frmMESfromSag
            f.ShowDialog()  'done directly.. modal
            txtSpecMES.Text = f.MES.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
