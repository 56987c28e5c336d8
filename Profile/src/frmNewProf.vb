''' <summary>
''' A new profile: its title and how its ground is entered (the kind the ground table starts from).
''' </summary>
Public Class frmNewProf
    Inherits Form
    Private ReadOnly txtTitle As New TextBox With {.Location = New Point(120, 12), .Width = 250}
    Private ReadOnly cmbGround As New ComboBox With {.Location = New Point(120, 42), .Width = 250, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents btnOK As New Button With {.Location = New Point(214, 80), .Text = "OK"}
    Private ReadOnly btnCancel As New Button With {.Location = New Point(295, 80), .Text = "Cancel", .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Kinds must stay in the same order as the combo items added in New, because the selected
    ''' index is used directly as an index into this array.
    ''' </summary>
    Private ReadOnly Kinds As clsProfileCommon.GroundType() = {clsProfileCommon.GroundType.ChainageLevel, clsProfileCommon.GroundType.SlopeDistanceAngle, clsProfileCommon.GroundType.ChainageAngle}

    Public Sub New()
        ClientSize = New Size(385, 115)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Text = "New profile"
        cmbGround.Items.AddRange({"Chainage and level", "Slope distance and angle", "Chainage and angle"})
        ' Array.IndexOf gives -1 when the current gndType is none of the three kinds, and Math.Max
        ' turns that into 0, so the list then starts on "Chainage and level".
        cmbGround.SelectedIndex = Math.Max(0, Array.IndexOf(Kinds, CType(gndType, clsProfileCommon.GroundType)))
        Controls.AddRange({New Label With {.Location = New Point(10, 15), .Text = "Project title"}, txtTitle,
                           New Label With {.Location = New Point(10, 45), .Text = "Ground entry"}, cmbGround, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' ProjTitle and gndType are written only here, so Cancel or Escape leaves both unchanged;
        ' setting DialogResult then closes the modal form.
        ProjTitle = txtTitle.Text.Trim
        gndType = Kinds(cmbGround.SelectedIndex)
        DialogResult = DialogResult.OK
    End Sub
End Class
