' A fixed-size control that shows a pole identifier in a label above a reorderable list. Setting
' aList splits a semicolon-separated string into numbered list items. The up and down buttons move
' the selected item one place by inserting a copy and removing the original. Order is only stored
' and returned.
Option Strict Off
Public Class constrAtt
    Const fixedWidth As Integer = 200
    Const fixedHeight As Integer = 163
    Private mOrder As String
    Private mList As String
    Private mPole As String

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub
    Public Sub New(PoleID As String)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        mPole = PoleID
        lblPole.Text = PoleID

    End Sub
    ''' <summary>
    ''' The requested width and height are replaced by the constants, so the control stays 200 by
    ''' 163 whatever the designer or layout asks, while the position passes through.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
        MyBase.SetBoundsCore(x, y, fixedWidth, fixedHeight, specified)
    End Sub
    <System.ComponentModel.Category("Appearance")>
    Public Property Order() As String
        Get
            Return mOrder
        End Get
        Set(value As String)
            mOrder = value
        End Set
    End Property
    Public Property aList() As String
        Get
            Return mList
        End Get
        Set(value As String)
            mList = value
            Dim aVet As String()
            Dim i As Short
            aVet = mList.Split(CType(";", Char))
            With lstAtt
                .Items.Clear()
                For i = 0 To CShort(aVet.Length - 1)
                    ' Each entry is prefixed with its zero-based position, so "a;b;" gives "0: a",
                    ' "1: b" and an empty "2: ".
                    .Items.Add(i.ToString + ": " + aVet(i))
                Next
            End With
        End Set
    End Property
    Public Property PoleID() As String
        Get
            Return mPole
        End Get
        Set(value As String)
            mPole = value
            lblPole.Text = mPole
        End Set
    End Property
    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Try
            ' Both index 0 and no selection (-1) fail this test, so nothing moves.
            If lstAtt.SelectedIndex > 0 Then
                Dim IDX As Integer
                IDX = lstAtt.SelectedIndex - 1
                Me.lstAtt.Items.Insert(IDX, Me.lstAtt.SelectedItem)
                Me.lstAtt.Items.RemoveAt(Me.lstAtt.SelectedIndex)
                lstAtt.SelectedIndex = IDX
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Try
            If lstAtt.SelectedIndex < (lstAtt.Items.Count - 1) Then
                Dim IDX As Integer
                ' With item 1 selected, a copy goes in at 3 after its neighbour, removing the
                ' entry at the selection brings the copy to 2, and 2 is then selected.
                IDX = lstAtt.SelectedIndex + 2
                Me.lstAtt.Items.Insert(IDX, Me.lstAtt.SelectedItem)
                Me.lstAtt.Items.RemoveAt(Me.lstAtt.SelectedIndex)
                lstAtt.SelectedIndex = IDX - 1
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
