' Shows a plan (easting/northing) view of a line route in a CAD window hosted on the form, and can
' export the same picture to a DXF file. The caller supplies poles, ground points, segments,
' construction rows and attachment points through write-only properties before the form loads.
' Load creates the window and drawing and calls DrawPic. DrawPic rebuilds the whole drawing each
' time: it wipes it via ResetDwg, then draws the grid, ground, poles and conductor blowout curves
' while keeping the user's view rectangle. Entities that carry hover text are recorded in dictEnt,
' which ProcMouseMove2 reads to fill lblInfo, and when DXFout.DoDXF is set the same drawing pass
' also writes DXF records.
Option Compare Text
Imports Structures.modStructures
Imports Lcad
Imports System.IO
Imports clsProfileCommon
Imports PnWmodel.clspnwmodel

Public Class frmPlanView
    ''' <summary>
    ''' Client width and height of the form, filled by GetClientSize and used to size the CAD window
    ''' beside lblInfo.
    ''' </summary>
    Private Wfrm, Hfrm, Hmenu As Integer

    Private EventMouseDown As F_MOUSEDOWN
    Private eventmouseup As F_MOUSEUP
    Private EventPaint As F_PAINT
    Private EventAddCommand As F_ADDCOMMAND
    Private EventCmdStart As F_CMD_START
    Private EventCmdFinish As F_CMD_FINISH
    Private EventCmdMouseDown As F_CMD_MOUSEDOWN
    Private EventCmdMouseUp As F_CMD_MOUSEUP
    Private EventCmdMouseMove As F_CMD_MOUSEMOVE
    Private EventCmdString As F_CMD_STRING
    Private eventmvd As F_GRIPMOVE
    Private eventmoved As F_ENTMOVE
    Private EventMouseMove2 As F_MOUSEMOVE
    Private EventEntadded As F_ADDENTITY
    Private EventMouseDown2 As F_MOUSEDOWN
    ''' <summary>
    ''' View handle; DrawPic reads it through property 517 to save and restore the view rectangle.
    ''' </summary>
    Private hView As Integer
    Public Const PROP_WIDTH As Integer = 200
    Public Const MYCMD_SKETCH As Integer = 30001   'commmand id for menu command
    ''' <summary>
    ''' Set on every ResetDwg with the pattern "5,-3" (5-unit dash, 3-unit gap) and applied to the
    ''' ground polyline in DrawGnd.
    ''' </summary>
    Public ltDash As Integer 'handle to dash linetype
    ''' <summary>
    ''' View rectangle (left, bottom, right, top) saved by DrawPic before the drawing is wiped and
    ''' reapplied afterwards.
    ''' </summary>
    Dim Lef, Bot, Rig, vTop As Single
    Private dt_ground As DataTable
    Public Shared gndtype As Short
    Private dt_seg_attpt As DataTable
    ''' <summary>
    ''' Conductor parameters keyed by conductor name; DrawBlowout looks up each segment's conductor
    ''' here and casts the entry to CondParameters.
    ''' </summary>
    Private CondsDB As Collection
    Declare Function SetPixel Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal crColor As Integer) As Integer

    ''' <summary>
    ''' Ground points with easting, northing and chainage columns; DrawGrid takes the plot extents
    ''' from it and both DrawGnd overloads trace it in chainage order.
    ''' </summary>
    Public WriteOnly Property dt_gnd() As DataTable
        Set(value As DataTable)
            dt_ground = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new ProfileCommon from the poles plus whatever ground and attachment-point tables
    ''' are held at this moment, so dt_gnd and dt_seg_attpoints must be assigned before this
    ''' property; if they are assigned later, this ProfileCommon never receives them.
    ''' </summary>
    Public WriteOnly Property dt_poles() As DataTable
        Set(value As DataTable)
            dt_profpoles = value
            ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, dt_ground, dt_seg_attpt)
        End Set

    End Property

    ''' <summary>
    ''' Segments read by DrawBlowout; each row needs tension, tensionunits, conductor, mes and
    ''' strainsect.
    ''' </summary>
    Public WriteOnly Property dt_Seg() As DataTable
        Set(value As DataTable)
            dt_segments = value
        End Set
    End Property

    ''' <summary>
    ''' Construction rows matched on a "pole" column; a pole with any row gets a cross line in
    ''' DrawPoles0.
    ''' </summary>
    Public WriteOnly Property dt_constructions() As DataTable
        Set(value As DataTable)
            dt_constr = value
        End Set
    End Property

    ''' <summary>
    ''' Attachment points per strain section; DrawBlowout takes the rows of a section with include
    ''' true, sorted by chain, and treats each consecutive pair as one span.
    ''' </summary>
    Public WriteOnly Property dt_seg_attpoints As DataTable
        Set(value As DataTable)
            dt_seg_attpt = value
        End Set

    End Property

    ''' <summary>
    ''' The background code is stored in ProfilerBackground, which picks the blowout label colour in
    ''' Blowout1cct (2 gives blue, anything else yellow); the model object is kept for CalcBlowout.
    ''' </summary>
    Public Sub New(backg As Short, pnwM As clspnwmodel)
        InitializeComponent()
        ProfilerBackground = backg
        ApiM = pnwM
    End Sub

    Public WriteOnly Property ConductorsColl As Collection
        Set(value As Collection)
            CondsDB = value
        End Set

    End Property

    Private Sub frmPlanView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub frmplanview_FormClosed(sender As Object, e As EventArgs) Handles Me.FormClosed
        ' The drawing and window are released when the form closes.
        DeleteDrawing(hLcDrw2)
        DeleteWindow(hLcWnd2)
    End Sub

    ''' <summary>
    ''' CreateDwg must run before ResetDwg, since ResetDwg opens the new drawing in the window
    ''' CreateDwg made; DrawPic then calls ResetDwg again before drawing. A failure in any step is
    ''' reported in a message box and the form stays open.
    ''' </summary>
    Private Sub frmplanview_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            EventMouseMove2 = AddressOf ProcMouseMove2
            EventMouseDown2 = AddressOf ProcMouseDown2

            CreateDwg()
            ResetDwg()
            DrawPic()
            WndExeCommand(hLcWnd2, 403, 0)
        Catch ex As Exception
            MsgBox("Error in Load" + vbNewLine + ex.Message, MsgBoxStyle.Information, "Plan view")
        End Try
    End Sub

    Private Sub ProcMouseDown2()
        EventReturnCode(1)
    End Sub

    ''' <summary>
    ''' Shows hover text: the entity under the cursor is found from window pixel coordinates, and if
    ''' it sits on the poles, notes or circuits layer its text from dictEnt goes into lblInfo. An
    ''' entity on those layers with no entry leaves s as Nothing, which clears the label; entities
    ''' on other layers leave the label as it was.
    ''' </summary>
    Private Sub ProcMouseMove2(hLcWnd As Integer, Button As Integer, Flags As Integer,
                              Xwin As Integer, Ywin As Integer, X As Double, Y As Double)
        Dim hEnt, htyp As Integer, s As String
        Try
            hEnt = WndGetEntByPoint(hLcWnd2, Xwin, Ywin)
            If hEnt Then
                ' Property 3013 is compared against the layer handles stored by ResetDwg; those
                ' handles are replaced on every redraw, so the comparison always uses the current
                ' drawing's layers.
                htyp = PropGetHandle(hEnt, 3013)

                Select Case htyp
                    Case Lpole2, lNotes2
                        If dictEnt.Keys.Contains(hEnt) Then
                            s = dictEnt(hEnt)
                        End If
                        lblInfo.Text = s
                    Case Lccts2
                        If dictEnt.Keys.Contains(hEnt) Then
                            s = dictEnt(hEnt)
                        End If
                        lblInfo.Text = s
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "MouseMove")
        End Try


    End Sub

    ''' <summary>
    ''' Creates the CAD window at a placeholder 100 by 100 size, then resizes it to the form's
    ''' client area less the width of lblInfo, which sits on the right; the drawing object is bound
    ''' to this window later in ResetDwg.
    ''' </summary>
    Private Sub CreateDwg()
        hLcWnd2 = CreateWindow(Me.Handle, 3, 0, 0, 100, 100)

        GetClientSize(Me.Handle, Wfrm, Hfrm)
        WndResize(hLcWnd2, 0, 0, Wfrm - lblInfo.Width, Hfrm)
        WndRedraw(hLcWnd2)

        hLcDrw2 = CreateDrawing()
    End Sub

    ''' <summary>
    ''' Starts a fresh, empty drawing in the window and re-creates every layer, so all layer
    ''' handles, hBlock2 and ltDash are replaced on each call and entities from an earlier DrawPic
    ''' are gone.
    ''' </summary>
    Private Sub ResetDwg()
        DrwNew(hLcDrw2, "", hLcWnd2)
        hView = PropGetHandle(hLcDrw2, 538)
        PropPutBool(hView, 1381, False)
        WndExeCommand(hLcWnd2, 403, 0)
        hBlock2 = PropGetHandle(hLcDrw2, 539)

        Dim c As Integer = RGB(255, 255, 255)
        lgnd2 = DrwAddLayer(hLcDrw2, "ground", "red", 0, 5)
        Lpole2 = DrwAddLayer(hLcDrw2, "poles", "blue", 0, 30)
        lPts2 = DrwAddLayer(hLcDrw2, "pts", "blue", 0, 30)
        LGrid2 = DrwAddLayer(hLcDrw2, "grid", "green", 0, 5)
        lNotes2 = DrwAddLayer(hLcDrw2, "notes", "white", 0, 5)
        Lccts2 = DrwAddLayer(hLcDrw2, "circuits", "green", 0, 5)
        PropPutStr(hLcDrw2, 501, "ByLayer")
        ltDash = DrwAddLinetype(hLcDrw2, "dashed", "5,-3")

        ' Background option "2" sets three drawing colour properties to white, black and red; with
        ' any other value (default "1") the drawing keeps its own colours.
        If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "2" Then
            PropPutInt(hLcDrw2, 414, RGB(255, 255, 255))
            PropPutInt(hLcDrw2, 416, RGB(0, 0, 0))
            PropPutInt(hLcDrw2, 418, RGB(255, 0, 0))
        End If
    End Sub

    ''' <summary>
    ''' The view rectangle is read first because ResetDwg replaces the drawing and its view; it is
    ''' reapplied after regeneration so a redraw keeps the user's zoom and pan. dictEnt and
    ''' PolesConstr are emptied because their keys are entity handles and pole IDs from the previous
    ''' drawing, and adding the same pole ID again would fail.
    ''' </summary>
    Private Sub DrawPic()
        Try
            hView = PropGetHandle(hLcDrw2, 517)
            Lef = PropGetFloat(hView, 1369)
            Bot = PropGetFloat(hView, 1370)
            Rig = PropGetFloat(hView, 1371)
            vTop = PropGetFloat(hView, 1372)
            dictEnt.Clear()
            PolesConstr.Clear()

            ResetDwg()

            DrawGrid()                   'Draw grid
            ' In export mode the DXF overload writes the ground to the file instead of adding it
            ' to the drawing.
            If DXFout.DoDXF Then
                DrawGnd(True)
            Else
                DrawGnd()                'DrawGround
            End If
            DrawPoles()                  'Draw poles with labels
            DrawBlowout()                         'Draw cct lines and blowouts
            DrwRegenViews(hLcDrw2, 0)    'Refresh display
            hView = PropGetHandle(hLcDrw2, 517)
            ViewSetRect2(hView, Lef, Bot, Rig, vTop)
            ViewRegen(hView, 0)

            ' The DXF file is closed here, so CreateDXF relies on this method to finish the export
            ' it opened.
            If DXFout.DoDXF Then
                DXFout.Close()
                MsgBox("DXF file created", MsgBoxStyle.Information, "DXF Export")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Planview DrawPic")
        End Try

    End Sub

    ''' <summary>
    ''' Draws two axes from the ground extents, each extended by border, with a numeric label every
    ''' 50 units along each; with one ground row or none, the extents default to 0 to 200.
    ''' </summary>
    Private Sub DrawGrid()
        Try
            Dim Len As Long
            Dim border As Single = 20

            PropPutHandle(hLcDrw2, 511, LGrid2)

            Dim rows() As DataRow, xmin, xmax, ymin, ymax As Single
            If dt_ground.Rows.Count > 1 Then
                ' An aggregate inside a Select filter returns the rows holding the extreme value;
                ' only the first is used.
                rows = dt_ground.Select("easting=Min(easting)")
                xmin = rows(0)("easting")
                rows = dt_ground.Select("easting=Max(easting)")
                xmax = rows(0)("easting")
                rows = dt_ground.Select("northing=Min(northing)")
                ymin = rows(0)("northing")
                rows = dt_ground.Select("northing=Max(northing)")
                ymax = rows(0)("northing")
            Else
                xmin = 0
                xmax = 200
                ymin = 0
                ymax = 200
            End If

            BlockAddLine(hBlock2, xmin, ymin, xmax + border, ymin)
            BlockAddLine(hBlock2, xmin, ymin, xmin, ymax + border)
            ' Len is a Long, so the Single extents are rounded on entry. Example: xmin 1000 and
            ' xmax 1180 make the end 1200, giving labels at 1000, 1050, 1100, 1150 and 1200.
            For Len = xmin To xmax + border Step 50
                BlockAddLine(hBlock2, Len, ymin, Len, ymin)
                ' The label text is the coordinate value itself, placed on the x axis.
                BlockAddText2(hBlock2, Len, Len, ymin, 7)
            Next
            For Len = ymin To ymax + border Step 50
                BlockAddLine(hBlock2, xmin, Len, xmin, Len)
                BlockAddText2(hBlock2, Len, xmin, Len, 5)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Export version of the ground line: the same chainage-ordered points go to DXFout as one
    ''' polyline on layer GROUND.
    ''' </summary>
    Private Sub DrawGnd(WriteDXF As Boolean)
        Try
            If dt_ground.Rows.Count > 0 Then
                ' Select with a null filter returns every row, here sorted by chainage.
                Dim drs() As DataRow = dt_ground.Select(Nothing, "chainage")
                ' The first and last rows are always written: code 1 opens the polyline (its point
                ' is no vertex, so the first row follows as one) and code 3 closes it. Only the rows
                ' between are skipped when chainage is empty.
                DXFout.DXFPoly(1, drs(0)("easting").ToString, drs(0)("northing").ToString, "0", -1, "GROUND") : DXFout.DXFPoly(2, drs(0)("easting").ToString, drs(0)("northing").ToString, "0", -1, "GROUND")
                ' With a single ground row the loop runs no times and that row is written as both
                ' start and end.
                For i As Short = 1 To drs.Count - 2
                    If drs(i)("chainage").ToString.Length Then
                        DXFout.DXFPoly(2, drs(i)("easting"), drs(i)("northing"), "0", -1, "GROUND")
                    End If
                Next
                DXFout.DXFPoly(3, drs(drs.Count - 1)("easting").ToString, drs(drs.Count - 1)("northing").ToString, "0", -1, "GROUND")

            End If
        Catch ex As Exception
            MsgBox("Error in drawgnd" + vbNewLine + ex.Message, MsgBoxStyle.Information, "Plan View")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the ground as one dashed polyline on the ground layer, taking points in chainage order.
    ''' Rows whose chainage is empty or DBNull give an empty string and are skipped, since a zero
    ''' Length reads as False.
    ''' </summary>
    Private Sub DrawGnd()
        Try
            Dim pltline As Integer, i As Short
            PropPutHandle(hLcDrw2, 511, lgnd2)
            If dt_ground.Rows.Count > 0 Then
                Dim drs() As DataRow = dt_ground.Select(Nothing, "chainage")
                pltline = BlockAddPolyline(hBlock2, 0, 0, 0)
                For i = 0 To drs.Count - 1
                    If drs(i)("chainage").ToString.Length Then
                        PlineAddVer(pltline, 0, drs(i)("easting"), drs(i)("northing"))
                    End If
                Next
                PropPutHandle(pltline, 3014, ltDash)
            End If
        Catch ex As Exception
            MsgBox("Error in drawgnd" + vbNewLine + ex.Message, MsgBoxStyle.Information, "Plan View")
        End Try
    End Sub


    ''' <summary>
    ''' For each pole row with an ID, draws a radius-2 circle at its easting and northing, an ID
    ''' label 3 units north, and a cross line when the pole has construction rows; the circle and
    ''' the label both map to the same hover text in dictEnt.
    ''' </summary>
    Private Sub DrawPoles0()
        Try
            Dim groundht As Single
            Dim pole As PoleDetails

            PropPutHandle(hLcDrw2, 511, Lpole2)
            If dt_profpoles.Rows.Count > 0 Then

                For p As Integer = 0 To dt_profpoles.Rows.Count - 1
                    pole = New PoleDetails
                    pole.PoleID = CStr(dt_profpoles.Rows(p)("id"))
                    If IsNothing(pole.PoleID) OrElse pole.PoleID.Length = 0 Then
                        Continue For
                    End If
                    Dim Ch As Single = dt_profpoles.Rows(p)("distance")
                    pole.Ch = Ch
                    ' Ground height at the pole's chainage is stored in the PoleDetails, though
                    ' the hover text shows only ID, chainage, height above ground and coordinates.
                    groundht = groundline_planview.GroundHeightAtChainage(Ch)
                    pole.gndLevel = groundht
                    pole.HtAG = dt_profpoles.Rows(p).Item("heightag")
                    pole.Stayed = dt_profpoles.Rows(p).Item("stayed")
                    Dim east As Double = dt_profpoles.Rows(p)("easting")
                    Dim north As Double = dt_profpoles.Rows(p)("northing")
                    If DXFout.DoDXF Then
                        DXFout.DXFCircle(east.ToString, north.ToString, "0", "2", -1, "0")
                        DXFout.DXFText((east + 3).ToString, north.ToString, "0", "3", pole.PoleID, -1, "", "0")
                    End If
                    'draw pole symbol
                    PropPutHandle(hLcDrw2, 511, Lpole2)
                    Dim ent = BlockAddCircle(hBlock2, east, north, 2)
                    Dim s = "Pole ID: " & pole.PoleID & vbNewLine &
                            "Chainage: " & pole.Ch & vbNewLine &
                            "Ht above ground: " & pole.HtAG & vbNewLine &
                            "Easting: " & Math.Round(east, 2) & vbNewLine &
                            "Northing: " & Math.Round(north, 2)
                    dictEnt.Add(ent, s)
                    'Draw construction line if necessary
                    Dim rows() As DataRow = dt_constr.Select("pole='" & Replace(pole.PoleID, "'", "''") & "'")
                    If rows.Count > 0 Then
                        Dim east2, north2 As Double
                        ' The cross line is laid square to the direction toward the next pole, or
                        ' toward the previous pole for the last row.
                        If p < dt_profpoles.Rows.Count - 1 Then
                            east2 = dt_profpoles.Rows(p + 1)("easting")
                            north2 = dt_profpoles.Rows(p + 1)("northing")
                        Else
                            east2 = dt_profpoles.Rows(p - 1)("easting")
                            north2 = dt_profpoles.Rows(p - 1)("northing")
                        End If
                        ' Math.Atan returns a value between -π/2 and π/2, so the direction's sense
                        ' does not matter: the line runs 4 units each way. Example: a next pole
                        ' due east gives Atan(0) = 0, bearing π/2, and ends 4 units north and
                        ' south of the pole; a pole due north gives an infinite ratio, Atan π/2,
                        ' bearing π and an east-west line.
                        Dim bearing As Single = Math.Atan((north2 - north) / (east2 - east)) + Math.PI / 2
                        Dim PoleCon As New PlCon
                        Dim Etmp As Double = east + 4 * Math.Cos(bearing)
                        Dim Ntmp As Double = north + 4 * Math.Sin(bearing)
                        ent = BlockAddLine(hBlock2, east, north, Etmp, Ntmp)
                        PoleCon.E1 = Etmp
                        PoleCon.N1 = Ntmp
                        Etmp = east + 4 * Math.Cos(Math.PI + bearing)
                        Ntmp = north + 4 * Math.Sin(Math.PI + bearing)
                        ent = BlockAddLine(hBlock2, east, north, Etmp, Ntmp)
                        PoleCon.E2 = Etmp
                        PoleCon.N2 = Ntmp
                        ' End points are kept in PolesConstr keyed by pole ID, so each ID can be
                        ' added once per DrawPic.
                        PolesConstr.Add(PoleCon, pole.PoleID)
                    End If
                    'Draw pole label
                    PropPutHandle(hLcDrw2, 511, lNotes2)
                    ent = BlockAddText2(hBlock2, pole.PoleID, east, north + 3, 1, 3)
                    ' The label colour follows the background option read again here, not
                    ' ProfilerBackground.
                    If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "2" Then
                        PropPutStr(ent, 3003, "blue")
                    Else
                        PropPutStr(ent, 3003, "yellow")
                    End If
                    dictEnt.Add(ent, s)

                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.Assembly.GetCallingAssembly.GetName.Name + ":" + System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the blown-out conductor between two poles as a polyline built in 1-unit steps along
    ''' the chord, once for each side of the chord, and labels the first side's midpoint with the
    ''' blowout value.
    ''' </summary>
    Private Sub Blowout1cct(ByVal lID As String, ByVal rID As String, ByVal Blowout As Single)
        Try
            Dim drsA() As DataRow = dt_profpoles.Select("id='" & Replace(lID, "'", "''") & "'")
            Dim leftE As Double = drsA(0)("easting")
            Dim leftN As Double = drsA(0)("northing")
            drsA = dt_profpoles.Select("id='" & Replace(rID, "'", "''") & "'")
            Dim rightE As Double = drsA(0)("easting")
            Dim rightN As Double = drsA(0)("northing")
            Dim cctbear As Single = Math.Atan((rightN - leftN) / (rightE - leftE))
            cctbear = cctbear + Math.PI / 2
            ' d runs -1 then 1 (d += 2 at the end), giving exactly two passes; its sign flips the
            ' side on which the curve is drawn.
            Dim d As Short = -1
            Dim OldE, OldN, newE, newN, PoleAng, L1, L2, AngB, L2brg, E1, N1 As Double
            Dim newE2 As Double
            Dim newN2 As Double
            Dim pline As Integer
            Dim s As String
            '- First calculate bearing and length of pole 1 to pole 2 line
            Do
                OldE = leftE
                OldN = leftN
                newE = rightE
                newN = rightN
                newE2 = OldE : newN2 = OldN
                ' Atan loses the quadrant, so π is added when the right pole lies west of the left
                ' pole, making PoleAng the true bearing from left to right.
                PoleAng = Math.Atan((newN - OldN) / (newE - OldE))
                If newE < OldE Then
                    PoleAng += Math.PI
                End If
                L1 = Math.Sqrt((newE - OldE) ^ 2 + (newN - OldN) ^ 2)
                ' Add polyline object
                newE2 = OldE : newN2 = OldN
                pline = BlockAddPolyline(hBlock2, 0, 0, 0)
                If DXFout.DoDXF Then
                    DXFout.DXFPoly(1, OldE.ToString, OldN.ToString, "0", -1, "0")
                End If

                ' Each step finds the curve point x1 units along the chord, offset by the height
                ' from ProfileCommon.ProfilePoint, as a distance and bearing from the left pole.
                ' Example: x1 = 10 and height 2 give L2 = √104 ≈ 10.198 and AngB = Atan(-0.2) ≈
                ' -0.197, so the point lies 0.197 rad off the chord, one way for d = -1 and the
                ' other for d = 1.
                For x1 As Double = 1 To Int(L1)
                    Dim height As Double = ProfileCommon.ProfilePoint(0, 0, L1, 0, x1, Blowout)
                    L2 = Math.Sqrt(x1 ^ 2 + height ^ 2)
                    AngB = Math.Atan(-height / x1)
                    L2brg = PoleAng - AngB * d
                    ' Code 1 before the loop writes no vertex, so the start vertex is written here
                    ' at x1 = 1, in step with PlineAddVer.
                    If DXFout.DoDXF Then
                        DXFout.DXFPoly(2, newE2.ToString, newN2.ToString, "0", -1, "CCTS", -1)
                    End If
                    ' Each iteration adds the point found in the one before, starting with the
                    ' left pole; the right pole is added after the loop to end the curve.
                    PlineAddVer(pline, 0, newE2, newN2)
                    ' Coordinates are rounded to 2 decimals.
                    newE2 = Math.Round(OldE + L2 * Math.Cos(L2brg), 2)
                    newN2 = Math.Round(OldN + L2 * Math.Sin(L2brg), 2)

                Next x1
                PlineAddVer(pline, 0, newE, newN)
                s = "Max blowout: " & Math.Round(Blowout, 2)
                dictEnt.Add(pline, s)
                ' The label goes at the curve point halfway along the span, worked out the same
                ' way as the loop's points.
                Dim L3 As Double = L1 / 2
                Dim height2 As Double = ProfileCommon.ProfilePoint(0, 0, L1, 0, L3, Blowout)
                L2 = Math.Sqrt(L3 ^ 2 + height2 ^ 2)
                AngB = Math.Atan(-height2 / L3)
                Dim BrgPt As Double = PoleAng - AngB * d
                E1 = Math.Round(OldE + L2 * Math.Cos(BrgPt), 2)
                N1 = Math.Round(OldN + L2 * Math.Sin(BrgPt), 2)
                ' Only the first pass (d = -1) gets a label, so each span shows its value once.
                If d < 0 Then
                    PropPutHandle(hLcDrw2, 511, lNotes2)
                    Dim ent = BlockAddText2(hBlock2, Blowout.ToString("0.00"), E1, N1, 1, 2)
                    If ProfilerBackground = 2 Then
                        PropPutStr(ent, 3003, "blue")
                    Else
                        PropPutStr(ent, 3003, "yellow")
                    End If

                End If
                If DXFout.DoDXF Then
                    DXFout.DXFPoly(3, newE.ToString, newN.ToString, "0", -1, "0", -1)
                    If d < 0 Then
                        DXFout.DXFText(E1, N1, "0", "3", Blowout.ToString("0.00"), -1, "", "CCTS", 0, 0)
                    End If
                End If
                d += 2
            Loop While d <= 1
        Catch ex As Exception
            MsgBox("Error in blowout plot" + vbNewLine + ex.Message, MsgBoxStyle.Information, "Plan view")
        End Try
    End Sub

    ''' <summary>
    ''' Works out a blowout for every span of every tensioned segment, then draws only the largest
    ''' found for each pole pair. Spans come from consecutive included attachment points of the
    ''' segment's strain section. Results are gathered in a temporary table first so that several
    ''' segments on the same two poles collapse to one curve.
    ''' </summary>
    Private Sub DrawBlowout()
        Try
            Dim s As Short, Seg As DataRow
            Dim Tav As Single, SpanLen As Single, i As Short
            Dim ltCondBlow As Single
            Dim gndht1, gndht2, attht1, attht2, maxht, mes As Single
            Dim blowouts As DataTable, row As DataRow, cctrows() As DataRow, col As DataColumn
            Dim cond As String, cprops As CondParameters, conductors As New Collection
            Dim Blowout, UserMES As Single
            blowouts = New DataTable
            blowouts.TableName = "blowouts"
            blowouts.Columns.Add("pole1")
            blowouts.Columns.Add("pole2")
            col = New DataColumn
            col.ColumnName = "blowout"
            col.DataType = GetType(Single)
            blowouts.Columns.Add(col)
            PropPutHandle(hLcDrw2, 511, Lccts2)
            ' Both settings are read once for all spans and passed to CalcBlowout unchanged.
            ltCondBlow = PnWModel.clspnwmodel.GetPnWOpt("sagten", "blowtemp")
            Dim minht As Single = PnWModel.clspnwmodel.GetPnWOpt("windloads", "cond_blow")
            For s = 0 To dt_segments.Rows.Count - 1
                Seg = dt_segments.Rows(s)
                ' Segments with zero or negative tension are skipped entirely.
                If Seg("tension") > 0 Then
                    cond = Seg("conductor")
                    If CondsDB.Contains(cond) Then
                        cprops = CondsDB(cond)
                        mes = Seg("mes")
                        ' Tension is brought to one figure: a percentage of the conductor's CBL,
                        ' the value as given, or a table lookup. Example: 20 %CBL on a conductor
                        ' with CBL 50 gives Tav 10.
                        Select Case Seg("tensionunits")
                            Case "%CBL"
                                Tav = Seg("tension") / 100 * cprops.CBL
                            Case "tension"
                                Tav = Seg("tension")
                            Case "Table"
                                Tav = TabletokN(Seg("tension"), cond)
                        End Select
                        Dim attpts() As DataRow = dt_seg_attpt.Select("strsection='" & Replace(Seg("strainsect").ToString, "'", "''") & "' AND " &
                                                                      "include=true", "chain")
                        For i = 0 To attpts.Count - 2
                            SpanLen = ProfileCommon.GetSpanLen(attpts(i)("id"), attpts(i + 1)("id"), False)
                            attht1 = attpts(i)("attht")
                            attht2 = attpts(i + 1)("attht")
                            gndht1 = groundline_planview.GroundHeightAtChainage(attpts(i)("chain"))
                            gndht2 = groundline_planview.GroundHeightAtChainage(attpts(i + 1)("chain"))
                            ' maxht is the height difference between the two attachment points,
                            ' each taken as ground level plus attachment height. Example: 100 + 10
                            ' at the first and 95 + 12 at the second gives 3.
                            maxht = (gndht1 + attht1) - (gndht2 + attht2)
                            ' A mes of -1 is replaced by the span length; -2 and any value from 0
                            ' up pass through as given.
                            Select Case mes
                                Case -2
                                    UserMES = mes
                                Case -1
                                    UserMES = SpanLen
                                Case >= 0
                                    UserMES = mes
                            End Select
                            Blowout = ApiM.CalcBlowout(maxht, SpanLen, ltCondBlow, Tav, UserMES, cond, minht)
                            row = blowouts.NewRow()
                            row("pole1") = attpts(i)("id")
                            row("pole2") = attpts(i + 1)("id")
                            row("blowout") = Blowout
                            blowouts.Rows.Add(row)
                        Next
                    Else
                        ' A conductor missing from CondsDB skips only its own segment, with one
                        ' message each.
                        MsgBox(cond & " is not in the database. Segment will be skipped", MsgBoxStyle.Information, "Draw blowout")
                        Continue For
                    End If
                Else

                End If

            Next

            'Now look for largest blowout on each circuit
            If blowouts.Rows.Count > 0 Then
                Dim dv As New DataView, dtcct As New DataTable
                dv.Table = blowouts
                ' ToTable with distinct true gives each pole1/pole2 pair once, so A–B and B–A stay
                ' separate; the rows for a pair are sorted by blowout descending and the first
                ' holds the largest. Example: a pair with 0.8 and 1.2 is drawn with 1.2.
                dtcct = dv.ToTable(True, "pole1", "pole2")
                For Each row In dtcct.Rows
                    cctrows = blowouts.Select("pole1='" & Replace(row("pole1").ToString, "'", "''") & "' AND pole2='" & Replace(row("pole2").ToString, "'", "''") & "'", "blowout DESC")
                    Blowout1cct(row("pole1"), row("pole2"), cctrows(0)("blowout"))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the CAD window filling the form except lblInfo's width, and pins lblInfo to the right
    ''' edge, 30 units shorter than the client height.
    ''' </summary>
    Private Sub frmplanview_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        GetClientSize(Me.Handle, Wfrm, Hfrm)
        WndResize(hLcWnd2, 0, 0, Wfrm - lblInfo.Width, Hfrm)
        WndRedraw(hLcWnd2)
        lblInfo.Height = Hfrm - 30
        lblInfo.Left = Wfrm - lblInfo.Width
    End Sub

    Private Sub btnDXF_Click(sender As Object, e As EventArgs) Handles btnDXF.Click
        CreateDXF()
    End Sub

    ''' <summary>
    ''' Export runs the normal redraw with DXFout.DoDXF set, so each drawing step also writes its
    ''' DXF records and DrawPic closes the file. DoDXF is cleared afterwards on every path through
    ''' this method, including a cancelled dialog or an exception, so later redraws go only to the
    ''' screen.
    ''' </summary>
    Private Sub CreateDXF()
        Try
            DXFout.DoDXF = True
            'Get file name from user
            With SaveFileDialog1
                ' FileName is cleared first so a cancelled dialog leaves it empty and nothing is
                ' written.
                .FileName = ""
                .Filter = "DXF file|*.dxf"
                .DefaultExt = "*.dxf"
                .ShowDialog()
                If .FileName <> "" Then
                    DXFFilename = .FileName
                    If DXFout.Create(DXFFilename) = False Then
                        MsgBox("Error creating DXF file", MsgBoxStyle.Information, "DXF export")
                    Else
                        ' Headers and per-segment layers are written before DrawPic adds any
                        ' entities to the file.
                        DXFout.InsertHeaders() : DXFout.CreateLayersforEachSegment()
                        DrawPic()
                    End If
                End If
                DXFout.DoDXF = False
            End With
        Catch ex As Exception
            DXFout.DoDXF = False
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

End Class
