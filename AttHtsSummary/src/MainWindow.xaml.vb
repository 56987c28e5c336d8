' Shows a pole summary grid. The constructor hands the pole and attachment-point tables to the
' model. On load, the grid is bound to the model's view before the rows are filled.
Imports System.Reflection

Class MainWindow
    Dim cls1 As New clsModelAttHts


    Sub New(_dt_profPoles As DataTable, _dt_segattpts As DataTable)
        InitializeComponent()
        cls1.dt_poles = _dt_profPoles
        cls1.dt_attPts = _dt_segattpts
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' Binding before filling still shows the rows, because a DataView reflects rows added
            ' to its table later.
            grdSummary.ItemsSource = cls1.dv
            InsertData()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub




    Public Sub InsertData()
        cls1.InsertData()
       
    End Sub

    

   
    Private Sub Window_SizeChanged(sender As Object, e As SizeChangedEventArgs)

    End Sub

End Class
