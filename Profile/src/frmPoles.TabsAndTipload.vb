' Backs the tabs and tip-load part of the poles form. It shows tip-load results as HTML and fills
' the attachment-height, construction and circuit-load grids for the pole held in ID_polesummary.
' It also writes the current pole and its circuits to an XML tip-load project file, shifts
' attachment heights when the pole height changes, previews photos or PDFs, and validates edits in
' the pole and summary grids. The handlers share form state. The bJustloading flag stops reloads
' during rebinding. HtOldValue, OldChainage, IDOldValue and PreVal carry values captured earlier
' in an edit so a later handler can compare against them. Option Compare Text makes string
' comparisons with = and Select Case case-insensitive, so ".JPG" matches ".jpg".
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports clsDXF
Imports Structures
Imports System.Math
Imports System.Reflection
Imports System.Xml
Imports ProfileFunctions
Partial Public Class frmPoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when internally calculated results are shown. It returns False when the
    ''' stress-strain module is in use (the panel is cleared), when external results are shown, and
    ''' after an exception, because the Catch returns nothing and the function falls back to False.
    ''' </summary>
    Private Function LoadTiploadResults(ByVal dr As DataRow) As Boolean
        Try
            If UsingStressStrainModule Then   '*** using stress-strain module
                HtmlPanel1.Text = ""
                Return False
            Else
                If chkExternalTipload.Checked = False Then
                    Dim TheString As String
                    ' Item1 of the returned tuple holds the plain-text report.
                    TheString = GetTiploadResult_New_WPF(dr, "").Item1
                    ' The HTML panel ignores plain line breaks, so each CrLf becomes a <br> tag.
                    TheString = TheString.Replace(CrLf, "<br>")
                    ' String.Replace matches ordinally regardless of Option Compare Text, so the
                    ' marker is coloured red only when its text and case match exactly.
                    TheString = TheString.Replace("* Cct over tension limit *", "<font style='color:red'>* Cct over tension limit *</font>")
                    HtmlPanel1.Text = "<font style='font-size:x-small'>" & TheString & "</font>"
                    Return True
                Else    '** load external tipload results
                    Dim TheString As String
                    ' External results are looked up by pole ID rather than from the data row.
                    TheString = GetTiploadResult_ExistingExternal_WPF(ID_polesummary, "").Item1.Replace(vbCrLf, "<br>")
                    HtmlPanel1.Text = "<font style='font-size:x-small'>Tipload has been calculated externally." & "<br>" & TheString & "</font>"
                    Return False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Deviations are recomputed before the grid is bound, so the deviation column reflects the
    ''' current conductor positions. Sorting on attht descending puts the highest attachment at the
    ''' top.
    ''' </summary>
    Private Sub LoadUpAttHtsTab()
        Try
            Dim dv As New DataView
            'first load of attachment ht for all segments connected to this pole
            PolesDet.Item(ID_polesummary).getdeviations()    'deviations of conductors from pole position
            dv.Table = dt_seg_attpt
            ' Keeps only the attachment rows whose id equals the selected pole.
            dv.RowFilter = "id='" & ID_polesummary & "'"
            If dv.Count > 0 Then    '*** poles are attached to segments
                dv.Sort = "attht DESC"
                With (dgvSegs)
                    .DataSource = dv
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToOrderColumns = False
                    .RowHeadersVisible = False

                    ' Columns are looked up by name, so a table missing any of these raises an
                    ' exception, which is reported by the message box below.
                    .Columns("id").Visible = False
                    .Columns("include").Visible = False
                    .Columns("chain").Visible = False
                    .Columns("constr").Visible = False
                    .Columns("useconstr").Visible = False
                    .Columns("attht").HeaderText = "Attachment Ht"
                    .Columns("strsection").HeaderText = "Segment"
                    .Columns("deviation").HeaderText = "Deviation"
                    ' Fill lets the deviation column take up the grid width left over by the other
                    ' visible columns.
                    .Columns("deviation").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    ' Segment and deviation are locked here, while attachment height stays
                    ' editable unless LoadConstructionsTab makes the whole grid read-only.
                    .Columns("strsection").ReadOnly = True
                    .Columns("deviation").ReadOnly = True
                End With
                dgvSegs.Visible = True
                lblMsg.Visible = False
            Else    '*** no segments attached for this pole
                dgvSegs.Visible = False
                lblMsg.Text = "No conductors attached to this pole"
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Binds this pole's construction rows, highest first, then locks the attachment-height grid
    ''' whenever the pole has any construction rows and unlocks it otherwise.
    ''' </summary>
    Private Sub LoadConstructionsTab()
        Try
            Dim dvConstruct As New DataView
            If dt_constr.Rows.Count > 0 Then
                dvConstruct.Table = dt_constr
                dvConstruct.RowFilter = "pole='" & ID_polesummary & "'"
                dvConstruct.Sort = "attht DESC"
                dgvConstr.DataSource = dvConstruct
            End If

            If dvConstruct.Count > 0 Then
                dgvSegs.ReadOnly = True
            Else
                dgvSegs.ReadOnly = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Header text is set by column position, so it depends on the column order produced by
    ''' CreateCCTLoadsTable. With no Try block here, any error goes to the caller.
    ''' </summary>
    Private Sub CreateCCTLoadsGrid()
        Dim dv As New DataView
        dv.Table = CreateCCTLoadsTable(ID_polesummary)
        dgvCCTLoads.DataSource = dv

        dgvCCTLoads.Columns(2).HeaderText = "Load"
        dgvCCTLoads.Columns(3).HeaderText = "Att Height"
    End Sub
    ''' <summary>
    ''' One handler serves the stay checkbox and the three stay text boxes. Any change rebuilds the
    ''' summary and clears the now stale results panel, except while bJustloading is set.
    ''' </summary>
    Private Sub chkStayed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStayed.CheckedChanged, txtStayAngle.TextChanged, txtStayHt.TextChanged, txtStayDir.TextChanged
        If bJustloading = False Then
            LoadSummaryofThisPole()
            HtmlPanel1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds a tipload_project root element. Pole values go in attributes, stays and plant go in
    ''' child elements via saveElem, and circuits go in a ccts list of cct elements. When aFile is
    ''' empty, the user picks the path in a save dialog, and cancelling ends the save without
    ''' writing.
    ''' </summary>
    Private Sub SaveAsTiploadProjectFile(Optional ByVal aFile As String = "")
        Try
            Dim doc As New XmlDocument
            Dim ele, itemEle, ccts As XmlElement
            Dim dr As DataRow
            Dim SaveVals As DialogResult
            Dim sColName As String
            Dim ci As Short
            ' The current row of BindS1 supplies the pole values. With no current row nothing is
            ' saved.
            Dim RowIV As DataRowView = CType(BindS1.Current, DataRowView)
            If RowIV Is Nothing Then Exit Sub
            dr = RowIV.Row
            Dim sPoleName As String = dr.Item("id")
            Dim sPath As String
            If aFile = "" Then
                With Me.SaveFileDialog1
                    .Filter = "PnW file (*.pnwx)|*pnwx"
                    .FileName = sPoleName
                    .DefaultExt = "pnwx"
                    .OverwritePrompt = True
                    SaveVals = .ShowDialog
                    If SaveVals = Windows.Forms.DialogResult.OK Then sPath = .FileName Else Exit Sub
                End With
            Else
                sPath = aFile
            End If
            If sPath = "" Then Exit Sub
            ele = doc.CreateElement("tipload_project")
            With ele
                ' Under Option Strict Off, Now is converted to text in the current culture's date
                ' format.
                .SetAttribute("saved", Now)
                .SetAttribute("title", sPoleName)
                .SetAttribute("ht", CStr(dr("heightag")))
                .SetAttribute("length", CStr(dr("length")))
                .SetAttribute("sink", CStr(dr("sunk")))
                ' Null database values get defaults: an empty diameter, "User Defined" pole type
                ' and orientation "0".
                If Not IsDBNull(dr("diam")) Then .SetAttribute("diam", CStr(dr("diam"))) Else .SetAttribute("diam", "")
                If Not IsDBNull(dr("structure")) Then .SetAttribute("poletype", CStr(dr("structure"))) Else .SetAttribute("poletype", "User Defined")
                If Not IsDBNull(dr("strorient")) Then .SetAttribute("orient", CStr(dr("strorient"))) Else .SetAttribute("orient", "0")
                saveElem(ele, "stay1_dir", dr.Item("staydir"))
                saveElem(ele, "stay1_angle", dr.Item("stayangle"))
                saveElem(ele, "stay1_att_ht", dr.Item("stayht"))
                ' A null stayed flag is written as False.
                saveElem(ele, "stay1_checked", If(IsDBNull(dr.Item("stayed")), CStr(False), CStr(dr.Item("stayed"))))
                ' Only one stay comes from the row. The second stay is always written as zero and
                ' unchecked.
                saveElem(ele, "stay2_dir", "0")
                saveElem(ele, "stay2_angle", "0")
                saveElem(ele, "stay2_att_ht", "0")
                saveElem(ele, "stay2_checked", CStr(False))

                'Make sure the constructions datatables all filled froma ll segments
                Dim iTab As Short = CShort(TabControl2.SelectedIndex)
                TabControl2.SelectedIndex = 3
                TabControl2.SelectedIndex = iTab
                ' Plant elements are written only when a plant is selected.
                If cmbPlant.Text <> "" Then
                    saveElem(ele, "plant1", cmbPlant.Text)
                    saveElem(ele, "plant_attht", CType(txtPlantHt, TextBox).Text)
                    saveElem(ele, "plant_dir", CType(txtPlantDir, TextBox).Text)
                    saveElem(ele, "plant_checked", CStr(True))
                End If
                Dim dt_tip_cct_loads As New DataTable
                ' The empty table created on the line above is replaced by the table from
                ' PutCCTsinTipload.
                dt_tip_cct_loads = modCommonStuff.PutCCTsinTipload()
                ccts = doc.CreateElement("ccts")
                ' The dr variable is reused for circuit rows. This is harmless because every pole
                ' value has already been written. Rows with an empty angle are skipped.
                For Each dr In dt_tip_cct_loads.Rows
                    If dr("angle").ToString <> "" Then
                        itemEle = doc.CreateElement("cct")
                        For ci = 0 To dt_tip_cct_loads.Columns.Count - 1
                            ' Each column has its own Try. A column whose name is still not a
                            ' valid XML element name after cleaning raises a message, but the
                            ' remaining columns and rows are still written.
                            Try
                                sColName = dt_tip_cct_loads.Columns(ci).ColumnName
                                ' XML element names cannot contain spaces or %, so a column named
                                ' "Cct load %" becomes element "Cct_load_".
                                sColName = sColName.Replace(" ", "_")
                                sColName = sColName.Replace("%", "")
                                Dim subit As XmlElement = doc.CreateElement(sColName)
                                ' Concatenating with "" turns a DBNull cell into empty text
                                ' instead of raising an error.
                                subit.InnerText = CStr(dr(ci) & "")
                                itemEle.AppendChild(subit)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        Next
                        ccts.AppendChild(itemEle)
                    End If
                Next

                ele.AppendChild(ccts)
            End With
            doc.AppendChild(ele)
            ' Save overwrites an existing file. The dialog has already asked the user to confirm.
            doc.Save(sPath)
        Catch ex As Exception
            MsgBox("Error in Save" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Save")
        End Try
    End Sub

    ''' <summary>
    ''' Attachment rows count only when their include column is true. Any construction row for the
    ''' pole counts, whatever its values.
    ''' </summary>
    Private Function ThereAreCCTS_andor_Constru(ByVal poleID As String) As Boolean
        'returns True if cct segs or construction segs are created on this pole
        'returns False if neither
        Try
            Dim Rows() As DataRow
            Rows = dt_seg_attpt.Select("include AND id='" & poleID & "'")
            If Rows.Count > 0 Then
                Return True
            End If
            Rows = dt_constr.Select("pole='" & poleID & "'")
            If Rows.Count > 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shifts every attachment and construction height on the pole by the change in pole height.
    ''' For example, old height 10 and new 11.5 give hdif 1.5, so an attachment at 8.2 moves to 9.7,
    ''' rounded to 3 decimals.
    ''' </summary>
    Private Sub AdjustAttHts(ByVal ID As Object, ByVal NewHt As Single)
        '*** adjust attached points on conductors or constructions for this pole
        Try
            If Not IsNothing(ID) AndAlso ThereAreCCTS_andor_Constru(ID.ToString) Then  '*** YES segments created for this pole
                ' HtOldValue of zero or less means no earlier height was recorded, so no prompt
                ' appears. These early exits also skip the redraw below.
                If HtOldValue <= 0 OrElse NewHt = HtOldValue Then Exit Sub    '*** dont prompt if not changed. (first addition of ht as decimal point places differ.)
                Dim iResult As MsgBoxResult = MsgBox("Do you want to adjust conductor attachment heights on this pole?", MsgBoxStyle.YesNo, "Pole height")
                If iResult = MsgBoxResult.Yes Then   '*** yes adjust attht
                    Dim hdif As Single = NewHt - HtOldValue
                    Dim iRow As DataRow
                    Dim dr() As DataRow

                    ' All attachment rows for the pole are shifted, including those with include
                    ' false, even though only included rows trigger the prompt.
                    dr = dt_seg_attpt.Select("id='" & ID.ToString & "'")
                    If dr.Count > 0 Then
                        For Each iRow In dr
                            iRow.BeginEdit()
                            ' A null height stays null rather than becoming hdif.
                            If Not IsDBNull(iRow("attht")) Then iRow("attht") = Round(iRow("attht") + hdif, 3)
                            iRow.EndEdit()
                        Next
                    End If
                    dr = dt_constr.Select("pole='" & ID.ToString & "'")
                    If dr.Count > 0 Then
                        For Each iRow In dr
                            iRow.BeginEdit()
                            If Not IsDBNull(iRow("attht")) Then iRow("attht") = Round(iRow("attht") + hdif, 3)
                            iRow.EndEdit()
                        Next
                    End If
                End If
                ' The profile is redrawn whether the user answered Yes or No.
                RedrawProfile()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only outside loading, and only when forced or when the summary tab (index 1) is
    ''' showing.
    ''' </summary>
    Private Sub BindS1PosnChanged()
        'sets up change of entity when data navigation occurs
        Try
            If Not bJustloading AndAlso (bForced Or TabControl1.SelectedIndex = 1) Then
                ' Bound controls raise their change events during ResetBindings (under Mono so does
                ' the binding source's PositionChanged). The flag stops those handlers from
                ' reloading the summary and clearing the results while the whole pole is reloaded.
                bJustloading = True
                BindS1.ResetBindings(False)
                LoadSummaryofThisPole()
                bJustloading = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "Bindss1")
        End Try
    End Sub

    Private Sub btnSaveTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveTip.Click
        SaveAsTiploadProjectFile()
    End Sub

    Private Sub picPhoto_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles picPhoto.DoubleClick
        'open photo
        Dim path As String
        ' collImages maps the text shown in txtPhoto to a stored path. Otherwise the text itself
        ' is treated as the path.
        If collImages.Contains(txtPhoto.Text) Then
            path = collImages(txtPhoto.Text)
        Else
            path = txtPhoto.Text
        End If
        ' Nothing happens when the file no longer exists.
        If IO.File.Exists(path) Then Process.Start(path)
    End Sub
    Private Sub btnRemPic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemPic.Click
        'remove image from collection and clear the path
        If collImages.Contains(txtPhoto.Text) Then collImages.Remove(txtPhoto.Text)
        ' Clearing the text fires txtPhoto_TextChanged, which removes and disposes the preview.
        txtPhoto.Text = ""
    End Sub
    Private Sub btnBrowse1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse1.Click
        With OpenFileDialog1
            .Title = "Select File"
            .CheckFileExists = True
            .FileName = ""
            .Filter = "Picture file|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif|PDF|*.pdf|All files|*.*"
            Dim dg As DialogResult = .ShowDialog()
            ' Any result other than Cancel is accepted as a chosen file.
            If dg <> Windows.Forms.DialogResult.Cancel Then txtPhoto.Text = .FileName
        End With
    End Sub
    ''' <summary>
    ''' Picks the preview by file extension: images load directly, and a PDF is previewed from a
    ''' thumbnail of its first page. Other types, including .tif, which the browse filter allows,
    ''' leave the picture empty.
    ''' </summary>
    Private Sub txtPhoto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPhoto.TextChanged
        'display type of file
        Try
            ' The old image is detached before it is disposed, so the picture box never paints a
            ' disposed image. Image.FromFile keeps its file locked until the image is disposed.
            Dim oldImage As Image = picPhoto.Image
            picPhoto.Image = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
            Dim path As String
            If collImages.Contains(txtPhoto.Text) Then
                path = collImages(txtPhoto.Text)
            Else
                path = txtPhoto.Text
            End If
            If IO.File.Exists(path) Then
                Dim extn As String = IO.Path.GetExtension(path)
                If extn = ".bmp" OrElse extn = ".gif" OrElse extn = ".jpg" OrElse extn = ".jpeg" OrElse extn = ".png" Then
                    picPhoto.Image = Image.FromFile(path)
                ElseIf extn = ".pdf" Then
                    '*** display image from first page of pdf
                    Dim pdft As New PDFthumbnail.PDFthumbnail
                    ' GetTempFileName creates an empty file. The thumbnail goes to that name plus
                    ' ".jpg", and the Finally block deletes both.
                    Dim basefile As String = IO.Path.GetTempFileName
                    Dim tempfile As String = basefile & ".jpg"
                    Try
                        pdft.PDFThumbnail(path, tempfile)    'save image in temporary folder
                        Using img As Image = Image.FromFile(tempfile)
                            ' Copying into a new Bitmap lets the Using block release the file
                            ' lock, so the temporary jpg can be deleted straight away.
                            picPhoto.Image = New Bitmap(img)
                        End Using
                    Finally
                        IO.File.Delete(tempfile)
                        IO.File.Delete(basefile)
                    End Try
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Index 1 is the summary tab, which is rebuilt each time it is opened.
        If TabControl1.SelectedIndex = 1 Then
            LoadSummaryofThisPole()
        End If
    End Sub

    ''' <summary>
    ''' Skipped during loading. BringToFront puts this form back above the profile form after the
    ''' refresh.
    ''' </summary>
    Private Sub RedrawProfile()
        If bJustloading = False Then
            TheProfForm.RefreshProfile("")
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the event keeps the user in the row until id and distance are filled. Easting and
    ''' northing are recomputed from the ground line only when distance moves more than 0.05 from
    ''' OldChainage. For example, going from 120.00 to 120.04 keeps the old position, but 120.10
    ''' updates it.
    ''' </summary>
    Private Sub dgPoles_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgPoles.RowValidating
        'here chain is adjusted if data is over written please note
        Try
            dgPoles.CurrentCell.ErrorText = ""
            Dim ri As Short = CShort(e.RowIndex)
            If dgPoles.Rows.Item(ri).IsNewRow = False Then
                If IsDBNull(dgPoles("id", ri).Value) Then   'no data in column
                    dgPoles.CurrentCell = dgPoles("id", ri)
                    dgPoles.CurrentCell.ErrorText = "Insert a value"
                    e.Cancel = True
                ElseIf IsDBNull(dgPoles("distance", ri).Value) Then   'no data in column
                    dgPoles.CurrentCell = dgPoles("distance", ri)
                    dgPoles.CurrentCell.ErrorText = "Insert a value"
                    e.Cancel = True
                Else
                    ' During form load, positions are kept as stored rather than recomputed.
                    If Not FormLoading Then
                        If Math.Abs(dgPoles("distance", ri).Value - OldChainage) > 0.05 Then    '* chainage has changed
                            Dim pp As XY = GroundLine.GetENfromChainage(CSng(dgPoles("distance", ri).Value))
                            dgPoles("easting", ri).Value = pp.X
                            dgPoles("northing", ri).Value = pp.Y
                        End If
                    End If

                    '*** code to try and set no length,sunk values based on the ht.
                    If IsDBNull(dgPoles("length", ri).Value) And Not IsDBNull(dgPoles("heightag", ri).Value) Then
                        'ht changed
                        dgPoles("length", ri).Value = dgPoles("heightag", ri).Value
                        ' A height with no length is taken as an unsunk pole: length equals height
                        ' and sunk is 0.
                        dgPoles("sunk", ri).Value = 0
                    End If
                    If IsDBNull(dgPoles("diam", ri).Value) And Not IsDBNull(dgPoles("length", ri).Value) Then
                        '***get a typical diam from a round poles database e.g API race.
                        If IsPoleRound(dgPoles("structure", ri).Value) Then
                            dgPoles("diam", ri).Value = ApiModel.CalcAveDiam(CSng(dgPoles("length", ri).Value), "")
                        End If
                    End If
                End If
                ' The rename check sits outside the validation branches, so it also runs when
                ' validation has just cancelled the row.
                If IDOldValue <> "" Then    '*** id was changed so we need to check and rename id in attachment and construction tables.
                    If dgPoles("id", ri).Value <> IDOldValue Then
                        Dim sID As String = dgPoles("id", ri).Value
                        RenamePole(sID, IDOldValue)
                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub dgPoles_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs) Handles dgPoles.UserDeletingRow
        Try
            ' Only Yes deletes. No and Cancel both keep the row.
            Dim iResult As MsgBoxResult = MsgBox("Are you sure you want to delete this pole?", MsgBoxStyle.YesNoCancel, "Poles")
            If iResult <> MsgBoxResult.Yes Then     '*** cancel or No
                e.Cancel = True
            Else
                Try
                    ' Attachment and construction entries for the pole are removed only when
                    ' segments exist. If that cleanup fails, a message is shown, but the grid row
                    ' is still deleted.
                    If dt_segments.Rows.Count > 0 Then    '* segments exist, so remove this pole from them
                        Dim sPoleName As String = dgPoles("id", e.Row.Index).Value
                        DeleteaPoleFromSegs(sPoleName)  'delete from the attachment and constrn tables for segmnts
                        RedrawProfile()
                    End If
                Catch ex As Exception
                    MsgBox("Error in delete pole" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Poles")
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Works as a pair with dgSummary_CellValidating. PreVal holds the value from before the edit,
    ''' and an Easting or Northing change is written to the bound pole row only after the user
    ''' confirms. Answering No puts the old value back in the cell.
    ''' </summary>
    Private Sub dgSummary_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSummary.CellValidated
        Try
            Dim sRowTitle As String, dr As DataRow
            sRowTitle = dgSummary.Item(0, e.RowIndex).Value
            Select Case sRowTitle
                'NOTHING TO BE DONE FOR last 8 of tiploadresults table as cant be changed in grid
                Case "Easting", "Northing"
                    If dgSummary.Item(1, e.RowIndex).Value <> PreVal Then
                        Select Case MsgBox("Are you sure you want to edit this value?", MsgBoxStyle.YesNo, "Edit position")
                            Case MsgBoxResult.Yes
                                dr = BindS1.Current.row
                                dr.BeginEdit()
                                dr.Item(sRowTitle) = dgSummary.Item(1, e.RowIndex).Value
                                dr.EndEdit()
                            Case MsgBoxResult.No
                                dgSummary.Item(1, e.RowIndex).Value = PreVal
                        End Select
                    End If
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub dgSummary_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgSummary.CellValidating
        ' CellValidating fires before the edited value is committed, so column 1 still holds the
        ' old value saved in PreVal.
        Select Case dgSummary.Item(0, e.RowIndex).Value
            Case "Easting", "Northing"  'allow insertion of easting and northing values and saves current value
                PreVal = dgSummary.Item(1, e.RowIndex).Value
                'NOTHING TO BE DONE FOR last 8 of tiploadresults table as cant be changed in grid
            Case Else

        End Select
    End Sub

    Private Sub dgvConstr_CellMouseMove(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvConstr.CellMouseMove
        'make sure no accidental edits in cells in datagrid to be filled by combo box buttons, only allow change by clicking
        'index = -1 when not moving into a cell
        Try
            ' The column index is -1 when the pointer is over a row header, so nothing changes
            ' there.
            If e.ColumnIndex < 0 Then Exit Sub
            Dim sCol As String = dgvConstr.Columns.Item(e.ColumnIndex).Name
            Select Case sCol
                ' Only the construct column enters edit mode on entry. Every other column needs a
                ' keystroke or F2, which prevents edits by accident.
                Case "construct"
                    dgvConstr.EditMode = DataGridViewEditMode.EditOnEnter
                Case Else
                    dgvConstr.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "cellmousemove")
        End Try
    End Sub

End Class
