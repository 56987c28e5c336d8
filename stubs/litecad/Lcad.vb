' Stand-in for LiteCAD (Litecad.dll / Litecad3.dll), the native Windows CAD engine the profile and the
' plan view draw into, and for Lcad, the module through which the code calls it. It is not a CAD system
' and draws nothing: it keeps each drawing's layers, line types and entities in memory, so that a
' window's view and extents, an entity's properties and the entity under a point can be read back, and
' erasing works. Only the members the code calls are here, with the signatures and numbers it uses.
' Handles are Integers, as in the older wrapper that the C# GUI and the Forms parts call; the IntPtr
' handles of the WPF parts convert to them. The property numbers of the newer engine (5001, 5020, 5021,
' 517, 3151) are read as the older ones that mean the same.

Public Module Lcad

    Public Delegate Sub F_LCEVENT(hEvent As IntPtr)
    Public Delegate Sub F_MOUSEMOVE(hWnd As Integer, Button As Integer, Flags As Integer, Xwin As Integer, Ywin As Integer, X As Double, Y As Double)
    Public Delegate Sub F_MOUSEDOWN(hWnd As Integer, Button As Integer, Flags As Integer, Xwin As Integer, Ywin As Integer, X As Double, Y As Double)
    Public Delegate Sub F_MOUSEUP(hWnd As Integer, Button As Integer, Flags As Integer, Xwin As Integer, Ywin As Integer, X As Double, Y As Double)
    Public Delegate Sub F_MOUSEDBLCLK(hWnd As Integer, Button As Integer, Flags As Integer, Xwin As Integer, Ywin As Integer, X As Double, Y As Double)
    Public Delegate Sub F_ZOOM(hWnd As Integer, Left As Double, Bottom As Double, Right As Double, Top As Double, PixelSize As Double)
    Public Delegate Sub F_GRIPMOVE(hEnt As Integer, iGrip As Integer, ByRef X As Double, ByRef Y As Double, ByRef Angle As Double, bDrag As Integer)
    ' The code declares fields of these types but registers none of them.
    Public Delegate Sub F_PAINT(hWnd As Integer)
    Public Delegate Sub F_ADDCOMMAND(hWnd As Integer, idCmd As Integer)
    Public Delegate Sub F_CMD_START(hCmd As Integer)
    Public Delegate Sub F_CMD_FINISH(hCmd As Integer)
    Public Delegate Sub F_CMD_MOUSEDOWN(hCmd As Integer, X As Double, Y As Double)
    Public Delegate Sub F_CMD_MOUSEUP(hCmd As Integer, X As Double, Y As Double)
    Public Delegate Sub F_CMD_MOUSEMOVE(hCmd As Integer, X As Double, Y As Double)
    Public Delegate Sub F_CMD_STRING(hCmd As Integer, Text As String)
    Public Delegate Sub F_ENTMOVE(hEnt As Integer)
    Public Delegate Sub F_ADDENTITY(hEnt As Integer)
    Public Delegate Sub F_ENTERASE(hEnt As Integer)

    Public Enum acProp
        LC_DRW_PROP_STR_CLAYER = 501
        LC_DRW_PROP_HND_ACTIVEVIEW = 538
        LC_DRW_PROP_HND_ENTS_MODEL = 539
        LC_WND_PROP_BOOL_MAGNIFIER = 341
        LC_WND_PROP_BOOL_NAVIGATOR = 342
        LC_VIEW_PROP_DOUBLE_LEFT = 1369
        LC_VIEW_PROP_DOUBLE_BOTTOM = 1370
        LC_VIEW_PROP_DOUBLE_RIGHT = 1371
        LC_VIEW_PROP_DOUBLE_TOP = 1372
        LC_VIEW_PROP_BOOL_FOG_ENABLE = 1381
        LC_ENT_PROP_INT_ID = 3001
        ' The code reads USER1 as the entity's id (it stores it to find the remark again) and nothing
        ' writes it, so it is the id here.
        LC_ENT_PROP_INT_USER1 = 3001
        LC_ENT_PROP_HND_LAYER = 3013
        LC_ENT_PROP_HND_LINETYPE = 3014
    End Enum

    Public Enum acConstants
        LC_TR_TOP_LEFT = 9
    End Enum

    Public Enum PROP_TYPE
        ' The drawing's current layer: entities added after it is set go on that layer.
        LC_DF_LAYERS = 511
    End Enum

    Private Const LC_OBJ_LAYER As Integer = 1, LC_OBJ_LINETYPE As Integer = 2, LC_OBJ_IMAGE As Integer = 6
    Private Const PICKBOX As Integer = 3 ' pixels around the cursor that WndGetEntByPoint searches

    Private Class LcObject
        Public Handle As Integer
        Public Owner As Drawing ' the drawing an object or entity belongs to
        Public ObjType As Integer
        Public Props As New Dictionary(Of Integer, Object)
    End Class

    Private Class Entity
        Inherits LcObject
        Public Pts As New List(Of Double()) ' polyline vertices; the centre of a circle; two corners of a box
        Public Circle, Box, Closed, Filled, Erased As Boolean
        Public Radius As Double
    End Class

    Private Class Drawing
        Inherits LcObject
        Public Ents As New List(Of Entity) ' the model-space block, in the order added
        Public Objects As New List(Of LcObject) ' layers, line types and images
        Public NextID As Integer
        Public ObjCursor As Integer
    End Class

    Private Class Window
        Inherits LcObject
        Public Shows As Drawing
        Public W, H As Integer
    End Class

    Private ReadOnly Objs As New Dictionary(Of Integer, LcObject) From {{0, New LcObject}}
    Private NextHandle As Integer = &H10000
    Private ReadOnly Handlers As New Dictionary(Of String, [Delegate])
    Private LastReturnCode As Integer

    Private Function Add(o As LcObject) As Integer
        NextHandle += 1
        o.Handle = NextHandle
        Objs(NextHandle) = o
        Return NextHandle
    End Function

    Private Function Find(Of T As LcObject)(h As Integer) As T
        Dim o As LcObject = Nothing
        Objs.TryGetValue(h, o)
        Return TryCast(o, T)
    End Function

#Region "Engine and events"
    ''' <summary>The stand-in needs no setting up.</summary>
    Public Sub Initialize()
    End Sub

    ''' <summary>Drops every window, drawing and handler.</summary>
    Public Sub Uninitialize(bSaveConfig As Integer)
        Objs.Clear()
        Objs.Add(0, New LcObject)
        Handlers.Clear()
    End Sub

    ' The handlers are kept as the engine keeps them; with no window on screen no event is raised.
    Public Sub EventSetProc(EventType As Integer, Proc As F_LCEVENT, iPrm As Integer, pPrm As Integer)
        Handlers(CStr(EventType)) = Proc
    End Sub
    Public Sub OnEventMouseMove(Proc As F_MOUSEMOVE)
        Handlers("mousemove") = Proc
    End Sub
    Public Sub OnEventMouseDown(Proc As F_MOUSEDOWN)
        Handlers("mousedown") = Proc
    End Sub
    Public Sub OnEventMouseDblClk(Proc As F_MOUSEDBLCLK)
        Handlers("mousedblclk") = Proc
    End Sub
    Public Sub OnEventZoom(Proc As F_ZOOM)
        Handlers("zoom") = Proc
    End Sub
    Public Sub OnEventGripMove(Proc As F_GRIPMOVE)
        Handlers("gripmove") = Proc
    End Sub
    Public Sub EventReturnCode(Code As Integer)
        LastReturnCode = Code
    End Sub
#End Region

#Region "Windows and views"
    Public Function CreateWindow(hParent As IntPtr, Style As Integer, Optional X As Integer = 0, Optional Y As Integer = 0, Optional W As Integer = 0, Optional H As Integer = 0) As Integer
        Return Add(New Window With {.W = W, .H = H})
    End Function

    Public Sub DeleteWindow(hWnd As Integer)
        Objs.Remove(hWnd)
    End Sub

    Public Sub WndResize(hWnd As Integer, X As Integer, Y As Integer, W As Integer, H As Integer)
        Dim wn = Find(Of Window)(hWnd)
        If wn IsNot Nothing Then wn.W = W : wn.H = H
    End Sub

    ''' <summary>The client size of a Windows Forms window; 0 for any other handle.</summary>
    Public Sub GetClientSize(hWnd As IntPtr, ByRef W As Integer, ByRef H As Integer)
        Dim c = System.Windows.Forms.Control.FromHandle(hWnd)
        W = If(c Is Nothing, 0, c.ClientSize.Width)
        H = If(c Is Nothing, 0, c.ClientSize.Height)
    End Sub

    Public Sub WndRedraw(hWnd As Integer)
    End Sub

    ''' <summary>
    ''' Only zoom extents (403) acts here; the other commands (pan, zoom window, drawing tools) wait
    ''' for the user's mouse on the screen, which the stand-in does not have.
    ''' </summary>
    Public Sub WndExeCommand(hWnd As Integer, Cmd As Integer, Prm As Integer)
        Dim wn = Find(Of Window)(hWnd)
        If Cmd = LcadConstants.AutoCADCommands.acZoomAll AndAlso wn IsNot Nothing AndAlso wn.Shows IsNot Nothing Then
            Dim ext = Extents(wn.Shows)
            If ext IsNot Nothing Then SetView(wn.Shows, ext(0), ext(1), ext(2), ext(3))
        End If
    End Sub

    ''' <summary>Shows the rectangle; an empty one (all zero) zooms to the extents.</summary>
    Public Function WndZoomRect(hWnd As Integer, Left As Double, Bottom As Double, Right As Double, Top As Double) As Integer
        Dim wn = Find(Of Window)(hWnd)
        If wn Is Nothing OrElse wn.Shows Is Nothing Then Return 0
        If Left = Right AndAlso Bottom = Top Then
            WndExeCommand(hWnd, LcadConstants.AutoCADCommands.acZoomAll, 0)
        Else
            SetView(wn.Shows, Left, Bottom, Right, Top)
        End If
        Return 1
    End Function

    Public Sub ViewSetRect2(hView As Integer, Left As Double, Bottom As Double, Right As Double, Top As Double)
        Dim v = Find(Of LcObject)(hView)
        If v IsNot Nothing AndAlso v.Owner IsNot Nothing Then SetView(v.Owner, Left, Bottom, Right, Top)
    End Sub

    Public Sub ViewRegen(hView As Integer, Mode As Integer)
    End Sub

    Private Sub SetView(d As Drawing, Left As Double, Bottom As Double, Right As Double, Top As Double)
        Dim v = Objs(CInt(d.Props(acProp.LC_DRW_PROP_HND_ACTIVEVIEW)))
        v.Props(acProp.LC_VIEW_PROP_DOUBLE_LEFT) = Left
        v.Props(acProp.LC_VIEW_PROP_DOUBLE_BOTTOM) = Bottom
        v.Props(acProp.LC_VIEW_PROP_DOUBLE_RIGHT) = Right
        v.Props(acProp.LC_VIEW_PROP_DOUBLE_TOP) = Top
    End Sub

    ''' <summary>
    ''' The entity drawn last of those within a few pixels of the window point (pixels from the top
    ''' left), with the view fitted into the window at one scale for both axes; 0 if none.
    ''' </summary>
    Public Function WndGetEntByPoint(hWnd As Integer, Xwin As Integer, Ywin As Integer) As Integer
        Dim wn = Find(Of Window)(hWnd)
        If wn Is Nothing OrElse wn.Shows Is Nothing OrElse wn.W <= 0 OrElse wn.H <= 0 Then Return 0
        Dim hView = CInt(wn.Shows.Props(acProp.LC_DRW_PROP_HND_ACTIVEVIEW))
        Dim L = PropGetFloat(hView, acProp.LC_VIEW_PROP_DOUBLE_LEFT), B = PropGetFloat(hView, acProp.LC_VIEW_PROP_DOUBLE_BOTTOM)
        Dim R = PropGetFloat(hView, acProp.LC_VIEW_PROP_DOUBLE_RIGHT), T = PropGetFloat(hView, acProp.LC_VIEW_PROP_DOUBLE_TOP)
        Dim pix = Math.Max((R - L) / wn.W, (T - B) / wn.H)
        Dim x = (L + R) / 2 + (Xwin - wn.W / 2) * pix
        Dim y = (B + T) / 2 - (Ywin - wn.H / 2) * pix
        For i = wn.Shows.Ents.Count - 1 To 0 Step -1
            Dim e = wn.Shows.Ents(i)
            If Not e.Erased AndAlso IsNear(e, x, y, PICKBOX * pix) Then Return e.Handle
        Next
        Return 0
    End Function

    Private Function IsNear(e As Entity, x As Double, y As Double, tol As Double) As Boolean
        If e.Circle Then
            Dim r = Math.Sqrt((x - e.Pts(0)(0)) ^ 2 + (y - e.Pts(0)(1)) ^ 2)
            Return Math.Abs(r - e.Radius) <= tol OrElse (e.Filled AndAlso r <= e.Radius)
        End If
        If e.Box OrElse e.Filled Then
            ' Text, points and filled shapes are hit anywhere inside their box.
            Return x >= e.Pts.Min(Function(p) p(0)) - tol AndAlso x <= e.Pts.Max(Function(p) p(0)) + tol AndAlso
                   y >= e.Pts.Min(Function(p) p(1)) - tol AndAlso y <= e.Pts.Max(Function(p) p(1)) + tol
        End If
        Dim n = e.Pts.Count
        For i = 0 To If(e.Closed, n - 1, n - 2)
            Dim a = e.Pts(i), b = e.Pts((i + 1) Mod n)
            Dim len2 = (b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2
            Dim f = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((x - a(0)) * (b(0) - a(0)) + (y - a(1)) * (b(1) - a(1))) / len2)))
            If Math.Sqrt((x - a(0) - f * (b(0) - a(0))) ^ 2 + (y - a(1) - f * (b(1) - a(1))) ^ 2) <= tol Then Return True
        Next
        Return n = 1 AndAlso Math.Sqrt((x - e.Pts(0)(0)) ^ 2 + (y - e.Pts(0)(1)) ^ 2) <= tol
    End Function

    ' The engine's status bar and property panel; the code never creates them.
    Public Sub StatbarText(hStatbar As Integer, iPart As Integer, Text As String)
    End Sub
    Public Sub StatbarRedraw(hStatbar As Integer)
    End Sub
    Public Sub StatbarResize(hStatbar As Integer, X As Integer, Y As Integer, W As Integer, H As Integer)
    End Sub
    Public Sub PropsResize(hProps As Integer, X As Integer, Y As Integer, W As Integer, H As Integer)
    End Sub
#End Region

#Region "Drawings"
    Public Function CreateDrawing() As Integer
        Dim d As New Drawing
        Dim h = Add(d)
        ClearDrawing(d)
        Return h
    End Function

    Public Sub DeleteDrawing(hDrw As Integer)
        Dim d = Find(Of Drawing)(hDrw)
        If d IsNot Nothing Then ClearDrawing(d) : Objs.Remove(hDrw)
    End Sub

    ''' <summary>Empties the drawing (entities, layers, line types, images) and shows it in the window.</summary>
    Public Function DrwNew(hDrw As Integer, FileName As String, hWnd As Integer) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        If d Is Nothing Then Return 0
        ClearDrawing(d)
        Dim wn = Find(Of Window)(hWnd)
        If wn IsNot Nothing Then
            wn.Shows = d
            wn.Props(323) = d.Props(acProp.LC_DRW_PROP_HND_ENTS_MODEL) ' the window's block
        End If
        Return 1
    End Function

    Private Sub ClearDrawing(d As Drawing)
        For Each h In Objs.Where(Function(p) p.Value.Owner Is d).Select(Function(p) p.Key).ToList()
            Objs.Remove(h)
        Next
        d.Ents.Clear()
        d.Objects.Clear()
        d.NextID = 1
        d.Props(acProp.LC_DRW_PROP_HND_ENTS_MODEL) = Add(New LcObject With {.Owner = d})
        d.Props(acProp.LC_DRW_PROP_HND_ACTIVEVIEW) = Add(New LcObject With {.Owner = d})
    End Sub

    ''' <summary>The stand-in reads no CAD file: 0, as for a file that does not load.</summary>
    Public Function DrwLoad(hDrw As Integer, FileName As String, hWnd As Integer) As Integer
        Return 0
    End Function

    ''' <summary>The stand-in writes no CAD file: 0, as for a failed save.</summary>
    Public Function DrwSave(hDrw As Integer, ByRef FileName As String, bBackup As Integer, hWnd As Integer) As Integer
        Return 0
    End Function

    Public Sub DrwRegenViews(hDrw As Integer, Mode As Integer)
    End Sub

    Public Function DrwAddLayer(hDrw As Integer, Name As String, Colour As String, hLinetype As Integer, LineWeight As Integer) As Integer
        Return AddObject(hDrw, LC_OBJ_LAYER, Name)
    End Function

    Public Function DrwAddLinetype(hDrw As Integer, Name As String, Pattern As String) As Integer
        Return AddObject(hDrw, LC_OBJ_LINETYPE, Name)
    End Function

    ''' <summary>An image object with its file name (4401) and size in pixels (4403, 4405); 0 if the file is no image.</summary>
    Public Function DrwAddImage(hDrw As Integer, Name As String, FileName As String) As Integer
        Try
            Using img = System.Drawing.Image.FromFile(FileName)
                Dim h = AddObject(hDrw, LC_OBJ_IMAGE, Name)
                If h <> 0 Then Objs(h).Props(4401) = FileName : Objs(h).Props(4403) = img.Width : Objs(h).Props(4405) = img.Height
                Return h
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Function AddObject(hDrw As Integer, ObjType As Integer, Name As String) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        If d Is Nothing Then Return 0
        Dim o As New LcObject With {.Owner = d, .ObjType = ObjType}
        d.Objects.Add(o)
        Return Add(o)
    End Function

    Public Function DrwCountObjects(hDrw As Integer, ObjType As Integer) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        Return If(d Is Nothing, 0, d.Objects.Where(Function(o) o.ObjType = ObjType).Count())
    End Function

    Public Function DrwGetFirstObject(hDrw As Integer, ObjType As Integer) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        If d Is Nothing Then Return 0
        d.ObjCursor = 0
        Return NthObject(d, ObjType)
    End Function

    Public Function DrwGetNextObject(hDrw As Integer, ObjType As Integer) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        If d Is Nothing Then Return 0
        d.ObjCursor += 1
        Return NthObject(d, ObjType)
    End Function

    Private Function NthObject(d As Drawing, ObjType As Integer) As Integer
        Dim all = d.Objects.Where(Function(o) o.ObjType = ObjType).ToList()
        Return If(d.ObjCursor < all.Count, all(d.ObjCursor).Handle, 0)
    End Function

    Public Function DrwGetEntByID(hDrw As Integer, ID As Integer) As Integer
        Dim d = Find(Of Drawing)(hDrw)
        If d Is Nothing Then Return 0
        Dim e = d.Ents.FirstOrDefault(Function(x) Not x.Erased AndAlso CInt(x.Props(acProp.LC_ENT_PROP_INT_ID)) = ID)
        Return If(e Is Nothing, 0, e.Handle)
    End Function

    ''' <summary>Left, bottom, right and top of the drawing's entities that are not erased; Nothing if there are none.</summary>
    Private Function Extents(d As Drawing) As Double()
        Dim ext As Double() = Nothing
        For Each e In d.Ents.Where(Function(x) Not x.Erased)
            For Each p In e.Pts
                If ext Is Nothing Then ext = {p(0), p(1), p(0), p(1)}
                ext = {Math.Min(ext(0), p(0) - e.Radius), Math.Min(ext(1), p(1) - e.Radius),
                       Math.Max(ext(2), p(0) + e.Radius), Math.Max(ext(3), p(1) + e.Radius)}
            Next
        Next
        Return ext
    End Function
#End Region

#Region "Entities"
    ''' <summary>Adds the entity to the block's drawing, on the drawing's current layer, with the next id.</summary>
    Private Function AddEnt(hBlock As Integer, e As Entity) As Integer
        Dim b = Find(Of LcObject)(hBlock)
        If b Is Nothing OrElse b.Owner Is Nothing OrElse CInt(b.Owner.Props(acProp.LC_DRW_PROP_HND_ENTS_MODEL)) <> hBlock Then Return 0
        Dim d = b.Owner
        e.Owner = d
        e.Props(acProp.LC_ENT_PROP_INT_ID) = d.NextID
        d.NextID += 1
        e.Props(acProp.LC_ENT_PROP_HND_LAYER) = PropGetHandle(d.Handle, PROP_TYPE.LC_DF_LAYERS)
        d.Ents.Add(e)
        Return Add(e)
    End Function

    Private Function BoxEnt(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As Entity
        Return New Entity With {.Box = True, .Pts = New List(Of Double()) From {New Double() {X1, Y1}, New Double() {X2, Y2}}}
    End Function

    Public Function BlockAddLine(hBlock As Integer, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As Integer
        Return AddEnt(hBlock, New Entity With {.Pts = New List(Of Double()) From {New Double() {X1, Y1}, New Double() {X2, Y2}}})
    End Function

    ''' <summary>A rectangle centred on (X, Y); the code draws only upright ones (Angle 0).</summary>
    Public Function BlockAddRect(hBlock As Integer, X As Double, Y As Double, W As Double, H As Double, Angle As Double, bFill As Integer) As Integer
        Dim e = BoxEnt(X - W / 2, Y - H / 2, X + W / 2, Y + H / 2)
        e.Box = False : e.Closed = True : e.Filled = bFill <> 0
        e.Pts.Insert(1, New Double() {X + W / 2, Y - H / 2})
        e.Pts.Add(New Double() {X - W / 2, Y + H / 2})
        Return AddEnt(hBlock, e)
    End Function

    Public Function BlockAddCircle(hBlock As Integer, X As Double, Y As Double, R As Double, Optional bFill As Integer = 0) As Integer
        Return AddEnt(hBlock, New Entity With {.Circle = True, .Radius = R, .Filled = bFill <> 0, .Pts = New List(Of Double()) From {New Double() {X, Y}}})
    End Function

    Public Function BlockAddPoint(hBlock As Integer, X As Double, Y As Double) As Integer
        Return AddEnt(hBlock, BoxEnt(X, Y, X, Y))
    End Function

    ''' <summary>Single-line text; its box runs from the insertion point, each character as wide as the text is high.</summary>
    Public Function BlockAddText2(hBlock As Integer, ByRef Text As String, X As Double, Y As Double, Optional Align As Integer = 0,
                                  Optional H As Double = 0, Optional WScale As Double = 1, Optional Angle As Double = 0, Optional Oblique As Double = 0) As Integer
        Return AddEnt(hBlock, BoxEnt(X, Y, X + Len(Text) * H * WScale, Y + H))
    End Function

    ''' <summary>Multi-line text ("\P" breaks a line) hung from its top left corner, WrapWidth wide.</summary>
    Public Function BlockAddMText(hBlock As Integer, ByRef Text As String, X As Double, Y As Double, WrapWidth As Double, Align As Integer,
                                  Angle As Double, H As Double, WScale As Double) As Integer
        Dim lines = Split(Text, "\P").Length
        Return AddEnt(hBlock, BoxEnt(X, Y - lines * H, X + WrapWidth, Y))
    End Function

    Public Function BlockAddPolyline(hBlock As Integer, FitType As Integer, bClosed As Integer, bFilled As Integer) As Integer
        Return AddEnt(hBlock, New Entity With {.Closed = bClosed <> 0, .Filled = bFilled <> 0})
    End Function

    ''' <summary>Adds a vertex at the end of the polyline (hVer 0, as the code passes) and returns its handle.</summary>
    Public Function PlineAddVer(hPline As Integer, hVer As Integer, X As Double, Y As Double) As Integer
        Dim e = Find(Of Entity)(hPline)
        If e Is Nothing Then Return 0
        e.Pts.Add(New Double() {X, Y})
        Return Add(New LcObject With {.Owner = e.Owner})
    End Function

    ''' <summary>A reference to an image object, kept as its insertion point, with its scale (5555).</summary>
    Public Function BlockAddImageRef(hBlock As Integer, hImage As Integer, X As Double, Y As Double, Scale As Double, Angle As Double, bBorder As Integer) As Integer
        Dim h = AddEnt(hBlock, BoxEnt(X, Y, X, Y))
        If h <> 0 Then Objs(h).Props(5555) = Scale
        Return h
    End Function

    Public Function BlockGetLastEnt(hBlock As Integer) As Integer
        Dim b = Find(Of LcObject)(hBlock)
        If b Is Nothing OrElse b.Owner Is Nothing OrElse b.Owner.Ents.Count = 0 Then Return 0
        Return b.Owner.Ents.Last().Handle
    End Function

    ''' <summary>The block's first entity that is not erased; 0 if none.</summary>
    Public Function BlockGetFirstEnt(hBlock As Integer) As Integer
        Return BlockGetNextEnt(hBlock, 0)
    End Function

    ''' <summary>The entity after hEnt in the block that is not erased; 0 at the end.</summary>
    Public Function BlockGetNextEnt(hBlock As Integer, hEnt As Integer) As Integer
        Dim b = Find(Of LcObject)(hBlock)
        If b Is Nothing OrElse b.Owner Is Nothing Then Return 0
        Dim ents = b.Owner.Ents
        Dim i = If(hEnt = 0, 0, ents.FindIndex(Function(x) x.Handle = hEnt) + 1)
        Dim e = ents.Skip(i).FirstOrDefault(Function(x) Not x.Erased)
        Return If(e Is Nothing, 0, e.Handle)
    End Function

    Public Sub BlockUpdate(hBlock As Integer, Optional bUpdate As Integer = 0, Optional hEnt As Integer = 0)
    End Sub

    ''' <summary>The stand-in draws nothing, so it makes no picture: 0, as for a failure.</summary>
    Public Function BlockRasterize(hBlock As Integer, FileName As String, Left As Double, Bottom As Double, Right As Double, Top As Double,
                                   Width As Integer, Flags As Integer) As Integer
        Return 0
    End Function

    ''' <summary>Erases the entity (bErase not 0) or brings it back (0).</summary>
    Public Sub EntErase(hEnt As Integer, bErase As Integer)
        Dim e = Find(Of Entity)(hEnt)
        If e IsNot Nothing Then e.Erased = bErase <> 0
    End Sub
#End Region

#Region "Properties"
    Private Function Canonical(idProp As Integer) As Integer
        Select Case idProp
            Case 5001 : Return acProp.LC_ENT_PROP_INT_ID
            Case 5020 : Return acProp.LC_ENT_PROP_HND_LAYER
            Case 5021 : Return acProp.LC_ENT_PROP_HND_LINETYPE
            Case 517 : Return acProp.LC_DRW_PROP_HND_ACTIVEVIEW
            Case 3151 : Return acProp.LC_DRW_PROP_HND_ENTS_MODEL
            Case Else : Return idProp
        End Select
    End Function

    ''' <summary>A stored property; on a block, 4831 to 4834 are its extents (left, bottom, right, top).</summary>
    Private Function GetProp(hObject As Integer, idProp As Integer) As Object
        Dim o = Find(Of LcObject)(hObject), v As Object = Nothing
        If o Is Nothing Then Return Nothing
        idProp = Canonical(idProp)
        If idProp >= 4831 AndAlso idProp <= 4834 AndAlso o.Owner IsNot Nothing AndAlso CInt(o.Owner.Props(acProp.LC_DRW_PROP_HND_ENTS_MODEL)) = hObject Then
            Dim ext = Extents(o.Owner)
            Return If(ext Is Nothing, 0, ext(idProp - 4831))
        End If
        o.Props.TryGetValue(idProp, v)
        Return v
    End Function

    Private Sub PutProp(hObject As Integer, idProp As Integer, Value As Object)
        Dim o = Find(Of LcObject)(hObject)
        If o IsNot Nothing Then o.Props(Canonical(idProp)) = Value
    End Sub

    Public Sub PropPutStr(hObject As Integer, idProp As Integer, ByRef Value As String)
        PutProp(hObject, idProp, Value)
    End Sub
    Public Sub PropPutInt(hObject As Integer, idProp As Integer, Value As Integer)
        PutProp(hObject, idProp, Value)
    End Sub
    Public Sub PropPutBool(hObject As Integer, idProp As Integer, Value As Boolean)
        PutProp(hObject, idProp, Value)
    End Sub
    Public Sub PropPutHandle(hObject As Integer, idProp As Integer, Value As Integer)
        PutProp(hObject, idProp, Value)
    End Sub

    Public Function PropGetStr(hObject As Integer, idProp As Integer) As String
        Return If(GetProp(hObject, idProp), "").ToString()
    End Function
    Public Function PropGetInt(hObject As Integer, idProp As Integer) As Integer
        Return CInt(GetProp(hObject, idProp))
    End Function
    Public Function PropGetHandle(hObject As Integer, idProp As Integer) As Integer
        Return CInt(GetProp(hObject, idProp))
    End Function
    Public Function PropGetFloat(hObject As Integer, idProp As Integer) As Double
        Return CDbl(GetProp(hObject, idProp))
    End Function
#End Region

End Module

Public Module LcadConstants
    Public Enum AutoCADCommands
        acZoomAll = 403
    End Enum
End Module
