Imports cls2Stays

Public Class StaysTests
    Private ReadOnly api As PnWModel.clspnwmodel = ModelSetup.Api()

    ''' <summary>Opens the stays window as its host does, with an INI that lists two strength groups.</summary>
    Private Function OpenStays() As frmStaysModule
        Dim ini = IO.Path.Combine(ModelSetup.DataDir, "stays.ini")
        IO.File.WriteAllText(ini, "[strengthgroups]" & vbCrLf & "1=S1;100" & vbCrLf & "2=S2;80" & vbCrLf)
        Settings.GetData("Stays;" & ini & ";;1.0")
        Dim frm As New frmStaysModule
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Private Shared Sub Click(b As Button)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OneStayTakesTheTipLoadAboutTheFlexPointAndShowsTheWireLoading()
        Using frm = OpenStays(), closer As New ModalCloser
            Assert.Equal({"S1", "S2"}, frm.comboGrade.Items.Cast(Of String))
            ' 10 kN at the 10 m tip, stay opposite it at 8 m and 45°: 12.5 kN across, 17.68 along.
            frm.txtTipLd0.Text = "10" : frm.txtTipDir0.Text = "0" : frm.txtPl0.Text = "10"
            frm.txtDir0.Text = "180" : frm.txtSt0.Text = "8" : frm.txtStDir0.Text = "45"
            frm.txtCode.Text = "SCGZ7/4.00"
            frm.btnCalc0.PerformClick()
            Assert.Equal("17.68", frm.lblLoad0.Text)
            Assert.Equal("12.5", frm.lblVer0.Text)
            Assert.Equal("Stay wire loading: 19%", frm.ResultHtmlLabel.Text)
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub TwoStaysShareTheLoadOnlyWhenTheyStandEitherSideOfIt()
        Using frm = OpenStays(), closer As New ModalCloser
            ' Stays at 150° and 210° either side of the pull at 180°: 100 kN·m / (2 · 8 · sin 37.8°).
            frm.txtTip.Text = "10" : frm.txtDir.Text = "0" : frm.txtPoleHt.Text = "10"
            frm.txtA1.Text = "8" : frm.txtG1.Text = "45" : frm.txtDir1.Text = "150"
            frm.txtA2.Text = "8" : frm.txtG2.Text = "45" : frm.txtDir2.Text = "210"
            Click(frm.Button1)
            Assert.Equal("10.21", frm.lblR1.Text)
            Assert.Equal("10.21", frm.lblR2.Text)
            Assert.Equal("14.43", frm.lblVert.Text)
            Assert.Empty(closer.Titles)
            ' Both stays on one side of the pull (100° and 150°): the code's own check refuses them.
            frm.txtDir1.Text = "100" : frm.txtDir2.Text = "150"
            Click(frm.Button1)
            Application.DoEvents()
            Assert.Equal({"Stays"}, closer.Titles)
            Assert.Equal("", frm.lblR1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ASidewalkStayTakesTheTipLoadOverItsArmAtTheCableAngle()
        Using frm = OpenStays(), closer As New ModalCloser
            frm.TabControl1.SelectedTab = frm.TabPage4
            Application.DoEvents()
            ' Ø from the geometry: atan((3 - 0.5 - 0.15) / 5) = 25.2°, so 10 · 10 / (3 · cos Ø) = 36.8.
            frm.SidewalkTiploadTextBox.Text = "10" : frm.txtHtSS.Text = "10" : frm.txtD.Text = "3"
            frm.txtX.Text = "0.5" : frm.txtDiam.Text = "300" : frm.txtHc.Text = "5"
            frm.btnSidewalk.PerformClick()
            Assert.Equal("36.83", frm.SidewalkResultLabel.Text)
            ' A given Ø of 60° halves the cosine.
            frm.txtAngleSS.Text = "60"
            frm.btnSidewalk.PerformClick()
            Assert.Equal("66.67", frm.SidewalkResultLabel.Text)
            Assert.Empty(closer.Titles)
        End Using
    End Sub
End Class
