' Shows four of the shared tables in this window, one tab each, and shows the window's position
' and size in a status control. Window_Loaded calls LoadUpTabs, which puts a DataGrid bound to
' each table's DefaultView into a new TabItem and adds it to tabTables. Each method catches its
' own exceptions and shows the message in a box titled with the assembly and method names.
Imports System.Windows.Markup
Imports System.Windows

Public Class wTables
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            LoadUpTabs()


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub LoadUpTabs()
        Try
            ' strNames and tables are parallel arrays: index i pairs a header with a table, so
            ' both need the same order and length.
            Dim strNames() As String = {"seg att pts", "ground", "poles", "constructions"}
            ' The tables must already be assigned; if dt_profpoles were Nothing, t.DefaultView
            ' would throw on the third pass, leaving only the "seg att pts" and "ground" tabs.
            Dim tables() As System.Data.DataTable = {dt_seg_attpt, dt_ground, dt_profpoles, dt_constr}
            For i As Integer = 0 To tables.Length - 1
                Dim t As System.Data.DataTable = tables(i)
                Dim ti As New System.Windows.Controls.TabItem
                With ti
                    .HorizontalAlignment = HorizontalAlignment.Stretch
                    .VerticalAlignment = VerticalAlignment.Stretch
                    .Header = strNames(i)
                End With
                Dim dg As New System.Windows.Controls.DataGrid
                With dg
                    ' The grid shows the shared table's own rows through its default view, not a
                    ' copy.
                    .ItemsSource = t.DefaultView
                    .HorizontalAlignment = HorizontalAlignment.Stretch
                    .VerticalAlignment = VerticalAlignment.Stretch
                End With
                ti.Content = dg
                Me.tabTables.Items.Add(ti)

            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub Window_LocationChanged(sender As Object, e As EventArgs)
        Try
            sts1.Content = String.Format("left top width height {0} {1} {2} {3}", Left, Top, Width, Height)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
