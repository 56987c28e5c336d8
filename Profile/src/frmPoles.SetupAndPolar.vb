' Sets up the pole-editing form's grids, data bindings, tooltip and lookup lists from shared
' module tables, shows a summary of the current pole, and draws a small plan sketch of that pole's
' circuit directions and stay. BindS1 over dt_profpoles holds the current pole: the bound
' controls, PolesNav, LoadSummaryofThisPole and DrawPolar all read it. SummRows maps column names
' to display labels and is filled by SetupSomeData, so it must run before HideColumnsInMainGrid
' and LoadSummaryofThisPole can relabel anything. Every method catches its own exceptions and
' reports them in a message box instead of passing them to the caller.
Option Compare Text

Imports clsProfileCommon
Imports PNWCommon
Imports PnWModel

Partial Public Class frmPoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dgConstr from dt_constr and adds a combo column whose choices are the constructions of
    ''' the named set, or of every set when that name is blank or matches no rows.
    ''' </summary>
    Private Sub SetupConstructionsCombo(ByVal WorkingSetFilter As String)
        Try
            dgvConstr.DataSource = dt_constr

            ' get this first!

            Dim dvConstructions As New DataView
            dvConstructions.Table = clspnwmodel.Constructions_table

            ' The Select runs before the blank-name test, so a blank name is still looked up. For
            ' example, a set with no constructions falls through to the empty filter, so the combo
            ' lists every construction rather than none.
            If clspnwmodel.Constructions_table.Select("setname='" & WorkingSetFilter & "'").Count > 0 _
                AndAlso WorkingSetFilter <> "" Then
                dvConstructions.RowFilter = "setname='" & WorkingSetFilter & "'"

            Else
                dvConstructions.RowFilter = ""

            End If

            Dim ConstrCombo As New DataGridViewComboBoxColumn
            With ConstrCombo
                .DataSource = dvConstructions
                .DataPropertyName = "code"
                .HeaderText = "Construction"
                .ValueMember = "code"
                .DisplayMember = .ValueMember
                .Width = 100
                .Name = "construct"
                .DisplayIndex = dgvConstr.Columns("attht").DisplayIndex + 1
            End With

            dgvConstr.Columns.Add(ConstrCombo)

            With dgvConstr

                .Columns("voltage").ReadOnly = True
                .Columns("descr").ReadOnly = True
                .Columns("segment").ReadOnly = True

                .Columns("unique").Visible = False
                .Columns("pole").Visible = False
                .Columns("code").Visible = False
                .Columns("attachHt").Visible = False
                .Columns("attachOutreach").Visible = False
                .Columns("attachOrder").Visible = False

                ' These three arrays are read by the same index, so an entry added to one must be
                ' added to the others at the same position.
                Dim sCol() As String = {"attht", "segment", "label", "voltage", "descr"}
                Dim sHead() As String = {"Attach Ht", "Segment", "Label", "Voltage", "Description"}
                Dim nWidth() As Short = {65, 80, 80, 80, 80}
                For i As Short = 0 To sCol.Length - 1
                    .Columns(sCol(i)).HeaderText = sHead(i)
                    .Columns(sCol(i)).Width = nWidth(i)
                Next

                .AllowUserToDeleteRows = True
                .AllowUserToOrderColumns = False
                .AllowUserToResizeRows = False

            End With

            ' Turns the spacing-rules button on or off to match the loaded rules table.
            CheckForRulesFile()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub SetupTooltips()
        Try

            Dim tip As New ToolTip
            tip.AutoPopDelay = 5000
            tip.InitialDelay = 1000
            tip.ReshowDelay = 500
            tip.ShowAlways = True

            tip.SetToolTip(picPhoto, "Click to enlarge image")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    Private Sub SetupBindings()

        Try

            ' Each binding follows whatever row BindS1 is positioned on, so moving with PolesNav
            ' refreshes all these controls together.
            txtPhoto.DataBindings.Add(New Binding("text", BindS1, "photo"))
            txtStayDir.DataBindings.Add(New Binding("text", BindS1, "staydir"))
            txtStayHt.DataBindings.Add(New Binding("text", BindS1, "stayht"))
            txtStayAngle.DataBindings.Add(New Binding("text", BindS1, "stayangle"))
            chkStayed.DataBindings.Add(New Binding("checked", BindS1, "stayed"))
            chkExternalTipload.DataBindings.Add(New Binding("checked", BindS1, "externaltiploadcalc"))
            cmbPlant.DataBindings.Add(New Binding("text", BindS1, "poleMountPlant"))
            txtPlantDir.DataBindings.Add(New Binding("text", BindS1, "plantOrient"))
            txtPlantHt.DataBindings.Add(New Binding("text", BindS1, "plantAttachHt"))
            chkPlant1New.DataBindings.Add(New Binding("checked", BindS1, "plantisNew"))


            PolesNav.BindingSource = BindS1

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    ''' <summary>
    ''' Relabels the main grid's columns from SummRows, hides the detail columns, and sets widths
    ''' for the rest.
    ''' </summary>
    Private Sub HideColumnsInMainGrid()
        Try

            For Each column As DataGridViewColumn In dgPoles.Columns
                If SummRows.Contains(column.Name) Then
                    column.HeaderText = SummRows.Item(column.Name)
                End If

                ' Option Compare Text makes these Case matches ignore case, so mixed-case names
                ' such as "Easting" still match the lower-cased names that SetupDataStuff gives
                ' the grid's columns.
                Select Case column.Name
                    Case "Easting", "Northing", "foundationCode", "soilCode",
                    "glDiameter", "poleMountPlant", "numConstructions", "constrCode",
                    "attachHt", "constrOrient", "constrVoltage", "remarks", "plantAttachHt",
                     "plantOrient", "colour",
                    "dwghdl", "photo", "stayed", "stayht", "stayangle", "staydir", "staycode",
                    "Structure",
                        "externaltiploadcalc", "plantisnew", "eastingprevious", "northingprevious"
                        column.Visible = False
                    ' A "pole type" column keeps its current width; "id" gets 180 and every other
                    ' visible column gets 80.
                    Case "pole type"
                    Case "id"
                        column.Width = 180
                    Case Else
                        column.Width = 80
                End Select
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub SetupDataStuff()
        Try
            ' BindS1 and dgPoles use separate views of dt_profpoles, both sorted by distance. They
            ' show the same order, but each keeps its own current position.
            BindS1.DataSource = dt_profpoles
            BindS1.Sort = "Distance"

            Dim dvProfPoles As New DataView
            dvProfPoles.Table = dt_profpoles
            dvProfPoles.Sort = "distance"
            dgPoles.DataSource = dvProfPoles
            ' The code names the grid's columns in lower case: .NET finds them whatever the case, Mono only as written.
            For Each c As DataGridViewColumn In dgPoles.Columns : c.Name = c.Name.ToLower : Next
            dgPoles.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText


            ' Gives dt_stru a single "code" column and one "User defined" row only while the table
            ' has no columns, so a table that is already built is left as it is.
            If dt_stru.Columns.Count <= 0 Then
                dt_stru.Columns.Add(New DataColumn("code", GetType(String)))

                Dim dR As DataRow = dt_stru.Rows.Add()
                dR.Item("code") = "User defined"

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Adds dgSummary's two read-only columns, fills the label map, and loads the plant choices.
    ''' </summary>
    Private Sub SetupSomeData()
        Try

            With dgSummary

                .Columns.Add("Property", "Property")
                .Columns.Add("Value", "Value")
                .RowHeadersVisible = False
                .Columns(0).ReadOnly = True
                .Columns(1).ReadOnly = True

            End With

            ' Collection.Add takes the item first and the key second, so each key is a column name
            ' and each item is its label. For example, SummRows.Item("distance") returns
            ' "Chainage".
            With SummRows
                .Add("Pole ID", "id")
                .Add("Chainage", "distance")
                .Add("Ht above ground", "heightag")
                .Add("Pole type", "structure")
                .Add("Average diameter", "diam")
                .Add("Orientation", "strorient")
            End With


            Dim p As structures.modStructures.aPlant
            ' The blank first item lets a pole be set to no plant; after it comes each code from
            ' PlantDB in order.
            cmbPlant.Items.Add("")
            For Each p In clspnwmodel.PlantDB
                cmbPlant.Items.Add(p.code)

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub CheckForRulesFile()
        Try

            ' RulesFile and the button's Enabled state always change together, set from whether
            ' dtConstrRules has any rows.
            If dtConstrRules.Rows.Count > 0 Then
                RulesFile = True
                btnSpacRules.Enabled = True

            Else
                RulesFile = False
                btnSpacRules.Enabled = False

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub SetUpAveDiameters()
        Try

            ' Only fills a diameter that is blank where a length is known; values that already
            ' exist are never recalculated.
            For Each poleRow As DataGridViewRow In dgPoles.Rows
                If IsDBNull(poleRow.Cells("diam").Value) And
                    Not IsDBNull(poleRow.Cells("length").Value) Then
                    ' Non-round structures keep a blank diameter, because only round poles are
                    ' sent to CalcAveDiam, here with an empty second argument.
                    If ProfileFunctions.modProfile.IsPoleRound(poleRow.Cells("structure").Value) Then
                        poleRow.Cells("diam").Value = ApiModel.CalcAveDiam(poleRow.Cells("length").Value, "")
                    Else '"rectangular, oval, lattice or special
                    End If

                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub PutPolesListIntoCombo()
        Try

            Dim dr As DataRow
            ' A Nothing filter returns every row, sorted by distance, so the combo lists pole ids
            ' in chainage order; items are appended to whatever the combo already holds.
            Dim drsPoles As DataRow() = dt_profpoles.Select(Nothing, "distance")
            For Each dr In drsPoles
                cmbGotoPole.Items.Add(dr.Item("id"))
            Next


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub PoleRowChanged(sender As Object, e As DataRowChangeEventArgs)
        ' Does nothing while ProfileFunctions.modProfile.JustDrawing is set.
        If ProfileFunctions.modProfile.JustDrawing = True Then Exit Sub

        If TabControl1.SelectedIndex = 0 Then
        End If


    End Sub
    ''' <summary>
    ''' Clears Panel1 and marks its centre with a red dot, then draws a line toward each
    ''' neighbouring pole on the current pole's circuits and, if the pole is stayed, its stay
    ''' direction. The panel's width serves as the sketch's diameter.
    ''' </summary>
    Private Sub DrawPolar()
        Try

            Dim wid As Short = Panel1.Width
            Dim drStay As DataRow()
            Dim drStays As DataRow
            Dim drSt As DataRow()
            Dim drS As DataRow
            Dim j As Short
            '
            Dim p1 As New Pen(Brushes.Aqua, 1)

            With Panel1
                Using g As Graphics = .CreateGraphics
                    g.Clear(Panel1.BackColor)
                    g.FillEllipse(Brushes.Red, CInt(wid / 2 - 5), CInt(wid / 2 - 5), 10, 10)
                End Using
            End With

            p1.Width = 2
            p1.Color = Color.Black
            p1.Dispose()

            Dim CColl As New Collection
            Dim dvAttPts As New DataView
            Dim dtAttPts As New DataTable

            ' With no poles, or a current pole with an empty id, only the cleared panel and centre
            ' dot remain.
            If BindS1.Count <= 0 Then Exit Sub

            Dim drv As DataRowView = BindS1.Current
            Dim dr As DataRow = drv.Row

            If dr.Item("id").ToString.Length <= 0 Then Exit Sub

            Dim sPoleID As String = dr.Item("id")
            dvAttPts.Table = dt_seg_attpt
            ' Collects this pole's included attachment points in chain order; each one names a
            ' strsection whose neighbours are looked up next.
            dvAttPts.RowFilter = "id='" & sPoleID & "' AND include"
            dvAttPts.Sort = "chain"
            dtAttPts = dvAttPts.ToTable
            drStay = dtAttPts.Select

            If drStay.Count > 0 Then
                For Each drStays In drStay
                    ' For each section, every included attachment point is listed by chain and the
                    ' current pole is found in that list. For example, with poles A, B, C at
                    ' rising chain, B (j=1) gets lines toward A and C, while A (j=0) gets only a
                    ' line toward B.
                    drSt = dt_seg_attpt.Select("strsection='" & drStays.Item("strsection") & "' AND include=TRUE", "chain")
                    For j = 0 To drSt.Count - 1
                        drS = drSt(j)
                        If drS.Item("id") = drStays.Item("id") Then
                            If j > 0 Then DrawPolarCCT(drS.Item("id"), drSt(j - 1).Item("id"))
                            If j < drSt.Count - 1 Then DrawPolarCCT(drS.Item("id"), drSt(j + 1).Item("id"))
                            Exit For
                        End If
                    Next
                Next
            End If

            If dr.Item("stayed") Then
                DrawStay(dr.Item("staydir"))
            End If


        Catch ex As Exception
            MsgBox("drawpolar" & ControlChars.NewLine & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Draws a black line from the panel centre out to its edge (radius wid/2), pointing from pole1
    ''' toward pole2.
    ''' </summary>
    Private Overloads Sub DrawPolarCCT(pole1 As String, pole2 As String)
        Try

            Using p1 As New Pen(Brushes.Aqua, 1)
                Dim wid As Short = Panel1.Width
                p1.Width = 2
                p1.Color = Color.Black

                ' Both ids must exist in dt_profpoles: an empty result makes dr1(0) or dr2(0)
                ' throw, and the message box catches it.
                Dim dr1() As DataRow = dt_profpoles.Select("id='" & pole1 & "'")
                Dim dr2() As DataRow = dt_profpoles.Select("id='" & pole2 & "'")

                Dim angle As Single = Util.GetAngleEN(dr1(0).Item("easting"), dr1(0).Item("northing"),
dr2(0).Item("easting"), dr2(0).Item("northing"))

                ' The end point takes x from Sin and y from Cos of (180 - angle), scaled by half
                ' the width and offset from the centre.
                Dim linex As Short = CShort(wid / 2 + Sin(180 - angle) * wid / 2)
                Dim liney As Short = CShort(wid / 2 + Cos(180 - angle) * wid / 2)

                With Panel1
                    Using g As Graphics = .CreateGraphics
                        g.DrawLine(p1, CInt(wid / 2), CInt(wid / 2), linex, liney)
                    End Using
                End With
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Drawcct")

        End Try
    End Sub
    ''' <summary>
    ''' Draws the stay as a red line two-thirds as long as a circuit line (radius wid/3), ending in
    ''' a 4-pixel circle, so it stands apart from the circuit lines.
    ''' </summary>
    Private Sub DrawStay(ByVal StDir As Single)
        Try

            Using sg1 As New Pen(Drawing.Color.Red, 2)
                Dim wid As Short = Panel1.Width
                Dim linex As Short = CShort((wid / 2) + (Sin(180 - StDir) * wid / 3))
                Dim liney As Short = CShort((wid / 2) + (Cos(180 - StDir) * wid / 3))
                With Panel1
                    Using g As Graphics = .CreateGraphics
                        g.DrawLine(sg1, CInt(wid / 2), CInt(wid / 2), linex, liney)
                        g.DrawEllipse(sg1, linex - 2, liney - 2, 4, 4)
                    End Using

                End With
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Draw stay")

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds dgSummary from the current pole's row, then refreshes the dependent tabs, polar
    ''' sketch, uplift label and colour button.
    ''' </summary>
    Private Sub LoadSummaryofThisPole()
        Try

            Dim ColName As String


            Dim drv As DataRowView = BindS1.Current
            If drv Is Nothing Then Exit Sub
            Dim drpole As DataRow = drv.Row

            ' ID_polesummary is set before the height check, so IndicateForUplift and the other
            ' loaders see the new pole even when the summary exits early.
            ID_polesummary = drpole.Item("id")
            If IsDBNull(drpole.Item("heightag")) Then Exit Sub

            dgSummary.Rows.Clear()

            With dgSummary

                ' i counts the summary rows added so far and skips no index, because hidden
                ' columns use Continue For before any row is added.
                Dim i As Short = -1
                For col As Integer = 0 To modProfile.dt_profpoles.Columns.Count - 1
                    Select Case modProfile.dt_profpoles.Columns(col).ColumnName
                        Case "foundationCode", "soilCode", "glDiameter", "poleMountPlant", "numConstructions",
                        "constrCode", "attachHt", "constrOrient", "constrVoltage", "remarks", "plantAttachHt",
                        "plantOrient", "dwghdl", "photo", "stayed", "stayht", "staydir", "stayangle",
                        "colour", "externaltiploadcalc", "New", "plantisnew", "eastingprevious",
                        "northingprevious"
                            Continue For
                        ' Easting and northing are the only values left editable in the summary;
                        ' every other value shown is read-only.
                        Case "easting", "northing"
                            .Rows.Add()
                            i = i + 1

                            dgSummary.Item(1, i).Value = drpole.Item(col)
                            ColName = modProfile.dt_profpoles.Columns(col).ColumnName
                            ' Uses the SummRows label when one exists, otherwise the raw column
                            ' name.
                            If SummRows.Contains(ColName) Then
                                dgSummary.Item(0, i).Value = SummRows.Item(ColName)
                            Else
                                dgSummary.Item(0, i).Value = modProfile.dt_profpoles.Columns(col).ColumnName
                            End If

                            dgSummary.Item(1, i).ReadOnly = False

                        Case Else
                            .Rows.Add()
                            i = i + 1
                            dgSummary.Item(1, i).Value = drpole.Item(col)

                            ColName = modProfile.dt_profpoles.Columns(col).ColumnName
                            If SummRows.Contains(ColName) Then
                                dgSummary.Item(0, i).Value = SummRows.Item(ColName)

                            Else
                                dgSummary.Item(0, i).Value = modProfile.dt_profpoles.Columns(col).ColumnName

                            End If
                            dgSummary.Item(1, i).ReadOnly = True

                    End Select
                Next

            End With

            ' The sketch is drawn only when LoadTiploadResults reports success.
            If LoadTiploadResults(drpole) = True Then
                DrawPolar()


            End If

            LoadConstructionsTab()
            IndicateForUplift()

            ' bJustloading stays set while the attachment-height tab, colour button and
            ' circuit-loads grid are filled.
            bJustloading = True
            LoadUpAttHtsTab()


            If Not IsDBNull(drpole.Item("colour")) Then
                ' The pole's colour is stored as an ARGB integer; a null value shows as white.
                btnColour.BackColor = Color.FromArgb(drpole.Item("colour"))
            Else
                btnColour.BackColor = Color.White
            End If

            CreateCCTLoadsGrid()

            bJustloading = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" &
                   Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Shows whether the current pole has uplift, read from PolesDet under ID_polesummary, so
    ''' LoadSummaryofThisPole must set that id first.
    ''' </summary>
    Private Sub IndicateForUplift()
        Try
            'Check for uplift here for those who want assessment.

            If modProfile.UsingStressStrainModule Then
                ' When the stress-strain module is in use, the uplift label is cleared and no
                ' assessment is shown.
                lblUplift.Text = ""
                Exit Sub
            Else
                Dim poledet As ProfileFunctions.PoleDetails = CType(PolesDet.Item(ID_polesummary), ProfileFunctions.PoleDetails)
                If poledet.Uplift = True Then
                    lblUplift.Text = "Uplift: YES"
                    lblUplift.ForeColor = Color.Red
                Else
                    lblUplift.Text = "Uplift: No"
                    lblUplift.ForeColor = Color.Green
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information,
                   Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" &
                   Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
