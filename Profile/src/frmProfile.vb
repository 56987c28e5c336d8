Imports System.Runtime.InteropServices
Imports Lcad
Imports ProfileDataCalcs.clsCalcs
Imports ProfileReporting
Imports CommonFunctions
Imports clsPlanView.PlanView
Imports clsPlanView.clsPlanViewEvents
Imports ProfilerTables3
Imports ProfileProcData
Imports PDFReporting
Imports ErrorLogging.clserrorlogger
Imports ProfilerWPFwindows.Profiler
Imports Profile.Globals

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These bounds are Single, which holds about 7 significant digits. A value of 12345.67 keeps
    ''' only about two decimal places, so larger coordinates lose resolution.
    ''' </summary>
    Private MinX As Single
    Private MaxX As Single
    Private MinY As Single
    Private MaxY As Single
    ''' <summary>
    ''' The Const has no As clause, so its type comes from the literal.
    ''' </summary>
    Const APP_NAME = "Profile Module"  'Used by MRU
    Private m_FileName As String               'current filename R0.70.03

    ''' <summary>
    ''' Handles clauses on this form can only bind to the list's events because the field is
    ''' declared WithEvents. Assigning a new instance moves those handlers to the new object.
    ''' </summary>
    Dim WithEvents m_MruList As PNWCommon.MruList
    Private Clear1 As Single
    Private Clear2 As Single
    Private ChosenPole As String
    Private ChosenSeg As String
    Private DropRemark As Boolean
    ''' <summary>
    ''' These four are Double while Lef, Bot, Rig and vTop are Single. Copying a value from this
    ''' group into that one rounds it to Single precision.
    ''' </summary>
    Private lastleft As Double
    Private lastRight As Double
    Private lasttop As Double
    Private lastbottom As Double
    Const TrialLimit As Short = 5
    ''' <summary>
    ''' Single precision applies here as well. A chainage near 10000 resolves to roughly a
    ''' millimetre, so tiny differences in position can compare as equal.
    ''' </summary>
    Friend TrialPoleChainage As Single
    '**************************This is the area where the event sink procedures are defined by the particular application
    '**************************These events correspond to mid level custom calls to procedures that perform a particular
    '**************************Task.  The Profile program then reacts to these events, possibly calling other events that
    '**************************Will be activated on individual mouse, or keyboard actions

    'these events below provide the ability to draw directly in response to screen events
    Private EventMouseDown As F_MOUSEDOWN

    ''' <summary>
    ''' If these delegate fields are handed to native code, each must stay referenced here for as
    ''' long as the native side may call it. Otherwise the garbage collector can reclaim it and the
    ''' callback fails.
    ''' </summary>
    Private EventMouseDblClick As F_MOUSEDBLCLK
    Private eventmouseup As F_MOUSEUP

    Private EventPaint As F_PAINT

    'these are lower level events with respect to the above events that can be used to 
    'trap for a certain command that is initiated during a lower level operation such 
    'as F_ADDMOUSEDOWNLISTENER.  By example, if the addactionlistener was called to trap
    'for an addmousedownlistener , and setmousedownlistener was called then the f_cmd_mousedown
    'would not be called even though if the left mouse button was clicked.  However if that
    'were modified by a setactionlistener then the mousedown event would fire only for that
    'value , in this case "mousedown".

    Private EventAddCommand As F_ADDCOMMAND
    'calls to clsgrafix.setactionlistener cause one of these to fire
    Private EventCmdStart As F_CMD_START
    Private EventCmdFinish As F_CMD_FINISH
    Private EventCmdMouseDown As F_CMD_MOUSEDOWN
    Private EventCmdMouseUp As F_CMD_MOUSEUP
    Private EventCmdMouseMove As F_CMD_MOUSEMOVE
    Private EventCmdString As F_CMD_STRING

    'some events are unable to be controlled by the Pascal level TWMV commands
    'in those cases we need a way to trigger C code from Vb for them as we do
    'below the following events correspond to that situation where the Pascal level
    'TWMV version events seems to override and basically deactivated the corresponding
    'VB code.  Thus the following events would trigger the corresponding custom .dll
    'functions.
    Private eventmvd As F_GRIPMOVE  'strectchpt(ent2, p3, p4, d1, &[out])
    Private eventmoved As F_ENTMOVE
    Private EventZmd As F_ZOOM

    '**************************This is the end of the area where the event sink procedures are defined by the particular application
    '**************************These declarations serve as examples of what functions are supported using the given monolithic lcad.dll.  Any
    '**************************application depends on the particular property entity functions and events that are provided by that dll
    '**************************lcad.dll is "monolithic" as all functions are included in the single dll far different to the multi, plug in style dll
    '****************************************************************************************************************************************************************
    ' the folowing constants are specific to the profile program and are useful with respect to the bottom toolbar info display
    Private hView As Integer
    Public Const MYCMD_SKETCH = 30001   '"startCmd" event will be received w/ this value
    Public ltDash As Integer
    Public ltDash2 As Integer
    Private Lef As Single
    Private Bot As Single
    Private Rig As Single
    ''' <summary>
    ''' Keep this name different from Top. A field called Top would hide the form's inherited Top
    ''' property inside this class.
    ''' </summary>
    Private vTop As Single
    Private GndFormWPF As Object
    Private PolesWPF As Object
    Private frmAttHts As Object
    ''' <summary>
    ''' RaiseEvent runs the handlers synchronously on the raising thread, in subscription order. If
    ''' nothing is subscribed, it does nothing.
    ''' </summary>
    Public Event ProfileIsClosed As ProfileIsClosedEventHandler

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroundlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PolesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetVerticalScalingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SegmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Windows Forms timers tick on the UI thread. A Tick handler can touch controls directly, but
    ''' long work inside it blocks painting and input.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ImportGndDataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblCoords As System.Windows.Forms.Label
    Friend WithEvents FunctionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MeasureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertPoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealTimePanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timBackup As System.Windows.Forms.Timer
    Friend WithEvents ManualEntryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PoleSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowTablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CondPropertiesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RealTimePanToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomExtentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpansSummaryTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertPoleArrayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveProfileRightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckAllClearancesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckIntercircuitClearancesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' crColor is a COLORREF laid out as &amp;H00BBGGRR, with red in the low byte. On failure the
    ''' call returns -1. If the hdc comes from Graphics.GetHdc, that Graphics object cannot be used
    ''' until ReleaseHdc is called.
    ''' </summary>
    Public Declare Function SetPixel Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal crColor As Integer) As Integer

    ''' <summary>
    ''' BitBlt returns False on failure. Because SetLastError is True, Marshal.GetLastWin32Error
    ''' gives the reason straight after the call. Both device contexts must still be valid when the
    ''' call is made.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="BitBlt", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function
End Class
