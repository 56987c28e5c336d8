Option Compare Text

Imports Profile.Structures
Imports System.Drawing.Drawing2D
Imports Profile.modLCADdwgVariables
Imports PNWCommon.modVarious
Imports System.Windows.Forms.Integration
Imports ProfilerWPFwindows
Imports Profile.clsPlace
Imports APICommon
Imports Profile.Common_Variables
Imports ProfileFunctions

Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

#Region "Profiling"

    ''' <summary>
    ''' Every layer handle is recreated here, and the mouse handlers compare clicked entities
    ''' against these handles, so this must run before anything is drawn.
    ''' </summary>
    Private Sub ResetDwg()
        'whenever we reset the drawing, use the drawing in the global HLcDrw, we do not know about another drawings that may still be open

        'and add the layers we need
        'ground layer

        Lcad.DrwNew(HLcDrw, "", HLcWnd) ' create a new drawing in the window already created

        hView = Lcad.PropGetHandle(HLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW)
        Lcad.PropPutBool(hView, Lcad.acProp.LC_VIEW_PROP_BOOL_FOG_ENABLE, False)
        Lcad.WndExeCommand(HLcWnd, LcadConstants.AutoCADCommands.acZoomAll, 0)
        hBLock = Lcad.PropGetHandle(HLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ENTS_MODEL) 'get the handle of the model space block

        Dim ClrWhite As Integer = RGB(255, 255, 255) 'for the grid
        lgnd = Lcad.DrwAddLayer(HLcDrw, "ground", "red", 0, 5)
        Lpole = Lcad.DrwAddLayer(HLcDrw, "poles", "blue", 0, 30)
        Lpole_thick = Lcad.DrwAddLayer(HLcDrw, "poles_thick", "blue", 0, 30)
        Lcad.PropPutBool(Lpole_thick, 1133, True) ' line 1133 is bylayerplottable
        lPts = Lcad.DrwAddLayer(HLcDrw, "pts", "blue", 0, 30)
        LGrid = Lcad.DrwAddLayer(HLcDrw, "grid", "green", 0, 5)

        ' Background option "1" gives white notes; any other value gives blue notes.
        If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
            lNotes = Lcad.DrwAddLayer(HLcDrw, "notes", "white", 0, 5)
        Else
            lNotes = Lcad.DrwAddLayer(HLcDrw, "notes", "blue", 0, 5)
        End If

        lCCTLabels = Lcad.DrwAddLayer(HLcDrw, "cctlabels", "white", 0, 5)
        lObjects = Lcad.DrwAddLayer(HLcDrw, "objects", "blue", 0, 30) 'for miscellaneous objects on segment
        Lccts = Lcad.DrwAddLayer(HLcDrw, "circuits", "green", 0, 5)
        Lccts_thick = Lcad.DrwAddLayer(HLcDrw, "circuits_thick", "green", 0, 5)
        Lcad.PropPutBool(Lccts_thick, 1133, True) ' line 1133 is bylayerplottable
        Lcad.PropPutStr(HLcDrw, Lcad.acProp.LC_DRW_PROP_STR_CLAYER, "ByLayer")

        'add Linetypes
        clsFontsInProfiler.ltDash1 = Lcad.DrwAddLinetype(HLcDrw, "dashed", "5,-3") 'Dashed
        clsFontsInProfiler.ltDash12 = Lcad.DrwAddLinetype(HLcDrw, "dashed12", "3,-1") 'Dashed used in Insert Xline
        ltDash2 = Lcad.DrwAddLinetype(HLcDrw, "dashed2", "15,-10") ' this is used when adding pole obj


        ' Only "2" changes the background and tracking colours; values other than "1" or "2" keep
        ' blue notes on the default background.
        If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "2" Then
            Lcad.PropPutInt(HLcDrw, 414, RGB(255, 255, 255)) ' 'Backgr colour ,  white is RGB(255, 255, 255)
            Lcad.PropPutInt(HLcDrw, 416, RGB(0, 0, 0)) 'tracking colour ' if you change the background colour, ensure the text colour is contrasting = black,  for the tracking
            Lcad.PropPutInt(HLcDrw, 418, RGB(255, 0, 0)) 'red is RGB(255, 0, 0)' for the auto track
        End If

    End Sub


    Sub New(ByRef TheApiModel As PnWModel.clspnwmodel)

        MyBase.New()
        InitializeComponent()

        DwgObj = New clsDrawingObject
        apiModel = TheApiModel

        TheProfForm = Me

        ' ProfileFunctions.modCommonStuff.apiModel is set only after this call, while TheProfForm
        ' and apiModel are already set.
        CreateProfileDBTables(False)

        ProfileFunctions.modCommonStuff.apiModel = ApiModel
    End Sub

#Region "Mouse Clicks"


    Private Sub ProcMouseDown(ByVal hLcWnd As Integer, ByVal Button As Integer, _
                              ByVal Flags As Integer, ByVal Xwin As Integer, ByVal Ywin As Integer, _
                              ByVal X As Double, ByVal Y As Double)

        Dim Ent As Integer
        Dim hL As Integer
        Dim strEnt As String

        Try
            Ent = Lcad.WndGetEntByPoint(hLcWnd, Xwin, Ywin) 'may have clicked on entity in the drawing, function gives back hEntity, if no ent under mouse, returns 0
            If Ent <> 0 Then
                hL = Lcad.PropGetHandle(Ent, Lcad.acProp.LC_ENT_PROP_HND_LAYER) 'get the layer of the selected ent

                Select Case Button
                    Case 2 'right button
                        ' The menu is rebuilt for each click; items not set in a branch keep their
                        ' visibility from the last menu shown.
                        Lcad.EventReturnCode(1) 'tells lca to cancel the event
                        Select Case hL
                            Case Lpole
                                ' The pole is found from the click chainage X, not from the entity
                                ' handle.
                                ChosenPole = GetIDfromChainage(X)
                                CondPropertiesToolStripMenuItem1.Visible = False
                                PropertiesToolStripMenuItem.Visible = True
                                DeletePoleToolStripMenuItem.Visible = True
                                SnapPoleLeftToolStripMenuItem.Visible = True
                                SnapPoleRightToolStripMenuItem.Visible = True
                                RetensionfromRclickmenu.Visible = False
                                ToolStripSeparator1.Visible = True
                                ContextMenuStrip1.Show(Me.PointToScreen(New System.Drawing.Point(Xwin, Ywin)))
                            Case Lccts
                                'print out the row in the hashtable collent that matches the Ent of the LayerHandle of the one clicked, 
                                'ie that is the one clicked upon
                                If collEnt.ContainsKey(Ent) Then

                                    strEnt = collEnt(Ent)
                                    ' The segment name is taken from the second line of the
                                    ' collEnt text, after its first colon, trimmed; e.g. a second
                                    ' line "Segment: S1" gives "S1". With no colon, IndexOf gives
                                    ' -1, so the whole line is used; text with a single line
                                    ' throws and ends in the outer Catch.
                                    Dim aline() As String = strEnt.Split(Chr(13))
                                    Dim aline1 As String = aline(1).Substring(aline(1).IndexOf(":") + 1)
                                    aline1 = aline1.Trim
                                    ChosenSeg = aline1
                                    PropertiesToolStripMenuItem.Visible = False
                                    DeletePoleToolStripMenuItem.Visible = False
                                    SnapPoleLeftToolStripMenuItem.Visible = False
                                    SnapPoleRightToolStripMenuItem.Visible = False
                                    CondPropertiesToolStripMenuItem1.Visible = True
                                    RetensionfromRclickmenu.Visible = True
                                    ToolStripSeparator1.Visible = True
                                    ContextMenuStrip1.Show(Me.PointToScreen(New System.Drawing.Point(Xwin, Ywin)))
                                End If
                        End Select


                    ' Any button other than right selects an item; ground and grid selections pass
                    ' 0 instead of X.
                    Case Else
                        Select Case hL
                            Case Lccts
                                ' Any failure in the circuit selection saves nothing and shows a
                                ' message.
                                Try
                                    Dim ThisCct As New CCTDetails
                                    Dim NumSame As Int16 = 0
                                    Dim c As Int16
                                    ' Holds at most 11 wires, indices 0 to 10; a further match
                                    ' throws, and the Catch below then saves no selection.
                                    Dim SameCcts(10) As CCTDetails
                                    ' CCTSegs is read here by the entity handle as a string key,
                                    ' and below by 1-based position.
                                    ThisCct = CType(CCTSegs.Item(CStr(Ent)), CCTDetails)
                                    Dim OtherCct As CCTDetails
                                    Dim segRows() As DataRow = dt_segments.Select("strainsect='" & Replace(ThisCct.Segment, "'", "''") & "'")
                                    ' Takes the first matching segment row; no row throws and the
                                    ' Catch drops the click. A DBNull "useconstr" counts as false.
                                    If Not IsDBNull(segRows(0).Item("useconstr")) AndAlso segRows(0).Item("useconstr") Then
                                        'look for other wires of the same segment at the same position
                                        For c = 1 To CCTSegs.Count
                                            OtherCct = CType(CCTSegs.Item(c), CCTDetails)
                                            ' The clicked wire always matches itself, so NumSame
                                            ' is at least 1 and only a value above 1 means other
                                            ' wires share its span, attachments and sag.
                                            ' Uplift-check-only wires are never offered.
                                            If Not OtherCct.UpliftCheckonly AndAlso OtherCct.Segment = ThisCct.Segment AndAlso OtherCct.LattAbs = ThisCct.LattAbs AndAlso OtherCct.RattAbs = ThisCct.RattAbs AndAlso OtherCct.LPole = ThisCct.LPole AndAlso OtherCct.RPole = ThisCct.RPole AndAlso OtherCct.Sag = ThisCct.Sag Then
                                                SameCcts(NumSame) = OtherCct
                                                NumSame += 1
                                            End If
                                        Next
                                        If NumSame > 1 Then
                                            Dim frmChoose As New frmGrid0
                                            frmChoose.DataGridView1.Columns.Add(SameCcts(0).LPole, SameCcts(0).LPole)
                                            frmChoose.DataGridView1.Columns.Add(SameCcts(0).RPole, SameCcts(0).RPole)
                                            Dim Chosen As Int16
                                            For c = 0 To NumSame - 1
                                                frmChoose.DataGridView1.Rows.Add(SameCcts(c).LX, SameCcts(c).RX)
                                            Next
                                            With frmChoose.DataGridView1
                                                .AllowUserToAddRows = False
                                                .AllowUserToDeleteRows = False
                                                .AllowUserToOrderColumns = False
                                                .ReadOnly = True
                                            End With
                                            frmChoose.lblText.Text = "There are multiple wires at this height. Select which wire to measure. Horizontal positions shown, left pole to right pole." & vbCrLf & "Double click in the left grey column of the desired row."
                                            frmChoose.ShowDialog()
                                            ' Closed without a choice, ReturnedValue is empty and
                                            ' the click is dropped. Otherwise it is used as a row
                                            ' index into SameCcts.
                                            If frmChoose.ReturnedValue = "" Then Exit Try
                                            Chosen = CShort(frmChoose.ReturnedValue)
                                            SaveSel("cct", X, SameCcts(Chosen))
                                        Else
                                            SaveSel("cct", X, CType(CCTSegs.Item(CStr(Ent)), CCTDetails))
                                        End If
                                    Else
                                        SaveSel("cct", X, CType(CCTSegs.Item(CStr(Ent)), CCTDetails))
                                    End If
                                Catch ex As Exception
                                    MsgBox("Error in circuit selection" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
                                End Try

                            Case Lpole
                                SaveSel("pole", X, Nothing)

                            Case lObjects
                                SaveSel("object", X, Nothing)

                            Case lgnd
                                SaveSel("ground", 0, Nothing)

                            Case LGrid
                                SaveSel("grid", 0, Nothing)

                            Case Else
                                'the mouse click has not been on any element we have saved as a backgroundhandle. 
                        End Select

                End Select

            Else 'there is no ent under the pointer when the mouse was clicked. might be a mousedown or mousedblClick when drawing the dropped remark
                Select Case Button
                    Case 1 'left button
                        If DropPole Then
                            Dim cur As New frmDropPole
                            ' Rounded to 2 places, e.g. 123.456 shows as "123.46".
                            cur.txtChain.Text = Math.Round(X, 2).ToString
                            cur.ShowDialog()
                            ' DropPole is cleared whatever the dialog returned. An empty txtID
                            ' makes RefreshProfile redraw the whole profile.
                            DropPole = False

                            RefreshProfile(cur.txtID.Text)
                            cur.Dispose()
                        End If
                        If DropRemark = True Then
                            Dim aFrmtxt As New frmText1
                            aFrmtxt.ShowDialog()

                            Dim newText As String = aFrmtxt.theText
                            aFrmtxt.Dispose()
                            ' A Nothing result counts as empty, and blank text adds no remark,
                            ' though DropRemark is still cleared below.
                            newText = If(newText, "").Trim

                            If newText.Length > 0 Then
                                ' The notes layer handle is written to property 511 before the
                                ' MText is added; double-click finds remarks only by the lNotes
                                ' layer. DrawRemarks does the same.
                                Lcad.PropPutHandle(HLcDrw, 511, lNotes)
                                Lcad.BlockAddMText(hBLock, newText, X, Y, 50, Lcad.acConstants.LC_TR_TOP_LEFT, 0, 2, 1)

                                'add new remark to collection
                                Dim DrwEnt As Integer 'this is the lca handle of the drawn object, ie mtext obj
                                DrwEnt = Lcad.BlockGetLastEnt(hBLock)
                                Dim drem As DataRow = dt_remarks.NewRow

                                drem.Item("text") = newText
                                drem.Item("x") = X
                                ' Stored as Y / Vs and multiplied back by Vs in DrawRemarks; e.g.
                                ' with Vs = 10, a click at Y = 1500 is stored as 150.
                                drem.Item("y") = Y / Vs
                                ' The id comes from the USER1 property of the new MText; the
                                ' double-click handler finds the remark row by this value.
                                Dim LcId As Integer = Lcad.PropGetInt(DrwEnt, Lcad.acProp.LC_ENT_PROP_INT_USER1)
                                drem.Item("id") = LcId

                                dt_remarks.Rows.Add(drem)
                            End If

                            DropRemark = False
                        End If

                    ' A right click on empty space hides every listed item, the separator
                    ' included.
                    Case 2 'right button
                        Lcad.EventReturnCode(1) 'tells lca to cancel the event
                        PropertiesToolStripMenuItem.Visible = False
                        CondPropertiesToolStripMenuItem1.Visible = False
                        DeletePoleToolStripMenuItem.Visible = False
                        ToolStripSeparator1.Visible = False
                        SnapPoleLeftToolStripMenuItem.Visible = False
                        SnapPoleRightToolStripMenuItem.Visible = False
                        RetensionfromRclickmenu.Visible = False
                        ContextMenuStrip1.Show(Me.PointToScreen(New System.Drawing.Point(Xwin, Ywin)))

                End Select
            End If

        Catch ex As Exception
            MsgBox("Error in Mousedown" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
        End Try
    End Sub

    Private Sub ProcMouseDblclick(ByVal hLcWnd As Integer, ByVal Button As Integer, _
                      ByVal Flags As Integer, ByVal Xwin As Integer, ByVal Ywin As Integer, _
                      ByVal X As Double, ByVal Y As Double)

        Dim Ent As Integer
        Dim hL As Integer
        Dim strEnt As String

        Try
            Ent = Lcad.WndGetEntByPoint(hLcWnd, Xwin, Ywin) 'may have clicked on entity in the drawing, function gives back hEntity, if no ent under mouse, returns 0
            If Ent <> 0 Then
                hL = Lcad.PropGetHandle(Ent, Lcad.acProp.LC_ENT_PROP_HND_LAYER) 'get the layer of the selected ent
                Select Case hL
                    Case lNotes
                        Dim text As String
                        Dim LcId As Integer = Lcad.PropGetInt(Ent, Lcad.acProp.LC_ENT_PROP_INT_USER1)
                        ' No row with this id leaves previousRows empty; reading previousRows(0)
                        ' then throws and shows the Mousedbl message.
                        Dim previousRows() = dt_remarks.Select("id=" & LcId)
                        With previousRows(0)
                            text = .Item("text")
                            Dim aFrmtxt As New frmText1
                            aFrmtxt.TextBox1.Text = text
                            aFrmtxt.ShowDialog()
                            ' Blank text removes the remark row; any other text is stored as
                            ' returned, untrimmed.
                            If aFrmtxt.theText.Trim.Length > 0 Then 'user entered some text 
                                .BeginEdit()
                                .Item("text") = aFrmtxt.theText
                                .EndEdit()
                            Else
                                'erase the remark from collection as user pressed cancel, or deleted the existing text
                                dt_remarks.Rows.Remove(previousRows(0))
                            End If
                            aFrmtxt.Dispose()
                        End With
                        ' A full redraw is needed because only the table changed; the MText on
                        ' screen is rebuilt from dt_remarks.
                        DrawPic()

                    Case Lpole
                        ChosenPole = GetIDfromChainage(X)
                        ShowPoleProperties()

                    Case Lccts
                        ' A handle missing from collEnt throws here and ends in the Catch with a
                        ' message.
                        strEnt = collEnt(Ent)
                        Dim aline() As String = strEnt.Split(Chr(13))
                        Dim aline1 As String = aline(1).Substring(aline(1).IndexOf(":") + 1)
                        aline1 = aline1.Trim
                        ChosenSeg = aline1
                        ShowCondProperties()

                End Select
            End If
        Catch ex As Exception
            MsgBox("Error in Mousedbl" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Profile")
        End Try
    End Sub


    Private Sub ProcMouseMove(ByVal hLcWnd As Integer, ByVal Button As Integer, ByVal Flags As Integer, ByVal Xwin As Integer, ByVal Ywin As Integer, ByVal X As Double, ByVal Y As Double)
        'Mouse move procedure.
        Dim Ent As Integer
        Dim hL As Integer
        Dim strEnt As String

        Try
            ' Level is Y / Vs and height above ground is that level minus the ground at chainage
            ' X; e.g. Y = 1200, Vs = 10 and ground 115 give level 120 and 5 above ground.
            lblCoords.Text = "Cursor Position:" & vbCrLf &
                            "Ch: " & Math.Round(X, 1) & vbCrLf &
                            "Level: " & Math.Round(Y / Vs, 2) & vbCrLf &
                            "Above gnd: " & Math.Round((Y / Vs) - GroundLine.GroundHeightAtChainage(X), 2)

            Ent = Lcad.WndGetEntByPoint(hLcWnd, Xwin, Ywin) 'may have clicked on entity in the drawing, function gives back hEntity
            If Ent <> 0 Then
                hL = Lcad.PropGetHandle(Ent, Lcad.acProp.LC_ENT_PROP_HND_LAYER) 'get the layer of the selected ent
                Select Case hL
                    Case Lpole, Lccts, lNotes, lObjects
                        'print out the row in the collection collEnt that matches the Ent of the LayerHandle of the one clicked,
                        'ie that is the one clicked upon
                        If collEnt.Keys.Contains(Ent) Then
                            strEnt = collEnt.Item(Ent)
                        End If
                    Case Else
                        strEnt = lblInfo.Text
                End Select
                lblInfo.Text = strEnt
            End If

        Catch ex As Exception
            ' An error here shows a message on each mouse move until the cause goes away.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#End Region 'mouse clicks

    Private Sub frmProfile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Lcad.GetClientSize(Me.Handle, Wfrm, Hfrm)
        ' The CAD window fills the form below the menu strip and left of the lblInfo column; e.g.
        ' Wfrm = 1000 and lblInfo width 200 give an 800 wide view with the labels starting at 800.
        Lcad.WndResize(HLcWnd, 0, MenuStrip1.Height, Wfrm - lblInfo.Width, Hfrm - MenuStrip1.Height)
        Lcad.WndRedraw(HLcWnd)
        lblInfo.Left = Wfrm - lblInfo.Width
        lblCoords.Left = lblInfo.Left
        lblInfo2.Left = lblInfo.Left
        lblInfo2.Top = Hfrm - lblInfo2.Height

        lblInfo.Height = Hfrm - lblInfo2.Height

    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        'opens a new profile form
        If Clear() Then
            Dim aFrmnewprof As New frmNewProf
            aFrmnewprof.ShowDialog()
            ' The ground table is reset after the dialog and before the drawing, so DrawPic works
            ' from the new profile.
            GroundLine.InitialiseGroundTable()
            DrawPic()
            'Re-Open graphics 
            Lcad.WndExeCommand(HLcWnd, LcadConstants.AutoCADCommands.acZoomAll, 0) ' zoom so the whole drawing fits the view size, ie not out of the frame
        Else
            Exit Sub
        End If
    End Sub

    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        RefreshProfile()
    End Sub
    Public Sub RefreshProfile(Optional ByVal newPole As String = "")
        DrawPic(poleID:=newPole)
    End Sub

    Private Sub DrawRemarks()
        Dim text As String
        Dim DrwEnt As Integer 'this is the lca handle of the drawn object, ie mtext obj
        Try
            Lcad.PropPutHandle(HLcDrw, 511, lNotes)

            For Each Item As DataRow In dt_remarks.Rows
                text = Item("text")
                If text.ToString.Length > 0 Then
                    ' Line breaks from the edit box become \P so that MText shows them as line
                    ' breaks.
                    text = text.Replace(vbCrLf, "\P") 'mtext uses \P as a line break
                    DrwEnt = Lcad.BlockAddMText(hBLock, text, CDbl(Item("x")), CDbl(Item("y") * Vs), 200, Lcad.acConstants.LC_TR_TOP_LEFT, 0, clsFontsInProfiler.CCTLabel, 1)
                    Dim LcId As Integer = Lcad.PropGetInt(DrwEnt, Lcad.acProp.LC_ENT_PROP_INT_USER1)
                    ' Ids change on every redraw because ResetDwg makes a new drawing, so the id
                    ' is refreshed here for each drawn remark. Rows with empty text keep their old
                    ' id.
                    Item("id") = LcId ' update the collection with the lcad id of the remark, so when line is clicked, can retrieve the whole remark.
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Public Sub DrawPic(Optional ByVal StrSect() As String = Nothing, Optional ByVal PoleID As String = "") 'redraw groundline and all ccts
        Try
            SyncLock DrawSegments.CCTInfoLock

                ProfileFunctions.modProfile.JustDrawing = True
                ' GlTable is set before UpdateclsProfileCommon, which copies it into
                ' ProfileCommon.dt_gnd.
                GroundLine.GlTable = dt_ground 'put the datatable dt_ground in class variable ground table
                UpdateclsProfileCommon()
                ' Whole redraw only when neither segments nor a pole are given. A pole ID alone
                ' reaches Segment_DrawOneOnly with Nothing, which draws no segment, then draws only
                ' that pole.
                If IsNothing(StrSect) AndAlso PoleID.Length = 0 Then 'erases all cct/poles from the drawing and arraylists and redraws them with the new Vs
                    Profile_DrawWhole()
                Else 'draw just these segments
                    Segment_DrawOneOnly(StrSect)
                    If PoleID.Length > 0 Then
                        DrawPoles(PoleID)
                    End If
                End If
                CreateUndoData()
                Lcad.DrwRegenViews(HLcDrw, 0)
                hView = Lcad.PropGetHandle(HLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW) 'get the view handle in LC_DRW_PROP_HND_ACTIVEVIEW
                ' Zoom extents first, then the rectangle held in lastleft, lastbottom, lastRight and
                ' lasttop is applied over it.
                Lcad.WndExeCommand(HLcWnd, LcadConstants.AutoCADCommands.acZoomAll, 0) ' zoom so the whole drawing fits the view size, ie not out of the frame
                Lcad.WndZoomRect(HLcWnd, lastleft, lastbottom, lastRight, lasttop)
                ProfileFunctions.modProfile.JustDrawing = False
                ' Snapshot taken only after drawing finishes and JustDrawing is back to False.
                ProfileAsLastDrawn = SaveProfileFileAsXMLDocument

                ' The attachment heights window is refreshed only once it has been created.
                If Not IsNothing(frmAttHts) Then
                    frmAttHts.InsertData()
                End If

            End SyncLock
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub UpdateclsProfileCommon()
        Try
            With ProfileCommon
                .dt_gnd = GroundLine.GlTable
                .dt_poles = dt_profpoles
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Profile_DrawWhole()
        'redraws ground line and all ccts on view
        Try
            hView = Lcad.PropGetHandle(HLcDrw, Lcad.acProp.LC_DRW_PROP_HND_ACTIVEVIEW) 'get the view handle in LC_DRW_PROP_HND_ACTIVEVIEW

            'get the current dimensions of the view from lcad.
            Lef = Lcad.PropGetFloat(hView, Lcad.acProp.LC_VIEW_PROP_DOUBLE_LEFT)
            Bot = Lcad.PropGetFloat(hView, Lcad.acProp.LC_VIEW_PROP_DOUBLE_BOTTOM)
            Rig = Lcad.PropGetFloat(hView, Lcad.acProp.LC_VIEW_PROP_DOUBLE_RIGHT)
            vTop = Lcad.PropGetFloat(hView, Lcad.acProp.LC_VIEW_PROP_DOUBLE_TOP)

            ResetDwg()

            ' Entity handles from the old drawing no longer exist, so their info text is dropped
            ' before redrawing.
            collEnt.Clear()

            bDisplayUpliftIndicator = PnWModel.clspnwmodel.GetPnWOpt("profiler", "show_uplift", True)
            UpliftThresh = ApiModel.GetVal(PnWModel.clspnwmodel.GetPnWOpt("profiler", "upliftthreshhold", "0"))

            ' Remarks are drawn last, after segments, using the notes layer from ResetDwg.
            DrawGrid()
            GroundLine.Draw()
            DrawPoles()
            DrawObjects()
            Segment_Draw()
            DrawRemarks()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Segment_DrawOneOnly(ByVal StrSect() As String)
        'erases and redraws a cct segment
        'erases all cct to redraw it 
        Try
            If Not IsNothing(StrSect) Then

                'this erases from the drawing area
                Dim source As CCTDetails
                Dim c As Int16
                For Each cct As String In StrSect 'erase both the cct's, and its retensions
                    ' Walk CCTSegs backwards, because Remove(c) shifts every later item down one
                    ' place and a forward loop would skip the entry after each removal.
                    For c = CCTSegs.Count To 1 Step -1
                        source = CType(CCTSegs.Item(c), CCTDetails)
                        If source.Segment = cct Then 'this is the segment we want to erase and redraw
                            Try
                                Lcad.EntErase(source.Handle, True)
                            Catch ex As Exception
                                'if we zoom to an area with no elements and select all in the drawing area, lcad empties the workspace but ccts segments are still in hashtable so erase them.
                            End Try
                            CCTSegs.Remove(c)
                        End If
                        'this erases from the CCT labels collection the embedded labels
                        Try
                            ' collCCTlabels is looked up by the same position c as CCTSegs, so it
                            ' is read as a parallel list; a position it does not have throws and
                            ' the empty Catch skips it.
                            source = collCCTlabels.Item(c)
                            If source.Segment = cct Then 'this is the segment we want to erase and redraw
                                collCCTlabels.Remove(c)
                                Lcad.EntErase(source.LabelHdl, True)
                            End If
                        Catch ex As Exception
                            'if we zoom to an area with no elements and select all in the drawing area, lcad empties the workspace but ccts segments are still in hashtable so erase them.
                        End Try
                    Next
                    ' The segment is drawn again only after all its wires and labels have been
                    ' erased, so the new entities do not sit on top of old ones.
                    Segment_Draw(cct)
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Segment_Draw(Optional ByVal StrSecttoredraw As String = "")
        'this draws an entire segment
        Dim objDraw As New DrawSegments
        objDraw.SectToDraw = StrSecttoredraw
        ' Each redraw passes the current TrialPoleChainage to the segment drawer.
        objDraw.TrialChainage = TrialPoleChainage
        objDraw.Segment_Draw()
    End Sub


#End Region 'profiling
End Class
