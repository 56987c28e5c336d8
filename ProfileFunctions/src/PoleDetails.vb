Imports PnWModel
Imports GUI

''' <summary>
''' A profile pole that draws itself on screen and to DXF and tracks whether its adjacent spans are
''' uneven.
''' </summary>
Public Class PoleDetails
    Inherits clsProfileCommon.PoleDetails
    Public UnevenSpans As Boolean
    ''' <summary>
    ''' UnevenRatio is only meaningful when UnevenSpans is True. Both are set only by
    ''' MarkUnevenSpans.
    ''' </summary>
    Public UnevenRatio As Single

    ''' <summary>
    ''' Full output from Tiploads, after modelling the pole.
    ''' </summary>
    ''' <returns></returns>
    Public Property FullResults As Dictionary(Of String, Object)

    ''' <summary>
    ''' Draw the pole to screen
    ''' </summary>
    ''' <param name="Trial">True if this is a temporary trial pole entity. Then don't want to attach height, distance, etc. </param>
    Public Sub DrawPole(Optional Trial As Boolean = False)
        Dim PoleCol As Long
        Dim PoleEnt, textEnt As IntPtr
        Dim secEnt As Integer
        Try
            PoleCol = Colour
            ' With Trial set, nothing below runs, so Handle, EntityID, LabelHdl and MarkerHdl keep
            ' their previous values.
            If Not Trial Then
                ' A zero Colour falls back to the same background-dependent defaults that New
                ' sets.
                If PoleCol = 0 Then
                    If clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
                        PoleCol = RGB(0, 196, 255)
                    Else
                        PoleCol = RGB(0, 0, 204)
                    End If
                End If
                Dim PoleRGB As String
                PoleRGB = GetRGB(PoleCol)

                PoleEnt = DrawTheLineForThePole(PoleRGB)

                'set the pole details 
                Handle = PoleEnt
                EntityID = _GUI.GetEntityID(PoleEnt)
                _GUI.SetObjectColour(PoleEnt, PoleRGB)

                'now draw the pole ID text and the chainage
                textEnt = _GUI.AddText2(PoleID, Ch, gndLevel * Vs - 4, 7, clsFontsInProfiler.IDlabels, 1, 0, 0)
                ' Only the ID text handle is kept. The bracketed chainage text is coloured here
                ' but is not stored.
                LabelHdl = textEnt
                ' The chainage label sits one font height plus 1.5 below the ID label. With the
                ' ground at 100 and a font size of 2.5, the ID is at 96 and the chainage is at 92.
                secEnt = _GUI.AddText2("[" & Ch.ToString & "]", Ch, gndLevel * Vs - 4 - clsFontsInProfiler.IDlabels - 1.5, 7, clsFontsInProfiler.IDlabels, 1, 0, 0)
                _GUI.SetObjectColour(textEnt, PoleRGB)
                _GUI.SetObjectColour(secEnt, PoleRGB)


                Dim PoleDetails As String
                PoleDetails = "Pole: " & PoleID & vbCrLf & "Chainage: " & Ch
                Dim strMark As String
                strMark = ""

                'Collect the pole flags ... need to get these from the datatable
                If Stayed Then
                    PoleDetails = PoleDetails & vbCrLf & "Stayed: yes"
                    strMark = "S"
                End If
                Dim dtRow As DataRow()
                ' PoleID must not contain a single quote and must match a row, or dtRow(0) throws
                ' and the rest of the drawing is skipped.
                dtRow = dt_profpoles.Select("ID='" & PoleID & "'")
                ' A DBNull value converts to an empty string, so a null plant entry counts as
                ' none.
                If dtRow(0).Item("polemountplant").ToString.Length > 0 Then
                    PoleDetails = PoleDetails & vbCrLf & dtRow(0).Item("polemountplant")
                    strMark &= "P"
                End If
                ' Marker letters are appended in the fixed order S, P, T. For example, a stayed
                ' pole with an external tip-load calculation shows "ST".
                If Not IsDBNull(dtRow(0)("externaltiploadcalc")) AndAlso CBool(dtRow(0)("externaltiploadcalc")) Then
                    strMark &= "T"
                End If

                collEnt.Add(PoleEnt, PoleDetails)
                Details = PoleDetails
                'end here with the flags 

                'draw the Poles markers
                If strMark.Length > 0 Then
                    Dim flaghdl As IntPtr = _GUI.AddText2(strMark, Ch, (gndLevel + HtAG + 1) * Vs, 7, 3, 1, 0, 0)
                    _GUI.SetObjectColour(flaghdl, PoleRGB)

                    MarkerHdl = flaghdl
                Else
                    ' A MarkerHdl of zero means no flag text was drawn.
                    MarkerHdl = 0
                End If
                'end here with the flags 

                'Draw the Span length 
                DrawSpanLength()

                'DRAW THE CONSTRUCTIONS 
                DrawConstructions()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Function DrawTheLineForThePole(PlCol As String) As IntPtr
        Try
            Dim PoleEnt As IntPtr
            PoleEnt = _GUI.AddLine(Ch, gndLevel * Vs, Ch, (gndLevel + HtAG) * Vs)

            'put a new entity on the Pole2 layer so the Pole can be scanned
            Dim blPole As IntPtr
            _GUI.SetToLayer(GUIcommon.Lpole_thick)
            ' The rectangle is centred at mid-height, one unit wide and HtAG*Vs tall, so it covers
            ' the whole pole line.
            blPole = _GUI.AddRectangle(Ch, (gndLevel + HtAG / 2) * Vs, 1, HtAG * Vs)
            _GUI.SetObjectColour(blPole, PlCol)
            ' The layer is switched back so that the entities drawn later go to Lpole again.
            _GUI.SetToLayer(GUIcommon.Lpole)
            Return PoleEnt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' On failure IntPtr.Zero is returned, and DrawPole then stores it as Handle.
            Return Nothing
        End Try
    End Function
    Private Sub DrawConstructions()
        Try

            Dim msgWindow As New ShowMsg_WPF.MessageYesNoWindow
            Dim FoundConstr As DataRow()
            FoundConstr = dt_constr.Select("pole='" & PoleID & "'")
            If FoundConstr.Count > 0 Then
                ' FoundConstr is an array taken before the loop, so rows that Delete or Rename
                ' remove or change do not disturb this iteration.
                For Each drrowConstr In FoundConstr

                    If clspnwmodel.ConstrDB.Contains(drrowConstr("code")) Then
                        'draw 
                        Me.DrawOneConstruction(drrowConstr)
                    Else
                        msgWindow.MESSAGE = "Construction " & drrowConstr("code") & " is not in the database." & vbNewLine &
                            "Do you want to delete the construction or rename it in this project?"
                        msgWindow.Btn1Text = "Delete"
                        msgWindow.Btn2Text = "Rename"
                        msgWindow.Btn3Text = ""
                        ' Only a No result leads to rename. Any other result, including closing
                        ' the window, leads to delete.
                        Select Case msgWindow.DialogRes
                            Case MsgBoxResult.No
                                Me.RenameAConstruction(drrowConstr("code"))
                                Me.DrawOneConstruction(drrowConstr)
                            Case Else
                                ' Delete and Rename act on every row with this code in dt_constr
                                ' and dt_seg_attpt, not only on this pole's rows, so other poles
                                ' lose or change the same construction too.
                                Me.DeleteAConstruction(drrowConstr("code"))
                        End Select
                    End If
                Next drrowConstr

            Else
                'no constructions to draw
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub DrawSpanLength()
        Dim Spandatarow() As DataRow
        Dim earlierPole As DataRow

        Dim idTxtHandle As Integer
        Dim Spanlen As Single
        Dim GLAtChainage As Single 'Ground level at chainage
        Try

            If clspnwmodel.GetPnWOpt("profiler", "show_dist", "true") Then
                ' A pole at chainage 0 gets no span label.
                If Ch > 0 Then
                    'Search the pole profile datatable for the first pole which has a previous chainage 
                    Spandatarow = dt_profpoles.Select("distance < " & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")
                    If Spandatarow.Count > 0 Then 'we have a previous pole 

                        earlierPole = Spandatarow(Spandatarow.Length - 1)

                        'GET THE SPAN LENGTH 
                        Spanlen = ProfileCommon.GetSpanLen(earlierPole("id"), PoleID, False)

                        'draw the text exactly in the centre of the span length 
                        GLAtChainage = GroundLine.GroundHeightAtChainage(Ch - Spanlen / 2)
                        ' The label sits at the span midpoint. With this pole at 200 and a span of
                        ' 80, it goes at chainage 160.
                        idTxtHandle = _GUI.AddText2(Spanlen.ToString, Ch - Spanlen / 2, GLAtChainage * Vs - 4, 7, clsFontsInProfiler.Spans, 1, 0, 0)
                    Else
                        'need to show a span length from the begin of the profile to the pole 
                        If GroundLine.Xmin <= Ch / 2 Then
                            GLAtChainage = GroundLine.GroundHeightAtChainage(Ch / 2)
                            idTxtHandle = _GUI.AddText2(Ch.ToString, Ch / 2, GLAtChainage * Vs - 4, 7, clsFontsInProfiler.Spans, 1, 0, 0)
                        End If
                    End If
                    _GUI.SetObjectColour(idTxtHandle, "green")
                    'also add these tp the collEntities 
                    Dim Ent2Detail As String
                    Ent2Detail = "Chainage: " & Spanlen & vbCrLf

                    collEnt.Add(idTxtHandle, Ent2Detail)

                End If
            Else
                'ignore show_dist or not set 
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub DrawOneConstruction(datarow0 As DataRow)
        'datarow0 is the construction row from tbldb_construction for POLEID
        Try
            Dim aConstr As Structures.aConstr = clspnwmodel.ConstrDB.Item(datarow0("code"))
            'first split the attachment heights of the construction
            Dim cattachHt As String() = aConstr.attachHt.Split(";")
            Dim Attlevel As Single
            Dim constHdl As Integer

            'now draw the line for the construction 
            For I As Integer = 0 To cattachHt.Length - 1
                ' With entries "0.3;-0.5", attht 9.0 and the ground at 100, ticks are drawn at
                ' 109.3 and 108.5.
                Attlevel = CSng(cattachHt(I)) + datarow0("attht") + gndLevel
                constHdl = _GUI.AddLine(Ch - 1, Attlevel * Vs, Ch + 1, Attlevel * Vs)
                Dim ConstrCol As String
                If clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
                    ConstrCol = "230,230,230"
                Else
                    'what do we want white backgrouind
                    ConstrCol = "211,24,83"
                End If
                _GUI.SetObjectColour(constHdl, ConstrCol)
                collEnt.Add(constHdl, "Construction: " & vbCrLf & datarow0("code") & vbCrLf & "@ " & Format(datarow0("attht"), "0.00"))

                ' An attachment above the pole top gets a vertical line from the top up to it, so
                ' the tick joins the pole.
                If Attlevel > gndLevel + HtAG Then
                    'this construction is attached to the pole but we need to draw a line from top of pole to the level of the 
                    'construction attachment
                    constHdl = _GUI.AddLine(Ch, (gndLevel + HtAG) * Vs, Ch, Attlevel * Vs)
                    _GUI.SetObjectColour(constHdl, ConstrCol)
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Protected Sub RenameAConstruction(OldCode As String)
        'and search the construction datatable and CHANGE the pole abbreviation
        Try
            Dim dtrow As DataRow
            ' InputBox returns an empty string on Cancel, so cancelling or entering a blank code
            ' deletes the construction instead of renaming it.
            Dim ans As String = InputBox("Enter replacement Code for " & OldCode, "Constructions").Trim
            If ans.Length = 0 Then
                Me.DeleteAConstruction(OldCode)
            Else
                'Rename in the constructions table
                Dim LoopTo As Short
                LoopTo = dt_constr.Rows.Count - 1
                For I As Short = 0 To LoopTo
                    dtrow = dt_constr.Rows(I)
                    If dtrow("code") = OldCode Then
                        'this is the row to rename -- KEEP THE DESCRIPTION
                        dtrow.BeginEdit()
                        dtrow("code") = ans
                        ' descr must hold at least two space-separated words. Only the second word
                        ' is kept, so "A1 double crossarm" renamed to B2 becomes "B2 double".
                        Dim peices As String() = dtrow("descr").ToString.Split(" ")

                        dtrow("descr") = ans & " " & peices(1).Trim
                        dtrow.EndEdit()
                    End If
                Next I
                'rename in the seg_attpt table
                Dim LoopTo1 As Short
                LoopTo1 = dt_seg_attpt.Rows.Count - 1
                For I As Short = 0 To LoopTo1
                    dtrow = dt_seg_attpt.Rows(I)
                    ' The constr column is read as "code rest", and only its first word is
                    ' compared with the code.
                    Dim pieces As String() = dtrow("constr").ToString.Split(" ")
                    If pieces(0).Trim = OldCode Then
                        'this is the row to rename - keep the description
                        dtrow.BeginEdit()
                        dtrow("constr") = ans & " " & pieces(1).Trim
                        dtrow.EndEdit()
                    End If
                Next I
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Protected Sub DeleteAConstruction(Code As String)
        'and search the construction datatable and remove this pole's construction
        Try
            Dim dtrow As DataRow
            'Delete from the constructions table
            Dim LoopTo As Short
            LoopTo = dt_constr.Rows.Count - 1
            ' Walking backwards keeps the indices of the rows still to be visited valid after each
            ' Remove.
            For I As Short = LoopTo To 0 Step -1
                dtrow = dt_constr.Rows(I)
                If dtrow("code") = Code Then
                    'this is the row to delete
                    dt_constr.Rows.Remove(dtrow)
                End If
            Next I

            'delete from the seg_attpt table

            Dim LoopTo1 As Short
            LoopTo1 = dt_seg_attpt.Rows.Count - 1
            For I As Short = LoopTo1 To 0 Step -1
                dtrow = dt_seg_attpt.Rows(I)

                Dim pieces As String() = dtrow("constr").ToString.Split(" ")
                If pieces(0).Trim = Code Then
                    'this is the row to delete
                    dt_seg_attpt.Rows.Remove(dtrow)
                End If
            Next I
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Export the pole to the DXF file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawPole_DXF()
        'This subroutine draws the pole at the chainage specifed in theclassmodule 
        Dim ACADlayer As String
        Dim aConstr As Structures.aConstr
        ' Any exception ends this pole's DXF export silently, leaving whatever was already
        ' written.
        Try
            Dim PoleCol As Long
            Dim PoleRGB As String

            PoleCol = Colour
            PoleRGB = GetRGB(PoleCol)
            Dim RGBval As String() = PoleRGB.Split(",")
            ACADlayer = "POLES"
            DXFFile.DXFLine(Ch, gndLevel * DXFFile.Vs_DXF, "0", Ch, (gndLevel + HtAG) * DXFFile.Vs_DXF, "0", ACADcol(RGBval(0), RGBval(1), RGBval(2)), ACADlayer, "")
            'now draw the pole ID and chainage
            DXFFile.DXFText(Ch, gndLevel * DXFFile.Vs_DXF - 4, "0", "3.5", PoleID, "2", "", "POLE_LABELS", 1, 1, "0")
            If Stayed Then
                DXFFile.DXFText(Ch, (gndLevel + HtAG + 1) * DXFFile.Vs_DXF, "0", "3.5", "S", "2", "", "POLE_LABELS", 1, 1, "0")
            End If

            'Draw the Span length 
            If clspnwmodel.GetPnWOpt("profiler", "show_dist", "true") Then
                If Ch > 0 Then
                    'Search the pole profile datatable for the first pole which has a previous chainage 
                    Dim Spandatarow() As DataRow
                    Dim Spanlen As Single
                    Dim GLAtChainage As Single

                    Spandatarow = dt_profpoles.Select("distance < " & Ch.ToString(System.Globalization.CultureInfo.InvariantCulture), "distance")
                    If Spandatarow.Count > 0 Then 'we have a previous pole 
                        Dim earlierPole As DataRow
                        earlierPole = Spandatarow(Spandatarow.Length - 1)
                        'GET THE SPAN LENGTH 
                        Spanlen = ProfileCommon.GetSpanLen(earlierPole("id"), PoleID, False)

                        'draw the text exactly in the centre of the span length 
                        GLAtChainage = GroundLine.GroundHeightAtChainage(Ch - Spanlen / 2)
                        DXFFile.DXFText(Ch - Spanlen / 2, GLAtChainage * DXFFile.Vs_DXF - 6, "0", "3.5", Spanlen.ToString, "2", "", "POLE_LABELS", 1, 1, "0")
                    Else
                        'need to show a span length from the begin of the profile to the pole 
                        GLAtChainage = GroundLine.GroundHeightAtChainage(Ch / 2)
                        DXFFile.DXFText(Ch / 2, GLAtChainage * DXFFile.Vs_DXF - 6, "0", "3.5", Ch.ToString, "2", "", "POLE_LABELS", 1, 1, "0")

                    End If
                End If
            Else
                'ignore show_dist or not set 
            End If

            'Draw the attachment points 
            If Constr.Length > 0 Then
                ' constrs(j) pairs with constattach(j) by index, so Constr and ConstrAtt must have
                ' the same number of entries in the same order.
                Dim constrs As String() = Constr.Split(";")
                Dim constattach As String() = ConstrAtt.Split(";")
                For j As Integer = 0 To constrs.Length - 1
                    aConstr = clspnwmodel.ConstrDB.Item(constrs(j))
                    Dim cattachHt As String() = aConstr.attachHt.Split(";")
                    For k As Integer = 0 To cattachHt.Length - 1
                        Dim zz As Single = CSng(cattachHt(k)) + CSng(constattach(j)) + gndLevel
                        DXFFile.DXFLine(Ch - 1, zz * DXFFile.Vs_DXF, "0", Ch + 1, zz * DXFFile.Vs_DXF, "0", ACADcol(230, 230, 230), "POLES", "")
                    Next
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()

        'get the colour of this pole - depending on project options
        'is it the same colour as the surface profile?
        If clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
            Me.Colour = RGB(0, 196, 255)
        Else
            'new colour
            Me.Colour = RGB(0, 0, 204)
        End If

        'set default UnevenSpana to false
        Me.UnevenSpans = False
    End Sub

    ''' <summary>
    ''' UnevenSpans, UnevenRatio and FullResults are not copied, so the copy starts with New's
    ''' defaults. The copied handles refer to the same drawn entities.
    ''' </summary>
    Function Copy() As PoleDetails
        Dim DA As PoleDetails
        DA = New PoleDetails With {.PoleID = Me.PoleID,
            .Ch = Me.Ch,
            .HtAG = Me.HtAG,
            .Sink = Me.Sink,
            .Length = Me.Length,
            .Struct = Me.Struct,
            .Stayed = Me.Stayed,
            .Handle = Me.Handle,
            .gndLevel = Me.gndLevel,
            .ConstrAtt = Me.ConstrAtt,
            .Details = Me.Details,
            .Constr = Me.Constr,
            .EntityID = Me.EntityID,
            .Uplift = Me.Uplift,
            .LabelHdl = Me.LabelHdl,
            .MarkerHdl = Me.MarkerHdl,
            .Colour = Me.Colour
        }

        Return DA

    End Function
    ''' <summary>
    ''' On failure the result is Nothing and FullResults keeps its previous value.
    ''' </summary>
    Public Function GetTiploads(External As Boolean) As String
        Dim Tiploads As String
        Try
            Dim FoundRow As DataRow() = dt_profpoles.Select("id='" & Me.PoleID & "'")
            Dim PoleRow As DataRow = FoundRow(0)

            Dim tlresults As Object = If(External, GetTiploadResult_ExistingExternal_WPF(Me.PoleID, ""), GetTiploadResult_New_WPF(PoleRow, ""))
            ' The result is late-bound: item1 holds the display text and item3 holds the full
            ' results dictionary.
            Me.FullResults = tlresults.item3
            Tiploads = tlresults.item1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
        Return Tiploads

    End Function

    ''' <summary>
    ''' Each call draws another marker 1.5 units above the pole top. The handle is not kept, so
    ''' repeated calls stack markers.
    ''' </summary>
    Public Sub MarkUnevenSpans(Ratio As Single)
        Try
            Me.UnevenSpans = True
            Me.UnevenRatio = Ratio
            'if project recalculation is running, then we want to mark the unevenspans. 
            'add a marker to the pole 
            Dim flaghdl As IntPtr = _GUI.AddText2("<>", Me.Ch, (Me.gndLevel + Me.HtAG + 1.5) * Vs, 7, 3, 1, 0, 0)
            _GUI.SetObjectColour(flaghdl, GetRGB(16711680))
            collEnt.Add(flaghdl, "Span Ratio: " & Me.UnevenRatio.ToString("0.00"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
