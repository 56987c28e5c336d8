' Maintains the profile's shared DataTables: poles, ground, remarks, segment attachment points,
' segment temperatures and segments. It removes pole rows with a blank id, seeds a trial pole
' chainage from the largest pole distance, and keeps an undo history of table snapshots capped at
' twenty. CreateUndoData relies on CompareTables, which checks the current tables cell by cell
' against the newest snapshot, so a snapshot is pushed only when something changed.
' LoadConstructionRulesFile builds or clears the rules table and fills it from the first sheet of
' a spreadsheet named in the options.
Imports System.Data
Imports System.IO
Imports Structures
Imports PnWModel

Module modDatatablesStuff

  Public ProfileAsLastDrawn As System.Xml.XmlDocument

  Public Sub FixPolesTable()

    ' Walks backwards so RemoveAt does not shift rows that are still to be visited.
    For j As Short = dt_profpoles.Rows.Count - 1 To 0 Step -1
      Try
        ' A null or whitespace-only id drops the row, and an exception on one row only skips that
        ' row.
        If IsDBNull(dt_profpoles.Rows(j)("id")) OrElse dt_profpoles.Rows(j)("id").ToString.Trim.Length = 0 Then
          dt_profpoles.Rows.RemoveAt(j)
        End If
      Catch ex As Exception
        'SupressError
      End Try
    Next

  End Sub

  Public Sub GetHighestPoleCh()
    ' Runs only while the chainage is still below -10000. It then rises to the largest convertible
    ' pole distance: distances 0, 125.5 and 310 give 310. Rows that fail conversion are ignored.
    If TrialPoleChainage < -10000.0F Then
      For Each pole As DataRow In dt_profpoles.Rows
        Try
          TrialPoleChainage = Math.Max(TrialPoleChainage, CSng(pole("distance")))
        Catch ex As Exception
          'suppres errors - distance has no value yet
        End Try
      Next
    End If

  End Sub

  Public Sub CreateUndoData()
    Try
      ' The add order must match TablesArr in CompareTables, which reads snapshot item n as table
      ' n-1.
      Dim Undocoll As New Collection
      If Not CompareTables() Then
        With Undocoll
          .Add(dt_profpoles.Copy)
          .Add(dt_ground.Copy)
          .Add(Dt_remarks.Copy)
          .Add(dt_seg_attpt.Copy)
          .Add(Dt_seg_temps.Copy)
          .Add(dt_segments.Copy)
        End With
        UndoCollection.Add(Undocoll)
        ' VB Collections are 1-based, so Remove(1) drops the oldest snapshot.
        If UndoCollection.Count > 20 Then
          UndoCollection.Remove(1)
        End If
      End If
    Catch ex As Exception
      MsgBox(ex.Message, vbInformation + vbOKOnly, "Create Undo")
    End Try
  End Sub

  ''' <summary>
  ''' Returns True when the tables match the newest snapshot or all six are empty. Returns False on
  ''' any difference or error.
  ''' </summary>
  Private Function CompareTables() As Boolean
    Try
      Dim NewColl As New Collection
      Dim TablesArr() As DataTable = {dt_profpoles, dt_ground, Dt_remarks, dt_seg_attpt, Dt_seg_temps, dt_segments}
      ' If every table is empty the result is True, so an empty state is never snapshotted.
      Dim hasdata As Boolean = False
      For Each dt As DataTable In TablesArr
        If dt.Rows.Count > 0 Then
          hasdata = True
          Exit For
        End If
      Next
      If hasdata Then
        ' The newest snapshot is the last item. With an empty history Item(0) throws, the catch
        ' returns False, and the first call therefore always records a snapshot.
        NewColl = UndoCollection.Item(UndoCollection.Count)
        For tbl As Short = 0 To TablesArr.Count - 1
          If TablesArr(tbl).Rows.Count <> NewColl.Item(tbl + 1).rows.count Then Return False
          For r As Short = 0 To TablesArr(tbl).Rows.Count - 1
            For c As Short = 0 To TablesArr(tbl).Columns.Count - 1
              Select Case TablesArr(tbl).Columns(c).ColumnName
                Case "dwghdl"

                  'do not add this to the comparison as if the same number of poles is
                  'on a las drawn dwg till the last one ,then it won't add an undo state
                Case Else
                  ' Cells differ when both are non-null and unequal (a late-bound comparison), or
                  ' when exactly one is DBNull.
                  If (Not IsDBNull(TablesArr(tbl).Rows(r)(c)) AndAlso Not IsDBNull(NewColl.Item(tbl + 1).rows(r).item(c)) AndAlso TablesArr(tbl).Rows(r)(c) <> NewColl.Item(tbl + 1).rows(r).item(c)) _
                    Or (IsDBNull(TablesArr(tbl).Rows(r)(c)) AndAlso Not IsDBNull(NewColl.Item(tbl + 1).rows(r).item(c))) _
                    Or (Not IsDBNull(TablesArr(tbl).Rows(r)(c)) AndAlso IsDBNull(NewColl.Item(tbl + 1).rows(r).item(c))) Then
                    Return False
                  End If
              End Select
            Next c
          Next r
        Next
        Return True
      Else
        Return True
      End If
    Catch ex As Exception
      Return False
    End Try

  End Function

  Friend Sub LoadConstructionRulesFile()
    Try

      ' The first call builds the three columns, and later calls keep the schema and only clear
      ' the rows.
      If dtConstrRules.Columns.Count > 0 Then
        'clear table to avoid duplication
        dtConstrRules.Rows.Clear()
      Else
        'add new columns
        'sub circuit
        Dim newcol As New DataColumn
        newcol.ColumnName = "subcct"
        newcol.DataType = GetType(String)
        dtConstrRules.Columns.Add(newcol)
        'supercircuit
        newcol = New DataColumn
        newcol.ColumnName = "supercct"
        newcol.DataType = GetType(String)
        dtConstrRules.Columns.Add(newcol)
        'spacing
        newcol = New DataColumn
        newcol.ColumnName = "spacing"
        newcol.DataType = GetType(Single)
        dtConstrRules.Columns.Add(newcol)
      End If

      'does a construction rules db exist - if not there are no rules
      'load it if so
      If ConstrDB.Count > 0 Then
        Dim rulesfilename As String = clspnwmodel.GetPnWOpt("profiler", "rulesfile", "")
        If rulesfilename.Length > 0 AndAlso File.Exists(rulesfilename) Then
          Try
            Dim rulesfile As New ExcelWrapper.ExcelFile(rulesfilename, False)
            Dim rulestbl As New DataTable
            rulestbl = rulesfile.GetFirstSheet(Nothing)

            For Each rulerow As DataRow In rulestbl.Rows
              Dim newrow As DataRow = dtConstrRules.NewRow
              ' Copies the sheet's first three columns by position into subcct, supercct and
              ' spacing. A spacing that cannot become Single throws, which stops the loop at that
              ' row while keeping the rows already added.
              For i As Int16 = 0 To 2
                newrow.Item(i) = rulerow.Item(i)
              Next
              dtConstrRules.Rows.Add(newrow)
            Next
          Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, "Load rules file")
          End Try
        End If
      End If

    Catch ex As Exception
      MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub

End Module
