' A list dialog whose picked entry is left in Selectedgnd for the caller to read after the form
' closes.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System

Public Class frmGndList
    Public Selectedgnd As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With no item selected, the form stays open and Selectedgnd keeps its previous value; a
        ' double-click takes this same path.
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Selectedgnd = ListBox1.SelectedItem.ToString
        Me.Close()
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Button1_Click(Nothing, Nothing)
    End Sub
    Private Sub frmGndList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = ApiModel.FormIcon
    End Sub


End Class
