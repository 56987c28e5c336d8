Public Class SagTenAloneTests
    ''' <summary>
    ''' frmSagTenAlone as a host opens it: a conductor, span and stringing tension give the sags and
    ''' tensions at the standard, no-wind and wind temperatures; an emptied span gives the
    ''' calculation's own message and no new results.
    ''' </summary>
    <Fact>
    Public Sub SagTensionTableAndEmptySpanMessage()
        Dim api = SagTensionSetup.Api()
        Dim cond As Structures.modStructures.CondParameters = BririRex.clsBririRex.CondDB("AAAC7/4.50")
        Dim boxes As New List(Of String)
        Dim stage = 0
        Dim first As New Dictionary(Of String, String), rows = 0, rowsAfterEmpty = 0
        Dim tt As New Timer With {.Interval = 200}
        AddHandler tt.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    If f.GetType().Name = "MessageBoxForm" Then boxes.Add(f.Text) : f.Close()
                                Next
                                Dim frm = Application.OpenForms.OfType(Of SagTensionModule.frmSagTenAlone).FirstOrDefault
                                If frm Is Nothing Then Return
                                Select Case stage
                                    Case 0
                                        stage = 1
                                        frm.txtCode.Text = cond.Code
                                        frm.txtSpan.Text = "100"
                                        frm.txtkN.Text = "5"
                                        frm.txtActTemp.Text = "50"
                                        frm.BeginInvoke(New Action(Sub() frm.btnCalc1.PerformClick()))
                                    Case 1
                                        stage = 2
                                        rows = frm.dgv1.Rows.Count
                                        For Each r As DataGridViewRow In frm.dgv1.Rows
                                            If Not first.ContainsKey(r.Cells(0).Value) Then first(r.Cells(0).Value) = r.Cells(1).Value.ToString
                                        Next
                                        frm.txtSpan.Text = ""
                                        frm.BeginInvoke(New Action(Sub() frm.btnCalc1.PerformClick()))
                                    Case 2
                                        stage = 3
                                        rowsAfterEmpty = frm.dgv1.Rows.Count
                                        frm.Close()
                                End Select
                            End Sub
        tt.Start()
        ' As the program's start does for the older model: its units follow the loaded model's.
        BririRex.clsBririRex.Metric = PnWModel.clspnwmodel.Metric
        Dim form As New SagTensionModule.frmSagTenAlone(New BririRex.clsBririRex, BririRex.clsBririRex.CondDB, 603, False, 0, Nothing, Nothing)
        form.ShowDialog()
        tt.Stop()

        Dim num = Function(k As String) CSng(first(k).Split(" "c)(0))
        ' Level span at the stringing tension: the parabola w·L²/8T, w = mass · g (N/m).
        Assert.Equal(cond.Mass * 9.80665F * 100 ^ 2 / (8 * 5000), num("Sag @ standard temperature"), 2)
        ' Warmer than standard: lower tension, more sag; wind adds tension.
        Assert.True(num("Actual tension (Hor) no wind") < 5 And num("Sag (no wind condition)") > num("Sag @ standard temperature"))
        Assert.True(num("Actual tension (Hor) Wind 1") > num("Actual tension (Hor) no wind"))
        Assert.Equal({"CalculateResultsUsingClass"}, boxes)
        Assert.Equal(rows, rowsAfterEmpty)
    End Sub

    ''' <summary>
    ''' A working set in the database that holds another conductor, made the default: the default
    ''' conductor, outside the set, still gets its own breaking load, so the no-wind %CBL is its
    ''' tension over that CBL.
    ''' </summary>
    <Fact>
    Public Sub CodeOutsideTheWorkingSetUsesItsOwnBreakingLoad()
        Dim api = SagTensionSetup.Api()
        Dim files = {CStr(PnWModel.clspnwmodel.CommonInfo("dbpath")), CStr(PnWModel.clspnwmodel.CommonInfo("polesnwiresinipath"))}
        Dim saved = files.Select(Function(f) IO.File.ReadAllText(f)).ToArray
        Dim results As New List(Of String), code = "", boxes As New List(Of String)
        Dim tt As New Timer With {.Interval = 200}, stage = 0
        AddHandler tt.Tick, Sub()
                                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList() : boxes.Add(f.Text) : f.Close() : Next
                                Dim frm = Application.OpenForms.OfType(Of SagTensionModule.frmSagTenAlone).FirstOrDefault
                                If frm Is Nothing Then Return
                                Select Case stage
                                    Case 0
                                        stage = 1
                                        code = frm.txtCode.Text
                                        frm.txtSpan.Text = "100" : frm.txtkN.Text = "5" : frm.txtActTemp.Text = "50"
                                        frm.BeginInvoke(New Action(Sub() frm.btnCalc1.PerformClick()))
                                    Case 1
                                        stage = 2
                                        results = frm.dgv1.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) = "Actual tension (Hor) no wind").Select(Function(r) r.Cells(1).Value.ToString).ToList
                                        frm.Close()
                                End Select
                            End Sub
        Try
            tt.Start()
            Dim ds = api.GetDatasetFromSource()
            ds.Tables("CONDUCT").Select("code='ACSR6/1/3.00'")(0)("setname") = "Urban"
            Call New PnWModel.DataTablesFunctions().SaveTablestoXML(ds)
            ' Adding no conductors saves and loads the database again, as adding some does.
            api.AddConductorsToDB({})
            PnWModel.clspnwmodel.SetPnWOpt("misc", "defworkingset", "Urban")
            PnWModel.modCommonAPI_model.ReloadAndResetOptions()
            BririRex.clsBririRex.Metric = PnWModel.clspnwmodel.Metric
            Using form As New SagTensionModule.frmSagTenAlone(New BririRex.clsBririRex, BririRex.clsBririRex.CondDB, 603, False, 0, Nothing, Nothing)
                form.ShowDialog()
            End Using
        Finally
            For i = 0 To files.Length - 1 : IO.File.WriteAllText(files(i), saved(i)) : Next
            api.AddConductorsToDB({})
            PnWModel.modCommonAPI_model.ReloadAndResetOptions()
            tt.Stop()
        End Try
        Dim cbl = CType(BririRex.clsBririRex.CondDB(code), Structures.modStructures.CondParameters).CBL
        Assert.Empty(boxes)
        Assert.Equal(2, results.Count)
        Assert.Equal(CSng(results(0).Split(" "c)(0)) / cbl * 100, CSng(results(1).Split(" "c)(0)), 1)
    End Sub
End Class
