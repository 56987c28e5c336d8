' Hosts a native CAD view window inside a WPF window and turns its events into status-bar text and
' drawing edits. OnLoad registers ProcLcEvent for three event kinds, initializes the library,
' creates the view as a child of the WPF window handle, and builds a sample drawing. ProcLcEvent
' sends each native event to a handler based on its kind code. The handlers read event or view
' properties and either write them to the status bar or add entities. WindowResize lays out the
' properties panel, status bar and view from the client size, and the menu handlers send command
' codes to the view.
Imports Microsoft.VisualBasic.Devices
Imports System.Windows
Imports System.Windows.Input

Class MainWindow

    Const TopMenuHeight As Short = 22

    Dim hLcWnd As IntPtr
    Dim hLcDrw As IntPtr
    Dim hProps As IntPtr
    Dim hStatbar As IntPtr

    Dim hBlock As IntPtr

    Dim Wfrm As Integer
    Dim Hfrm As Integer

    ''' <summary>
    ''' Kept in a field so the delegate handed to native code stays reachable and is not
    ''' garbage-collected while the library can still call it.
    ''' </summary>
    Dim LcEvent As F_LCEVENT

    Dim PropsWidth As Integer = 0

    Dim MemBuf As IntPtr
    Dim Handle As IntPtr

    ''' <summary>
    ''' Only the Boolean constructor sets this. A window built with New() keeps False, so OnLoad
    ''' closes it right after creating the view.
    ''' </summary>
    Dim _StartedOK As Boolean = False

    Public Sub New(ByVal StartedOK As Boolean)
        _StartedOK = StartedOK
        InitializeComponent()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OnLoad()
        Try
            LcEvent = AddressOf ProcLcEvent

            ' Registration must come before any view exists, so that events from the new window
            ' reach ProcLcEvent.
            EventSetProc(106, LcEvent, 0, 0)
            EventSetProc(105, LcEvent, 0, 0)
            EventSetProc(103, LcEvent, 0, 0)

            ' The native window needs a Win32 parent, so the WPF window's HWND is taken from its
            ' presentation source.
            Dim Source As System.Windows.Interop.HwndSource = System.Windows.PresentationSource.FromVisual(Me)
            Handle = Source.Handle

            Call Initialize()

            PropPutStr(0, 1, "xxxx-xxxx-xxxx-xxxx")

            hLcWnd = CreateWindow(Handle, 775)
            WndResize(hLcWnd, 10, 30, Wfrm - 20, Hfrm - 60)

            If _StartedOK = False Then Me.Close() : Exit Sub

            Me.WindowState = WindowState.Maximized

            CreateInitialDrawing()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a drawing, attaches it to the view, then fills the view's block with three circles
    ''' at the origin (radii 2, 5 and 10), a line and a styled rectangle. The block is updated
    ''' before zooming so the new entities are included.
    ''' </summary>
    Private Sub CreateInitialDrawing()
        Dim hObject As IntPtr
        hLcDrw = CreateDrawing()
        PropPutStr(hLcDrw, 3031, "20,40,60")
        DrwNew(hLcDrw, "", hLcWnd)
        PropPutBool(hLcWnd, 322, False)
        hBlock = PropGetHandle(hLcWnd, 323)
        BlockAddCircle(hBlock, 0, 0, 2, 0)
        BlockAddCircle(hBlock, 0, 0, 5, 0)
        BlockAddCircle(hBlock, 0, 0, 10, 0)
        BlockAddLine(hBlock, 0, 0, 20, 10)
        hObject = BlockAddRect(hBlock, 0, 0, 13, 24, 0, 0)
        PropPutBool(hObject, 5010, True)
        PropPutInt(hObject, 5023, 0)
        PropPutStr(hObject, 5012, "100,255,0")
        PropPutInt(hObject, 5017, 150)
        BlockUpdate(hBlock, 1, 0)
        Call WndZoomRect(hLcWnd, 0, 0, 0, 0)
    End Sub

    Private Sub OnClose()
        Call Uninitialize(-1)
    End Sub


    Private Sub ProcLcEvent(ByVal hEvent As IntPtr)
        ' The kind codes match those registered in OnLoad. Code 104 is matched but deliberately
        ' does nothing.
        Select Case PropGetInt(hEvent, 12001)
            Case 106
                ProcLBDown(hEvent)
            Case 105
                ProcMouseMove(hEvent)
            Case 103
                ProcWndView(hEvent)
            Case 152
                ProcPickEnt(hEvent)
            Case 104

        End Select
    End Sub


    ''' <summary>
    ''' Adds a point at the cursor's drawing coordinates only when the shift state reads 1. Return
    ''' code 1 is set only in that case. The local hBlock hides the field of the same name.
    ''' </summary>
    Private Sub ProcLBDown(ByVal hEvent As IntPtr)
        Dim ShiftState As Integer = PropGetInt(hEvent, 12024)
        Dim hBlock As IntPtr, hObjPoint As IntPtr
        Dim X As Double, Y As Double
        If ShiftState = 1 Then
            hBlock = PropGetHandle(hEvent, 12006)
            X = PropGetFloat(hEvent, 12031)
            Y = PropGetFloat(hEvent, 12032)
            hObjPoint = BlockAddPoint(hBlock, X, Y)
            BlockUpdate(hBlock, -1, hObjPoint)
            WndRedraw(hLcWnd)
            EventReturnCode(1)
        End If
    End Sub


    Private Sub ProcMouseMove(ByVal hEvent As IntPtr)
        Dim OnObj As IntPtr
        Dim sText As String
        Dim X As Double, Y As Double
        OnObj = PropGetHandle(hEvent, 12004)
        X = PropGetFloat(hEvent, 12031)
        Y = PropGetFloat(hEvent, 12032)
        ' "F3" rounds to three decimals, so 12.3456 shows as "12.346".
        sText = X.ToString("F3")
        StatbarText(hStatbar, 1, sText)
        sText = Y.ToString("F3")
        StatbarText(hStatbar, 2, sText)
        StatbarRedraw(hStatbar)
    End Sub

    Private Sub ProcWndView(ByVal hEvent As IntPtr)
        Dim hViewWnd As IntPtr
        hViewWnd = PropGetHandle(hEvent, 12004)
        Dim PixSize, X, Y As Double
        Dim L, T, R, B, W, H As Double
        PixSize = PropGetFloat(hViewWnd, 304)
        X = PropGetFloat(hViewWnd, 306)
        Y = PropGetFloat(hViewWnd, 307)
        L = PropGetFloat(hViewWnd, 312)
        B = PropGetFloat(hViewWnd, 313)
        R = PropGetFloat(hViewWnd, 314)
        T = PropGetFloat(hViewWnd, 315)
        ' Visible extents become a size, for example L = -5 and R = 15 give W = 20.
        W = R - L
        H = T - B
        Dim sText As String
        sText = X.ToString("F3")
        StatbarText(hStatbar, 1, sText)
        sText = Y.ToString("F3")
        StatbarText(hStatbar, 2, sText)
        sText = "Pixel size: " & PixSize.ToString("F4")
        StatbarText(hStatbar, 3, sText)
        sText = "Visible area:  L=" & L.ToString("F2") & "  B=" & B.ToString("F2") & _
                "  R=" & R.ToString("F2") & "  T=" & T.ToString("F2") & _
                "   W=" & W.ToString("F2") & "  H=" & H.ToString("F2")
        StatbarText(hStatbar, 4, sText)
        StatbarRedraw(hStatbar)
    End Sub

    Private Sub ProcPickEnt(ByVal hEvent As IntPtr)
        Dim hObject As IntPtr
        Dim sText As String
        hObject = PropGetHandle(hEvent, 12007)
        sText = PropGetStr(hObject, 5001)
        MsgBox("Entity ID = " & sText)
        EventReturnCode(1)
    End Sub

    ''' <summary>
    ''' The guard skips layout until OnLoad has created the view, since size changes can arrive
    ''' earlier. StbarHeight and PropsWidth are 0 here, so the view starts at x = 0 and fills from
    ''' the menu bar down. For example, Hfrm = 600 gives a height of 600 - 22 + 1 = 579.
    ''' </summary>
    Private Sub WindowResize()
        Try
            Dim htop As Integer = 0
            Dim StbarHeight As Integer = 0
            GetClientSize(Handle, Wfrm, Hfrm)

            htop = TopMenuHeight

            If hLcWnd <> 0 Then
                PropsResize(hProps, 0, htop, PropsWidth, (Hfrm - htop - StbarHeight + 1))
                StatbarResize(hStatbar, 0, Hfrm - StbarHeight, Wfrm, StbarHeight)
                WndResize(hLcWnd, PropsWidth, htop, Wfrm - PropsWidth + 1, (Hfrm - htop - StbarHeight + 1))
                WndRedraw(hLcWnd)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub Window_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        WindowResize()
    End Sub

    Private Sub TopMenu_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

    End Sub


    Private Sub MnuOpen_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Like the other menu and button handlers, this only passes a command code to the view window,
    ''' which runs the interactive command.
    ''' </summary>
    Private Sub PolylineToolStripMenuItem_Click(sender As Object, e As EventArgs)
        WndExeCommand(hLcWnd, 205, 0)
    End Sub


    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs)
        WndExeCommand(hLcWnd, 209, 0)
    End Sub

    ''' <summary>
    ''' Loads a drawing file into a separate drawing object and renders its extents to an image 1500
    ''' pixels wide. It returns silently if loading fails, if the extents have no positive width, or
    ''' if rasterizing fails.
    ''' </summary>
    Private Sub RasterizeToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim hObject As IntPtr, hObjDrw As IntPtr
        Dim ret As Integer, Width As Integer
        Dim Left As Double, Bottom As Double, Right As Double, Top As Double,
        W As Double, Margin As Double

        Dim sFileIn As String = "c:/Work/Projects/_drawings/DWG_DXF/Sample.dxf"
        Dim sFileOut As String = "c:/Work/Projects/_drawings/DWG_DXF/Sample.png"

        hObjDrw = CreateDrawing()
        ret = DrwLoad(hObjDrw, sFileIn, 0)

        If ret <> 1 Then Exit Sub

        PropPutInt(hObjDrw, 3031, RGB(255, 255, 255))
        PropPutInt(hObjDrw, 3033, RGB(0, 0, 0))

        hObject = PropGetHandle(hObjDrw, 3151)

        Left = PropGetFloat(hObject, 4831)
        Bottom = PropGetFloat(hObject, 4832)
        Right = PropGetFloat(hObject, 4833)
        Top = PropGetFloat(hObject, 4834)

        W = Right - Left
        If W <= 0 Then Exit Sub

        'adding margin
        Margin = W / 30
        ' The margin is one thirtieth of the width on every side, so a width of 300 adds 10 units
        ' to each edge.
        Left = Left - Margin
        Bottom = Bottom - Margin
        Right = Right + Margin
        Top = Top + Margin

        Width = 1500

        'rasterize the drawing
        ret = BlockRasterize(hObject, sFileOut, Left, Bottom, Right, Top, Width, 0)
        If ret <> 1 Then Exit Sub

        MessageBox.Show("Rasterize OK")

    End Sub

    Private Sub ArcToolStripMenuItem_Click(sender As Object, e As EventArgs)
        WndExeCommand(hLcWnd, 210, 0)
    End Sub

    Private Sub BtnLine_Click(sender As Object, e As RoutedEventArgs)
        WndExeCommand(hLcWnd, 202, 0)
    End Sub
End Class
