''' <summary>The tip loads of every pole, one row per load case, in a grid.</summary>
Public Class PoleTipsSummary
    Inherits Window
    Private ReadOnly grid As New DataGrid With {.IsReadOnly = True}

    Public Sub New()
        Title = "Tip loads"
        Width = 800
        Height = 600
        Content = grid
    End Sub

    Public WriteOnly Property SourceTable As DataTable
        Set(value As DataTable)
            grid.ItemsSource = value.DefaultView
        End Set
    End Property
End Class
