' Backs the poles form's construction grid, pole import and export, the tipload hand-off and
' several small pole-level editors, all working on the form's shared tables and pole collections.
' Construction rows are filled from ConstrDB when a code is picked. On row validation they get a
' description, attachment data and an order, and a renamed description is copied into the
' segment/attached-point table. Tipload editing builds a stream from either the stored external
' result or the current pole row. The tipload window runs modally, and a saved result is kept per
' pole keyed by ID_polesummary. Under Option Compare Text, plain string comparisons in this file
' ignore letter case.
Option Compare Text

Imports system.IO
Imports PNWCommon.modVarious
Imports PnWModel.clspnwmodel
Imports Structures.modStructures
Imports ProfileFunctions

Partial Public Class frmPoles
    Inherits System.Windows.Forms.Form

#Region "Editing Construction"

    ''' <summary>
    ''' Picking a construction code copies its nominal line-to-line voltage into the row. It sets
    ''' the attachment height to the current pole's height above ground minus the construction's
    ''' refDBT, rounded to 2 places. For example, 11.0 and 1.25 give 9.75.
    ''' </summary>
    Private Sub dgvConstr_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConstr.CellValueChanged
        Try
            Dim i As Integer = e.ColumnIndex
            If i = dgvConstr.Columns("construct").Index Then
                If IsDBNull(dgvConstr.Item("construct", e.RowIndex).Value) Then Exit Sub

                Dim oConstr As aConstr = ConstrDB(dgvConstr.Item("construct", e.RowIndex).Value)

                dgvConstr.Item("voltage", e.RowIndex).Value = oConstr.nomVoltLL

                Dim p As PoleDetails = PolesDet(ID_polesummary)
                dgvConstr.Item("attht", e.RowIndex).Value = Math.Round(p.HtAG - oConstr.refDBT, 2)
                dgvConstr.Item("pole", e.RowIndex).Value = ID_polesummary
                ' Ends the edit so the values written above are committed to the row straight
                ' away.
                dgvConstr.EndEdit()

            Else
                'Construction
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "cellvaluechanged")
        End Try
    End Sub

    ''' <summary>
    ''' A combo cell only reports its new value when the edit is committed. Committing here makes
    ''' CellValueChanged run as soon as a construction is picked, not when the cell is left.
    ''' </summary>
    Private Sub dgvConstr_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvConstr.CurrentCellDirtyStateChanged

        If dgvConstr.IsCurrentCellDirty Then
            If dgvConstr.CurrentCell.ColumnIndex = dgvConstr.Columns("construct").Index Then
                dgvConstr.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows grid data errors as a message, so the grid does not raise its own default error
    ''' dialog.
    ''' </summary>
    Private Sub dgvConstr_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvConstr.DataError
        MsgBox(e.Exception.Message, MsgBoxStyle.Information, "Constructions")
    End Sub

    ''' <summary>
    ''' Records the row's description on entry so RowValidating can tell whether it was renamed and
    ''' EditPoleConstructionDescr can find the segment rows still holding the old name.
    ''' </summary>
    Private Sub dgvConstr_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConstr.RowEnter

        Try
            ConstrOldValue = dgvConstr.Item("descr", e.RowIndex).Value
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the description as code plus the unique value in brackets, e.g. "ABC (3)", and
    ''' refreshes the attachment height and outreach from ConstrDB on every validation, even when
    ''' nothing changed.
    ''' </summary>
    Private Sub dgvConstr_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvConstr.RowValidating

        Try

            dgvConstr.Item("descr", e.RowIndex).Value = dgvConstr.Item("code", e.RowIndex).Value & " (" & dgvConstr.Item("unique", e.RowIndex).Value.ToString & ")"

            'now calc attHt and attachorder
            Dim oConstr As aConstr = ConstrDB(dgvConstr.Item("code", e.RowIndex).Value)
            dgvConstr.Item("attachht", e.RowIndex).Value = oConstr.attachHt
            dgvConstr.Item("attachoutreach", e.RowIndex).Value = oConstr.attachOutreach

            ' Gives one order number per outreach entry, so "0.5;0.3;0.1" gives "1;2;3". Split
            ' always returns at least one element, so temp is never empty and the Substring that
            ' drops the final ";" always has a valid length.
            Dim attArr = oConstr.attachOutreach.Split(";")
            Dim n As Short = attArr.Length
            Dim temp As String = ""
            For i As Short = 1 To n
                temp &= i.ToString & ";"
            Next
            dgvConstr.Item("attachorder", e.RowIndex).Value = temp.Substring(0, temp.Length - 1)

            'first check that they have actually changed the value of the Descr column
            If dgvConstr.Item("descr", e.RowIndex).Value = ConstrOldValue Then Exit Sub

            'if they changed the "construction" name then update segs
            EditPoleConstructionDescr(dgvConstr.Item("descr", e.RowIndex).Value)
            ' Must follow EditPoleConstructionDescr, which searches on the old value; updating it
            ' first would match no segment rows.
            ConstrOldValue = dgvConstr.Item("descr", e.RowIndex).Value

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Renames every row of dt_seg_attpt whose constr equals ConstrOldValue. The single quotes in
    ''' the old name are doubled so the DataTable filter expression stays valid.
    ''' </summary>
    Private Sub EditPoleConstructionDescr(ByVal NewValue As String)
        'the construction name in Segments is duplicated here, so we need to update it

        Try

            'need to pick up the Attached Points as well, coz we want the new Section Name to get over there

            Dim segRows() As DataRow = dt_seg_attpt.Select("constr='" & Replace(ConstrOldValue, "'", "''") & "'")

            For Each s As DataRow In segRows
                s.BeginEdit()
                s("constr") = NewValue
                s.EndEdit()
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

#End Region

#Region "Some pole level stuff"

    Private Sub ImportPolesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportPolesToolStripMenuItem.Click
        ImportPoles()
    End Sub

    ''' <summary>
    ''' Adds poles to dt_profpoles from a spreadsheet or from XML. It keeps a running chainage where
    ''' each row's span sets where the next pole stands. Each pole gets its distance and its
    ''' easting/northing from GroundLine at that chainage.
    ''' </summary>
    Private Sub ImportPoles()
        Try

            With OpenFileDialog1
                .Filter = "Excel file (*.xls,*.xlsx)|*.xls;*.xlsx"
                .FileName = ""
                .CheckFileExists = True
                ' The dialog result is not checked. On cancel the file name is "", which has no
                ' extension and so leads to the "Invalid file" message.
                .ShowDialog()
            End With

            Dim sFileName As String = OpenFileDialog1.FileName

            If System.IO.Path.GetExtension(sFileName).Contains("xls") Then

                Dim excelFile = New ExcelWrapper.ExcelFile(sFileName, False)
                Dim t As New DataTable
                t = excelFile.GetFirstSheet(Nothing)

                Dim dr As DataRow
                Dim drRaw As DataRow

                Dim ChainToPole As Single = 0
                ' Starts at row 1, so row 0 of the first sheet is never read. Columns are taken by
                ' position: id, height above ground, length, sunk, span.
                For i As Short = 1 To t.Rows.Count - 1
                    drRaw = t.Rows(i)
                    Try
                        dr = dt_profpoles.NewRow
                        dr("id") = CStr(drRaw(0))
                        dr("heightag") = drRaw(1)
                        dr("length") = drRaw(2)
                        dr("sunk") = drRaw(3)
                        ' The stored distance is rounded to 0.1, but easting and northing come
                        ' from the unrounded chainage.
                        dr("distance") = Math.Round(ChainToPole, 1)
                        Dim EN As XY = GroundLine.GetENfromChainage(ChainToPole)
                        dr("easting") = EN.X
                        dr("northing") = EN.Y
                        ' The span advances the chainage for the next pole. Spans of 50 then 40
                        ' put poles at 0, 50 and 90. A blank span puts the next pole at the same
                        ' chainage. A failure before this line leaves the chainage unchanged for
                        ' the following row.
                        If Not IsDBNull(drRaw(4)) Then ChainToPole += drRaw(4)
                        dt_profpoles.Rows.Add(dr)
                    Catch ex As Exception
                        MsgBox("An error has occurred while importing a pole." & ControlChars.NewLine & "The pole will be ignored." & ControlChars.NewLine & ex.Message, MsgBoxStyle.Information, "Import poles")
                    End Try
                Next
            ElseIf System.IO.Path.GetExtension(sFileName).Contains("xml") Then

                ' Uses the same columns and table name that ExportPoles_XML writes, so an exported
                ' file can be read back.
                Dim t As New DataTable
                t.Columns.Add("id", GetType(String))
                t.Columns.Add("ht", GetType(Single))
                t.Columns.Add("len", GetType(Single))
                t.Columns.Add("sunk", GetType(Single))
                t.Columns.Add("span", GetType(Single))
                t.TableName = "poles"

                t.ReadXml(sFileName)

                Dim dr As DataRow
                Dim drRaw As DataRow

                Dim ChainToPole As Single = 0
                ' The XML rows have no heading row, so reading starts at index 0.
                For i As Short = 0 To t.Rows.Count - 1
                    drRaw = t.Rows(i)
                    Try
                        dr = dt_profpoles.NewRow
                        dr("id") = CStr(drRaw("id"))
                        dr("heightag") = drRaw("ht")
                        dr("length") = drRaw("len")
                        dr("sunk") = drRaw("sunk")
                        dr("distance") = Math.Round(ChainToPole, 1)
                        Dim EN As XY = GroundLine.GetENfromChainage(ChainToPole)
                        dr("easting") = EN.X
                        dr("northing") = EN.Y
                        If Not IsDBNull(drRaw("span")) Then ChainToPole += drRaw("span")
                        dt_profpoles.Rows.Add(dr)
                    Catch ex As Exception
                        MsgBox("An error has occurred while importing a pole." & ControlChars.NewLine & "The pole will be ignored." & ControlChars.NewLine & ex.Message, MsgBoxStyle.Information, "Import poles")
                    End Try
                Next
            Else
                MsgBox("Invalid file", MsgBoxStyle.Information, "Import poles")
                Exit Sub
            End If

            MsgBox("Imported OK", MsgBoxStyle.Information, "Import poles")

            ' Redraws only after a successful import; the "Invalid file" path leaves before this.
            RedrawProfile()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Import poles")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the poles in distance order, with each span taken as the gap to the next pole rounded
    ''' to 0.1. Distances 0, 50.2 and 90 give spans 50.2, 39.8 and none for the last pole. The
    ''' import rebuilds the same chainages from these spans.
    ''' </summary>
    Private Sub ExportPoles_XML()
        Try
            With SaveFileDialog1
                .Filter = "Excel XML file (*.xml)|*.xml"
                .FileName = ""
                .ShowDialog()
            End With

            Dim sFileName As String = SaveFileDialog1.FileName

            Dim t As New DataTable
            t.Columns.Add("id", GetType(String))
            t.Columns.Add("ht", GetType(Single))
            t.Columns.Add("len", GetType(Single))
            t.Columns.Add("sunk", GetType(Single))
            t.Columns.Add("span", GetType(Single))
            t.TableName = "poles"

            Dim dr As DataRow
            Dim drRaw As DataRow

            Dim oPoles() As DataRow = dt_profpoles.Select(Nothing, "distance")
            For i As Short = 0 To oPoles.Count - 1
                drRaw = oPoles(i)
                dr = t.NewRow
                dr("id") = drRaw("id")
                dr("ht") = drRaw("heightag")
                dr("len") = drRaw("length")
                dr("sunk") = drRaw("sunk")
                If i < oPoles.Count - 1 Then
                    dr("span") = Math.Round(oPoles(i + 1)("distance") - drRaw("distance"), 1)
                End If
                t.Rows.Add(dr)
            Next

            ' Writes the schema together with the data so column types survive a reload.
            t.WriteXml(sFileName, System.Data.XmlWriteMode.WriteSchema)

            MsgBox("Exported OK", MsgBoxStyle.Information, "Export poles")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Export poles")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the bound pole to the one whose id matches the typed text.
    ''' </summary>
    Private Sub cmbGotoPole_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGotoPole.TextChanged
        BindS1.Position = BindS1.Find("id", cmbGotoPole.Text)
    End Sub

    Private Sub ExportPolesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPolesToolStripMenuItem.Click
        modPolesStuff.ExportPoles()
    End Sub

#End Region

#Region "Trying to find a spacing rules algorithm"

    ''' <summary>
    ''' Goes down the construction grid in pairs (row f above, row f+1 below). Where dtConstrRules
    ''' has a spacing for that upper/lower code pair, the lower row's attht becomes the upper one
    ''' minus the spacing. Only the first matching rule is used, and a pair with no rule keeps its
    ''' height. Because each updated row is the upper row of the next pair, the drops add up: 10
    ''' with spacings 0.6 and 0.9 gives 9.4 then 8.5. Stopping at Count - 3 means the last grid row
    ''' is never part of a pair.
    ''' </summary>
    Private Sub btnSpacRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpacRules.Click

        Try

            For f As Short = 0 To dgvConstr.Rows.Count - 3
                Dim Conductor1 As String = dgvConstr.Item("code", f).Value
                Dim Conductor2 As String = dgvConstr.Item("code", f + 1).Value
                Dim dr() As DataRow = dtConstrRules.Select("supercct='" & Replace(Conductor1, "'", "''") & "' AND subcct='" & Replace(Conductor2, "'", "''") & "'")
                If dr.Count > 0 Then
                    Dim spacing As Single = dr(0)("spacing")
                    dgvConstr.Item("attht", f + 1).Value = dgvConstr.Item("attht", f).Value - spacing
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

#End Region

#Region "buttons"

    Private Sub btnOpenTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenTip.Click

        Try

            ' The flag is cleared again in Finally, which also runs on the Exit Sub below, so it
            ' cannot stay set.
            AboutToOpenTipload = True

            Dim iMS As MemoryStream = Nothing

            If chkExternalTipload.Checked Then
                ' If the stored file is empty, the pole's external entry is dropped and the box is
                ' unticked. The pole's own data is then passed on.
                Dim vbyte As Byte() = System.Text.Encoding.UTF8.GetBytes(ExternalTiploads(ID_polesummary).filecontents)
                If Not vbyte.Length > 0 Then
                    ExternalTiploads.Remove(ID_polesummary)
                    chkExternalTipload.Checked = False
                Else
                    iMS = New MemoryStream(vbyte)
                End If

            End If
            ' Falls back to a stream built from the current bound pole row when no stored external
            ' result is used. With no current row, it leaves without opening anything.
            If iMS Is Nothing Then
                Dim p As DataRowView = BindS1.Current
                If p Is Nothing Then Exit Sub
                Dim d As DataRow = p.Row

                iMS = modCommonStuff.CreateAtiploadStream(d)
            End If
            _ConnectToTipModule(iMS)

            AboutToOpenTipload = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            AboutToOpenTipload = False
        End Try

    End Sub

    ''' <summary>
    ''' Routes every tipload opening in this file to the WPF window.
    ''' </summary>
    Private Sub _ConnectToTipModule(ByVal txw As MemoryStream)
        ConnectToTiploadModule_WPF(txw)
    End Sub

    Private Sub ConnectToTiploadModule_winforms(ByVal txw As MemoryStream)
        Try

            Dim frm As New TipLoadModele.frmTipLoad
            frm.OpenedFromProfilePoles = True

            ' The stream may have just been written, so it is rewound before the tipload form
            ' reads it.
            txw.Position = 0

            frm.OpenTiploadFile(txw, False)

            frm.Visible = False
            frm.ShowDialog()

            If frm.UserClickedSaveDataToProfiler = True Then
                'they clicked the "Save to profiler" button on the Tiploader app
                'so now we need to save the results 
                UserSavedTipload(frm.SavedStream, frm.HTMLpanelText)
            End If

            frm = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the saved tipload XML as text against the current pole and ticks the box, so the next
    ''' open uses this stored result instead of rebuilding from pole data. An existing entry is
    ''' removed first because adding an existing key to the collection would fail. Closing the
    ''' reader also closes the passed stream.
    ''' </summary>
    Private Sub UserSavedTipload(ByVal _ms2 As MemoryStream, ByVal sTxt As String)
        Try
            chkExternalTipload.Checked = True
            'turn the stream into an xml string
            Dim xmlStream As MemoryStream = _ms2
            xmlStream.Position = 0
            Dim strmRdr As New StreamReader(xmlStream)
            Dim r As String = strmRdr.ReadToEnd()
            strmRdr.Close()

            Dim x As New XMLfilecontents
            If ExternalTiploads.Contains(ID_polesummary) Then
                ExternalTiploads.Remove(ID_polesummary)
            End If
            x.ID = ID_polesummary
            x.filecontents = r
            ExternalTiploads.Add(x, ID_polesummary)


            HtmlPanel1.Text = "<font style='font-size:x-small'>Tipload has been calculated externally." & "<br>" & sTxt

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub ConnectToTiploadModule_WPF(txw As MemoryStream)
        Try
            txw.Position = 0

            Dim frmW As New TiploadModuleWPF.TiploadMainWindow(ApiModel)
            OpenForms.Add(frmW)
            ' Lets the WPF window take keyboard input while it is hosted from this WinForms
            ' application.
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(frmW)
            frmW.OpenedFromProfilePoles = True
            frmW.OpenTiploadFile(txw, False)
            ' Runs modally, so the save check below runs only after the window is closed.
            frmW.ShowDialog()
            If frmW.UserCLickedSaveDatatoProfiler = True Then
                'they clicked the "Save to profiler" button on the Tiploader app
                'so now we need to save the results 
                UserSavedTipload(frmW.SavedStream, frmW.TipResult)
            End If
            frmW = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Unticking the box makes the next open build the stream from pole data. The stored entry
    ''' itself is not removed here.
    ''' </summary>
    Private Sub btnResetTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetTip.Click
        chkExternalTipload.Checked = False
        LoadSummaryofThisPole()
    End Sub

#End Region

    Private Sub dgvSegs_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvSegs.DataError
        MsgBox(e.Exception.Message, MsgBoxStyle.Information, "Attachment heights")
    End Sub

    Private Sub dgvSegs_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSegs.RowValidated

        RedrawProfile()

    End Sub

    ''' <summary>
    ''' An empty height is accepted. A non-numeric one cancels validation, keeps the user on the row
    ''' and flags the grid. The provider is cleared first so an old error does not stay after a
    ''' valid entry.
    ''' </summary>
    Private Sub dgvSegs_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvSegs.RowValidating

        Try

            ErrorProvider1.Clear()
            'just check the attachht is a number
            Dim s = dgvSegs.Item("attht", e.RowIndex).Value.ToString
            If s.Length > 0 Then
                Dim ff As Single
                If Single.TryParse(s, ff) = False Then
                    e.Cancel = True
                    ErrorProvider1.SetError(dgvSegs, "Invalid height")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Known plant names fill direction and attachment height. Any other text leaves those fields
    ''' as they are.
    ''' </summary>
    Private Sub cmbPlant_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPlant.TextChanged
        Try
            'see if it is an existing one
            If PlantDB.Contains(cmbPlant.Text) Then
                Dim oPlant As aPlant = PlantDB(cmbPlant.Text)
                txtPlantDir.Text = oPlant.orientation
                txtPlantHt.Text = oPlant.attachHt
                chkPlant1New.Checked = True
            Else
                'New plant type

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Edits the current pole's colour, stored as an ARGB integer. An unset colour starts from a
    ''' default that depends on the profiler "background" option, which counts as "1" when not set.
    ''' If no pole matches ID_polesummary, indexing Rws(0) fails and the error is shown as a
    ''' message.
    ''' </summary>
    Private Sub btnColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColour.Click
        Try
            Dim Rws() As DataRow = dt_profpoles.Select("id='" & Replace(ID_polesummary, "'", "''") & "'")
            With ColorDialog1
                If IsDBNull(Rws(0)("colour")) Then
                    If GetPnWOpt("profiler", "background", "1") = "1" Then
                        .Color = Color.FromArgb(0, 196, 255)
                    Else
                        .Color = Color.FromArgb(0, 0, 204)
                    End If
                Else
                    .Color = Color.FromArgb(Rws(0)("colour"))
                End If
                ' Closing the dialog with Cancel leaves the stored colour as it was.
                If .ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim i As Integer = .Color.ToArgb
                Rws(0).BeginEdit()
                Rws(0)("colour") = i
                Rws(0).EndEdit()
                btnColour.BackColor = .Color

            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws whenever the form loses focus, so the profile shows edits made here.
    ''' </summary>
    Private Sub frmPoles_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        RedrawProfile()
    End Sub


    ''' <summary>
    ''' Asks for a filter name in a modal WPF window and passes whatever name it returns to
    ''' InsertPoleTypesByFilter.
    ''' </summary>
    Private Sub AddPoleTypeSet()
        Try
            Dim myform = New SetFilter.FilterNameWindow(ApiModel)
            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(myform)
            myform.ShowDialog()
            Dim myFilterName = myform.FilterName
            myform = Nothing
            Profile.modPolesStuff.InsertPoleTypesByFilter(myFilterName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub AddPoleTypeFIlterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPoleTypeFIlterToolStripMenuItem.Click
        AddPoleTypeSet()
    End Sub
End Class
