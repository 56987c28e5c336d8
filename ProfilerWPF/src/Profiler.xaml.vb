' Runs the profile window. Mouse and grip events from the GUI drawing layer are passed to handlers
' that show cursor levels, record selections and write dragged positions back into the shared data
' tables. The profile is then redrawn from those tables, either in full or for single segments and
' poles. The tables live in ProfileFunctions.modCommonStuff and are filled either by the dsTables
' setter or by opening a .pnwx file. Edits are followed by DrawPic, which redraws under a lock and
' then stores undo data and an XML snapshot of the profile. Each editing form is kept once in a
' field that its Closed handler resets to Nothing, and trial mode refuses Open, Save and Save As.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports Microsoft.Win32
Imports ProfileFunctions
Imports wTables = ProfilerTables3.wTables
Imports GUI

Partial Public Class Profiler

    ''' <summary>
    ''' Subscribes the three handlers to the GUI events. None of the handlers takes arguments; each
    ''' one reads GUI.MouseXY for the cursor position, the entity handle and, for grips, the grip
    ''' index.
    ''' </summary>
    Private Sub MouseEventHandlersSetup()
        Try
            AddHandler GUI.MouseMoved, AddressOf MouseMovedEventHandler
            AddHandler GUI.MouseLBdown, AddressOf MouseLBdownEventHandler
            AddHandler GUI.GripMoved, AddressOf GripMovedEventHandler
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the X, Y and entity handle from GUI.MouseXY to ProcLeftMouseDown.
    ''' </summary>
    Private Sub MouseLBdownEventHandler()
        Try
            Dim MouseDetails = GUI.MouseXY
            ProcLeftMouseDown(MouseDetails.item1, MouseDetails.item2, MouseDetails.item3)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Passes X, Y, the entity handle and the grip index (item4) from GUI.MouseXY to EntMoved when
    ''' a grip is dragged.
    ''' </summary>
    Private Sub GripMovedEventHandler()
        Try
            Dim MouseDetails = GUI.MouseXY
            EntMoved(MouseDetails.item1, MouseDetails.item2, MouseDetails.item3, MouseDetails.item4)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Records a selection depending on which layer the clicked entity belongs to. Clicks on empty
    ''' space (hEnt = 0) and on circuit entities record nothing.
    ''' </summary>
    Private Sub ProcLeftMouseDown(ByVal X As Double, ByVal Y As Double, ByVal hEnt As IntPtr)
        Try
            Dim lt As IntPtr
            If hEnt <> 0 Then
                ' The value read from property 5020 is compared against the GUIcommon layer
                ' values, so it picks the branch below.
                lt = CType(Lcad.PropGetHandle(hEnt, 5020), IntPtr)
                Select Case lt
                    Case GUIcommon.Lccts ' is a selectable object
                    Case GUIcommon.Lpole
                        ' Pole and object selections also pass the chainage X. Ground and grid
                        ' selections pass only the kind.
                        Call ProfileCalcs.SaveSel("pole", X)
                    Case GUIcommon.lObjects
                        Call ProfileCalcs.SaveSel("object", X)
                    Case GUIcommon.lgnd
                        Call ProfileCalcs.SaveSel("ground")
                    Case GUIcommon.LGrid
                        Call ProfileCalcs.SaveSel("grid")
                End Select
            Else
            End If
        Catch ex As Exception
            MsgBox("Error in Mousedown" & vbCrLf & ex.Message, vbInformation, "Profile")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one has no Try, so an error while reading GUI.MouseXY is not
    ''' caught here. Errors inside ProcMouseMove are caught in that method.
    ''' </summary>
    Private Sub MouseMovedEventHandler()
        Dim MouseDetails = GUI.MouseXY
        ProcMouseMove(MouseDetails.item1, MouseDetails.item2, MouseDetails.item3)
    End Sub


    ''' <summary>
    ''' Updates the cursor readout on every move, and updates the hover text only when the cursor is
    ''' over an entity.
    ''' </summary>
    Private Sub ProcMouseMove(ByVal X As Double, ByVal Y As Double, ByVal hEnt As IntPtr)
        Dim StrPrint As String
        Dim lt As Integer
        StrPrint = ""
        Try
            ' The level is Y divided by Vs, and "Above gnd" subtracts the ground height at that
            ' chainage. For example, Y = 30 with Vs = 10 gives level 3.0, and with ground at 1.2
            ' the label shows 1.8.
            lblDetails.Content = "Cursor Position:" & vbCrLf & "Ch: " & Math.Round(X, 1) & vbCrLf & "Level: " & Math.Round(Y / ProfileFunctions.modCommonStuff.Vs, 2) & vbCrLf &
            "Above gnd: " & Math.Round(Y / ProfileFunctions.modCommonStuff.Vs - ProfileFunctions.modCommonStuff.GroundLine.GroundHeightAtChainage(X), 2)
            If hEnt <> 0 Then
                lt = CType(Lcad.PropGetHandle(hEnt, 5020), Integer)
                Select Case lt
                    ' On these four layers the text comes from collEnt, keyed by entity handle. If
                    ' no entry exists, StrPrint stays empty, which clears lblInfo.
                    Case GUIcommon.Lpole, GUIcommon.lNotes, GUIcommon.lObjects, GUIcommon.Lccts
                        If collEnt.Keys.Contains(hEnt) Then
                            StrPrint = ProfileFunctions.modCommonStuff.collEnt(hEnt)
                        End If
                    Case Else
                        ' Entities on any other layer keep whatever hover text is already shown.
                        StrPrint = lblInfo.Content
                End Select
                lblInfo.Content = StrPrint
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes a dragged entity's new position back into its data row, chosen by the entity's layer
    ''' and, for poles, by the grip index. The row change must be made here, because the next redraw
    ''' rebuilds every entity from the tables.
    ''' </summary>
    Private Sub EntMoved(ByVal X As Double, ByVal Y As Double, ByVal hEnt As IntPtr, ByVal iGrip As Integer)
        Dim dr2 As DataRow()
        Dim dvPole As DataView
        Dim lt As Integer
        Try
            lt = CType(Lcad.PropGetHandle(hEnt, 5020), Integer)
            Select Case lt
                Case GUIcommon.Lpole
                    ' Grips 0 and 1 of a pole hand 1 back to the drawing through EventReturnCode,
                    ' just as circuits and all other layers do. Only grip 2 moves the pole.
                    Select Case iGrip
                        Case 0, 1
                            Lcad.EventReturnCode(1)
                        Case 2
                            dvPole = New DataView
                            dvPole.Table = dt_profpoles
                            ' Finds the pole row by the dwghdl that LoopThroughPoles wrote when it
                            ' drew the pole. If no row matches, dvPole(0) throws and the catch
                            ' below reports the error.
                            dvPole.RowFilter = "dwghdl =" + hEnt.ToString
                            MoveaPole(dvPole(0).Row("id"), X)
                    End Select
                Case GUIcommon.lNotes
                    ' The remark row is found by its id column, which DrawRemarks fills with the
                    ' entity ID each time remarks are drawn.
                    Dim ID As Integer = Lcad.PropGetInt(hEnt, 5001)
                    dr2 = Dt_remarks.Select("id=" & ID)
                    dr2(0).BeginEdit()
                    dr2(0).Item("x") = X
                    ' The row stores the level rather than the drawing Y, so Y is divided by Vs.
                    ' DrawRemarks multiplies it back when it places the text.
                    dr2(0).Item("y") = Y / ProfileFunctions.modCommonStuff.Vs
                    dr2(0).EndEdit()
                Case GUIcommon.lCCTLabels
                    ' collCCTlabels is keyed by the label's handle as a string. An unknown handle
                    ' throws here, and the error is reported by the catch.
                    Dim d3 As ProfileFunctions.CCTDetails = collCCTlabels(hEnt.ToString)
                    Dim r3 As DataRow
                    Dim dr3 As DataRow()
                    ' A label row is identified by its left pole, right pole, segment and
                    ' temperature together. Pole and segment values are quoted in the filter, but
                    ' temp is not, so it is compared as a number.
                    dr3 = Dt_cctLabels.Select("lpole='" & d3.LPole & "' AND rpole='" & d3.RPole & "' AND segment='" & d3.Segment & "' AND temp=" & d3.Temp)
                    If dr3.Count > 0 Then
                        dr3(0).BeginEdit()
                        ' Label positions are kept relative to the circuit. For example, X = 130
                        ' with Lch = 100 stores xrel = 30, and yrel is the level minus LattAbs, so
                        ' the label follows the circuit when it moves.
                        dr3(0).Item("xrel") = X - d3.Lch
                        dr3(0).Item("yrel") = Y / ProfileFunctions.modCommonStuff.Vs - d3.LattAbs
                        dr3(0).EndEdit()
                    Else
                        ' No saved offset exists yet for this label, so a new row is added with
                        ' the same four key values.
                        r3 = Dt_cctLabels.NewRow
                        r3("lpole") = d3.LPole
                        r3("rpole") = d3.RPole
                        r3("segment") = d3.Segment
                        r3("temp") = d3.Temp
                        r3("xrel") = X - d3.Lch
                        r3("yrel") = Y / ProfileFunctions.modCommonStuff.Vs - d3.LattAbs
                        Dt_cctLabels.Rows.Add(r3)
                    End If
                Case GUIcommon.Lccts
                    Lcad.EventReturnCode(1)
                Case Else
                    Lcad.EventReturnCode(1)
            End Select
        Catch ex As Exception
            MsgBox("error " + ex.Message, MsgBoxStyle.Critical, "EntMoved")
        End Try
    End Sub
    ''' <summary>
    ''' Only the setter does any work. It assigns the shared tables by position, so the DataSet must
    ''' hold at least eleven tables in this exact order; a shorter set throws at the first missing
    ''' index.
    ''' </summary>
    Public Property dsTables As DataSet
        Get
        End Get
        Set(value As DataSet)
            ProfileFunctions.modCommonStuff.dt_ground = value.Tables(0)
            ProfileFunctions.modCommonStuff.dt_profpoles = value.Tables(1)
            ProfileFunctions.modCommonStuff.dt_segments = value.Tables(2)
            ProfileFunctions.modCommonStuff.Dt_conds = value.Tables(3)
            ProfileFunctions.modCommonStuff.Dt_CCTs = value.Tables(4)
            ProfileFunctions.modCommonStuff.dt_seg_attpt = value.Tables(5)
            ProfileFunctions.modCommonStuff.Dt_seg_temps = value.Tables(6)
            ProfileFunctions.modCommonStuff.dt_constr = value.Tables(7)
            ProfileFunctions.modCommonStuff.Dt_remarks = value.Tables(8)
            ProfileFunctions.modCommonStuff.Dt_cctLabels = value.Tables(9)
            ProfileFunctions.modCommonStuff.Dt_profobject = value.Tables(10)
            ' Once data has been supplied from outside, Open and Save are disabled so that a file
            ' cannot replace these tables.
            LockTheInterface()
        End Set
    End Property

    ''' <summary>
    ''' Disables the two menu entries that would load or write a project file.
    ''' </summary>
    Private Sub LockTheInterface()
        mnuOpen.IsEnabled = False
        mnuSave.IsEnabled = False
    End Sub

    ''' <summary>
    ''' Raised last by OnClose, after the save prompt, GUI shutdown and MRU save.
    ''' </summary>
    Public Event WPFclosing()

    ''' <summary>
    ''' Vertical offset at which WindowResize places the drawing window, so that the top menu stays
    ''' visible.
    ''' </summary>
    Private Const TopMenuHeight As Short = 25
    Private Const TrialLimit As Short = 5
    Private PropsWidth As Integer = 0
    Private Handle As IntPtr  'The handle of the WPF window
    Private MRUlist As MRU_WPF.MRU_WPF
    Private MRUfile As String
    ''' <summary>
    ''' True only while DrawPic is drawing, between its start and its restore of the saved view.
    ''' </summary>
    Private JustDrawing As Boolean
    Private GndForm As GroundForm.GroundForm
    Private PolesForm As PolesSegmentsWPF.frmPoles
    Private SegmentsForm As segmentsWPF
    Private TrialMode As Boolean
    Private frmAttHts As AttHtsSummary.MainWindow
    ''' <summary>
    ''' Holds the working-set menu items made by CreateWorkingSetMenus, so that the All item can
    ''' tick or untick them as a group.
    ''' </summary>
    Private WSmenus As New List(Of MenuItem)
    ''' <summary>
    ''' Works out the extents of the profile and then draws the two axes with ticks and numeric
    ''' labels on the grid layer.
    ''' </summary>
    Private Sub DrawGrid()
        ' draw the grid lines and set ground level to 0.
        Try
            ' Ymin and Ymax are levels in data units. Every Y drawn below is multiplied by Vs.
            Dim Xmin, Xmax, Ymin, Ymax As Single
            Dim Vs As Short = ProfileFunctions.modCommonStuff.Vs

            GUI.SetToLayer(GUIcommon.LGrid)
            Dim x As Long
            Dim xint As Int16
            Dim MaxClear As Single = 0
            ' With at least two ground points the extents come from the ground line; otherwise a
            ' default 0–200 by 0–10 frame is used.
            If ProfileFunctions.modCommonStuff.dt_ground.Rows.Count > 1 Then
                Xmin = ProfileFunctions.modCommonStuff.GroundLine.Xmin
                Xmax = ProfileFunctions.modCommonStuff.GroundLine.Xmax
                Ymin = ProfileFunctions.modCommonStuff.GroundLine.Ymin
                Ymax = ProfileFunctions.modCommonStuff.GroundLine.YMax
                Dim t = ProfileFunctions.modCommonStuff.GroundLine.MaxClearances
                ' Headroom is added above the highest ground point. For example, YMax 12 with
                ' clearances (8, 10) becomes 12 + 10 × 1.1 = 23 before MaxPoleLine adjusts it.
                MaxClear = Math.Max(t.Item1, t.Item2)
                Ymax += MaxClear * 1.1
            Else
                Xmin = 0
                Xmax = 200
                Ymin = 0
                Ymax = 10
            End If

            'add this so that gridlines will be generated properly on underground chainages
            ProfileFunctions.clsFontsInProfiler.MaxLength = Xmax
            ' For ground types 3 and 4 the axes start at chainage 0, and the level range is
            ' widened to include 0.
            If clsProfileCommon.ProfileCommon.gndType = 4 Or clsProfileCommon.ProfileCommon.gndType = 3 Then
                Xmin = 0
                If Ymin > 0 Then Ymin = 0
                If Ymax < 0 Then Ymax = 0
            End If

            ' Lets the profile functions raise Ymax further, so that the vertical axis covers the
            ' pole tops.
            Ymax = ProfilerClass.MaxPoleLine(Ymax)

            ' GridLine
            GUI.AddLine(Xmin, Ymin * Vs, Xmax + 20, Ymin * Vs)
            ' The horizontal axis runs 20 units past Xmax, and the ticks loop below uses the same
            ' end value.
            GUI.AddLine(Xmin, Ymin * Vs, Xmin, Ymax * Vs)

            ' The tick spacing grows with the span. For example, a span of 3000 gives 100, so
            ' ticks fall at 0, 100, … 3000, and a span over 5000 gives 400.
            xint = 50
            If Xmax - Xmin > 5000 Then
                xint = 400
            ElseIf Xmax - Xmin > 2000 Then
                xint = 100
            End If
            ' The bounds are rounded by CLng, so a Ymin or Xmin of 2.4 starts its ticks at 2.
            For x = CLng(Xmin) To CLng(Xmax + 20) Step xint
                ' Each chainage tick is 2 units long below the axis, and its label sits 2.5 below
                ' the axis.
                GUI.AddLine(x, Ymin * Vs, x, (Ymin * Vs) - 2)
                GUI.AddText2(CStr(x), CDbl(x), (Ymin * Vs) - 2.5, 7, ProfileFunctions.clsFontsInProfiler.CCTLabel)
            Next
            ' Level ticks are every 5 units, starting from the rounded Ymin. For example, Ymin 2.4
            ' gives 2, 7, 12 and so on.
            For x = CLng(Ymin) To CLng(Ymax) Step 5
                GUI.AddLine(Xmin, x * Vs, Xmin - 2, x * Vs)
                GUI.AddText2(CStr(x), Xmin - 2.5, x * Vs, 5, ProfileFunctions.clsFontsInProfiler.CCTLabel)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens one poles editor, passing it the working sets that are ticked in the menu. A second
    ''' click brings the open editor to the front instead of making another.
    ''' </summary>
    Private Sub MnuPolesEdit_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim ST As List(Of String)
        Try
            If IsNothing(PolesForm) Then
                ST = New List(Of String)
                ' Working sets are taken from each checked item's Header, skipping
                ' "All". The Header holds the working set name as listed by the model.
                For Each item As MenuItem In mnuSetTypes.Items
                    ' The All item is skipped. Every other ticked item adds its Header text, the
                    ' working-set name, to the list.
                    Select Case item.Name
                        Case "mnuSetTypesAll"
                            'skip this one
                        Case Else
                            If item.IsChecked Then
                                ST.Add(CStr(item.Header))
                            End If
                    End Select
                Next
                ' The editor is given the model. Its RedrawNow event redraws the whole profile,
                ' and its Closed event clears the field so that the next click creates a new
                ' editor.
                PolesForm = New PolesSegmentsWPF.frmPoles(apiModel)
                PolesForm.WorkingSetsSelected = ST
                PolesForm.Show()
                AddHandler PolesForm.Closed, AddressOf PolesFormClose
                AddHandler PolesForm.RedrawNow, Sub() DrawPic()
            Else
                PolesForm.Activate()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' Clearing the field on failure means the next click tries again instead of activating
            ' a half-built form.
            PolesForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same single-instance pattern as the poles editor, for the ground editor. Its RedrawNow also
    ''' triggers DrawPic.
    ''' </summary>
    Private Sub MnuGndEdit_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            If IsNothing(GndForm) Then
                GndForm = New GroundForm.GroundForm
                GndForm.Show()
                AddHandler GndForm.Closed, AddressOf frmGndClosed
                AddHandler GndForm.RedrawNow, Sub() DrawPic()
            Else
                GndForm.Focus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GndForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Single-instance pattern for the segments form. No redraw handler is attached to it here.
    ''' </summary>
    Private Sub MnuSegments_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            If IsNothing(SegmentsForm) Then
                SegmentsForm = New segmentsWPF
                SegmentsForm.Show()
                AddHandler SegmentsForm.Closed, AddressOf frmSegClosed
            Else
                SegmentsForm.Focus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            SegmentsForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' SetupWindow depends on apiModel for the tip table, the profile functions and the working-set
    ''' list, so both constructors must set it.
    ''' </summary>
    Public Sub New(_apiModel As PnWModel.clspnwmodel, _SerialNo As String, _TrialMode As Boolean)

        ' This call is required by the designer.
        apiModel = _apiModel
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SerialNo = _SerialNo
        TrialMode = _TrialMode

    End Sub
    ''' <summary>
    ''' Used when the window starts without a caller. TrialMode is true when OnStart returns False
    ''' or when the global trial flag is set.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Started on its own (StartupUri): the model is set up as the program's start does; without a valid licence it runs in trial mode.
        Dim s As New clsStartup.Start_WPF
        TrialMode = Not s.OnStart() OrElse PnWModel.GlobalProperties.Trialmode
        apiModel = s.Api
        ' The serial number is read from the licence file values and is later passed to the
        ' reports.
        SerialNo = PnWModel.clsGlobalProperties.LicenceFileValues("serial")
    End Sub

    ''' <summary>
    ''' Builds the shared state in dependency order, then performs the first empty draw. It must run
    ''' once the window has a native handle, because InitialiseDwg takes the handle from
    ''' PresentationSource.
    ''' </summary>
    Private Sub SetupWindow()
        Try
            clsProfileCommon.ProfileCommon.gndType = 1
            ProfileFunctions.modCommonStuff.tTipTable = apiModel.TipTable()
            'However, the common data table has no columns in it. It is empty. We
            ' need to set it up.
            ProfilerClass = New clsProfileFunctions(apiModel, GUI)
            ' The tables must exist before ProfileCommon is built from them on the next line, and
            ' before any drawing.
            Call modCreateDTs.CreateProfileDBTables()

            ProfileCommon = New clsProfileCommon.ProfileCommon(dt_profpoles, ProfileFunctions.modCommonStuff.dt_ground, ProfileFunctions.modCommonStuff.dt_seg_attpt)
            ' GroundLine has to exist before NewProject, because its redraw reads ground heights.
            ProfileFunctions.modCommonStuff.GroundLine = New modDrawThings.GroundObject

            SetUpMRUList()
            ' The drawing window is created before NewProject, which clears and draws into it.
            InitialiseDwg()
            NewProject()
            ' The GUI's own handlers are hooked up before this window subscribes to the mouse
            ' events those handlers raise.
            GUI.LitecadHandlers()
            MouseEventHandlersSetup()
            lblDetails.Content = "Cursor:"
            CreateWorkingSetMenus()
            ' Any module that raises modCommonStuff.RedrawNow gets a full redraw.
            AddHandler ProfileFunctions.modCommonStuff.RedrawNow, Sub() DrawPic()
            ' Setting Topmost to True and then back to False brings the window to the front
            ' without keeping it above other windows.
            Me.Topmost = True
            Me.Topmost = False

            'have to this via the module form so that it works with the model diagram form
            Dim tw As New wTables
            tw.Show()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' A new project is simply an emptied profile, redrawn.
    ''' </summary>
    Private Sub NewProject()
        ClearTheLot()
    End Sub
    ''' <summary>
    ''' Shutdown order: offer to save while the data and the drawing still exist, close the GUI,
    ''' persist the recent-files list, and only then tell listeners.
    ''' </summary>
    Private Sub OnClose()
        DoYouWantToSaveCurrentProject()

        GUI.CloseItDown()
        MRUlist.SaveList(MRUfile)
        RaiseEvent WPFclosing()
    End Sub


    ''' <summary>
    ''' Binds the drawing engine to this window's native handle, maximises the window and registers
    ''' the two dash line types that drawing code reads from clsFontsInProfiler.
    ''' </summary>
    Private Sub InitialiseDwg()
        Try
            Dim source As HwndSource
            'Get an hwnd for this WPV window.
            source = CType(PresentationSource.FromVisual(Me), HwndSource)
            ' PresentationSource.FromVisual returns Nothing before the window has a source, so
            ' calling this too early throws here, and the error is reported.
            Handle = source.Handle

            ' Now initialise it as a lit ecadx document window. assign handles and ids, SN etc
            ' then reset variables
            GUI.ResetGUI(Handle)
            Me.WindowState = Windows.WindowState.Maximized
            ProfileFunctions.clsFontsInProfiler.ltDash1 = GUI.AddLineType("dashed", "5,-3")
            ProfileFunctions.clsFontsInProfiler.ltDash12 = GUI.AddLineType("dashed12", "3,-1")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Fits the drawing window below the menu and to the left of the details label.
    ''' </summary>
    Private Sub WindowResize()
        Try
            Dim L As Integer = 0
            Dim h As Integer = 0
            Lcad.GetClientSize(Handle, GUIcommon.Wfrm, GUIcommon.Hfrm)
            L = TopMenuHeight
            If GUIcommon.hLcWnd <> Nothing Then
                ' For example, a client area of 1200 × 800 with a 150-wide label gives a window at
                ' y = 25 of size 1020 × 775. The width never drops below 1.
                Lcad.WndResize(GUIcommon.hLcWnd, 0, L, Math.Max(1, GUIcommon.Wfrm - lblDetails.ActualWidth - 30), GUIcommon.Hfrm - L - h)
                Lcad.WndRedraw(GUIcommon.hLcWnd)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Loads up to 10 recent files, under the "Profile Module" heading in the File menu, from the
    ''' options file path held in CommonInfo. It also subscribes to clicks on those entries.
    ''' </summary>
    Private Sub SetUpMRUList()
        'refresh the menu with the last files used
        Try
            MRUfile = CType(PnWModel.clspnwmodel.CommonInfo, Dictionary(Of String, Object))("optionsinipath")
            MRUlist = New MRU_WPF.MRU_WPF("Profile Module", 10, mnuFile)
            MRUlist.LoadfromSavedList(MRUfile)
            AddHandler MRUlist.MenuClicked, AddressOf MenuClicked
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub MenuClicked()
        Try
            Dim item = MRUlist.ClickedItem
            ' > Return back the full path
            Dim vals() As String
            ' Each recent-files entry is "text|path", and the part after the first bar is opened.
            ' An entry with no bar throws, which is caught below.
            vals = Split(item, "|")
            OpenFile(vals(1))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub Window_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        WindowResize()
    End Sub

    ''' <summary>
    ''' Chooses a file, either the one given or one picked from a dialog, clears the profile and
    ''' loads the file by extension. A .pnwx file goes to OpenXML, and anything else goes to Openv6.
    ''' </summary>
    Public Sub OpenFile(Optional ByRef aFile As String = "")
        Dim sfile As String
        Try

            ' The open only goes ahead when DoYouWantToSaveCurrentProject returns False.
            Dim bContinue As Boolean = DoYouWantToSaveCurrentProject()
            If Not bContinue Then
                If aFile = "" Then
                    Dim openFileDialog As New OpenFileDialog
                    With openFileDialog
                        .Filter = "*.pnw,*.pnwx|*.pnw;*.pnwx"
                        .FileName = ""
                        ' Cancelling the dialog leaves, and at that point nothing has been cleared
                        ' yet.
                        If Not .ShowDialog() Then Exit Sub
                        sfile = .FileName
                    End With
                Else
                    sfile = aFile
                End If
                ' The profile is cleared once a file has been chosen, so cancelling the dialog
                ' leaves the current profile in place.
                ClearTheLot()

                SetProjectTitle(sfile)
                ' The extension test is case-sensitive, so a file named ".PNWX" takes the Openv6
                ' path.
                If Path.GetExtension(sfile) = ".pnwx" Then
                    OpenXML(sfile)
                Else
                    ' No profile saved file option for this Model.pnw file might contain profile data
                    ' because of this data we will not produce a profile.xml file.
                    Openv6(sfile)
                End If

                GUI.ZoomExtents()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Loads the XML project, retitles the window with the loaded ProjTitle, adds the file to the
    ''' recent list and redraws. The Finally block restores the cursor even when loading throws.
    ''' </summary>
    Private Sub OpenXML(sFile As String)
        Try
            Me.Cursor = Cursors.Wait
            OpenXMLex(sFile)
            ' OpenXMLex may set ProjTitle, and passing it here makes that title win over the file
            ' name.
            SetProjectTitle(sFile, ProjTitle)
            MRUlist.Add(Path.GetFileName(sFile), sFile)
            DrawPic()
            Me.Cursor = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        Finally
            Me.Cursor = Nothing
        End Try
    End Sub

    Private Sub Openv6(sfile As String)
        Try
            MsgBox("Version 6 Open function not implemented", vbInformation, "Profiler")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub 'Openv6

    ''' <summary>
    ''' A non-empty UseThis becomes the title. Otherwise the file name without its extension is
    ''' used, so "line.pnwx" gives "line".
    ''' </summary>
    Private Sub SetProjectTitle(ByVal sFile As String, Optional ByVal UseThis As String = "")
        'set project title
        If UseThis.Length > 0 Then
            ProjTitle = UseThis
        Else
            ProjTitle = Path.GetFileNameWithoutExtension(sFile)
        End If
        Title = "Profile module :: " & ProjTitle

    End Sub

    ''' <summary>
    ''' Returns True when the profile was emptied. With any ground or pole rows present, the user is
    ''' asked first, and No or Cancel keep everything. An exception returns False.
    ''' </summary>
    Private Function Clear() As Boolean
        Dim Cleared As Boolean
        Try
            If dt_ground.Rows.Count > 0 Or dt_profpoles.Rows.Count > 0 Then
                Select Case MsgBox("Are you sure you want to clear the profile?", MsgBoxStyle.YesNoCancel, "Profile")
                    Case MsgBoxResult.Yes
                        ClearTheLot()
                        Cleared = True
                    Case MsgBoxResult.No, MsgBoxResult.Cancel
                        Cleared = False
                End Select
            Else
                Cleared = True
                ClearTheLot()
            End If
            ' Only a real clear resets the project title.
            If Cleared Then
                ProjTitle = ""
                Title = "Profile module"
            End If
            Return Cleared
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Empties the model through ClearTheLotEX, then redraws the empty profile and zooms to it. It
    ''' is also used before each file is loaded.
    ''' </summary>
    Public Sub ClearTheLot()

        'this member function exists as a way of clearing the shape without having the user control
        Try
            ' same as open except we wont load anything
            ProfilerClass.ClearTheLotEX()
            ProfileWindow.Title = "Profile module"

            ' DrawPic with no arguments redraws everything, which removes all stale entities.
            DrawPic()
            GUI.ZoomExtents()
            lblInfo.Content = ""
            lblInfo2.Content = ""

            'reset these forms to nothing
            GndForm = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Clear the lot")
        End Try
    End Sub

    ''' <summary>
    ''' Redraws under CCTInfoLock, so it never overlaps other code holding that lock. With no
    ''' arguments the whole profile is drawn. Otherwise the listed segments are redrawn and, when
    ''' PoleID is given, that one pole as well.
    ''' </summary>
    Public Sub DrawPic(Optional ByVal StrSect() As String = Nothing, Optional ByVal PoleID As String = "")
        ' Public so that the pole schedule form can update the profile when the schedule
        ' is edited in the form.
        ' if you specify the StrSect then only this section will be redrawn.
        ' if you specify the PoleID then only that pole will be redrawn
        Try
            SyncLock ProfileFunctions.DrawSegments.CCTInfoLock
                ' The current view is saved before drawing and restored afterwards, so a redraw
                ' keeps the user's zoom and pan.
                GUI.SaveCurrentWindow()
                JustDrawing = True
                ' The ground line is pointed at the current ground table on every redraw, because
                ' opening or clearing can replace that table.
                GroundLine.GlTable = dt_ground
                Call ProfilerClass.UpdateclsProfileCommon()
                If IsNothing(StrSect) And PoleID.Length = 0 Then
                    Profile_DrawWhole()
                Else
                    ' Passing only a PoleID leaves StrSect as Nothing, in which case
                    ' Segment_DrawOneOnly does nothing and just the pole is redrawn.
                    Segment_DrawOneOnly(StrSect)
                    If PoleID.Length > 0 Then DrawPoles(PoleID)
                End If
                ' Undo data is recorded after each draw, so every redraw becomes an undo point.
                Call ProfileFunctions.modDatatablesStuff.CreateUndoData()

                GUI.UpdateGUI()
                GUI.RestoreWindow()
                JustDrawing = False
                ' Keeps an XML copy of the profile as it was last drawn.
                ProfileAsLastDrawn = ProfileFunctions.modOpenandSave.SaveProfileFileAsXMLDocument()
                ' An open attachment-heights form is refilled, so that it matches what was just
                ' drawn.
                If Not IsNothing(frmAttHts) Then frmAttHts.InsertData()
                '....added so that the data in the profile attachheights form is always in sync
            End SyncLock
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' For each named segment, erases its circuit entities and labels, removes them from their
    ''' collections and draws the segment again.
    ''' </summary>
    Private Sub Segment_DrawOneOnly(StrSect() As String)
        Try
            'erase all objects that reference this section, and replot new data.
            If Not IsNothing(StrSect) Then
                Dim ccts As ProfileFunctions.CCTDetails, i As Int16
                For Each ThisStr In StrSect
                    ' CCTsegs is indexed from 1 and walked backwards, so removing item i does not
                    ' shift the items that are still to be visited.
                    For i = CCTsegs.Count To 1 Step -1
                        ccts = CCTsegs(i)
                        If ccts.Segment = ThisStr Then
                            Try
                                ' Erase failures are ignored, so that the collection entry is
                                ' still removed.
                                GUI.EraseObject(ccts.Handle)
                            Catch
                            End Try
                            CCTsegs.Remove(i)
                        End If
                        ' collCCTlabels is read with the same index i. Any error, such as an index
                        ' out of range, is swallowed so that the loop carries on.
                        Try
                            ccts = CType(collCCTlabels(i), ProfileFunctions.CCTDetails)
                            If ccts.Segment = ThisStr Then
                                collCCTlabels.Remove(i)
                                GUI.EraseObject(ccts.LabelHdl)
                            End If
                        Catch
                        End Try
                    Next i
                    Segment_Draw(ThisStr)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws conductors for the named segment, or with no name as called from Profile_DrawWhole.
    ''' TrialChainage is passed in so that the segment drawing can treat spans beyond it
    ''' differently.
    ''' </summary>
    Private Sub Segment_Draw(Optional StrSecttoredraw As String = "")


        Dim Draw_Conds As New modDrawThings.DrawSegments

        Draw_Conds.SectToDraw = StrSecttoredraw
        Draw_Conds.TrialChainage = ProfileFunctions.modCommonStuff.TrialPoleChainage
        Draw_Conds.Segment_Draw()

    End Sub
    ''' <summary>
    ''' Draws all poles, or only the pole whose id is given, sorted by distance.
    ''' </summary>
    Private Sub DrawPoles(Optional ByVal Redrawthispole As String = "")
        ' Redrawthispole is the ID of just one pole that must be redrawn. The ID will be found in the poleDet object that
        ' relates to this ID ie You can use the ID to find the dwghdl etc.
        Try
            GUI.SetToLayer(GUIcommon.Lpole)
            If dt_profpoles.Rows.Count > 0 Then
                '/// Reset the place where "trial" begins, if user has
                ' also changed the seg features.
                ProfileFunctions.modCommonStuff.TrialPoleChainage = -10001
                ' TrialPoleChainage is reset to -10001 so that LoopThroughPoles, which only sets
                ' it while it is below -10000, records a new start for the trial poles.
                Call ProfileFunctions.modDatatablesStuff.FixPolesTable()

                Dim dr3 As DataRow()
                If Redrawthispole.Length = 0 Then
                    ' A full redraw empties PolesDet first, so that it is rebuilt in distance
                    ' order.
                    dr3 = dt_profpoles.Select(Nothing, "distance")
                    PolesDet.Clear()
                Else
                    ' A single-pole redraw keeps PolesDet as it is and selects the row by its
                    ' quoted id.
                    dr3 = dt_profpoles.Select("id='" & Redrawthispole & "'", "distance")
                End If
                ' Now loop thorugh the poles
                Call LoopThroughPoles(dr3)
                ' Run after the poles have been drawn, so that it sees the chainages just loaded.
                Call GetHighestPoleCh()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Draws the whole profile in order: grid, ground, poles, objects, conductors and remarks.
    ''' collEnt is emptied first because the hover texts are rebuilt as entities are drawn.
    ''' </summary>
    Private Sub Profile_DrawWhole()
        Try
            ' Clear the drawing
            GUI.ClearDrawing()

            ' Draw Profile bits
            collEnt.Clear()
            ' The uplift options are read again on each full draw, so a change in the options
            ' takes effect on the next redraw.
            bDisplayUpliftIndicator = PnWModel.clspnwmodel.GetPnWOpt("profiler", "show_uplift", True)
            UpliftThresh = PnWModel.clspnwmodel.GetPnWOpt("profiler", "upliftthreshhold", 0.0F)
            DrawGrid()
            GroundLine.Draw()

            ' Reset the datatable accepting changes, as these aren't required in the profiler.
            dt_profpoles.AcceptChanges()
            ' Pending row states are accepted before the poles are drawn, so that the dwghdl
            ' values written during drawing are the only row changes left.
            DrawPoles()
            DrawObjects()
            Segment_Draw()
            DrawRemarks()
            GUI.UpdateGUI()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Draws each non-empty remark as multi-line text on the notes layer. The new entity ID is
    ''' stored in the row's id column, which EntMoved uses to find the row when the remark is
    ''' dragged.
    ''' </summary>
    Private Sub DrawRemarks()
        Dim RemarksText As String
        Dim hRemark As Integer
        Dim ID As Integer
        Try
            GUI.SetToLayer(GUIcommon.lNotes)
            For Each drow As DataRow In Dt_remarks.Rows
                RemarksText = drow("text")
                If RemarksText.ToString.Length > 0 Then
                    ' Line breaks become "\P", the MText paragraph code.
                    RemarksText = RemarksText.Replace(vbCrLf, "\P")
                    ' The stored y is a level, so it is multiplied by Vs. The text is anchored at
                    ' its top-left corner with a width of 200.
                    hRemark = GUI.AddMtext(RemarksText, CDbl(drow("x")), drow("y") * Vs, 200.0 _
                                                , CTextAttachmentPoint.AttachTopLeft _
                                                , 0, ProfileFunctions.clsFontsInProfiler.CCTLabel)
                    ID = GUI.GetEntityID(hRemark)
                    drow("id") = ID
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Draws each profile object as a circle of radius 1 at its height above the ground, with its
    ''' id as a label, and adds hover text to collEnt.
    ''' </summary>
    Private Sub DrawObjects()
        Dim drObject As DataRow
        Dim Ch, HtAg, Gndy As Single
        Dim ObjID As String
        Dim hCircle As Integer
        Dim txthandle As Integer
        Dim tt As String

        Try
            GUI.SetToLayer(GUIcommon.lObjects)
            For Each drObject In Dt_profobject.Rows
                Ch = drObject("distance")
                HtAg = drObject("heightag")
                ObjID = drObject("id")
                ' Objects sit relative to the current ground. For example, at chainage 120 with
                ' ground 10 and height 5, the circle is drawn at (10 + 5) × Vs.
                Gndy = GroundLine.GroundHeightAtChainage(Ch)
                hCircle = GUI.AddCircle(Ch, (Gndy + HtAg) * Vs, 1)
                ' The option value "1" selects the first colour; any other value selects the
                ' second.
                If PnWModel.clspnwmodel.GetPnWOpt("profiler", "background", "1") = "1" Then
                    GUI.SetObjectColour(hCircle, "0, 196, 255")
                Else
                    GUI.SetObjectColour(hCircle, "0,0,204") ' blue
                End If

                ' The label is placed 3 units to the right of the circle.
                txthandle = GUI.AddText2(ObjID, Ch + 3, (Gndy + HtAg) * Vs, , 2)
                tt = "Object: " & ObjID & vbCrLf & "Chainage: " & Ch.ToString() & vbCrLf & "Height: " & HtAg
                ' Keyed by the circle's handle, so that ProcMouseMove can show this text when the
                ' cursor is over the circle.
                collEnt.Add(hCircle, tt)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds a PoleDetails object for each row, draws it, writes its drawing handle back to the
    ''' row and adds it to PolesDet under its id.
    ''' </summary>
    Private Sub LoopThroughPoles(ByVal drPoles() As DataRow)
        ' dr3 is that sub group of poledata
        Dim drp As DataRow
        ' An Int16 counter limits a single call to 32767 rows.
        Dim PoleNo As Int16 ' Index of which pole we are going to draw
        Dim PoleDet As ProfileFunctions.PoleDetails
        Dim PoleX, GrdY As Single
        Try


            For PoleNo = 0 To drPoles.Count - 1
                drp = drPoles(PoleNo)
                PoleDet = New ProfileFunctions.PoleDetails

                ' Rows with a null or empty id are skipped without being drawn.
                If IsDBNull(drp.Item("id")) Then Continue For
                If drp.Item("id").length = 0 Then
                    Continue For
                End If
                PoleDet.PoleID = drp.Item("id")
                PoleX = (drp.Item("distance"))
                PoleDet.Ch = PoleX
                ' The ground height at the pole's chainage is stored with the pole for the later
                ' calculations.
                GrdY = GroundLine.GroundHeightAtChainage(PoleX)
                PoleDet.gndLevel = GrdY
                PoleDet.HtAG = CSng(drp.Item("heightag"))
                PoleDet.Stayed = CBool(drp.Item("stayed"))
                PoleDet.Constr = drp.Item("constrCode").ToString
                PoleDet.ConstrAtt = drp.Item("attachHt").ToString

                'if an mru model, get the colour of the pole
                If Not IsDBNull(drp.Item("colour")) Then
                    ' The colour is copied only when the row has one.
                    PoleDet.Colour = drp.Item("colour")
                End If


                '/// Draw the Pole on the screen
                ' check if this is enough poles loaded to start trial pole layout. trial pole layout based on setting made to first pole in list
                ' so will break if items are moved out of order. ie if you flat out delete a couple of poles, flick the setting, then undo the delete, you have a problem.

                If TrialMode AndAlso PoleNo > 4 Then
                    ' In trial mode the sixth pole (index 5) and every later pole are drawn as
                    ' trial poles.
                    PoleDet.DrawPole(True)
                    If TrialPoleChainage < -10000 Then
                        ' The first time this happens after DrawPoles resets the value, the
                        ' previous pole's chainage becomes the start of the trial. For example,
                        ' poles at 0, 50 … 250 set it to 200.
                        TrialPoleChainage = CSng(drPoles(PoleNo - 1)("distance"))
                    End If
                Else
                    PoleDet.DrawPole()
                End If

                '///  Add the dwghdl (The handle to the lc object) to the table
                drp.Item("dwghdl") = PoleDet.Handle

                ' Add an entry to the pole collection for each pole.
                ' Add PoleDet to the collection of poles. Set both the key and the name of the collection entry to be the PoleID
                PolesDet.Add(PoleDet, PoleDet.PoleID)
            Next '///// For..next loop
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Saves to the name already held in SavedFileName and retitles the window from it. Trial mode
    ''' refuses this.
    ''' </summary>
    Private Sub MnuSave_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Save to the current filename.
        ' If currently working on an Excel pnw, then save this as .pnwx file.
        Try
            If Not TrialMode Then
                SaveFile(SavedFileName)
                SetProjectTitle(SavedFileName)
            Else
                MsgBox("This function is not available in Trial mode", vbInformation, "Trial")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    Private Sub MnuSaveAs_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Save as will not ask the user to identify a filename to save
        ' otherwise the two save subs do the same thing.

        If Not TrialMode Then
            ' SaveFile is called without a name, and the title and recent list are then built from
            ' SavedFileName as it stands after the call.
            SaveFile()
            SetProjectTitle(SavedFileName)
            MRUlist.Add(Path.GetFileName(SavedFileName), SavedFileName)
        Else
            MsgBox("This function is not available in Trial mode", vbInformation, "Trial")
        End If
    End Sub

    ''' <summary>
    ''' Opening goes through OpenFile with no file, so the user picks one. Trial mode refuses this.
    ''' </summary>
    Private Sub MnuOpen_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            If Not TrialMode Then
                OpenFile()
            Else
                MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Closed handler for the ground editor. It clears the field so that the next menu click
    ''' creates a new form.
    ''' </summary>
    Private Sub frmGndClosed()
        GndForm = Nothing
    End Sub

    Private Sub frmSegClosed()
        SegmentsForm = Nothing
    End Sub
    Private Sub PolesFormClose()
        PolesForm = Nothing
    End Sub
    ''' <summary>
    ''' Closed handler for the attachment-heights form. Once the field is cleared, DrawPic stops
    ''' refilling that form.
    ''' </summary>
    Private Sub frmAttHtsClosed(sender As Object, e As EventArgs)
        ' This sub is activated when the attachheights form is closed by the user
        frmAttHts = Nothing
    End Sub


    Private Sub MnuGndImport_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            MsgBox("This function not implemented", vbExclamation)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a checkable menu item for each working set in the model. These items are what
    ''' MnuPolesEdit_Click reads when it builds the list for the poles editor.
    ''' </summary>
    Private Sub CreateWorkingSetMenus()

        Dim WSets As List(Of String)
        Try
            WSets = New List(Of String)
            ' this list of working sets is used to create the menus
            WSets = apiModel.WorkingSetList()
            For Each item As String In WSets
                Dim mnu As New MenuItem                 ' Declare the checkbox control.
                With mnu
                    .IsCheckable = True              ' Set the control as a checkbox.
                    .Header = item            ' Set the caption.
                    ' Spaces become underscores, so "Set A" is named "mnuSet_A".
                    .Name = "mnu" & item.Replace(" ", "_")
                    ' Keeps the menu open so that several sets can be ticked in one visit.
                    .StaysOpenOnClick = True
                End With
                WSmenus.Add(mnu)
                mnuSetTypes.Items.Add(mnu)
            Next
            ' Only the All item is ticked here. MnuSetTypesAll_Click copies its state to every
            ' working-set item.
            mnuSetTypesAll.IsChecked = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub MnuSetTypesAll_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            ' Makes every working-set item match the All item, whether ticked or not.
            For Each item In WSmenus
                item.IsChecked = mnuSetTypesAll.IsChecked
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each report builds a new Reporting from the current tables, serial number and project title,
    ''' so it reflects the data at the moment of the click.
    ''' </summary>
    Private Sub MnuCondSchedule_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim RP As New ProfileReporting.Reporting(ProfileFunctions.modCommonStuff.dt_seg_attpt, dt_profpoles, ProfileFunctions.modCommonStuff.GroundLine, dt_ground, SerialNo, ProjTitle)
        RP.Conds2Excel(dt_segments, Dt_seg_temps, CCTsegs)
    End Sub

    Private Sub MnuPoleSchedule_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim RP As New ProfileReporting.Reporting(ProfileFunctions.modCommonStuff.dt_seg_attpt, dt_profpoles, ProfileFunctions.modCommonStuff.GroundLine, dt_ground, SerialNo, ProjTitle)
        RP.Poles2Excel(dt_constr)
    End Sub
    Private Sub MnuPolePositions_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim RP As New ProfileReporting.Reporting(ProfileFunctions.modCommonStuff.dt_seg_attpt, dt_profpoles, ProfileFunctions.modCommonStuff.GroundLine, dt_ground, SerialNo, ProjTitle)
        RP.PolesPositions2Excel()
    End Sub

    Private Sub MnuDelSegs_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            ' Only Yes deletes the segments and redraws. No and Cancel do nothing.
            Dim ans As MsgBoxResult = MsgBox("Are you sure you want to delete all segments?", vbYesNoCancel, "Delete")
            If ans = vbYes Then
                DeleteAllSegments()
                DrawPic()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    Private Sub MnuClose_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' MyClass.Close calls this class's own Close, even if a derived class overrides it.
        MyClass.Close()
    End Sub
    Private Sub MnuRefresh_Click(sender As Object, e As Windows.RoutedEventArgs)
        DrawPic()
    End Sub
    Private Sub MnuMag_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            GUI.MagnifierVisible(mnuMag.IsChecked)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    Private Sub TopMenu_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        MsgBox("Module version " & Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, vbInformation, "Module version")
    End Sub

    ''' <summary>
    ''' Single-instance pattern for the attachment-heights form. It is given the poles and
    ''' attachment-point tables, and DrawPic refreshes it after each redraw.
    ''' </summary>
    Private Sub MnuAttHtSummary_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Shows a user form with all the heights and attachment losses. Form redraws if you change one of the values listed here

        Try
            If IsNothing(frmAttHts) Then
                frmAttHts = New AttHtsSummary.MainWindow(dt_profpoles, dt_seg_attpt)
                frmAttHts.Show()
                AddHandler frmAttHts.Closed, AddressOf frmAttHtsClosed
            Else
                frmAttHts.Focus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try

    End Sub

    Private Sub MnuInfo_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try
            Dim frm As New wText
            frm.theText = ProjRemarks
            ' The dialog is modal, so the edited text is read back only after it closes.
            frm.ShowDialog()
            ProjRemarks = frm.theText
            frm = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    Private Sub MnuRemarks_Click(sender As Object, e As Windows.RoutedEventArgs)
        Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    Private Sub MnuAerial_Click(sender As Object, e As Windows.RoutedEventArgs)
        GUI.NavigatorVisibility(Me.mnuAerial.IsChecked)
    End Sub

    ''' <summary>
    ''' Asks for an image file and places it in the block at insX and insY, which are still zero,
    ''' with a scale factor of 100.
    ''' </summary>
    Private Sub MnuInsertImage_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim ofd As OpenFileDialog
        Dim hImage As IntPtr
        Dim hBlkRef As IntPtr
        Dim imgWid, ImgHt As Integer
        Dim insX, insY, sF, ImageRefScale As Double
        Try
            ofd = New OpenFileDialog
            Call ofd.ShowDialog()
            ' A cancelled dialog leaves FileName empty, and nothing is added.
            If ofd.FileName = "" Then Exit Sub
            'Start the image off life as a LC ecad image
            hImage = CType(Lcad.DrwAddImage(GUIcommon.hLcDrw,
                                            Path.GetFileName(ofd.FileName) &
                                            "_" & Guid.NewGuid.ToString,
                                            ofd.FileName), IntPtr)
            ' The values read from properties 4403, 4405 and 5555 are kept in locals and not used
            ' later in this method.
            imgWid = Lcad.PropGetInt(hImage, 4403)
            ImgHt = Lcad.PropGetInt(hImage, 4405)
            sF = 100
            ' The image's name is the file name followed by a new GUID, so the same file can be
            ' inserted more than once under different names.
            hBlkRef = Lcad.BlockAddImageRef(GUIcommon.hBLock, hImage, insX, insY, sF, 0, True)
            ImageRefScale = Lcad.PropGetFloat(hBlkRef, 5555)
            Lcad.BlockUpdate(GUIcommon.hBLock, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Counts the drawing objects of kind 6, collects their handles into ilistFilenames and reads
    ''' property 4401 of each collected handle into Files.
    ''' </summary>
    Private Sub MnuImageList_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim iCt As Int16
        Dim hImage As IntPtr
        Dim hLast As IntPtr
        Dim Files As List(Of String)
        Dim ilistFilenames As List(Of IntPtr)
        Dim i As Integer
        Try
            'Get a count of how many images have been imported
            iCt = CType(Lcad.DrwCountObjects(GUIcommon.hLcDrw, 6), Int16)

            ' When the count is zero, nothing is read.
            If iCt > 0 Then
                ilistFilenames = New List(Of IntPtr)
                'Add the first image to a _
                'list for processing in a moment
                hImage = CType(Lcad.DrwGetFirstObject(GUIcommon.hLcDrw, 6), IntPtr)
                ilistFilenames.Add(hImage)
                'Process through all the remaining images
                For i = 2 To iCt
                    hLast = CType(Lcad.DrwGetNextObject(GUIcommon.hLcDrw, 6), IntPtr)
                Next i

                Files = New List(Of String)
                Files.Add(Lcad.PropGetStr(ilistFilenames(0), 4401))

                For i = 1 To ilistFilenames.Count - 1
                    Files.Add(Lcad.PropGetStr(ilistFilenames(i), 4401))
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Exit Sub
        End Try
    End Sub

End Class
