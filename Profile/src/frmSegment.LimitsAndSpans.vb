' Handles the segment form's temperature-limit button, its strain-section and MES inputs, and the
' rebuilding of each pole's construction choices. The limits handler seeds a calculator with the
' segment's stored XML and shows its UI. It then saves the returned XML to modProfile.SegXML under
' "segment_" plus the strain-section ID and rewrites that section's rows in dt_seg_temps. A
' voltage change runs LoadInterm, which reloads the intermediate poles into dgPoles, then rebuilds
' construction combos, and then recomputes sMES. sMES is the value the MES text box, the
' span-length recalculation and the limits handler all read and write.
Option Compare Text

Imports System.ComponentModel
Imports ProfilerWPFwindows
Imports System.IO
Imports ProfileDataCalcs.TempCalcs
Imports Structures
Imports PNWCommon
Imports PnWModel

Partial Public Class frmSegment
    Inherits System.Windows.Forms.Form

    Private Structure BindsS
        Dim ctl As Control
        Dim Prop As String
        Dim Fld As String
    End Structure

    Private Structure aLine
        Dim label As String
        Dim tension As Single
        Dim weight As Single
    End Structure

    ''' <summary>
    ''' Opens the limits calculator for this strain section and turns its result into up to three
    ''' temperature rows for the section.
    ''' </summary>
    Private Sub btnSetLimits_Click(sender As Object, e As System.EventArgs) Handles btnSetLimits.Click
        Dim k As Short = 0
        Dim newrow As DataRow
        Dim findrows As DataRow()
        Dim linecol As Integer

        Try
            Dim segID As String = "segment_" & txtStrSect.Text
            ' The calculator is seeded with the current ruling span (sMES) and condition code, so
            ' its output matches what the form shows.
            Dim t As New clsCTConn.clsCT1(modVarious.TrialMode, ApiModel)
            t.MES = sMES
            t.InclinedFt = 0
            t.DefCond = txtCondCode.Text
            t.UseForSegment = True   'remove temp loads and RMsag from output
            ' If the segment already has saved XML, its "rs" and "condname" rows are overwritten
            ' with the form's current values first. If either row is missing, findrows(0) throws
            ' and the catch reports the error.
            If (modProfile.SegXML.contains(segID)) Then        '9/1/2021
                Dim xml As String = SegXML(segID).filecontents
                Dim xmlsr As New StringReader(xml)
                Dim dtx As New DataTable
                Dim ds As New DataSet
                ds.ReadXml(xmlsr)
                dtx = ds.Tables(0)
                findrows = dtx.Select("item='" & "rs" & "'")
                findrows(0)("value") = sMES
                findrows = dtx.Select("item='" & "condname" & "'")
                findrows(0)("value") = txtCondCode.Text
                Dim sw As New StringWriter()
                dtx.WriteXml(sw)
                t.XMLcontents = sw.ToString
                lblSSRS.Text = "RS: " & sMES.ToString
            End If
            ' The results below are read from t after this call returns.
            t.ShowTheUI(True)

            'Get values
            Dim hd As New Dictionary(Of String, Object)
            hd = t.Temp_Tens
            ' When Temp_Tens is Nothing, the segment's stored XML and its dt_seg_temps rows are
            ' left unchanged.
            If Not IsNothing(hd) Then
                Dim xml As New PNWCommon.modVarious.XMLfilecontents
                Dim myxml = t.XMLcontents


                xml.ID = segID
                xml.filecontents = myxml
                ' The old entry is removed before adding, so the key holds only the XML just
                ' returned.
                If (modProfile.SegXML.contains(segID)) Then
                    modProfile.SegXML.Remove(segID)
                End If
                modProfile.SegXML.Add(xml, segID, Nothing, Nothing)
                t = Nothing

                ReturnedFromLimits = True

                lblSSRS.Text = "RS: " & sMES.ToString

                txtCondCode.Text = hd("condcode")
                lblDesc.Text = "Description: " & hd("descript")

                ' All existing temperature rows for this section are deleted before the new ones
                ' are added. Single quotes are doubled so the ID is valid inside the filter
                ' string.
                findrows = dt_seg_temps.Select("strsection='" & txtStrSect.Text.Replace("'", "''") & "'")
                For Each r In findrows
                    dt_seg_temps.Rows.Remove(r)
                Next

                ' The "condcode" and "descript" keys are skipped, and only the first three other
                ' entries become rows. For example, entries A, B, C, D give rows A, B and C with
                ' options colour1, colour2 and colour3, and D is dropped.
                For Each kvp In hd

                    Select Case kvp.Key
                        Case "condcode", "descript"
                        Case Else
                            If k < 3 Then
                                k += 1
                                newrow = dt_seg_temps.NewRow
                                newrow("include") = True
                                ' The line colour comes from the "profilerccttemp" option
                                ' "colourN", where N is the row's position from 1 to 3. If the
                                ' option is not set, it defaults to 0.
                                linecol = CInt(clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & k.ToString, "0"))
                                newrow("colour") = linecol
                                newrow("label") = kvp.Value.label
                                newrow("temp") = kvp.Value.tension
                                newrow("wt") = kvp.Value.weight
                                newrow("diam") = kvp.Value.diam
                                newrow("strsection") = Me.txtStrSect.Text
                                dt_seg_temps.Rows.Add(newrow)
                            End If
                    End Select

                Next
                SetgridColours()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' Only text that parses as a Single is acted on. A negative value shows an error and leaves
    ''' sMES as it was.
    ''' </summary>
    Private Sub txtSpecMES_TextChanged(sender As Object, e As System.EventArgs) Handles txtSpecMES.TextChanged
        ErrorProvider1.Clear()
        If txtSpecMES.ValidSingle Then
            If (Me.txtSpecMES.ToSingle >= 0) Then
                sMES = txtSpecMES.ToSingle
                ' With the specified-MES option selected, the MES type box mirrors the typed
                ' value.
                If (Me.radSpec.Checked) Then
                    Me.txtMEStype.Text = Me.txtSpecMES.Text
                End If
            Else
                ErrorProvider1.SetError(Me.txtSpecMES, "Enter a value > 0")
            End If

        End If
    End Sub

    Private Sub txtStrSect_Leave(sender As Object, e As System.EventArgs) Handles txtStrSect.Leave
        Try
            ' Keeping the segment's own current ID is not treated as a duplicate.
            If txtStrSect.Text = CurrentSeg Then
                Exit Sub
            End If
            ErrorProvider1.Clear()
            Dim foundrows As DataRow() = dt_segments.Select("strainsect='" & Me.txtStrSect.Text & "'")
            ' This only flags the box. Leaving the field is not blocked.
            If Linq.Enumerable.Count(foundrows) > 0 Then
                ErrorProvider1.SetError(Me.txtStrSect, "ID already in use")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub cmbVoltage_TextChanged(sender As Object, e As System.EventArgs) Handles cmbVoltage.TextChanged
        LoadInterm()
    End Sub

    ''' <summary>
    ''' The segment's end poles are set from the combos before LoadIntermA reloads the pole grid,
    ''' and the later steps depend on those rows.
    ''' </summary>
    Private Sub LoadInterm()
        Try
            clsSeg.FirstPoleIDChainage = Me.cmbStartPole.Text
            clsSeg.LastPoleIDChainage = Me.cmbFinishPole.Text
            clsSeg.LoadIntermA()
            ' The first and last grid rows are the segment's end poles, so their include checkbox
            ' is locked.
            If dgPoles.Rows.Count > 0 Then
                dgPoles.Rows(0).Cells("include").ReadOnly = True
                dgPoles.Rows(dgPoles.Rows.Count - 1).Cells("include").ReadOnly = True
            End If

            SetUpConstrComboForEachPole()
            RecalcMESIfNeeded()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub
    Private Sub RecalcMESIfNeeded()
        Try
            ' sMES is recalculated from the pole grid only when the span-length option is
            ' selected. Otherwise the typed or stored value stays.
            If radMES.Checked Then
                sMES = clsSeg.GetnewMES(dgPoles.DataSource.totable)
                radMES.Text = "Span lengths (" & sMES.ToString & ")"

                If UsingStressStrainModule Then
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub SetUpConstrComboForEachPole()
        Try
            ' With no construction data at all, the construction button is disabled and attachment
            ' heights stay editable by hand.
            If dt_constr.Rows.Count > 0 Then
                Dim pl As String
                Dim voltstring As String
                Dim rowsbycoll As DataRow()
                Dim dgcbc As DataGridViewComboBoxCell
                Dim constr As String
                Dim aCon As aConstr

                voltstring = ""
                For Each r As DataGridViewRow In dgPoles.Rows
                    pl = r.Cells("id").Value
                    ' A blank voltage or "All" applies no voltage filter.
                    If cmbVoltage.Text <> "" And cmbVoltage.Text <> "All" Then
                        voltstring = " AND voltage=" & cmbVoltage.Text  'Was single - seems wrong!
                    Else
                        voltstring = ""
                    End If
                    ' Rows are sorted by attachment height, highest first, so rowsbycoll(0) is the
                    ' highest construction for the pole.
                    rowsbycoll = dt_constr.Select("pole='" & pl & "'" & voltstring, "attht DESC")
                    If Linq.Enumerable.Count(rowsbycoll) > 0 Then
                        dgcbc = CType(r.Cells("construct"), DataGridViewComboBoxCell)
                        dgcbc.Items.Clear()
                        ' A DBNull item is added first so that the construction can be cleared.
                        dgcbc.Items.Add(DBNull.Value)

                        For kk As Short = 0 To Linq.Enumerable.Count(rowsbycoll) - 1
                            dgcbc.Items.Add(rowsbycoll(kk)("descr"))
                        Next
                    End If

                    If Not IsDBNull((r.Cells("constr").Value)) And cmbVoltage.Text <> "All" And cmbVoltage.Text <> "" Then
                        constr = r.Cells("constr").Value
                        ' Text from the last "(" onward is removed to give the ConstrDB key. For
                        ' example, "ABC (11)" has "(" at index 4, so Substring(0, 3) gives "ABC".
                        constr = constr.Substring(0, constr.LastIndexOf("(") - 1).Trim
                        aCon = CType(ConstrDB.Item(constr), aConstr)
                        ' A construction whose nominal line voltage differs from the selected
                        ' voltage is replaced with the highest matching one.
                        If aCon.nomVoltLL <> CSng(cmbVoltage.Text) AndAlso Linq.Enumerable.Count(rowsbycoll) > 0 Then 'this repopulates the construct with the first att_jumper of the selected voltage
                            r.Cells("construct").Value = rowsbycoll(0)("descr")
                        End If
                    End If
                Next
                If dgPoles.Rows.Count > 0 Then
                    ' The first pole's "useconstr" flag decides for the whole grid. When it is
                    ' set, heights come from constructions and the column is read-only. When it is
                    ' blank or false, heights are typed in.
                    If IsDBNull(dgPoles.Item("useconstr", 0).Value) OrElse Not dgPoles.Item("useconstr", 0).Value Then
                        btnConstr.Enabled = False
                        dgPoles.Columns("attht").ReadOnly = False
                    Else
                        btnConstr.Enabled = True
                        dgPoles.Columns("attht").ReadOnly = True
                    End If
                End If


            Else
                btnConstr.Enabled = False
                dgPoles.Columns("attht").ReadOnly = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub txtStrSect_TextChanged(sender As Object, e As System.EventArgs) Handles txtStrSect.TextChanged
        ' Invalid characters only raise a warning. The text is still passed to
        ' clsSeg.StrainSection.
        If txtStrSect.Text <> CleanInput(txtStrSect.Text) Then MsgBox("Replace invalid characters in Segment ID", MsgBoxStyle.Information, "segment ID")
        clsSeg.StrainSection = Me.txtStrSect.Text
    End Sub

End Class
