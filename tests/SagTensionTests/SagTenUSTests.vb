Public Class SagTenUSTests
    ''' <summary>
    ''' The segments window's way in (clsCT1.ShowTheUI): the conductor search picks a conductor, Calculate
    ''' fills the results, and a ticked row goes back to the caller with the window's state.
    ''' </summary>
    <Fact>
    Public Sub SearchCalculateAndReturnARow()
        Dim api = SagTensionSetup.Api()
        Dim boxes As New List(Of String)
        Dim stage = 0, rows = 0
        Dim picked = "", h60 As Object = Nothing
        Dim tt As New Timer With {.Interval = 200}
        AddHandler tt.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    If f.GetType().Name = "MessageBoxForm" Then boxes.Add(f.Text) : f.Close()
                                Next
                                Dim frm = Application.OpenForms.OfType(Of clsCTConn.frmSagTenUS).FirstOrDefault
                                Dim cs = Application.OpenForms.OfType(Of clsCTConn.frmCondSearch).FirstOrDefault
                                If frm Is Nothing Then Return
                                Select Case stage
                                    Case 0
                                        stage = 1
                                        frm.BeginInvoke(New Action(Sub() frm.btnCondsearch.PerformClick()))
                                    Case 1
                                        If cs Is Nothing Then Return
                                        stage = 2
                                        cs.txtSearch.Text = "477"
                                        cs.lstConds.SelectedIndex = 0
                                        cs.BeginInvoke(New Action(Sub() cs.btnOK.PerformClick()))
                                    Case 2
                                        If cs IsNot Nothing Then Return
                                        stage = 3
                                        picked = frm.concantenated_Conductor_NameComboBox.Text
                                        frm.BeginInvoke(New Action(Sub() frm.btnCalc.PerformClick()))
                                    Case 3
                                        stage = 4
                                        rows = frm.dgvResults.Rows.Count
                                        For Each r As DataGridViewRow In frm.dgvResults.Rows
                                            If r.Cells("label").Value = "60d" Then r.Cells("include").Value = True : h60 = r.Cells("H final").Value
                                        Next
                                        frm.BeginInvoke(New Action(Sub() frm.btntoSeg.PerformClick()))
                                End Select
                            End Sub
        tt.Start()
        Dim ct As New clsCTConn.clsCT1(False, api) With {.MES = 600, .DefCond = "795 kcmil 26/7 ACSR", .UseForSegment = True}
        ct.ShowTheUI(True)
        tt.Stop()

        Assert.Empty(boxes)
        Assert.Equal("477 kcmil 26/7 ACSR", picked)
        Assert.True(rows >= 5, "results rows: " & rows)
        Assert.Equal(picked, ct.Temp_Tens("condcode"))
        Assert.Equal(CSng(h60), CSng(ct.Temp_Tens("60d").tension))
        Assert.Contains("477 kcmil 26/7 ACSR", ct.XMLcontents)
    End Sub

    ''' <summary>
    ''' Closed without "Return", the window hands nothing back: callers test Temp_Tens for Nothing,
    ''' also after an earlier call returned rows.
    ''' </summary>
    <Fact>
    Public Sub ClosedWithoutReturnGivesNothing()
        Dim api = SagTensionSetup.Api()
        clsCTConn.modVariables.TempTens = New Dictionary(Of String, Object) From {{"condcode", "earlier"}}
        Dim tt As New Timer With {.Interval = 200}
        AddHandler tt.Tick, Sub()
                                Dim frm = Application.OpenForms.OfType(Of clsCTConn.frmSagTenUS).FirstOrDefault
                                If frm IsNot Nothing Then frm.Close()
                            End Sub
        tt.Start()
        Dim ct As New clsCTConn.clsCT1(False, api) With {.MES = 600, .UseForTipload = True}
        ct.DoCalcs(True)
        tt.Stop()
        Assert.Null(ct.Temp_Tens)
    End Sub

    ''' <summary>
    ''' The window as the host opens it, in metric display: k and the effective weight are weights per
    ''' length, so lb/ft shows as N/m and kg/m.
    ''' </summary>
    <Fact>
    Public Sub MetricDisplayConvertsTheWeightsPerLength()
        Dim api = SagTensionSetup.Api()
        Using closer As New ModalCloser
            Call New clsCTConn.clsCT1(False, api).ShowTheUI(False)
            Dim frm = Application.OpenForms.OfType(Of clsCTConn.frmSagTenUS).Single
            frm.SPanFtTxtBox.Text = "300"
            Try
                Dim shown = Function(inMetric As Boolean)
                                frm.chkIsMetric.Checked = inMetric
                                frm.btnCalc.PerformClick()
                                Return frm.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) (CSng(r.Cells("k").Value), CSng(r.Cells("effectiveweight").Value))).ToList
                            End Function
                Dim lbft = shown(False)
                Dim metric = shown(True)
                ' k (the load case's constant) and the bare weight (the least, with no wind or ice)
                ' are the same in both displays.
                Assert.Equal(lbft.Max(Function(r) r.Item1) * 14.5939, metric.Max(Function(r) r.Item1), 1)
                Assert.Equal(lbft.Min(Function(r) r.Item2) * 1.48816, metric.Min(Function(r) r.Item2), 1)
            Finally
                frm.Close()
            End Try
            Assert.Empty(closer.Titles)
        End Using
    End Sub
End Class
