Imports clsstrtable3

''' <summary>
''' The stored-table viewer (clsstrtable3) with the sample tables shipped in clsstrtable3/data: two
''' conductors, ruling spans 60 and 100 m, load cases "Still air" and "Wind 500 Pa".
''' </summary>
Public Class StoredTablesTests
    Private Shared ReadOnly Sample As String = SampleFile()

    Private Shared Function SampleFile() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(dir, "clsstrtable3", "data", "strtable.xml"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return IO.Path.Combine(dir, "clsstrtable3", "data", "strtable.xml")
    End Function

    <Fact>
    Public Sub OpenPickAndInterpolateBetweenStoredRulingSpans()
        Using closer As New ModalCloser, f As New frmMain
            f.Show()
            f.OpenStoredTable(Sample)
            Assert.Equal({"AAAC7/4.50", "ACSR6/1/3.00"}, f.cmbConds.Items.Cast(Of Object).Select(Function(o) o.ToString))
            Assert.Equal({"Still air", "Wind 500 Pa"}, f.cmbLoads.Items.Cast(Of Object).Select(Function(o) o.ToString))
            f.cmbConds.Text = "AAAC7/4.50"
            f.cmbLoads.SelectedIndex = 0

            ' A stored ruling span shows its rows as stored.
            f.txtRS.Text = "100"
            f.Button1.PerformClick()
            Dim grid = CType(f.dgv1.DataSource, DataTable)
            Assert.Equal(3, grid.Rows.Count)
            Assert.Equal({"1.52", "2440", "1.30", "2858*"}, {grid.Rows(0)(5), grid.Rows(0)(6), grid.Rows(0)(7), grid.Rows(0)(8)})
            Assert.Equal({"5", "15", "50"}, grid.Rows.Cast(Of DataRow).Select(Function(r) r(0)))

            ' 80 m lies halfway between 60 and 100: the tensions are blended (3295 and 2858 give
            ' 3076.5, rounded to even 3076) and the sags worked from them, 2.962·80²/(8·3076).
            f.txtRS.Text = "80"
            f.Button1.PerformClick()
            grid = CType(f.dgv1.DataSource, DataTable)
            Assert.Equal(3, grid.Rows.Count)
            Assert.Equal({"2440", "0.97", "3076*", "0.77"}, {grid.Rows(0)(6), grid.Rows(0)(5), grid.Rows(0)(8), grid.Rows(0)(7)})
            Assert.Equal({"50", "1336"}, {grid.Rows(2)(0), grid.Rows(2)(6)})
            Assert.StartsWith("Limit: initial tension 3295", f.lblLimit.Text)

            ' Under wind the sags take the row's loaded weight: 4.802·80²/(8·2914), not the bare 1.677.
            f.cmbConds.Text = "ACSR6/1/3.00"
            f.cmbLoads.SelectedIndex = 1
            f.Button1.PerformClick()
            grid = CType(f.dgv1.DataSource, DataTable)
            Assert.Equal({"4.802", "2914", "1.32"}, {grid.Rows(0)(4), grid.Rows(0)(6), grid.Rows(0)(5)})
            Assert.Empty(closer.Titles)
        End Using
    End Sub

    ' A lower neighbour whose marked tension carries both markers ("3295*!") still interpolates.
    <Fact>
    Public Sub InterpolatesFromATensionWithBothMarkers()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N"))).FullName
        Dim copy = IO.Path.Combine(dir, "strtable.xml")
        IO.File.WriteAllText(copy, IO.File.ReadAllText(Sample).Replace(";3295*;", ";3295*!;"))
        IO.File.Copy(IO.Path.ChangeExtension(Sample, ".loads.xml"), IO.Path.ChangeExtension(copy, ".loads.xml"))
        Using closer As New ModalCloser, f As New frmMain
            f.Show()
            f.OpenStoredTable(copy)
            f.cmbConds.Text = "AAAC7/4.50"
            f.cmbLoads.SelectedIndex = 0
            f.txtRS.Text = "80"
            f.Button1.PerformClick()
            Dim grid = CType(f.dgv1.DataSource, DataTable)
            Assert.Equal(3, grid.Rows.Count)
            Assert.Equal("3076*", grid.Rows(0)(8))
            Assert.Empty(closer.Titles)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    ' The load-case table shows the rows of the load case picked (its own number is the combo's
    ' zero-based index).
    <Fact>
    Public Sub LoadCaseTableShowsTheRowsOfTheLoadCase()
        Using closer As New ModalCloser, f As New frmMain
            f.Show()
            f.OpenStoredTable(Sample)
            f.cmbLoads.SelectedIndex = 1
            Dim usages As New List(Of String)
            Using t As New Timer With {.Interval = 200}
                AddHandler t.Tick, Sub()
                                       Dim lt = Application.OpenForms.OfType(Of frmLoadtable).FirstOrDefault
                                       If lt Is Nothing OrElse Not lt.Visible Then Return
                                       t.Stop()
                                       Assert.Equal("Wind 500 Pa", lt.Text)
                                       For Each r As DataGridViewRow In lt.dgv1.Rows
                                           usages.Add(CStr(r.Cells("usage").Value) & "@" & CStr(r.Cells("wind").Value))
                                       Next
                                       lt.Close()
                                   End Sub
                t.Start()
                f.Button2.PerformClick()
            End Using
            Assert.Equal({"Cold@500", "Hot@500", "Stringing@500"}, usages.OrderBy(Function(u) u))
            Assert.Empty(closer.Titles)
        End Using
    End Sub
End Class
