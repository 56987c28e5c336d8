' Backs a WPF window for editing line segments held in shared tables: segments, their temperature
' rows, their attachment points and the profile poles. Window_Loaded makes the default view of
' dt_segments the window's DataContext and the item source of cmbSegIDs, so choosing a segment
' moves the bound fields to that row. When txtStrSect changes without focus, the temperature and
' attachment-point views are filtered to that segment and to the chainage range between the start
' and finish poles. Three radio buttons and two text boxes are kept in step with txtMEStype;
' handlers are detached while one control writes another so they do not trigger each other in a
' loop. The default attachment-height options write the shared DefAttHt tuple and DefAttHt2, and
' three buttons apply GetNewAttHt to every visible attachment point.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports PnWModel
Imports ProfileFunctions
Imports ProfileFunctions.modSegmentStuff
Imports ProfileFunctions.modCommonStuff
Imports ProfileFunctions.PoleStuffMore
Imports Structures.modStructures
Imports Structures
Imports APICommon

Public Class segmentsWPF

    ''' <summary>
    ''' View of dt_segments used as the window's DataContext and as the list that the navigation
    ''' buttons index into.
    ''' </summary>
    Dim dv_dt_segments As New DataView
    ''' <summary>
    ''' View of Dt_seg_temps shown in dgTemps, filtered to the current segment id.
    ''' </summary>
    Dim dv_dt_temps As New DataView
    ''' <summary>
    ''' Id captured before an edit begins, so UpdateTablesWithNewSegID can still find the rows that
    ''' carry the old id.
    ''' </summary>
    Dim SegmentID_old As String

    ''' <summary>
    ''' Start-pole candidates: only poles before the last pole's chainage, so a chosen start always
    ''' leaves at least one pole after it.
    ''' </summary>
    Dim dv_First As New DataView
    ''' <summary>
    ''' Finish-pole candidates; SelectStartPole narrows this view to poles beyond the chosen start.
    ''' </summary>
    Dim dv_LastPole As New DataView
    ''' <summary>
    ''' Attachment points shown in dgPoles, filtered to the segment and its start-finish range; the
    ''' height buttons iterate this view.
    ''' </summary>
    Dim dv_attPts As New DataView
    Dim drLeftPole As DataRow
    ''' <summary>
    ''' Unit label, either "kN" or "lbs", set by SetDefaultsUp from the model's metric flag.
    ''' </summary>
    Dim knlb As String

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        Try
            ' The DataContext is set before FillCombos, because FillCombos hands that same
            ' DataContext to cmbSegIDs as its items.
            dv_dt_segments = dt_segments.DefaultView
            DataContext = dv_dt_segments
            FillCombos()
            SetupHandlers()
            dv_dt_temps = Dt_seg_temps.DefaultView
            dgTemps.DataContext = dv_dt_temps

            Dim acc = New clsConductorAutoComplete(apiModel)
            txtConductor.ItemsSource = acc.DV


            dv_attPts = dt_seg_attpt.DefaultView
            dgPoles.DataContext = dv_attPts
            ' Sorting by chain puts the segment's end points first and last in the grid, which
            ' DgPoles_RowEditEnding relies on.
            dv_attPts.Sort = "chain"
            SetupHtsDefaults()
            ' SetDefaultsUp ends by resetting the MES controls to the span-lengths code, -2.
            SetDefaultsUp()

            ' With no segments, the editing panels stay disabled until BtnAddNew_Click unlocks
            ' them.
            If dv_dt_segments.Count > 0 Then
                MoveToFirstSegment()
            Else
                LockTheForm()
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Disables the editing panels and the pole grid; UnlockTheForm reverses this.
    ''' </summary>
    Private Sub LockTheForm()
        stack1.IsEnabled = False
        stack1.IsEnabled = False
        stack5.IsEnabled = False
        dgPoles.IsEnabled = False
    End Sub

    Private Sub UnlockTheForm()
        stack1.IsEnabled = True
        stack1.IsEnabled = True
        stack5.IsEnabled = True
        dgPoles.IsEnabled = True
    End Sub


    ''' <summary>
    ''' Hides the voltage filter when dt_constr has no rows; otherwise fills cmbVoltage with "All"
    ''' followed by each voltage found in the constructions table.
    ''' </summary>
    Private Sub SetupForConstructions()

        Try

            If dt_constr.Rows.Count <= 0 Then
                lblVoltage.Visibility = Visibility.Hidden
                cmbVoltage.Visibility = Visibility.Hidden
            Else

                Dim dv = New DataView
                Dim dt = New DataTable

                dv.Table = clspnwmodel.Constructions_table
                ' Passing True to ToTable keeps distinct values only, so each nomvoltLL appears
                ' once in the combo.
                dt = dv.ToTable(True, "nomvoltLL")

                cmbVoltage.Items.Add("All")
                For Each dr As DataRow In dt.Rows
                    cmbVoltage.Items.Add(dr.Item("nomvoltLL"))
                Next
                cmbVoltage.SelectedIndex = 0


            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub SetupHtsDefaults()

        Try

            ' Each default comes from the model options, with a fallback value when unset.
            txtOpt0.Text = CStr(clspnwmodel.GetPnWOpt("profiler", "defbelowtip", 0.15F))
            txtOpt3.Text = txtOpt0.Text
            txtOpt1.Text = CStr(clspnwmodel.GetPnWOpt("profiler", "defcctspacing", 2.0F))
            ' The nominal height is 60% of the default pole length, rounded to one decimal; for
            ' example, 6.5 gives Round(3.9, 1) = 3.9.
            txtOpt2.Text = CStr(Math.Round(clspnwmodel.GetPnWOpt("poles", "defaultpolelen", 6.5F) * 0.6, 1))
            ' Setting IsChecked from code does not raise Click, so Rad0_Click is called directly
            ' to seed DefAttHt as (1, txtOpt0).
            rad0.IsChecked = True
            Rad0_Click(Nothing, Nothing)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub SetDefaultsUp()
        'Set the defaults as:
        'span MES, but MES not 0
        If clspnwmodel.Metric Then
            grpDefs.Header = "Attachment Details - DEFAULT (m)"
            knlb = "kN"
        Else
            grpDefs.Header = "Attachment Details - DEFAULT (ft)"
            knlb = "lbs"
        End If

        RadSpanLengths_Click(Nothing, Nothing)

    End Sub


    Private Sub SetupHandlers()

        Try

            ' Attached in code, so the RemoveHandler/AddHandler pairs in the MES methods can
            ' suspend it.
            AddHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged
            MEShandlersAdd()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub FillCombos()

        Try

            'Fill the combo boxe with items from the data context
            cmbSegIDs.ItemsSource = DataContext

            'build list of poles for start
            dv_First.Table = dt_profpoles
            dv_First.Sort = "distance"
            ' Invariant culture keeps a point as the decimal separator in the filter expression;
            ' 123.5 stays "123.5" and does not become "123,5".
            dv_First.RowFilter = "distance<" & ProfileFunctions.PoleStuffMore.ChainageOfLastPole().ToString(System.Globalization.CultureInfo.InvariantCulture)
            dv_LastPole.Table = dt_profpoles
            dv_LastPole.Sort = "distance"
            cmbStartPole.ItemsSource = dv_First
            cmbFinishPole.ItemsSource = dv_LastPole
            cmbStartPole.SelectedIndex = 0
            cmbFinishPole.SelectedIndex = 0

            ' Tension types are copied into a new list before being bound to the combo.
            Dim dummyval = clsTensionObject.TensionTypes
            Dim listtypes As New List(Of String)
            listtypes.AddRange(dummyval)

            cmbTensionType.ItemsSource = listtypes


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub TxtStrSect_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)

        ' Records the id when the pointer enters the box, before any typing, so LostFocus can tell
        ' whether it changed.
        SegmentID_old = txtStrSect.Text

    End Sub


    Private Sub TxtStrSect_LostFocus(sender As Object, e As RoutedEventArgs)

        ' CleanInput returns different text when invalid characters are present; focus goes back
        ' to the box and SegmentID_old keeps its value.
        If txtStrSect.Text <> Structures.modFunctions.CleanInput(txtStrSect.Text) Then
            MsgBox("Replace invalid characters in Segment ID", MsgBoxStyle.Information, "Pole ID")
            txtStrSect.Focus()
        Else
            ' The rename is applied only on a real change, and the new id then becomes the
            ' baseline for the next edit.
            If txtStrSect.Text <> SegmentID_old Then
                UpdateTablesWithNewSegID(SegmentID_old, txtStrSect.Text)
                SegmentID_old = txtStrSect.Text
            End If
        End If

    End Sub


    ''' <summary>
    ''' Runs when the segment id changes by navigation rather than typing: it reselects the end
    ''' poles, then filters temperatures and attachment points to the new segment.
    ''' </summary>
    Private Sub UpdateFormForNextSelectedSegment()

        Try

            FilterPoleCombos()
            dv_dt_temps.RowFilter = "strsection='" & txtStrSect.Text & "'"
            ' The chain bounds come from the start and finish poles' chainages, so the grid shows
            ' only points inside that span.
            dv_attPts.RowFilter = "strsection='" & txtStrSect.Text &
                                  "' AND chain>=" & GetPoleCh(cmbStartPole.Text).ToString &
                                  " AND chain<=" & GetPoleCh(cmbFinishPole.Text).ToString

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub FilterPoleCombos()

        Try
            ' An empty id means there is no segment to match, so the pole combos are left as they
            ' are.
            If txtStrSect.Text <> "" Then

                Dim dv_seg_atts As New DataView
                dv_seg_atts.Table = dt_seg_attpt
                UpdatePoleChainages1()
                dv_seg_atts.Sort = "chain"
                dv_seg_atts.RowFilter = "strsection='" & txtStrSect.Text & "'"
                ' The lowest and highest chain points supply the end-pole ids; with points at
                ' chain 0, 80 and 160, start is the chain-0 id and finish the chain-160 id. A
                ' segment with no points makes dv_seg_atts(0) throw, which the catch reports.
                cmbStartPole.Text = CStr(dv_seg_atts(0).Row.Item("id"))
                cmbFinishPole.Text = CStr(dv_seg_atts(dv_seg_atts.Count - 1).Row.Item("id"))


                ' Setting Text does not raise DropDownClosed, so both handlers are called
                ' directly; start runs first because it narrows the finish candidates.
                CmbStartPole_DropDownClosed(Nothing, Nothing)
                CmbFinishPole_DropDownClosed(Nothing, Nothing)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub RadSpanLengths_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' The TxtMEStype handler is detached so writing -2 does not loop back into the radio
            ' logic. Clearing txtMESSpecified copies an empty string into txtMEStype first, which
            ' the next line then overwrites with -2.
            RemoveHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged
            txtMESSpecified.Text = ""
            txtMEStype.Text = "-2"
            AddHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub RadSpecified_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Selecting the specified option adopts whatever is already typed in txtMESSpecified
            ' as the value.
            RemoveHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged
            txtMEStype.Text = txtMESSpecified.Text
            AddHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub RadIndependent_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Same pattern as RadSpanLengths_Click, but it writes the independent code, -1.
            RemoveHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged
            txtMESSpecified.Text = ""
            txtMEStype.Text = "-1"
            AddHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub TxtMESSpecified_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try

            ' Mirrors typing in the specified box into txtMEStype without re-running the radio
            ' selection.
            RemoveHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged
            txtMEStype.Text = txtMESSpecified.Text
            AddHandler txtMEStype.TextChanged, AddressOf TxtMEStype_TextChanged

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub Window_Closed(sender As Object, e As EventArgs)

    End Sub


    Private Sub CmbStartPole_DropDownClosed(sender As Object, e As EventArgs)

        'cleaned 20-3-2021

        SelectStartPole()
        ' The filter is rebuilt after SelectStartPole so the grid reflects the new lower chain
        ' bound.
        dv_attPts.RowFilter = "strsection='" & txtStrSect.Text & "'" &
                                  " AND chain>=" & GetPoleCh(cmbStartPole.Text).ToString &
                                  " AND chain<=" & GetPoleCh(cmbFinishPole.Text).ToString

    End Sub


    Private Sub SelectStartPole()
        'cleaned 20-3-2021

        Try
            Debug.Print("at start pole")
            Dim StartPole As String = cmbStartPole.Text
            Dim StartPoleChainage As Single = GetPoleCh(StartPole)
            ' Finish candidates must lie beyond the start; a start at chainage 50 gives the filter
            ' "distance>50".
            dv_LastPole.RowFilter = "distance>" & StartPoleChainage.ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' Points of this segment lying before the new start pole are adjusted before the grid
            ' is refiltered.
            FixAttPtsBeforeLeftPole(txtStrSect.Text, StartPole)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub CmbFinishPole_DropDownClosed(sender As Object, e As EventArgs)

        'cleaned 20-3-2021

        Try

            ' Points after the new finish pole are adjusted first, so the refiltered grid shows
            ' their updated state.
            AdjustAttPtsAfterLast(txtStrSect.Text, cmbFinishPole.Text)
            dv_attPts.RowFilter = "strsection='" & txtStrSect.Text & "'" &
                                        " AND chain>=" & GetPoleCh(cmbStartPole.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) &
                                        " AND chain<=" & GetPoleCh(cmbFinishPole.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Works in the reverse direction from the radio handlers: the value in txtMEStype decides
    ''' which radio is checked and what the specified box shows.
    ''' </summary>
    Private Sub TxtMEStype_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try

            MEShandlersRemove()
            RemoveHandler txtMESSpecified.TextChanged, AddressOf TxtMESSpecified_TextChanged

            Dim mes As Single
            ' Empty text counts as 0 and falls into Case Else. For example, "-2" checks span
            ' lengths, "-1" checks independent, and "12.5" checks specified and copies 12.5.
            ' Non-numeric text makes CSng throw, which the catch reports.
            mes = CSng(IIf(txtMEStype.Text = "", 0, txtMEStype.Text))
            Select Case mes
                Case -2
                    radSpanLengths.IsChecked = True
                    txtMESSpecified.Text = ""
                Case -1
                    radIndependent.IsChecked = True
                    txtMESSpecified.Text = ""
                Case Else
                    radSpecified.IsChecked = True
                    txtMESSpecified.Text = txtMEStype.Text
            End Select

            MEShandlersAdd()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
            ' In Finally, so the specified-box handler is reattached even when the conversion
            ' fails.
            AddHandler txtMESSpecified.TextChanged, AddressOf TxtMESSpecified_TextChanged
        End Try

    End Sub


    ''' <summary>
    ''' Attaches the three MES radio click handlers; MEShandlersRemove is its counterpart.
    ''' </summary>
    Private Sub MEShandlersAdd()

        AddHandler radIndependent.Click, AddressOf RadIndependent_Click
        AddHandler radSpanLengths.Click, AddressOf RadSpanLengths_Click
        AddHandler radSpecified.Click, AddressOf RadSpecified_Click
    End Sub


    Private Sub MEShandlersRemove()

        RemoveHandler radIndependent.Click, AddressOf RadIndependent_Click
        RemoveHandler radSpanLengths.Click, AddressOf RadSpanLengths_Click
        RemoveHandler radSpecified.Click, AddressOf RadSpecified_Click
    End Sub


    Private Sub BtnDelete_Click(sender As Object, e As RoutedEventArgs)

        Try

            Dim ans As MsgBoxResult
            ' Only Yes deletes; No and Cancel leave the segment in place.
            ans = MsgBox("Are you sure you want to delete this segment?", MsgBoxStyle.YesNoCancel,
                         "Delete segment")
            If ans = MsgBoxResult.Yes Then
                ' SelectedItem is a DataRowView, so Row gives the underlying segment row.
                modSegmentStuff.RemoveSegment(cmbSegIDs.SelectedItem.Row)
            End If
            ' Deleting the last segment leaves nothing to edit, so the form is locked.
            If dv_dt_segments.Count = 0 Then
                LockTheForm()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub txtCode_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Try
            ' Opens the conductor picker and writes its selected code into txtConductor, whatever
            ' that code is.
            Dim f As New ModelForms.SelectConductor(apiModel) : f.ShowDialog() : txtConductor.Text = f.SelectedConductorCode

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub DgPoles_RowEditEnding(sender As Object, e As DataGridRowEditEndingEventArgs)

        Try

            ' Because the view is sorted by chain, the first and last rows are the segment's end
            ' points, and they are always forced back to include = True.
            If sender.selectedindex = 0 Or sender.selectedindex = dv_attPts.Count - 1 Then
                e.Row.Item("include") = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub Rad0_Click(sender As Object, e As RoutedEventArgs)
        ' The first tuple element is the option code (1, 2 or 3, matching the codes the height
        ' buttons pass to GetNewAttHt), and the second is the height value.
        DefAttHt = (1, CSng(txtOpt0.Text))
    End Sub


    Private Sub Rad1_Click(sender As Object, e As RoutedEventArgs)
        DefAttHt = (2, CSng(txtOpt1.Text))
        ' Option 2 takes a second value, stored separately in DefAttHt2.
        DefAttHt2 = CSng(txtOpt3.Text)
    End Sub


    Private Sub Rad2_Click(sender As Object, e As RoutedEventArgs)
        DefAttHt = (3, CSng(txtOpt2.Text))
    End Sub


    Private Sub Rad3_Click(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Sub Rad4_Click(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Sub TxtOpt0_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Typing in an option box stores the value with code 0. CSng throws on empty or
        ' non-numeric text, and there is no Try here.
        DefAttHt = (0, CSng(txtOpt0.Text))
    End Sub


    Private Sub TxtOpt1_TextChanged(sender As Object, e As TextChangedEventArgs)
        DefAttHt = (0, CSng(txtOpt1.Text))
    End Sub


    Private Sub TxtOpt3_TextChanged(sender As Object, e As TextChangedEventArgs)
        DefAttHt2 = CSng(txtOpt3.Text)
    End Sub


    Private Sub TxtOpt2_TextChanged(sender As Object, e As TextChangedEventArgs)
        DefAttHt = (0, CSng(txtOpt2.Text))
    End Sub


    Private Sub BtnAddNew_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Unlocks first, so the new segment's fields are editable once it is selected.
            UnlockTheForm()
            Dim newID = SegmentAddNew()

            'if form is locked then we cant change selected segment
            If Not IsNothing(newID) Then
                MoveToLastSegment()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub TxtStrSect_TextChanged(sender As Object, e As TextChangedEventArgs)

        ' While the user types in the box, nothing is refiltered. Changes from navigation or
        ' BtnChangeID_Click refilter at once.
        If Not txtStrSect.IsFocused Then
            UpdateFormForNextSelectedSegment()
        End If

        ' The shared current-segment id is updated on every change, whether or not the box has
        ' focus.
        CurrentSegmentID = txtStrSect.Text

    End Sub


    Private Sub BtnBelowTip_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Recomputes attht for every attachment point now visible, using option code 1 and the
            ' txtOpt0 value.
            For i As Short = 0 To dv_attPts.Count - 1
                Dim dr As DataRow

                dr = dv_attPts.Item(i).Row
                dr.Item("attht") = GetNewAttHt(CStr(dr.Item("id")), (1, txtOpt0.ToSingle, Nothing))
            Next


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnBelowCCT_Click(sender As Object, e As RoutedEventArgs)

        Try

            For i As Short = 0 To dv_attPts.Count - 1
                Dim dr As DataRow

                dr = dv_attPts.Item(i).Row
                ' Option 2 passes two values: txtOpt1 and txtOpt3.
                dr.Item("attht") = GetNewAttHt(CStr(dr.Item("id")), (2, txtOpt1.ToSingle, txtOpt3.ToSingle))
            Next


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnNomHt_Click(sender As Object, e As RoutedEventArgs)

        Try

            For i As Short = 0 To dv_attPts.Count - 1
                Dim dr As DataRow

                dr = dv_attPts.Item(i).Row
                ' Option 3 uses the nominal height from txtOpt2.
                dr.Item("attht") = GetNewAttHt(CStr(dr.Item("id")), (3, txtOpt2.ToSingle, Nothing))
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnNext_Click(sender As Object, e As RoutedEventArgs)

        Try

            Dim drv As DataRowView = CType(cmbSegIDs.SelectedItem, DataRowView)

            Dim ix As Short
            ' Linear search for the selected row; if nothing matches, ix ends equal to Count.
            For ix = 0 To dv_dt_segments.Count - 1
                If dv_dt_segments.Item(ix).Equals(drv) Then
                    Exit For
                End If
            Next

            ' On the last segment, or with no match (ix = Count), the selection stays where it is.
            If ix < dv_dt_segments.Count - 1 Then
                cmbSegIDs.SelectedItem = dv_dt_segments.Item(ix + 1)
            Else
                'At last structure so do nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnPrevious_Click(sender As Object, e As RoutedEventArgs)

        Try

            Dim drv As DataRowView = CType(cmbSegIDs.SelectedItem, DataRowView)

            Dim ix As Short
            For ix = 0 To dv_dt_segments.Count - 1
                If dv_dt_segments.Item(ix).Equals(drv) Then
                    Exit For
                End If
            Next

            ' With no match, ix equals Count, which is greater than 0, so the last segment gets
            ' selected.
            If ix > 0 Then
                cmbSegIDs.SelectedItem = dv_dt_segments.Item(ix - 1)
            Else
                'at first structure so do nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnToStart_Click(sender As Object, e As RoutedEventArgs)

        Try

            MoveToFirstSegment()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnToEnd_Click_1(sender As Object, e As RoutedEventArgs)

        Try

            MoveToLastSegment()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub MoveToLastSegment()

        Try

            ' Selects the last segment only if one exists; used after adding or copying a segment.
            If dv_dt_segments.Count > 0 Then cmbSegIDs.SelectedItem = dv_dt_segments.Item(dv_dt_segments.Count - 1)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub MoveToFirstSegment()

        Try

            If dv_dt_segments.Count > 0 Then cmbSegIDs.SelectedItem = dv_dt_segments.Item(0)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnCalcMES_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim calcform As New MEScalc.MEScalc
            calcform.ShowDialog()
            ' Only a positive result is taken. Writing it into txtMESSpecified passes it on to
            ' txtMEStype through TxtMESSpecified_TextChanged.
            If calcform.MES > 0 Then
                txtMESSpecified.Text = CStr(calcform.MES)
            End If
            calcform = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub CmbFns_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try

            If dv_dt_segments.Count > 0 Then
                ' Dispatches on the text of the chosen ComboBoxItem; other items do nothing.
                Select Case cmbFns.SelectedItem.Content
                    Case "Copy Segment"
                        modSegmentStuff.CopyCurrentSeg(CType(cmbSegIDs.SelectedItem, DataRowView))
                        MoveToLastSegment()
                    Case "Split Segment"
                        modSegmentStuff.SplitSegment(CType(cmbSegIDs.SelectedItem, DataRowView))
                    Case "Combine Segments"
                        ' Combining needs at least two segments.
                        If dv_dt_segments.Count > 1 Then
                            modSegmentStuff.CombineSegments(CType(cmbSegIDs.SelectedItem, DataRowView))
                        End If
                End Select
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    Private Sub BtnChangeID_Click(sender As Object, e As RoutedEventArgs)

        Try

            SegmentID_old = txtStrSect.Text

            Const msg = "Enter new ID"
            Const mytitle = "Change Segment ID"

            ' The reply is trimmed. Cancel in InputBox returns an empty string, which the Length
            ' check below ignores.
            Dim myResponse = InputBox(msg, mytitle, SegmentID_old).Trim
            If myResponse <> Structures.modFunctions.CleanInput(myResponse) Then
                MsgBox("Replace invalid characters in Segment ID", MsgBoxStyle.Information, "Pole ID")
            ElseIf myResponse <> SegmentID_old AndAlso myResponse.Length > 0 Then

                'update all points belonging to the current segment with the new ID
                UpdateTablesWithNewSegID(SegmentID_old, myResponse)
                SegmentID_old = myResponse
                txtStrSect.Text = myResponse

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub CmbTensionType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try

            If CStr(cmbTensionType.SelectedItem) = "% span length" Then
                ' Writing -1 runs TxtMEStype_TextChanged, which checks radIndependent.
                txtMEStype.Text = "-1"
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub TxtConductor_TextChanged(sender As Object, e As RoutedEventArgs)

        Try

            ' The label is cleared first, so a code not found in CondDB leaves it blank.
            lblName1.Content = ""

            If clspnwmodel.CondDB.Contains(txtConductor.Text) Then

                Dim Cond As CondParameters = clspnwmodel.CondDB.Item(txtConductor.Text)
                With Cond
                    ' For a bundled conductor, the conductor count is set to 1.
                    If .Bundled Then
                        txtNumConds.Text = "1"
                    End If
                    lblName1.Content = .Name1
                End With

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


End Class
