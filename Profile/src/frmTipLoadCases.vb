''' <summary>
''' The load cases the tip loads use: the named sections loading1 to loading7, each ticked or not in
''' its "selected" option.
''' </summary>
Public Class frmTipLoadCases
    Inherits Form
    Private ReadOnly lstCases As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private WithEvents btnOK As New Button With {.Dock = DockStyle.Bottom, .Text = "OK"}
    Private ReadOnly Sections As New List(Of String)

    Public Sub New()
        Size = New Size(350, 250)
        StartPosition = FormStartPosition.CenterParent
        Text = "Load cases"
        Controls.Add(lstCases)
        Controls.Add(btnOK)
        For Each s In {"loading1", "loading2", "loading3", "loading4", "loading5", "loading6", "loading7"}
            Dim sName As String = GetPnWOpt(s, "name", "")
            If sName.Length > 0 Then
                Sections.Add(s)
                lstCases.Items.Add(sName, CBool(GetPnWOpt(s, "selected", "-1")))
            End If
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        For i As Integer = 0 To Sections.Count - 1
            SetPnWOpt(Sections(i), "selected", lstCases.GetItemChecked(i).ToString)
        Next
        Close()
    End Sub
End Class
