' Moves pole data between the dt_profpoles table and Excel files. ExportPoles asks for a save
' path, has CreateTableForPoleInfo sort the poles by distance and turn absolute distances into
' spans between neighbours, then writes one header row plus one row per pole. ImportPoles goes the
' other way: it reads rows of ID, height, length, sunk and span, rebuilds each pole's distance as
' a running sum of the preceding spans, and looks up easting and northing from GroundLine. It then
' appends each pole to dt_profpoles and raises RedrawNow once the file has been read. Errors are
' shown in message boxes rather than passed to the caller.
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports Structures
Imports ExcelWrapper


Public Class ImportExportPoles

    ''' <summary>
    ''' Raised only by ImportPoles, after a file of either accepted type has been processed, so
    ''' listeners can redraw with the new poles.
    ''' </summary>
    Public Event RedrawNow()

    Public Sub ExportPoles()
        Try
            Dim fname As String
            Dim sfd As New System.Windows.Forms.SaveFileDialog
            With sfd
                .Filter = "Excel file (*.xlsx)|*.xlsx"
                .FileName = ""
            End With

            If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                fname = sfd.FileName
            Else
                Exit Sub
            End If

            Dim dt_table As DataTable = CreateTableForPoleInfo()
            ' CreateTableForPoleInfo returns Nothing when it caught an exception, and it has
            ' already shown that message, so nothing is written in that case.
            If dt_table Is Nothing Then Exit Sub
            Dim ef As New ExcelFile(fname, False)
            Dim sh As New WBSheet("Poles")
            ef.AddSheet(sh)
            sh.HeaderBackColour = Drawing.Color.Lavender
            ' Row 0 holds the header and pole i goes to row i + 1. The Excel branch of ImportPoles
            ' starts reading at row index 1, past this header.
            sh.AddRow(0, {"ID", "Height", "Length", "Sunk", "Span"}, True, ExcelCell.ExcelAlignment.Centre)

            Dim dr As DataRow
            For i As Short = 0 To dt_table.Rows.Count - 1
                dr = dt_table.Rows(i)
                If i < dt_table.Rows.Count - 1 Then    'span is blank for the last pole
                    sh.AddRow(i + 1, {dr("id"), dr("ht"), dr("len"), dr("sunk"), dr("span")}, False, ExcelCell.ExcelAlignment.Right)
                Else
                    sh.AddRow(i + 1, {dr("id"), dr("ht"), dr("len"), dr("sunk"), ""}, False, ExcelCell.ExcelAlignment.Right)
                End If
            Next

            ef.Save()
            MsgBox("Exported OK", MsgBoxStyle.Information, "Export poles")
        Catch ex As Exception
            ' The title joins the assembly name and the method name so the message shows where it
            ' came from.
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' create a table with the required columns for export and populate with poles info
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateTableForPoleInfo() As DataTable
        Try
            Dim dt As New DataTable
            With dt
                .Columns.Add("id", GetType(String))
                .Columns.Add("ht", GetType(Single))
                .Columns.Add("len", GetType(Single))
                .Columns.Add("sunk", GetType(Single))
                .Columns.Add("span", GetType(Single))

                .TableName = "poles"
            End With

            Dim dr_in, dr_out As DataRow

            Dim poles() As DataRow = dt_profpoles.Select(Nothing, "distance")    'temp storage so we don't iterate thru a recordset using its index

            For i As Short = 0 To poles.Count - 1
                dr_in = poles(i)
                dr_out = dt.NewRow
                dr_out("id") = dr_in("id")
                dr_out("ht") = dr_in("heightag")
                dr_out("len") = dr_in("length")
                dr_out("sunk") = dr_in("sunk")
                ' Span is the gap to the next pole in distance order, rounded to one decimal
                ' place. For example, distances 10.0 and 62.37 give a span of 52.4. The last pole
                ' has no next pole, so its span stays DBNull, and ExportPoles writes an empty cell
                ' for it.
                If i < poles.Count - 1 Then
                    dr_out("span") = Math.Round(poles(i + 1)("distance") - dr_in("distance"), 1)
                End If

                dt.Rows.Add(dr_out)
            Next

            Return dt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetCallingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    Public Sub ImportPoles()
        Dim bImportedOK As Boolean = False
        Try
            '//browse for file
            Dim fname As String
            Dim ofd As New System.Windows.Forms.OpenFileDialog
            With ofd
                .Filter = "Excel file (*.xls,*.xlsx)|*.xls;*.xlsx"
                .FileName = ""
                .CheckFileExists = True
            End With
            ' The dialog result is not checked. If no file is chosen, FileName stays empty,
            ' neither extension test matches, and the "Invalid file" message is shown.
            ofd.ShowDialog()
            fname = ofd.FileName

            Dim dr_old As DataRow
            Dim dr_new As DataRow
            Dim ChainEN As Structures.modStructures.XY

            ' Contains matches both .xls and .xlsx extensions.
            If IO.Path.GetExtension(fname).Contains("xls") Then
                Dim ef As New ExcelFile(fname, False)
                Dim dtTable As New DataTable
                dtTable = ef.GetFirstSheet(Nothing)
                ' dist is the running chainage. The first pole sits at 0 and each later pole at
                ' the sum of the spans before it. For example, spans 50.2 and 48.7 place three
                ' poles at 0, 50.2 and 98.9.
                Dim dist As Single = 0
                ' Index 0 is skipped, the row where ExportPoles writes its header. Columns are
                ' read by position in the order ID, height, length, sunk, span.
                For i As Short = 1 To dtTable.Rows.Count - 1
                    dr_old = dtTable.Rows(i)
                    Try
                        dr_new = dt_profpoles.NewRow
                        dr_new("id") = CStr(dr_old(0))
                        dr_new("heightag") = dr_old(1)
                        dr_new("length") = dr_old(2)
                        dr_new("sunk") = dr_old(3)
                        dr_new("distance") = Math.Round(dist, 1)
                        '//get EN coordinates
                        ChainEN = GroundLine.GetENfromChainage(dist)
                        dr_new("easting") = ChainEN.X
                        dr_new("northing") = ChainEN.Y

                        ' A blank span leaves dist unchanged, so the next pole gets the same
                        ' distance as this one.
                        If Not IsDBNull(dr_old(4)) Then dist += dr_old(4)
                        ' New poles are appended, and existing rows of dt_profpoles are kept.
                        dt_profpoles.Rows.Add(dr_new)
                    Catch ex As Exception
                        MsgBox("An error has occurred while importing a pole." & vbCrLf &
                                     "The pole will be ignored." & vbCrLf &
                                     ex.Message, MsgBoxStyle.Information, "Import poles")
                    End Try
                Next i
                bImportedOK = True
            ElseIf IO.Path.GetExtension(fname).Contains("xml") Then
                Dim dt As New DataTable
                With dt
                    .Columns.Add("id", GetType(String))
                    .Columns.Add("ht", GetType(Single))
                    .Columns.Add("len", GetType(Single))
                    .Columns.Add("sunk", GetType(Single))
                    .Columns.Add("span", GetType(Single))
                .TableName = "poles"
                End With

                dt.ReadXml(fname)
                Dim dist As Single = 0
                For i As Short = 0 To dt.Rows.Count - 1
                    dr_old = dt.Rows(i)
                    Try
                        dr_new = dt_profpoles.NewRow
                        dr_new("id") = CStr(dr_old("id"))
                        dr_new("heightag") = dr_old("ht")
                        dr_new("length") = dr_old("len")
                        dr_new("sunk") = dr_old("sunk")
                        dr_new("distance") = Math.Round(dist, 1)
                        '//get EN coordinates
                        ChainEN = GroundLine.GetENfromChainage(dist)
                        dr_new("easting") = ChainEN.X
                        dr_new("northing") = ChainEN.Y

                        If Not IsDBNull(dr_old("span")) Then dist += dr_old("span")
                        dt_profpoles.Rows.Add(dr_new)
                    Catch ex As Exception
                        MsgBox("An error has occurred while importing a pole." & vbCrLf &
                                     "The pole will be ignored." & vbCrLf &
                                     ex.Message, MsgBoxStyle.Information, "Import poles")
                    End Try
                Next i
                bImportedOK = True
            Else
                MsgBox("Invalid file", MsgBoxStyle.Information, "Import poles")
            End If

            ' bImportedOK is set even when some rows were skipped. So "Imported OK" and RedrawNow
            ' follow any file whose loop ran to the end.
            If bImportedOK Then
                MsgBox("Imported OK", MsgBoxStyle.Information, "Import poles")
                RaiseEvent RedrawNow()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
