Module SegmentsStuff

    ''' <summary>
    ''' Find segments to display.
    ''' </summary>
    ''' <param name="SegmentToDraw">All empty if want to select all segments</param>
    ''' <returns>list of segments rows</returns>
    Friend Function WorkOutWhatSegmentsToInclude(ByVal SegmentToDraw As String) As List(Of DataRow)
        ' Returns Nothing when no row matches or when an error in this function is shown in the
        ' message box, so callers must test for Nothing.
        Try

            Dim arrSegs As DataRow()
            ' Only the draw-all path clears CCTSegs and collCCTlabels. A single segment leaves
            ' them as they are.
            If SegmentToDraw.Length = 0 Then
                'if not drawing selected then it draws all the seg in the db
                CCTSegs.Clear()
                collCCTlabels.Clear()
                arrSegs = dt_segments.Select(Nothing, "strainsect")
            Else
                'draw only segment requested
                arrSegs = dt_segments.Select("strainsect='" & SegmentToDraw.Replace("'", "''") & "'", "strainsect")
            End If

            If arrSegs.Count > 0 Then
                Dim LstSegs As New List(Of DataRow)

                LstSegs.AddRange(arrSegs)

                ' Segments without both attachment points leave the list here and are also deleted
                ' from dt_segments.
                LstSegs = CheckSegmentsAreValid(LstSegs)
                Return LstSegs
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Drops every segment with fewer than two attachment rows from the list and from dt_segments,
    ''' and tells the user about each one.
    ''' </summary>
    Private Function CheckSegmentsAreValid(ByVal lst0 As List(Of DataRow)) As List(Of DataRow)
        Try
            Dim oRowSeg As DataRow
            Dim RowsAtt As DataRow()

            Dim k As Int16
            ' Walks backwards so that removing an item does not shift the ones still to be
            ' visited.
            For k = lst0.Count - 1 To 0 Step -1
                oRowSeg = lst0.Item(k)
                RowsAtt = dt_seg_attpt.Select("strsection=" & "'" & oRowSeg.Item("strainsect").ToString().Replace("'", "''") & "'")
                'there should be 2 rows of input attachments for every segments
                If RowsAtt.Count < 2 Then
                    MsgBox("There is an error with segment " & oRowSeg.Item("strainsect") & "." & vbNewLine & "It has been deleted.", MsgBoxStyle.Information, "Draw profile")
                    'remove the segment from the col
                    lst0.Remove(oRowSeg)
                    'delete the row from the table too
                    Dim myView As New DataView
                    myView.Table = dt_segments
                    myView.RowFilter = "strainsect=" & "'" & oRowSeg.Item("strainsect").ToString().Replace("'", "''") & "'"
                    ' Deletes the first dt_segments row with this name, so the table stays in step
                    ' with the list.
                    myView.Delete(0)
                End If
            Next

            Return lst0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return lst0
        End Try
    End Function
End Module
