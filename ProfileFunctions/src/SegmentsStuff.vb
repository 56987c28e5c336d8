' Picks the segment rows to draw: either every segment sorted by strainsect, or the one named
' segment. It then drops any segment with fewer than two attachment points, and deletes that
' segment from dt_segments after showing a message. On an exception it shows the message, and the
' function returns Nothing.
Imports System.Windows

Module SegmentsStuff

    Function WorkOutWhatSegmentsToInclude(ByVal SegmentToDraw As String) As List(Of DataRow)
        Try         'segments to use
            Dim dro_arr() As DataRow
            ' An empty name means all segments, and only in that case are CCTsegs and
            ' collCCTlabels cleared.
            If SegmentToDraw.Length = 0 Then
                CCTsegs.Clear() : collCCTlabels.Clear()
                dro_arr = dt_segments.Select(Nothing, "strainsect")             'all segments
            Else
                ' Single quotes are doubled so a name containing one still forms a valid filter
                ' literal.
                dro_arr = dt_segments.Select("strainsect='" & SegmentToDraw.Replace("'", "''") & "'", "strainsect")             'selected segment
            End If
            ' When no rows match, the result is Nothing rather than an empty list.
            If dro_arr.Count > 0 Then
                Dim lst0 As New List(Of DataRow)
                lst0.AddRange(dro_arr) : lst0 = CheckSegmentsAreValid(lst0)
                Return lst0
            Else
                Return Nothing
            End If
        Catch ex As Exception       '"Select" function jumps here  "No such column"    dt_segments
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    Private Function CheckSegmentsAreValid(lst0 As List(Of DataRow)) As List(Of DataRow)
        Try            'remove any segment that doesn't have at least two defined points
            Dim dro1 As DataRow, dro_arrAttPts() As DataRow
            ' Walking backwards keeps the indexes still to be visited valid after the current row
            ' is removed.
            For i As Int16 = lst0.Count - 1 To 0 Step -1
                dro1 = lst0(i)
                dro_arrAttPts = dt_seg_attpt.Select("strsection='" & dro1("strainsect").ToString().Replace("'", "''") & "'")
                If dro_arrAttPts.Count < 2 Then
                    MsgBox("There is an error with segment " & dro1("strainsect") & "." & vbCrLf & "It has been deleted.", MsgBoxStyle.Information, "Draw profile")

                    lst0.Remove(dro1)                                  'tidy up rogue rows
                    Dim dv As New DataView
                    dv.Table = dt_segments : dv.RowFilter = "strainsect='" & dro1("strainsect").ToString().Replace("'", "''") & "'"
                    ' Delete(0) removes the first dt_segments row matching the filter.
                    dv.Delete(0)               'works!
                End If
            Next
            Return lst0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

End Module
