' Opens a stored stringing table and shows, for a chosen conductor, load case and value typed in
' txtRS, a grid of nine-field results. OpenStoredTable reads the table file into ds and its
' companion loads file into dsloads, then fills the conductor and load lists. GetTable and
' Button2_Click both read those data sets, so a table must be opened first. GetTable shows the
' stored results when one matches the typed value exactly, and otherwise interpolates between the
' two stored values around it.
Option Compare Text
Public Class frmMain

  ''' <summary>
  ''' Fields per result group. The results strings are flat semicolon lists read in blocks of this
  ''' size, one block per grid row, matching the nine column headers in GetTable.
  ''' </summary>
  Const num_data As Int16 = 9
  Dim api As New BririRex.clsBririRex
  ''' <summary>
  ''' Filled from the chosen conductor's row by GetTable.
  ''' </summary>
  Dim wt, diam, area As String


 Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' With ds dropped, the next load of the form starts with empty lists.
    ds = Nothing
  End Sub
  Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try

      ' Nothing is listed until a stored table is opened (File, Open).
      If ds IsNot Nothing Then
        ' LoadLoads reads dsloads, which OpenStoredTable fills together with ds.
        Call LoadConds()
        Call LoadLoads()
      End If
      lblLimit.Text = ""

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Load")
    End Try
  End Sub
  Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
    Using dlg As New OpenFileDialog With {.Filter = "Stored stringing tables (*.xml)|*.xml"}
      If dlg.ShowDialog(Me) = DialogResult.OK Then OpenStoredTable(dlg.FileName)
    End Using
  End Sub
  Friend Sub OpenStoredTable(ByVal FileName As String)
    Try
      mXMLf = FileName
      ' The load cases of the tables are kept beside them, in <name>.loads.xml.
      mLoadsxml = IO.Path.ChangeExtension(mXMLf, ".loads.xml")
      ' Each open makes fresh data sets, so tables from an earlier file are not mixed in. If
      ' either read throws, the message is shown and the lists keep their previous items.
      ds = New DataSet
      ds.ReadXml(mXMLf)
      dsloads = New DataSet
      dsloads.ReadXml(mLoadsxml)
      Call LoadConds()
      Call LoadLoads()
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Open")
    End Try
  End Sub
  Private Sub LoadConds()
    Try
      ' Each conductor row adds its code, and GetTable later finds the row again by the combo's
      ' text.
      Dim conds As DataTable = ds.Tables("conductors")
      cmbConds.Items.Clear()
      For Each cond In conds.Rows
        cmbConds.Items.Add(cond.item("code"))
      Next

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Loadconds")
    End Try
  End Sub
  ''' <summary>
  ''' Takes load names from the table file's own loads table, whereas LoadLoads takes them from the
  ''' List table of the loads file.
  ''' </summary>
  Private Sub LoadLoads0()
    Try
      Dim loads As DataTable = ds.Tables("loads")
      cmbLoads.Items.Clear()
      For Each load As DataRow In loads.Rows
        cmbLoads.Items.Add(load.item("name"))
      Next

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Load loads")
    End Try
  End Sub
  Private Sub LoadLoads()
    Try
      Dim rows As DataRow()
      cmbLoads.Items.Clear()
      ' Select with no filter returns every row of List, so the combo follows the List row order.
      ' GetTable and Button2_Click pick load rows by the selected position, not by the name.
      rows = dsloads.Tables("List").Select
      For Each row In rows
        cmbLoads.Items.Add(row("name"))
      Next
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Load loads")
    End Try
  End Sub
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    dgv1.DataSource = Nothing
    Call GetTable()
  End Sub
  Private Sub GetTable()
    Try
      Dim dt As New DataTable
      Dim newrow As DataRow
      Dim row(num_data - 1) As String
      Dim rows() As DataRow
      Dim table As String
      Dim sdata() As String = {"Temp.", "Ice", "Wind", "k", "Weight", "Final sag", "Final tension", "Initial sag", "Initial tension"}
      For Each val As String In sdata
        dt.Columns.Add(val)
      Next
      ' The table is bound before any rows are added, so a failed lookup leaves only the headers
      ' in the grid.
      dgv1.DataSource = dt
      For Each col As DataGridViewColumn In dgv1.Columns
        col.Width = 80
      Next
      rows = ds.Tables("conductors").Select("code='" & cmbConds.Text & "'")
      If rows.Count > 0 Then
        wt = rows(0)("weight")
        diam = rows(0)("diam")
        area = rows(0)("area")

        ' Load numbers are 1-based: the first item of cmbLoads selects load=1.
        Dim load As Int16 = cmbLoads.SelectedIndex + 1
        ' Each conductor's results sit in their own table named c plus its unique value, so unique
        ' 12 gives table c12.
        table = "c" & rows(0)("unique").ToString
        rows = ds.Tables(table).Select("rs=" & txtRS.ToSingle & " AND load=" & load.ToString)
        If rows.Count = 0 Then
          ' With no exact match, all rows of this load are sorted by ascending rs to find the pair
          ' that brackets the typed value.
          rows = ds.Tables(table).Select("load=" & load.ToString, "rs")
          If rows.Count > 0 Then
            Dim spcnt2, e, epp, pnt, point2 As Int16
            Dim spans As Single, t_rs(), t_rs2() As String
            Dim frac As Single
            For spcnt2 = 0 To rows.Count - 1
              ' The first row whose rs exceeds the typed value is the upper bound and the row
              ' before it is the lower. If no row exceeds it, nothing is added to the grid.
              If rows(spcnt2)("rs") > txtRS.ToSingle Then
                Dim lowrow2 As DataRow
                Dim uprow2 As DataRow
                lowrow2 = rows(spcnt2 - 1)
                uprow2 = rows(spcnt2)

                ' frac is where the typed value lies between the two stored rs values: lower 20,
                ' upper 25 and typed 22 give 0.4.
                frac = (txtRS.ToSingle - lowrow2("rs")) / (uprow2("rs") - lowrow2("rs"))
                t_rs = lowrow2("results").ToString.Split(";")
                t_rs2 = uprow2("results").ToString.Split(";")
                ' The first field marked with * in the lower row is remembered by its flat index
                ' in epp and stripped of * and ! so it can be parsed. The upper row's mark is only
                ' stripped.
                For point2 = 0 To t_rs.Length - 1
                  If t_rs(point2).Contains("*") Then
                    epp = point2
                    t_rs(point2) = t_rs(point2).Replace("*", "")
                    t_rs(point2) = t_rs(point2).Replace("!", "")
                    Exit For
                  End If
                Next
                For point2 = 0 To t_rs2.Length - 1
                   If t_rs2(point2).Contains("*") Then
                    t_rs2(point2) = t_rs2(point2).Replace("*", "")
                    t_rs2(point2) = t_rs2(point2).Replace("!", "")
                    Exit For
                  End If
                Next

                ' Temperature, ice, wind, k and weight come unchanged from the lower row; only the
                ' two tensions are blended.
                For pnt = 0 To (t_rs.Length / num_data) - 1
                  row(0) = t_rs(pnt * num_data)
                  row(1) = t_rs(pnt * num_data + 1)
                  row(2) = t_rs(pnt * num_data + 2)
                  row(3) = t_rs(pnt * num_data + 3)
                  row(4) = t_rs(pnt * num_data + 4)

                  ' Tension is blended and rounded to whole units, so 2000 and 2200 at 0.5 give
                  ' 2100. The sag is then recomputed from that tension and the row's weight.
                  spans = Math.Round(CDbl(t_rs(pnt * num_data + 6)) * (1 - frac) + frac * CDbl(t_rs2(pnt * num_data + 6)), 0)
                  row(6) = spans
                  row(5) = SagCalc0(CSng(row(4)), txtRS.ToSingle, spans)
                  spans = Math.Round(CDbl(t_rs(pnt * num_data + 8)) * (1 - frac) + frac * CDbl(t_rs2(pnt * num_data + 8)), 0)
                  row(8) = spans
                  row(7) = SagCalc0(CSng(row(4)), txtRS.ToSingle, spans)
                  ' This restores the mark on the grid row that holds field epp. For example, epp
                  ' 20 falls in block 2 (20 div 9) and column 2 (20 minus 18).
                  If pnt = Int(epp / num_data) Then
                    row(epp - pnt * num_data) &= "*"
                  End If
                  dt.Rows.Add(row)
                Next
                ' Exit For stops after the first bracketing pair.
                lblLimit.Text = lowrow2("limit")
                Exit For
              End If
            Next
          Else
            MsgBox("Result not available", MsgBoxStyle.Information, "Generate table")
          End If
        Else
          If rows.Count > 0 Then
            Dim spcnt, e As Int16
            ' Every matching row adds all its blocks, so duplicate entries for one rs and load
            ' show as repeated rows. Temperature is rounded to a whole number; the other fields
            ' are copied as stored.
            For Each row0 In rows
              Dim t_rs() As String = row0("results").ToString.Split(";")
              For e = 0 To (t_rs.Length / num_data) - 1
                row(0) = Format(CSng(t_rs(e * num_data)), "0")
                row(1) = t_rs(e * num_data + 1)
                row(2) = t_rs(e * num_data + 2)
                row(3) = t_rs(e * num_data + 3)
                row(4) = t_rs(e * num_data + 4)
                row(5) = t_rs(e * num_data + 5)
                row(6) = t_rs(e * num_data + 6)
                row(7) = t_rs(e * num_data + 7)
                row(8) = t_rs(e * num_data + 8)
                dt.Rows.Add(row)
              Next
            Next
            ' The limit shown is that of the first matching row.
            lblLimit.Text = rows(0)("limit")
          Else
            MsgBox("Result not available", MsgBoxStyle.Information, "Generate table")
          End If
        End If
      Else

        MsgBox("Conductor not found", MsgBoxStyle.Information, "Generate table")
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "GetTable")
    End Try
  End Sub
  Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

    PrintOut()

  End Sub
  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    Try
      Dim table1, table2 As DataTable
      Dim row1 As DataRow
      Dim colnum As Int16
      Dim frmview As New frmLoadtable
      frmview.Text = cmbLoads.Text

      Dim rows() As DataRow
      ' Load rows here are matched on name equal to the zero-based SelectedIndex, unlike
      ' GetTable's 1-based load number. Rows with an empty usage are left out.
      rows = dsloads.Tables("loads").Select("name=" & cmbLoads.SelectedIndex & " AND usage<>''")

      table2 = New DataTable
      ' The copy gets the same column names as text columns and takes values by position, so both
      ' tables keep the same column order.
      For Each col As DataColumn In dsloads.Tables("loads").Columns
        table2.Columns.Add(col.ColumnName)
      Next
      For Each row0 In rows
        row1 = table2.NewRow
        For colnum = 0 To dsloads.Tables("loads").Columns.Count - 1
          row1(colnum) = row0(colnum)
        Next
        table2.Rows.Add(row1)
      Next
      With frmview.dgv1
        .DataSource = table2
        ' name is the same for every row shown, since it was the filter.
        .Columns("name").Visible = False
        .Columns("type").Visible = False
        .ReadOnly = True
        .RowHeadersVisible = False
      End With
      ' The dialog is shown modally, so the main form waits until the load table is closed.
      frmview.ShowDialog()

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "Load table")
    End Try

  End Sub


End Class
