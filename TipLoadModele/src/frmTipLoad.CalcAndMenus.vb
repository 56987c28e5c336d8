Option Compare Text
Imports System.IO
Imports BririRex
Imports TiploadModel

Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The tip-load model (TiploadModel) the window calculates, opens and saves load cases through. Its
    ''' dt_Tip is the grid's table and its TipXML the circuits' stress-strain data.
    ''' </summary>
    Private TipModel As clsTiploadModel

    Private Sub CreateDB()
        TipModel = New clsTiploadModel(New PnWModel.clspnwmodel)
        dt_Tip = TipModel.dt_Tip
        TipXML = TipModel.TipXML
        AddHandler TipModel.NewPoleTypeToAdd, Sub() cmbPoles.Items.Add(TipModel.NewPoleType)
    End Sub

    ''' <summary>
    ''' Writes the ticks of the loads grid back to the options and gives the model the ticked load
    ''' cases in the grid's order. Hidden rows are the unnamed sections.
    ''' </summary>
    Private Sub SaveSelectedLoads()
        Try
            dgLoads.EndEdit()
            TipModel.ActiveLoadCases.Clear()
            For i As Short = 0 To dgLoads.Rows.Count - 1
                Dim r As DataGridViewRow = dgLoads.Rows(i)
                If r.Visible Then
                    Dim ticked As Boolean = CBool(r.Cells("selected").Value)
                    api.SetPnWOpt(loadsect(i), "selected", ticked.ToString)
                    If ticked Then TipModel.ActiveLoadCases(CStr(r.Cells("loadname").Value)) =
                        New LoadCase With {.ID = CStr(r.Cells("loadname").Value), .StrengthReductionFactor = CSng(r.Cells("strf").Value), .LoadingInIni = loadsect(i)}
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the ticked load cases through the model and shows the result. The report, the menus
    ''' and the profile read the results from the module's fields.
    ''' </summary>
    Private Sub CalcTipload()
        Try
            dgCcts.EndEdit()
            PassInfoToModel()
            Dim res As (String, Dictionary(Of String, Object)) = TipModel.CalcTiploadForAllCases()
            TipResult = res.Item1
            HtmlPanel1.Text = Replace(TipResult, CR, "<br>")
            mHTMLpanelText = HtmlPanel1.Text
            Polea = TipModel.Polea
            dictResults = TipModel.ResultsAll
            dtResult = TipModel.dtKingboltResults
            LoadsTicked = TipModel.LoadsTicked
            Array.Copy(TipModel.WorstDir, WorstDir, WorstDir.Length)
            Stay1 = New aStay With {.AttHt = txtStHt.ToSingle, .Gnd = txtStGnd.ToSingle, .Dir = txtStDir.ToSingle, .Wire = TipModel.oStay1.Code}
            Stay2 = New aStay With {.AttHt = txtStHt2.ToSingle, .Gnd = txtStGnd2.ToSingle, .Dir = txtStDir2.ToSingle, .Wire = TipModel.oStay2.Code}
            api.NumStays = TipModel.api.NumStays
            If clsBririRex.Metric Then lblFootStrength.Text = CStr(FootingStrength())
            If chkPlant.Checked Then DrawPlant(txtPlantDir.ToSingle)
            If chkPlant2.Checked Then DrawPlant(txtPlantDir2.ToSingle)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the pole, stays, plant and foundation from the form into the model, in the form's
    ''' units (the model converts them). A pole with a face and a side width is rectangular.
    ''' </summary>
    Private Sub PassInfoToModel()
        With TipModel.TiploadPoleObject
            .ID = txtID.Text
            .Height = txtHt.ToSingle
            .Length = txtLength.ToSingle
            .Sinking = txtSunk.ToSingle
            .AveDiam = txtAveDiam.ToSingle
            .GndDiam = .AveDiam
            .Face = txtFace.ToSingle
            .Side = txtSide.ToSingle
            .Round = Not (.Face > 0 And .Side > 0)
            .Flex = txtFlex.ToSingle
            .Orientation = txtOrient.ToSingle
            .Comment = txtComment.Text
            .PoleType = cmbPoles.Text
        End With
        PassStayToModel(TipModel.oStay1, chkStay, cmbStay1, txtStDir, txtStGnd, txtStHt)
        PassStayToModel(TipModel.oStay2, chkSt2, cmbStay2, txtStDir2, txtStGnd2, txtStHt2)
        With TipModel.oPlant1
            .Include = chkPlant.Checked
            .Code = cmbPlant.Text
            .Direction = txtPlantDir.ToSingle
            .AttachHt = txtPlantAtt.ToSingle
            .Load = txtFixedLoad.ToSingle
        End With
        With TipModel.oPlant2
            .Include = chkPlant2.Checked
            .Code = cmbPlant2.Text
            .Direction = txtPlantDir2.ToSingle
            .AttachHt = txtPlantAttHt2.ToSingle
        End With
        With TipModel.Foundation
            .SoilType = cmbSoil.Text
            .FootingDiameter = txtFooting.ToSingle
            .FootingFactor = txtFootingFactor.ToSingle
            .Sinking = txtSunk.ToSingle
            .PoleHeight = txtHt.ToSingle
        End With
    End Sub

    Private Sub PassStayToModel(st As StayObject, chk As CheckBox, cmb As ComboBox, txtDir As CustomControls.clsxTextBox, txtGnd As CustomControls.clsxTextBox, txtAttHt As CustomControls.clsxTextBox)
        st.Include = chk.Checked
        st.Code = GetStayWireCode(cmb.Text)
        st.Direction = txtDir.ToSingle
        st.AngletoGround = txtGnd.ToSingle
        st.AttachHt = txtAttHt.ToSingle
    End Sub

    ''' <summary>
    ''' Opens a v7 project held in a stream (from a file, or from the profile) through the model.
    ''' A merge adds the circuits only, so the form's other fields are left as they are.
    ''' </summary>
    Public Sub OpenTiploadFile(ByVal sStream As MemoryStream, ByVal Mergeonly As Boolean)
        Try
            TipModel.OpenTiploadFile(sStream, Mergeonly)
            If Mergeonly Then Exit Sub
            With TipModel.TiploadPoleObject
                txtID.Text = .ID
                cmbPoles.Text = .PoleType
                txtLength.Text = CStr(.Length)
                txtHt.Text = CStr(.Height)
                txtSunk.Text = CStr(.Sinking)
                txtAveDiam.Text = CStr(.AveDiam)
                txtFlex.Text = CStr(.Flex)
                txtOrient.Text = CStr(.Orientation)
                txtComment.Text = .Comment
            End With
            InsertStayIntoForm(TipModel.oStay1, chkStay, cmbStay1, txtStDir, txtStGnd, txtStHt)
            InsertStayIntoForm(TipModel.oStay2, chkSt2, cmbStay2, txtStDir2, txtStGnd2, txtStHt2)
            With TipModel.oPlant1
                chkPlant.Checked = .Include
                cmbPlant.Text = .Code
                txtPlantDir.Text = CStr(.Direction)
                txtPlantAtt.Text = CStr(.AttachHt)
                txtFixedLoad.Text = CStr(.Load)
            End With
            With TipModel.oPlant2
                chkPlant2.Checked = .Include
                cmbPlant2.Text = .Code
                txtPlantDir2.Text = CStr(.Direction)
                txtPlantAttHt2.Text = CStr(.AttachHt)
            End With
            With TipModel.Foundation
                cmbSoil.Text = .SoilType
                txtFooting.Text = CStr(.FootingDiameter)
                txtFootingFactor.Text = CStr(.FootingFactor)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub InsertStayIntoForm(st As StayObject, chk As CheckBox, cmb As ComboBox, txtDir As CustomControls.clsxTextBox, txtGnd As CustomControls.clsxTextBox, txtAttHt As CustomControls.clsxTextBox)
        chk.Checked = st.Include
        cmb.Text = st.Code
        txtDir.Text = CStr(st.Direction)
        txtGnd.Text = CStr(st.AngletoGround)
        txtAttHt.Text = CStr(st.AttachHt)
    End Sub

    ''' <summary>Adds the conductors of a v6 file to the databases, as the model does.</summary>
    Private Sub GetCondFromv6(ByVal opini As PNWCommon.IniReader, ByVal condcnt As Short)
        TipModel.OpenFilesClass.AddConductorFromv6FileIntoDatabase(opini, condcnt)
    End Sub

    Private Function AddPoleTypeIfNotThere(ByVal dr As DataRow) As Boolean
        Return TipModel.api.AddPoleTypeIfNotThere(dr)
    End Function

    ''' <summary>
    ''' The entry boxes of a stay follow its check box; bStayed tells the report that stay 1 is in.
    ''' </summary>
    Private Sub chkStay_CheckedChanged(sender As Object, e As EventArgs) Handles chkStay.CheckedChanged, Me.Load
        bStayed = chkStay.Checked
        For Each c As Control In {txtStHt, txtStDir, txtStGnd, cmbStay1}
            c.Enabled = chkStay.Checked
        Next
    End Sub

    Private Sub chkSt2_CheckedChanged(sender As Object, e As EventArgs) Handles chkSt2.CheckedChanged, Me.Load
        For Each c As Control In {txtStHt2, txtStDir2, txtStGnd2, cmbStay2}
            c.Enabled = chkSt2.Checked
        Next
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        OpenTiploadFile()
    End Sub

    Private Sub MergeTiploadFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MergeTiploadFileToolStripMenuItem.Click
        OpenTiploadFile("", True)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        SavetoXML()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintToolStripMenuItem.Click
        Printout(Me)
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click, CloseToolStripMenuItem1.Click
        Close()
    End Sub

    ''' <summary>Hands the project back to the profile that opened the window.</summary>
    Private Sub SaveDataToProfileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveDataToProfileToolStripMenuItem.Click
        mSavedStream = SavetoStream()
        mHTMLpanelText = HtmlPanel1.Text
        mUserCLickedSaveDatatoProfiler = True
        Close()
    End Sub

    Private Sub ImportFromExcelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFromExcelToolStripMenuItem.Click
        With OpenFileDialog1
            .Filter = "Excel file (*.xls,*.xlsx)|*.xls;*.xlsx"
            .FileName = ""
            If .ShowDialog() = DialogResult.OK Then ImportCircuitsFromExcel(.FileName)
        End With
    End Sub

    ''' <summary>
    ''' Adds a circuit row for each row of the workbook's first sheet. The first row names the
    ''' columns as the grid's table does (Circuit ID, Angle, Conductor, Attach Ht ...); other
    ''' columns are ignored and blank cells keep the new row's defaults.
    ''' </summary>
    Friend Sub ImportCircuitsFromExcel(ByVal aFile As String)
        Try
            Dim sheet As DataTable = New ExcelWrapper.ExcelFile(aFile).GetFirstSheet(Nothing)
            For Each r As DataRow In sheet.Rows
                Dim nr As DataRow = dt_Tip.NewRow
                For Each c As DataColumn In sheet.Columns
                    If dt_Tip.Columns.Contains(c.ColumnName) AndAlso Not IsDBNull(r(c)) Then nr(c.ColumnName) = r(c)
                Next
                dt_Tip.Rows.Add(nr)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Import from Excel")
        End Try
    End Sub

    ''' <summary>
    ''' For each load case of the last calculation: the loads at each wind direction (every
    ''' tiploads/step degrees; one row for a case with no wind).
    ''' </summary>
    Private Sub FullReportToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles FullReportToolStripMenuItem1.Click
        Dim dt As New DataTable
        For Each c In {"Load case", "Wind direction", "Conductor tension", "Conductor tension direction", "Plant load", "Load on pole", "Tipload"}
            dt.Columns.Add(c)
        Next
        Dim iStep As Short = CShort(api.GetPnWOpt("tiploads", "step", "10"))
        For n As Short = 1 To TipModel.LoadNames.Count
            Dim ld As String = TipModel.LoadNames(n)
            Dim NoWind As Boolean = NotaWindLoad(ld)
            For i As Short = 0 To If(NoWind, 0, 359) Step iStep
                Dim a As PnWModel.Structures1.loadsByWindAngle = TipModel.FullReport(n, i)
                dt.Rows.Add(ld, If(NoWind, "No wind", i.ToString), Math.Round(Math.Sqrt(a.xFtMWL ^ 2 + a.yFtMWL ^ 2), 2),
                            Math.Round(PnWModel.clspnwmodel.RRA(a.xFtMWL, a.yFtMWL), 0), Math.Round(Math.Sqrt(a.xPlantLoad_MWL ^ 2 + a.yPlantLoad_MWL ^ 2), 2),
                            Math.Round(Math.Sqrt(a.xWindOnStructure ^ 2 + a.yWindOnStructure ^ 2), 2), Math.Round(Math.Sqrt(a.xMWL ^ 2 + a.yMWL ^ 2), 2))
            Next
        Next
        ShowTable("Full report", dt)
    End Sub

    ''' <summary>For each load case of the last calculation: the wind direction that gives its worst tipload.</summary>
    Private Sub WindAnglesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WindAnglesToolStripMenuItem.Click
        Dim dt As New DataTable
        For Each c In {"Load case", "Worst wind direction", "Tipload", "Direction"}
            dt.Columns.Add(c)
        Next
        For Each ld As String In dictResults.Keys
            Dim r As Dictionary(Of String, Object) = dictResults(ld)
            dt.Rows.Add(ld, If(NotaWindLoad(ld), "N/A", r("worst dir").ToString), r("load"), r("direction"))
        Next
        ShowTable("Wind angles", dt)
    End Sub

    Private Sub ShowTable(ByVal title As String, ByVal dt As DataTable)
        Dim f As New Form With {.Text = title, .Owner = Me, .Size = New Size(700, 400), .Icon = Icon}
        f.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = dt, .ReadOnly = True, .AllowUserToAddRows = False})
        f.Show()
    End Sub

End Class
