' Builds a summary table with one row per pole, holding up to ten of that pole's included
' attachment points, highest first. Callers must set dt_poles and dt_attPts before calling
' InsertData, which rebuilds every row. The constructor prepares the columns and the
' chainage-sorted view that the grid binds to.
Imports System.Reflection

Public Class clsModelAttHts
    Friend dt_poles As DataTable
    Friend dt_attPts As DataTable
    Friend dv As New DataView
    Private dt As New DataTable


    Sub New()
        SetupDatatable()
    End Sub


    Friend Sub InsertData()
        Try
            ' Clearing first makes repeated calls rebuild the table instead of appending duplicate
            ' pole rows.
            dt.Rows.Clear()
            For Each _dr As DataRow In dt_poles.Rows 'step thru pole data 
                Dim _drins = dt.NewRow 'create new summary row
                ' Column lookups ignore case here, so "pole id" resolves to "Pole ID".
                _drins.Item("pole id") = _dr.Item("id")
                _drins.Item("chainage") = _dr.Item("distance")
                ' Doubling single quotes keeps an id containing a quote from breaking the filter.
                ' The include column must be Boolean, and DESC sorts by attht, highest first.
                Dim __dr() As DataRow = dt_attPts.Select("id='" & _dr.Item("id").ToString.Replace("'", "''") & "' AND include", "attht DESC")  'get correct attpts for this pole
                For _ic As Int16 = 0 To CShort(Math.Min(__dr.Length, 10) - 1)
                    ' Only ten circuit columns exist; points beyond the tenth are not shown.
                    _drins.Item("circuit " & (_ic + 1).ToString) = __dr(_ic).Item("attht") & " : " & __dr(_ic).Item("strsection")  'insert attheight
                Next
                dt.Rows.Add(_drins)
            Next


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
   

    Private Sub SetupDatatable()
        Try
            With dt
                .Columns.Add("Pole ID")
                ' Chainage is typed as Single so the view sorts numerically, putting 95 before
                ' 120, where text would order them the other way.
                .Columns.Add(New DataColumn("Chainage", GetType(System.Single)))
                For i As Int16 = 1 To 10
                    .Columns.Add("Circuit " & i.ToString)
                Next
                .TableName = "summary"
            End With
            dv.Table = dt
            dv.Sort = "chainage"

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly.GetName.Name & ":" & MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
