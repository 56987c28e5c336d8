' Lets the user choose a ground-import plugin and loads its data into the profile tables. It scans
' the application folder for import_*.dll, instantiates each assembly's first type whose full name
' contains "GroundImport", and lists that type's Desc() text in a dialog. The chosen assembly is
' then reloaded and its GndImp result, a collection of tables, is copied into the profile tables
' by position. Each strain section is then padded to four temperature conditions. Returns True on
' success, and False on cancel, no plugins, no result or any error.
Imports System.IO
Imports System.Reflection
Imports System.Data
Imports PnWModel

Module modImport

  Public Function LoadGnd() As Boolean
    Try

      Dim objctReturn As New Object
      Dim p As String
      Dim ImpClass As String = ""
      Dim typs() As System.Type
      Dim typ As System.Type
      Dim gro() As String = Directory.GetFiles(My.Application.Info.DirectoryPath, "import_*.dll")
      Dim asmMyAssembly As Assembly
      Dim ms As Type
      Dim collPoles As New Collection
      If gro.Length > 0 Then
        Dim frm = Nothing
        For Each g As String In gro
          p = g
          asmMyAssembly = Assembly.LoadFile(p)
          typs = asmMyAssembly.GetTypes
          For Each typ In typs
            If InStr(typ.FullName, "GroundImport") > 0 Then
              ImpClass = typ.FullName
              Exit For
            End If
          Next
          ms = asmMyAssembly.GetType(ImpClass)
          objctReturn = Activator.CreateInstance(ms)
          Dim gdesc As String = DirectCast(ms.GetMethod("Desc").Invoke(objctReturn, Nothing), String)

          frm.ListBox1.Items.Add(gdesc)
          ' Descriptions are the keys that map back to the DLL path, so two plugins with the same
          ' Desc make Add throw and the function return False.
          collPoles.Add(g, gdesc)
        Next
        frm.ListBox1.Sorted = True
        frm.ShowDialog()
        If Not IsNothing(frm.Selectedgnd) Then
          Dim gndtoUse As String = collPoles.Item(frm.Selectedgnd)
          Dim collgnd As New Collection
          p = gndtoUse
          asmMyAssembly = Assembly.LoadFile(p)
          typs = asmMyAssembly.GetTypes
          For Each typ In typs
            If InStr(typ.FullName, "GroundImport") > 0 Then
              ImpClass = typ.FullName
              Exit For
            End If
          Next
          ms = asmMyAssembly.GetType(ImpClass)
          objctReturn = Activator.CreateInstance(ms)

          ' Only this exact description passes apiModel to GndImp, and every other plugin is
          ' called with no arguments.
          Select Case frm.Selectedgnd
            Case "Import easting/northing/elevation, Poles with constructions"
              collgnd = ms.GetMethod("GndImp").Invoke(objctReturn, New Object() {apiModel})
            Case Else
              collgnd = ms.GetMethod("GndImp").Invoke(objctReturn, Nothing)
          End Select

          If Not IsNothing(collgnd) Then
            ' Collection item n fills loadtbls(n-1), so a plugin must return its tables in this
            ' order.
            Dim loadtbls() As DataTable = New DataTable() {dt_ground, dt_profpoles, dt_segments, dt_seg_attpt, Dt_seg_temps, dt_constr}
            Dim newrw As DataRow
            For tbl As Short = 0 To collgnd.Count - 1
              Dim loadtbl As DataTable = collgnd.Item(tbl + 1)
              ' An empty returned table leaves the existing one untouched. A non-empty one
              ' replaces its rows, copied by ItemArray, so column order must match.
              If loadtbl.Rows.Count > 0 Then
                loadtbls(tbl).Rows.Clear()
                For Each rw As DataRow In loadtbl.Rows
                  newrw = loadtbls(tbl).newrow
                  newrw.ItemArray = rw.itemarray
                  loadtbls(tbl).rows.add(newrw)
                Next
              End If
            Next
            LoadMoreTemperatureConditions()
          Else
            Return False
          End If
        Else
          'cancelled from drop down list
          Return False
        End If
      Else
        MsgBox("There are no import options available", vbInformation + vbOKOnly, "Profile")
        Return False
      End If
      Return True
    Catch ex As Exception
      MsgBox(ex.Message, vbInformation + vbOKOnly, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Ensures each segment's strain section has at least four rows in Dt_seg_temps.
  ''' </summary>
  Private Sub LoadMoreTemperatureConditions()
    Try
      For Each seg As DataRow In dt_segments.Rows
        Dim strsect As String = seg("strainsect")
        ' Doubling apostrophes keeps section names such as O'Neil valid inside the Select filter
        ' string.
        Dim infoRows() As DataRow = Dt_seg_temps.Select("strsection='" & Replace(strsect, "'", "''") & "'")
        If infoRows.Count < 4 Then
          ' Missing rows take option indices from 1 upward, not the indices of the absent slots. A
          ' section with one row gains rows built from temp1..temp3, condition1..condition3 and
          ' colour1..colour3, each with include set to False.
          For i As Short = 1 To 4 - infoRows.Count
            Dim temprule As DataRow = Dt_seg_temps.NewRow
            temprule.Item("temp") = clspnwmodel.GetPnWOpt("profilerccttemp", "temp" & i.ToString, 0.0F)
            temprule.Item("include") = False
            temprule.Item("colour") = clspnwmodel.GetPnWOpt("profilerccttemp", "colour" & i.ToString, 0)
            temprule.Item("label") = clspnwmodel.GetPnWOpt("profilerccttemp", "condition" & i.ToString, "")
            temprule.Item("strsection") = strsect
            Dt_seg_temps.Rows.Add(temprule)
          Next
        End If
      Next
    Catch ex As Exception
      MsgBox(ex.Message, vbInformation + vbOKOnly, Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
    End Try
  End Sub

End Module
