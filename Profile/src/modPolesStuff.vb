' Exports the profile's poles to an Excel sheet, fills the shared pole-type code table and shows a
' tipload summary window. Pole data comes from dt_profpoles. CreateTableForPoleInfo sorts the
' poles by distance and works out each pole's span to the next pole before ExportPoles writes them
' out. AddPoleTypeToDS chooses between every structure code and a working-set filter merged with
' the saved pole types, and both routes append to dt_stru. Because of Option Compare Text, String
' comparisons with = here ignore case.
Option Compare Text

Imports Profile.modProfile

Module modPolesStuff
    ''' <summary>
    ''' Holds pole type codes and is only appended to here. It starts with no columns, so a "code"
    ''' column must be added elsewhere before AddPoleTypeToDS runs.
    ''' </summary>
    Friend dt_stru As New DataTable

    Friend Sub ExportPoles()
        Try
            Dim fname As String
            Dim sfm As New SaveFileDialog
            With sfm
                .Filter = "Excel file (*.xlsx)|*.xlsx"
                .FileName = ""
            End With
            If sfm.ShowDialog AndAlso sfm.FileName <> "" Then
                fname = sfm.FileName

                ' On error this returns Nothing after showing its own message, and the export
                ' stops there.
                Dim dt = CreateTableForPoleInfo()
                If dt Is Nothing Then Exit Sub
                'now create new blank workbook
                Dim spof As New ExcelWrapper.ExcelFile(fname, False)
                Dim wsheet As New ExcelWrapper.WBSheet("Poles")
                spof.AddSheet(wsheet)

                Dim dr As DataRow
                wsheet.HeaderBackColour = Color.Lavender

                ' Row 0 is the header row and data rows start at 1, so pole i goes to sheet row i
                ' + 1.
                wsheet.AddRow(0, New Object() {"ID", "Height", "Length", "Sunk", "Span"}, True, ExcelWrapper.ExcelCell.ExcelAlignment.Right)
                For i As Int16 = 0 To dt.Rows.Count - 1
                    dr = dt.Rows(i)
                    ' The last pole has no following pole and so no span, so an empty string is
                    ' written in its place.
                    If i < dt.Rows.Count - 1 Then
                        wsheet.AddRow(i + 1, New Object() {dr("id"), dr("ht"), dr("len"), dr("sunk"), dr("span")})
                    Else
                        wsheet.AddRow(i + 1, New Object() {dr("id"), dr("ht"), dr("len"), dr("sunk"), ""})
                    End If
                Next
                spof.Save()
                MsgBox("Exported OK", MsgBoxStyle.Information, "Export poles")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns one row per pole with height above ground, length, sunk depth and span. On an
    ''' exception it shows the message and returns Nothing.
    ''' </summary>
    Private Function CreateTableForPoleInfo() As DataTable
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            dt.Columns.Add("id", GetType(String))
            dt.Columns.Add("ht", GetType(Single))
            dt.Columns.Add("len", GetType(Single))
            dt.Columns.Add("sunk", GetType(Single))
            dt.Columns.Add("span", GetType(Single))

            dt.TableName = "poles"
            ' Sorts all profile poles by ascending distance, because each span is taken from the
            ' next row in this order.
            Dim spdrs = dt_profpoles.Select(Nothing, "distance")
            ' The counter is Int16, so more than 32767 poles would overflow it.
            For spCtr As Int16 = 0 To spdrs.Count - 1
                Dim spdr = spdrs(spCtr)
                dr = dt.NewRow
                dr("id") = spdr("id")
                dr("ht") = spdr("heightag")
                dr("len") = spdr("length")
                dr("sunk") = spdr("sunk")
                If spCtr < spdrs.Count - 1 Then
                    ' Span is the gap to the next pole, rounded to one decimal with Math.Round's
                    ' default round-half-to-even. For example, distances 10 and 55.25 give 45.25,
                    ' which becomes 45.2. The last row's span stays DBNull.
                    dr("span") = Math.Round(spdrs(spCtr + 1)("distance") - spdr("distance"), 1)
                End If

                dt.Rows.Add(dr)
            Next
            Return dt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' Returns the default working-set name read from the options, or Nothing after an error
    ''' message.
    ''' </summary>
    Friend Function AddPoleTypeToDS() As String
        Try
            Dim dr As DataRow
            Dim workingsetfile As String = PnWModel.clspnwmodel.GetPnWOpt("misc", "defworkingset")
            ' With no working set, every code from both structure collections is added, and
            ' duplicates are not checked.
            If workingsetfile = "" Then
                'use standard structures db
                For Each collDB In {Structures.modDBs.StructuresDB_orig, Structures.modDBs.StructuresDB_temp_orig}
                    For Each spsp As Structures.modStructures.StructParameters In collDB
                        dr = dt_stru.Rows.Add()
                        dr("code") = spsp.code
                    Next
                Next
            Else

                ' Codes in the working set go in first. Saved pole types are then added only if
                ' their code is not already present.
                InsertPoleTypesByFilter(workingsetfile)
                InsertPolesRetrievedFromFile()

            End If
            Return workingsetfile
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub InsertPolesRetrievedFromFile()
        Try
            ' Nothing happens when the profile dataset has no "poletypes" table.
            If Common_Variables.ds_Prof.Tables.Contains("poletypes") Then
                For Each po In Common_Variables.ds_Prof.Tables("poletypes").Rows
                    ' An empty branch means the code already exists, so it is skipped.
                    If dt_stru.AsEnumerable.Where(Function(x) x("code").ToString = po("code")).ToList.Count > 0 Then
                    Else
                        Dim sp_dr As DataRow = dt_stru.Rows.Add()
                        sp_dr("code") = po("code")
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Friend Sub InsertPoleTypesByFilter(wsf As String)
        Try
            Dim dr As DataRow
            For Each collDB In {Structures.modDBs.StructuresDB_orig, Structures.modDBs.StructuresDB_temp_orig}
                For Each spsp As Structures.modStructures.StructParameters In collDB
                    ' Only structures whose set name matches the working set, ignoring case, are
                    ' considered.
                    If spsp.setName = wsf Then
                        If dt_stru.AsEnumerable.Where(Function(x) x("code") = spsp.code).ToList.Count > 0 Then
                        Else

                            dr = dt_stru.Rows.Add()
                            dr("code") = spsp.code
                        End If

                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one row for each load result of each profile pole and shows them in the summary
    ''' dialog.
    ''' </summary>
    Friend Sub DisplayTiploadsSummary0()
        Try
            Dim dt As New DataTable
            Dim dr As DataRow
            Windows.Forms.Application.UseWaitCursor = True
            With dt.Columns
                .Add(New DataColumn("Pole ID", GetType(String)))
                .Add(New DataColumn("Load Case", GetType(String)))
                .Add(New DataColumn("Tipload", GetType(Single)))
                .Add(New DataColumn("Direction", GetType(Int16)))
                .Add(New DataColumn("% Loaded", GetType(Int16)))
                .Add(New DataColumn("Result", GetType(String)))
            End With
            ' dr is reused as the new output row inside this loop. Reassigning it does not change
            ' which pole the For Each visits next.
            For Each dr In dt_profpoles.Rows
                Dim spID As String = dr("id")
                Dim spPole As ProfileFunctions.PoleDetails = Common_Variables.PolesDet(spID)
                ' Fills FullResults for this pole, using the pole row's externaltiploadcalc value.
                spPole.GetTiploads(dr("externaltiploadcalc"))
                For Each spx As KeyValuePair(Of String, Object) In spPole.FullResults
                    Dim spres As Dictionary(Of String, Object) = spx.Value
                    dr = dt.NewRow
                    ' DataTable column lookup ignores case, so "pole id" matches the "Pole ID"
                    ' column.
                    dr("pole id") = spID
                    dr("load case") = spres("loadname")
                    dr("tipload") = spres("load")
                    dr("direction") = spres("direction")
                    ' "%hor" and "result" are optional in a result, and their cells stay DBNull
                    ' when absent.
                    If spres.ContainsKey("%hor") Then
                        dr("% loaded") = spres("%hor")
                    End If
                    If spres.ContainsKey("result") Then
                        dr("result") = spres("result")
                    End If
                    dt.Rows.Add(dr)
                Next
            Next
            Dim sfm As New PoleTipsSummary.PoleTipsSummary
            ' Lets the WPF summary window get keyboard input while hosted in this Windows Forms
            ' application.
            Integration.ElementHost.EnableModelessKeyboardInterop(sfm)
            sfm.SourceTable = dt
            ' The wait cursor is cleared before ShowDialog because the call blocks until the
            ' window closes. The catch clears it too, so an error never leaves it stuck.
            Windows.Forms.Application.UseWaitCursor = False
            sfm.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Windows.Forms.Application.UseWaitCursor = False

        End Try

    End Sub

End Module
