' Draws the profile's ground line and its two clearance allowance lines through DXFfile, and
' places objects and poles in the Lcad drawing. It also handles the open, save-as, clear, import,
' scaling and measure menu commands, and reacts when drawn entities are moved. State is shared
' through form-level members: dt_profpoles, GroundLine, Vs and TrialMode are read by several
' routines, and DrawPoles writes each pole's drawing handle into dt_profpoles so that EntMoved can
' find the row for a dragged pole. After a pole is dropped, EntMoved starts Timer1 instead of
' redrawing at once; Timer1_Tick then calls DrawPic. Opening a file runs in a fixed order: the
' save prompt, then the file choice, then ClearTheLot, then a loader picked by the file extension.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ProfileFunctions.modCommonStuff
Imports System.IO
Imports ProfileFunctions.modOpenandSave
Imports PNWCommon
Imports clsProfileCommon
Imports ProfileFunctions
Imports PnWModel.clspnwmodel

Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

#Region "Drawing"
#Region "Draw"


    ''' <summary>
    ''' Makes three passes over a copy of the ground table. Pass 0 draws the ground itself with y =
    ''' 0 and "-1" for colour, linetype and weight. Pass 1 draws the clear1 allowance in green and
    ''' pass 2 draws clear2 in yellow, both offdash. Each vertex is drawn at (chainage, (level + y)
    ''' * Vs_DXF_). On the clearance passes, a non-blank per-row value replaces the default height.
    ''' Where that height changes from the previous row, an extra vertex is drawn at the previous
    ''' chainage, which gives a vertical step instead of a slope.
    ''' </summary>
    Private Sub DrawGnd_DXF()
        Dim x As Single
        Dim y As Single, col As String, lt As String, lw As Short

        Try

            ' These defaults are used for any row whose clearance cell is blank, and for the rows
            ' this routine adds itself.
            Dim clear1 As Single = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear1", "0")
            Dim clear2 As Single = PnWModel.clspnwmodel.GetPnWOpt("profiler", "clear2", "0")

            Dim dtNew As DataTable
            ' Rows are only ever added to this copy, so GroundLine.GlTable is left unchanged. Rows
            ' added during one pass stay in dtNew for the later passes.
            dtNew = GroundLine.GlTable.Copy

            'draw ground line first

            Dim c As Short
            For c = 0 To 2
                Select Case c
                    Case 0
                        y = 0
                        col = "-1"
                        lt = "-1"
                        lw = -1
                    Case 1
                        y = clear1
                        col = ACADcol(0, 255, 0)
                        lt = "offdash"
                        lw = 4
                    Case 2
                        y = clear2
                        col = ACADcol(255, 255, 0)
                        lt = "offdash"
                        lw = 4
                End Select

                ' An empty ground table with no poles draws nothing for this pass. With poles
                ' present, flat rows at level 0 are added and control jumps back to Loop1, so
                ' every later pass takes this branch.
                If dtNew.Rows.Count > 0 Then

Loop1:
                    ' This first call opens the polyline with this pass's colour, linetype and
                    ' weight; the later calls use 2 for each vertex and 3 for the closing one.
                    DXFfile.DXFPoly(1, "1", y.ToString, "0", col, "GROUND", lt, lw.ToString)

                    'v6 draws a line from any allowance line to any segment above or below
                    Dim rs() As DataRow
                    rs = dtNew.Select(Nothing, "chainage")

                    ' The earlier rs is used only to read the last ground row. The table is
                    ' selected again afterwards because a row may have been appended past the last
                    ' pole.
                    dtNew = AddGndLineIfNeeded(rs, clear1, clear2, dtNew)
                    'this adds grnd line from last pole to end gnd table if needed
                    rs = dtNew.Select(Nothing, "chainage")

                    ' For ground types 3 and 4, an extra vertex is drawn at chainage 0 with the
                    ' pass height y.
                    If ProfileCommon.gndType = 3 Or ProfileCommon.gndType = 4 Then
                        DXFfile.DXFPoly(2, "0", y.ToString, "0", col, "GROUND", lt, "-1")
                    End If
                    With DXFfile
                        For i As Integer = 0 To rs.Count - 1
                            ' Rows with a blank chainage add no vertex. The closing vertex below
                            ' still uses the last row, whatever its chainage.
                            If rs(i).Item("chainage").ToString.Length <> 0 Then

                                If c = 1 Then             ' clear1  column
                                    If rs(i).Item("clearance1").ToString = "" Then
                                        y = clear1
                                    Else
                                        ' Example with clear1 = 5, chainages 0, 10, 20, levels
                                        ' 100, 102, 101 and clearance1 values blank, 6, 6. Row 0
                                        ' gives (0, 105). Row 1 has 6, which is not 5, so it gives
                                        ' (0, 106) and then (10, 108). Row 2 is closed by the
                                        ' final call at (20, 107). Each height is then multiplied
                                        ' by Vs_DXF_.
                                        y = rs(i).Item("clearance1")

                                        'now look ahead to see if height > or < looking at
                                        If i > 0 Then
                                            'ok, its not the 1st one then
                                            If y <> If(rs(i - 1).Item("clearance1").ToString = "", clear1, CSng(rs(i - 1).Item("clearance1"))) Then
                                                'heights of allowance line different so draw
                                                .DXFPoly(2, rs(i - 1).Item("chainage"), (rs(i - 1).Item("level") + y) * Vs_DXF_, "0", col, "GROUND", lt, "-1")
                                            End If
                                        End If
                                    End If

                                ElseIf c = 2 Then        'clear2 column
                                    If rs(i).Item("clearance2").ToString = "" Then
                                        y = clear2
                                    Else
                                        y = rs(i).Item("clearance2")

                                        'now look ahead to see if height > or < looking at
                                        If i > 0 Then
                                            'ok, its not the 1st one then
                                            If y <> If(rs(i - 1).Item("clearance2").ToString = "", clear2, CSng(rs(i - 1).Item("clearance2"))) Then
                                                'heights of allowance line different so draw
                                                .DXFPoly(2, rs(i - 1).Item("chainage"), (rs(i - 1).Item("level") + y) * Vs_DXF_, "0", col, "GROUND", lt, "-1")
                                            End If
                                        End If
                                    End If
                                End If
                                ' The last row is left out here because the closing call after the
                                ' loop draws it, using the y left over from the last iteration.
                                If i < rs.Count - 1 Then
                                    'draw to here
                                    .DXFPoly(2, rs(i).Item("chainage"), (rs(i).Item("level") + y) * Vs_DXF_, "0", col, "GROUND", lt, "-1")
                                End If

                            End If
                        Next
                        'last one
                        .DXFPoly(3, rs(rs.Count - 1).Item("chainage"), (rs(rs.Count - 1).Item("level") + y) * Vs_DXF_, "0", col, "GROUND", lt, "-1")

                    End With


                Else
                    ' Only rows with distance >= 0 are used. If there are none, rows(rows.Length -
                    ' 1) throws, and the outer handler reports the error and ends all the drawing.
                    If dt_profpoles.Rows.Count > 0 Then
                        'add 2 new rows to gnd table
                        Dim rows() As DataRow = dt_profpoles.Select("distance>=0", "distance")
                        Dim dist As Single = rows(rows.Length - 1).Item("distance")


                        Dim newdr As DataRow
                        ' Types 3 and 4 need only one added row at the far end, because the extra
                        ' vertex at chainage 0 drawn in the Loop1 branch supplies the start. Other
                        ' types get two rows, at chainage 0 and at the last pole + 5, which make a
                        ' flat line at level 0.
                        If ProfileCommon.gndType = 3 Or ProfileCommon.gndType = 4 Then
                            'a single line with ht of zero
                            newdr = dtNew.NewRow
                            With newdr
                                .Item("distance") = (dist + 5)
                                .Item("slope") = 0
                                .Item("chainage") = (dist + 5)
                                .Item("level") = 0
                                .Item("easting") = (dist + 5)
                                .Item("northing") = 0
                                .Item("clearance1") = clear1
                                .Item("clearance2") = clear2
                            End With
                            dtNew.Rows.Add(newdr)
                            ' The jump goes back into the branch for a non-empty table, which now
                            ' has rows to draw.
                            GoTo Loop1

                        Else
                            newdr = dtNew.NewRow
                            With newdr
                                .Item("chainage") = 0
                                .Item("level") = 0
                                .Item("easting") = 0
                                .Item("northing") = 0
                                .Item("clearance1") = clear1
                                .Item("clearance2") = clear2
                            End With
                            dtNew.Rows.Add(newdr)

                            newdr = dtNew.NewRow
                            With newdr
                                .Item("chainage") = (dist + 5)
                                .Item("level") = 0
                                .Item("easting") = (dist + 5)
                                .Item("northing") = 0
                                .Item("clearance1") = clear1
                                .Item("clearance2") = clear2
                            End With
                            dtNew.Rows.Add(newdr)
                            'loop back
                            If c = 0 Then
                                y = 0
                            ElseIf c = 1 Then
                                y = clear1
                            Else
                                y = clear2
                            End If
                            GoTo Loop1
                        End If

                    End If

                End If

            Next


        Catch ex As Exception
            MsgBox("Error in drawgnd" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profiler")
        End Try


    End Sub
    ''' <summary>
    ''' Appends a ground row when the farthest pole lies beyond the last ground chainage. Example:
    ''' poles run to 120 and the ground ends at 100 with level 50; the new row gets chainage 125,
    ''' level 50, the pole's easting + 5, the pole's northing and the default clearances. The
    ''' function returns a copy of the table. If anything throws, including an empty dr, it returns
    ''' the original table unchanged.
    ''' </summary>
    Private Function AddGndLineIfNeeded(ByVal dr() As DataRow, ByVal def_cl1 As Single, ByVal def_cl2 As Single, ByVal _gndtable As DataTable) As DataTable
        Try
            Dim newtbl As DataTable = _gndtable.Copy
            Dim drpole() As DataRow = dt_profpoles.Select(Nothing, "distance")
            If drpole.Count > 0 Then
                ' Comparing against the last entry assumes dr is sorted by chainage, as the
                ' caller's Select provides.
                If drpole(drpole.Count - 1).Item("distance") > dr(dr.Count - 1).Item("chainage") Then
                    Dim newdr As DataRow = newtbl.NewRow
                    With newdr
                        .Item("chainage") = drpole(drpole.Count - 1).Item("distance") + 5
                        .Item("level") = dr(dr.Count - 1).Item("level")
                        .Item("easting") = drpole(drpole.Count - 1).Item("easting") + 5
                        .Item("northing") = drpole(drpole.Count - 1).Item("northing")
                        .Item("clearance1") = def_cl1
                        .Item("clearance2") = def_cl2
                    End With
                    newtbl.Rows.Add(newdr)
                End If
            End If
            Return newtbl.Copy
        Catch ex As Exception
            Return _gndtable
        End Try
    End Function


    ''' <summary>
    ''' Draws one circle per object row. The circle sits at the object's chainage, with its height
    ''' taken as the ground height at that chainage plus heightag, multiplied by Vs. The object's id
    ''' is drawn as text 3 units to the right of the circle. The entity id is stored in collEnt
    ''' together with a description that holds the id, chainage and height.
    ''' </summary>
    Private Sub DrawObjects()
        Dim r As DataRow
        Dim ch As Single
        Dim y As Single
        Dim gndht As Single
        Dim entId As Integer
        Dim prop As String
        Dim txtId As Integer
        Try
            Lcad.PropPutHandle(HLcDrw, 511, lObjects)
            For Each r In Dt_profobject.Rows
                ch = r.Item("distance")
                y = r.Item("heightag")
                prop = r.Item("id")
                gndht = GroundLine.GroundHeightAtChainage(ch)
                'draw circle
                entId = Lcad.BlockAddCircle(hBLock, ch, (gndht + y) * Vs, 1, 0)
                'property = id
                If GetPnWOpt("profiler", "background", "1") = "1" Then
                    Lcad.PropPutStr(entId, 3003, "0, 196, 255")
                Else
                    Lcad.PropPutStr(entId, 3003, "0,0,204")
                End If
                Lcad.PropPutInt(entId, 3016, 80)
                txtId = Lcad.BlockAddText2(hBLock, prop, ch + 3, (gndht + y) * Vs, 3, 2, 1, 0, 0)

                Dim txtMore As String = _
                    "Object: " & prop & vbCrLf & _
                    "Chainage: " & ch.ToString & vbCrLf & _
                    "Height: " & y

                collEnt.Add(entId, txtMore)


            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


#End Region

    Private Sub ExtentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtentsToolStripMenuItem.Click
        Lcad.WndExeCommand(HLcWnd, 403, 0)
    End Sub

    ''' <summary>
    ''' Nothing is redrawn here, so the new Vs shows only when the drawing is next redrawn.
    ''' </summary>
    Private Sub SetVerticalScalingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetVerticalScalingToolStripMenuItem.Click
        Dim x As String
        x = InputBox("Enter relative vertical scaling", "Scaling", Vs)
        ' InputBox returns an empty string on Cancel; that and text that is not a number leave Vs
        ' unchanged.
        If x.Length > 0 AndAlso IsNumeric(x) Then
            Vs = x
        End If
    End Sub

    Private Sub WindowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowToolStripMenuItem.Click
        Lcad.WndExeCommand(HLcWnd, 421, 0)
    End Sub

    ''' <summary>
    ''' Draws every pole when Redrawthispole is empty, after clearing PolesDet. Otherwise it draws
    ''' only the pole whose id matches, with single quotes doubled for the Select filter. The
    ''' variable i marks the step reached, so the error message can report it; it is then reused as
    ''' the loop index, so an error inside the loop reports the pole index instead of a step.
    ''' </summary>
    Private Sub DrawPoles(Optional ByVal Redrawthispole As String = "")
        Dim i As Short, y As Single, p As ProfileFunctions.PoleDetails
        Dim r As DataRow
        Dim Filtered() As DataRow
        Dim rowIdx As Short

        Try

            i = 0
            i = 10
            i = 11
            Lcad.PropPutHandle(HLcDrw, 511, Lpole)
            i = 12
            i = 1

            If dt_profpoles.Rows.Count > 0 Then
                ' This value is a sentinel. Any value below -10000 means that no trial limit has
                ' been set yet.
                TrialPoleChainage = -10001
                i = 2
                'remove rows where id= null or 0 length
                For rowIdx = dt_profpoles.Rows.Count - 1 To 0 Step -1


                    Try
                        If IsDBNull(dt_profpoles.Rows(rowIdx)("id")) OrElse _
                                                dt_profpoles.Rows(rowIdx)("id").ToString.Trim.Length = 0 Then
                            dt_profpoles.Rows.RemoveAt(rowIdx)
                        End If
                    Catch ex As Exception


                    End Try

                Next
                i = 3
                If Redrawthispole.Length = 0 Then

                    Filtered = dt_profpoles.Select(Nothing, "distance")
                    PolesDet.Clear()

                Else
                    Filtered = dt_profpoles.Select("id='" & Redrawthispole.Replace("'", "''") & "'", "distance")
                End If

                i = 4
                For i = 0 To Filtered.Count - 1
                    r = Filtered(i)
                    p = New ProfileFunctions.PoleDetails
                    If IsDBNull(r("id")) OrElse r("id").length = 0 Then
                        Continue For
                    End If
                    p.PoleID = r("id")
                    Dim pole_distance As Single = r("distance")

                    p.Ch = pole_distance
                    y = GroundLine.GroundHeightAtChainage(pole_distance)
                    p.gndLevel = y
                    p.HtAG = r("heightag")
                    p.Stayed = r("stayed")

                    p.Constr = r("constrCode").ToString
                    p.ConstrAtt = r("attachHt").ToString
                    If Not IsDBNull(r("colour")) Then
                        p.Colour = r("colour")
                    End If


                    ' In trial mode, the sixth pole onwards (i > 4) is drawn in trial style.
                    ' TrialPoleChainage becomes the fifth pole's distance. A single-pole redraw
                    ' never reaches i > 4.
                    If TrialMode AndAlso i > 4 Then
                        p.DrawPole(True)
                        If TrialPoleChainage < -10000 Then
                            TrialPoleChainage = Filtered(i - 1).Item("distance")
                        End If

                    Else
                        p.DrawPole(False)
                    End If

                    ' The handle is stored so that EntMoved can match a dragged entity to its row.
                    r("dwghdl") = p.Handle.ToInt32

                    PolesDet.Add(p, p.PoleID)
                Next
                i = 5
                'get the most distant pole
                If TrialPoleChainage < -10000 Then
                    For Each r In dt_profpoles.Rows
                        Try
                            TrialPoleChainage = Math.Max(TrialPoleChainage, CSng(r.Item("distance")))
                        Catch ex As Exception


                        End Try

                    Next


                End If

                i = 6

            End If
        Catch ex As Exception
            MsgBox("step " & i & vbCrLf & ex.Message, , "DrawPoles")
        End Try
    End Sub
#End Region
#Region "Saving"
    ''' <summary>
    ''' Save-as is blocked in trial mode. The name that SaveFile leaves in SavedFileName is added to
    ''' the MRU list.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        If Not TrialMode Then
            SaveFile("")
            m_MruList.Add(SavedFileName)
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If

    End Sub


#End Region
#Region "openprofile"

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click

        If Not TrialMode Then

            OpenFile()
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub

    ''' <summary>
    ''' The routine continues only when DoYouWantToSaveCurrentProject returns False. An empty aFile
    ''' opens the dialog; a given name, such as one chosen from the MRU list, skips the dialog.
    ''' </summary>
    Public Sub OpenFile(Optional ByRef aFile As String = "")
        Try
            Dim sFile As String
            If Not DoYouWantToSaveCurrentProject() Then

                If aFile = "" Then
                    With OpenFileDialog1
                        .Filter = "*.pnw,*.pnwx|*.pnw;*.pnwx"
                        .FileName = ""
                        Dim h = .ShowDialog()
                        If h = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        Else
                            sFile = .FileName
                        End If

                    End With


                Else
                    sFile = aFile
                End If
                ' The profile is cleared once a file has been chosen, so cancelling the dialog
                ' leaves the current profile in place.
                ClearTheLot()

                ' Under Option Compare Text this comparison ignores case, so ".PNWX" also loads as
                ' XML. Every other extension, including .pnw, goes to Openv6.
                If Path.GetExtension(sFile) = ".pnwx" Then
                    OpenXML(sFile)
                Else
                    Openv6(sFile)
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' The title comes from UseThis when it is non-empty; otherwise it is the file name without its
    ''' extension, falling back to SavedFileName. OpenXML passes ProjTitle as UseThis, so a title
    ''' set by OpenXMLex is kept and a blank one falls back to the file name.
    ''' </summary>
    Private Sub SetProjectTitle(ByVal sFile As String, Optional ByVal UseThis As String = "")
        If UseThis.Length > 0 Then
            ProjTitle = UseThis
        Else

            If sFile.Length > 0 Then
                ProjTitle = Path.GetFileNameWithoutExtension(sFile)
            Else
                ProjTitle = Path.GetFileNameWithoutExtension(SavedFileName)
            End If
        End If

        Me.Text = "Profile module :: " & ProjTitle
    End Sub
    Private Sub OpenXML(ByVal sFile As String)
        Try
            Me.Cursor = Cursors.WaitCursor
            OpenXMLex(sFile)
            SetProjectTitle(sFile, ProjTitle)
            m_MruList.Add(sFile)
            DrawPic(Nothing, "")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Openv6(ByVal sfile As String)

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The MRU list, the redraw and the title are updated only when v6FileLoaded reports
            ' success.
            If v6FileLoaded(sfile) Then
                m_MruList.Add(sfile)
                DrawPic(Nothing, "")
                SetProjectTitle(sfile)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub



#End Region
#Region "MRU part 2"
    Private Sub m_MruList_OpenFile(ByVal file_name As String) Handles m_MruList.OpenFile
        'code in main form to open a file
        'when user selects it from the list
        OpenFile(file_name)


    End Sub
#End Region
#Region "Clear"
    ''' <summary>
    ''' The ground table is reinitialised only when Clear succeeds, but DrawPic runs either way.
    ''' </summary>
    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        If Clear() Then
            GroundLine.InitialiseGroundTable()
        End If
        DrawPic(Nothing, "")
    End Sub
    ''' <summary>
    ''' The user is asked to confirm only when the ground or pole table holds rows; No and Cancel
    ''' both keep the profile. On an exception, the function reaches its end without a Return, so it
    ''' gives the Boolean default, False.
    ''' </summary>
    Private Function Clear() As Boolean

        Dim result As Boolean
        Try
            If dt_ground.Rows.Count > 0 Or dt_profpoles.Rows.Count > 0 Then
                Select Case MsgBox("Are you sure you want to clear the profile?", MsgBoxStyle.YesNoCancel, "Profile")
                    Case MsgBoxResult.Yes
                        ClearTheLot()
                        result = True
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        result = False
                End Select
            Else
                result = True
                ClearTheLot()
            End If

            If result Then
                ProjTitle = ""
                Me.Text = "Profile module"
            End If
            Return result
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#End Region
#Region "ent moved"
    ''' <summary>
    ''' Lcad calls this while an entity is dragged and when the drag ends (bDrag = 0). Property 3013
    ''' of the entity is compared with the Lpole, lNotes and lCCTLabels handles to decide which
    ''' table to update. Any other kind returns code 1 to Lcad.
    ''' </summary>
    Private Sub EntMoved(ByVal hEnt As Integer, ByVal iGrip As Integer, ByRef pX As Double, ByRef pY As Double, ByRef pAngle As Double, ByVal bDrag As Integer)
        Dim vv As Integer
        Dim r As DataRow, i As Integer

        Try
            vv = Lcad.PropGetHandle(hEnt, 3013)

            Select Case vv
                Case Lpole
                    Select Case iGrip
                        Case 0, 1
                            'cant move bottom
                            Lcad.EventReturnCode(1)

                        Case 2
                            'snap only center grip
                            If bDrag = 0 Then 'only at end of move operation
                                'this drag code doesnt work properly
                                'BUT v6 has ability to undo a poles move therefore
                                'maybe not worth investing time in trying to get code work properly

                                For Each r In dt_profpoles.Rows
                                    If r.Item("dwghdl") = hEnt Then

                                        ' MoveaPole receives the dropped x position. The redraw is
                                        ' left to Timer1 so that it runs after this handler has
                                        ' returned.
                                        MoveaPole(r("id"), pX)
                                        delay1()
                                    End If


                                Next
                            End If

                        Case Else   'case else the move mouse will treat this as if one of the end points was moved

                    End Select
                Case lNotes
                    If bDrag = 0 Then
                        i = Lcad.PropGetInt(hEnt, 3001)

                        ' The remark is found through its integer id in property 3001; if no row
                        ' matches, indexing (0) throws and the error message is shown. Dividing y
                        ' by Vs stores the height without the vertical scaling.
                        r = Dt_remarks.Select("id=" & i)(0)
                        r.BeginEdit()
                        r.Item("x") = pX
                        r.Item("y") = pY / Vs
                        r.EndEdit()

                    End If

                Case lCCTLabels

                    If bDrag = 0 Then
                        ' Labels are keyed by the entity handle as a string. The position is
                        ' stored relative to the left pole. Example: pX = 130, Lch = 100, pY = 60,
                        ' Vs = 2 and LattAbs = 25 give xrel 30 and yrel 5.
                        Dim q As CCTDetails = collCCTlabels.Item(hEnt.ToString)
                        Dim CctLabels() As DataRow = _
                            Dt_cctLabels.Select("lpole='" & Replace(q.LPole, "'", "''") & "' AND rpole='" & _
                                                Replace(q.RPole, "'", "''") & "' AND segment='" & Replace(q.Segment, "'", "''") & _
                                                "' AND temp=" & q.Temp)

                        If CctLabels.Count > 0 Then

                            With CctLabels(0)
                                .BeginEdit()
                                .Item("xrel") = pX - q.Lch
                                .Item("yrel") = pY / Vs - q.LattAbs
                                .EndEdit()
                            End With
                        Else
                            ' A label with no saved offset gets a new row, keyed by its poles,
                            ' segment and temp.
                            Dim dr As DataRow
                            dr = Dt_cctLabels.NewRow
                            dr.Item("lpole") = q.LPole
                            dr.Item("rpole") = q.RPole
                            dr.Item("segment") = q.Segment
                            dr.Item("temp") = q.Temp
                            dr.Item("xrel") = pX - q.Lch
                            dr.Item("yrel") = pY / Vs - q.LattAbs
                            Dt_cctLabels.Rows.Add(dr)


                        End If


                    End If


                Case Else
                    'll land etc
                    Lcad.EventReturnCode(1)
            End Select


        Catch ex As Exception
            MsgBox("error " & ex.Message, MsgBoxStyle.Critical, "EntMoved")
        End Try
    End Sub
    ''' <summary>
    ''' Timer1_Tick turns the timer off before calling DrawPic, so each call here causes one redraw
    ''' about 50 ms later. A second call before the tick does not add a second redraw.
    ''' </summary>
    Private Sub delay1()
        'this just starts timer which waits until procedure finished before performing redraw
        Timer1.Interval = 50
        Timer1.Enabled = True
    End Sub

#End Region
#Region "Import"
    Private Sub ImportExcelFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportGndDataMenuItem.Click

        Me.Cursor = Cursors.WaitCursor

        ' AndAlso makes the clear confirmation come first; LoadGnd runs only if the profile was
        ' cleared. ImportFlag and the redraw follow only when the load also succeeds.
        If Clear() AndAlso LoadGnd() Then
            ImportFlag = True
            DrawPic(Nothing, "")
            MsgBox("It is recommended that you save this profile then close" & vbCrLf & _
                   "and reopen the Profile module before continuing.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Import")
        End If
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region " DRAW CALLED FROM TIMER"
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        DrawPic(Nothing, "")
    End Sub
#End Region
#Region "Measure"
    Private Sub MeasureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeasureToolStripMenuItem.Click
        ' The text that Measure returns is shown in lblInfo2.
        lblInfo2.Text = Measure()
    End Sub
#End Region

End Class
