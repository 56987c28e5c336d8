''' <summary>
''' A text entered or edited (a remark on the drawing, the project's remarks). The text is handed back
''' in theText however the window is closed.
''' </summary>
Public Class frmText1
    Inherits Form
    Public theText As String
    Friend WithEvents TextBox1 As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}
    Private WithEvents btnOK As New Button With {.Dock = DockStyle.Bottom, .Text = "OK"}

    Public Sub New()
        Size = New Size(400, 250)
        StartPosition = FormStartPosition.CenterParent
        Text = "Text"
        Controls.Add(TextBox1)
        Controls.Add(btnOK)
    End Sub

    Private Sub frmText1_Load(sender As Object, e As EventArgs) Handles Me.Load
        If theText IsNot Nothing Then TextBox1.Text = theText
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub frmText1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        theText = TextBox1.Text
    End Sub
End Class
