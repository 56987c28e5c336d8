' Fills a combo box with the model's working sets plus a leading "All" entry, and stores the
' user's pick in FilterName when Go is clicked. "All" or a blank pick becomes an empty FilterName.
Option Compare Text

Imports System.Windows

Public Class FilterNameWindow
    Sub New(theModel As PnWModel.clspnwmodel)
        InitializeComponent()
        _api = theModel
    End Sub

    Private _Filter As String
    Public Property FilterName As String
        Get
            Return _Filter
        End Get
        Set(value As String)
            _Filter = value
        End Set
    End Property

    Private _api As PnWModel.clspnwmodel

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            Dim lstData As New List(Of String)
            lstData = _api.WorkingSetList()

            Dim l3 As New List(Of String)
            ' "All" stands for no filter and is listed first.
            l3.Add("All")
            l3.AddRange(lstData)
            cmbList.ItemsSource = l3
        Catch ex As Exception
            ' On failure the combo box stays unfilled.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Private Sub BtnGo_Click(sender As Object, e As RoutedEventArgs)
        ' Option Compare Text makes this test case-insensitive, so a typed "all" also clears the
        ' filter.
        If cmbList.Text = "All" Or cmbList.Text = "" Then
            FilterName = ""
        Else
            FilterName = cmbList.Text
        End If
        Me.Close()
    End Sub
End Class
