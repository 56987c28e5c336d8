' Sets up the profile editor's main form, closes it down, and draws its grid. On load the form
' clears its state and creates the drawing window and drawing. It then registers the drawing
' library's event callbacks, starts the backup timer and loads construction rules and conductor
' names. On close it asks about saving, but only when the poles or ground tables differ from the
' empty default, then closes subforms and releases the window and drawing. DrawGrid draws axes and
' labelled ticks into the on-screen drawing, with levels scaled by Vs, while DrawGrid_DXF writes a
' full grid with scale notes to the DXF output. Option Compare Text makes every string comparison
' here case-insensitive.
Option Compare Text
Imports PNWCommon, PnwModel, ProfileFunctions, ProfileFunctions.modLoadLcad, ProfileFunctions.modProperties, ProfileFunctions.clsDwg

Imports ProfileFunctions.frmcct, ProfileFunctions.frmStructure, ProfileFunctions.frmTitle
Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

#Region "MinMax"
    ' Declare the MRU-list object
    ' initialised in form_load

#End Region
    ''' <summary>
    ''' Width of the default empty ground line, which runs flat from chainage 0 to this value; it is
    ''' also the grid width when there are fewer than two ground rows.
    ''' </summary>
    Public Const PROP_WIDTH As Integer = 200

    ''' <summary>
    ''' Only the first dropped file is opened; files ending "pnwx" (in any case) go to OpenXML and
    ''' all others to Openv6.
    ''' </summary>
    Private Sub frmProfile_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fileNames() As String = e.Data.GetData(DataFormats.FileDrop)
            ' With no dot in the name, LastIndexOf gives -1, so Substring(0) compares the whole
            ' name.
            If fileNames(0).Substring(fileNames(0).LastIndexOf(".") + 1) = "pnwx" Then
                OpenXML(fileNames(0))
            Else
                Openv6(fileNames(0))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Setting an Effect only for file drops means other dragged data is refused and DragDrop is
    ''' not raised for it.
    ''' </summary>
    Private Sub frmProfile_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub
    Private Sub frmProfile_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' True means the user chose Cancel, so the close is refused below.
            Dim temp As Boolean = DoYouWantToSaveCurrentProject()
            If (Not temp) Then
                Dim frms As New System.Windows.Forms.FormCollection
                frms = Application.OpenForms()
                Dim frmcount As Short = frms.Count
                Dim frmobj As System.Windows.Forms.Form
                Dim frmnum As Short
                ' Walks from the last form to the first because closing a form removes it from
                ' OpenForms, which would shift later indexes under a forward loop.
                For frmnum = frmcount To 1 Step -1
                    frmobj = frms(frmnum - 1) ' collection start at 0
                    Select Case frmobj.Name
                        ' Matches ignore case under Option Compare Text; forms with other names
                        ' stay open.
                        Case "frmsegment", "frmground", "frmnewprof", "frmpoles", "frmtables"
                            frmobj.Close()
                        Case Else
                            'do nuthing
                    End Select
                Next
                ProfOpen = False
                ' Subforms are closed before the drawing and window handles are released, and the
                ' file name and import flag are then reset for the next project.
                CloseWPFSubforms()
                DeleteDrawing(HLcDrw)
                DeleteWindow(HLcWnd)
                ImportFlag = False
                SavedFileName = ""
            Else
                e.Cancel = True
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Closes each of the two WPF subforms that has been created.
    ''' </summary>
    Private Sub CloseWPFSubforms()
        For Each w In {GndFormWPF, PolesWPF}
            If Not IsNothing(w) Then
                w.Close()
                w = Nothing
            End If
        Next
    End Sub
    Private Function DoYouWantToSaveCurrentProject() As Boolean
        ' Asks only when there are poles or the ground table is not exactly two flat points at
        ' (0,0) and (PROP_WIDTH,0); for example, a third ground row or a level of 1.5 triggers the
        ' prompt.
        If dt_profpoles.Rows.Count > 0 OrElse Not (dt_ground.Rows.Count = 2 AndAlso dt_ground.Rows(0)("chainage") = 0 AndAlso dt_ground.Rows(0)("level") = 0 AndAlso dt_ground.Rows(1)("chainage") = PROP_WIDTH AndAlso dt_ground.Rows(1)("level") = 0) Then

            ' Yes saves and then lets the close go ahead, No goes ahead without saving, and Cancel
            ' returns True to stop it.
            Select Case MsgBox("Do you want to save this profile?", MsgBoxStyle.YesNoCancel, "Profile")
                Case MsgBoxResult.Yes
                    SaveFile("")
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Return True
            End Select
        End If
        Return False
    End Function
    Private Sub frmProfile_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        ' Registers the same mouse-move delegate again whenever the form regains focus.
        OnEventMouseMove(EventMouseMove)

    End Sub
    Public Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Order matters here: collections are cleared first, CreateDwg sets HLcWnd and HLcDrw
            ' before ResetDwg and DrawPic use them, and callbacks are hooked only once the drawing
            ' exists.
            SetUpForm()
            m_MruList = New PNWCommon.MruList(APP_NAME, FileToolStripMenuItem, 10)
            ProfilerClass = New ProfileFunctions.clsProfileFunctions(ApiModel, GUI_)
            tTipTable = ApiModel.TipTable()
            ' Vertical exaggeration comes from the options, defaulting to 10; DrawGrid multiplies
            ' every level by it.
            Vs = CShort(GetPnWOpt("profiler", "vertscaling", "10"))
            gndType = 1
            CreateDwg()
            ResetDwg()
            GroundLine.InitialiseGroundTable()
            DrawPic(Nothing, "")
            Lcad.WndExeCommand(HLcWnd, 403, 0)
            EventHandlersSetup()
            ' The grip-move delegate is kept in a form field rather than a local, so it stays
            ' referenced while it is registered.
            eventmvd = New Lcad.F_GRIPMOVE(AddressOf EntMoved)
            Lcad.OnEventGripMove(eventmvd)
            MyBase.Show()
            ' The option is in minutes; the default of 10 gives 600000 ms.
            timBackup.Interval = CInt(GetPnWOpt("profiler", "backupinterval", "10")) * 60000
            timBackup.Start()
            ImportFlag = False
            LoadConstructionRulesFile()
            ' Because of Option Compare Text, "YES" also shows the table menu item.
            If GetPnWOpt("misc", "debugmode", "no") = "yes" Then ShowTablesToolStripMenuItem.Visible = True
            LoadStressStrainData()
            ProfileModuleVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            BuildNumber.Text = "Version " & ProfileModuleVersion
            BuildNumber.Enabled = False
            ' The title is refreshed each time modOpenandSave raises FileHasBeenSaved.
            AddHandler ProfileFunctions.modOpenandSave.FileHasBeenSaved, AddressOf _SetProjectTitle
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub _SetProjectTitle()
        SetProjectTitle(SavedFileName, "")
    End Sub
    Private Sub EventHandlersSetup()
        EventMouseMove = New Lcad.F_MOUSEMOVE(AddressOf ProcMouseMove)
        Lcad.OnEventMouseMove(EventMouseMove)
        EventMouseDown = New Lcad.F_MOUSEDOWN(AddressOf ProcMouseDown)
        Lcad.OnEventMouseDown(EventMouseDown)
        EventMouseDblClick = New Lcad.F_MOUSEDBLCLK(AddressOf ProcMouseDblclick)
        Lcad.OnEventMouseDblClk(EventMouseDblClick)
        EventZmd = New Lcad.F_ZOOM(AddressOf ProcZmd)
        Lcad.OnEventZoom(EventZmd)
    End Sub
    Private Sub LoadConstructionRulesFile()
        Dim clm As DataColumn
        Try

            ' The three-column schema is built only on the first call; later calls just empty the
            ' rows.
            If dtConstrRules.Columns.Count > 0 Then
                dtConstrRules.Rows.Clear()
            Else
                clm = New DataColumn
                clm.ColumnName = "subcct"
                clm.DataType = GetType(String)
                dtConstrRules.Columns.Add(clm)
                clm = New DataColumn
                clm.ColumnName = "supercct"
                clm.DataType = GetType(String)
                dtConstrRules.Columns.Add(clm)
                clm = New DataColumn
                clm.ColumnName = "spacing"
                clm.DataType = GetType(Single)
                dtConstrRules.Columns.Add(clm)
            End If
            ' Rules are loaded only when ConstrDB has entries and the rulesfile option names a
            ' file that exists; otherwise the table stays empty.
            If Structures.modDBs.ConstrDB.Count <= 0 Then

            Else
                Dim rulesfile As String = GetPnWOpt("profiler", "rulesfile", "")
                If rulesfile.Length > 0 Then
                    If (System.IO.File.Exists(rulesfile)) Then
                        Try
                            Dim excelFile = New ExcelWrapper.ExcelFile(rulesfile, False)
                            Dim dtRules = New DataTable
                            dtRules = excelFile.GetFirstSheet(Nothing)
                            Dim dr As DataRow
                            ' The first three cells of each first-sheet row are copied by position
                            ' into subcct, supercct and spacing. A spacing that won't convert to
                            ' Single throws to the inner handler, which keeps the rows already
                            ' added.
                            For Each nr As DataRow In dtRules.Rows
                                dr = dtConstrRules.NewRow
                                With dr
                                    For colIndex As Int16 = 0 To 2
                                        .Item(colIndex) = nr.Item(colIndex)
                                    Next
                                End With
                                dtConstrRules.Rows.Add(dr)
                            Next
                        Catch ex As Exception
                            MsgBox(ex.Message, vbInformation, "Load rules file")
                        End Try


                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#Region "Strain-stress component"
    Private Sub LoadStressStrainData()
        Try
            ' Each ConcantenatedConductorName in the common-application-data wire file is added to
            ' USConds. A missing or unreadable file ends in the message box.
            If (UsingStressStrainModule) Then
                Dim dt As New DataTable()
                Dim wirefiledata = ""
                Dim profilerFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\SylaVia\polesnwires"
                wirefiledata = profilerFolder + "\wirefilesdata.xml"
                dt.ReadXml(wirefiledata)
                For Each dRow As DataRow In dt.Rows
                    USConds.Add(dRow("ConcantenatedConductorName"), Nothing, Nothing, Nothing)
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#End Region


#Region "Form Controls"
    Private Sub SetUpForm()
        Try

            ProjTitle = ""
            ClearCollections()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub ProcZmd(ByVal hLcWnd As Integer, ByVal Left As Double, ByVal Bottom As Double, ByVal Right As Double, ByVal Top As Double, ByVal PixelSize As Double)
        ' Zoom events that arrive while JustDrawing is set leave the saved view extents unchanged.
        If Not JustDrawing Then

            lastleft = Left
            lastRight = Right
            lasttop = Top
            lastbottom = Bottom
        End If
    End Sub
    Private Sub GndRowChanged()
        ' Called when a ground row changes; it marks the form active and redraws the whole
        ' picture.
        FormActive = True
        DrawPic(Nothing, "")
    End Sub

    Public Sub CreateDwg()
        ' The window starts at 100x100 below the menu strip and is resized to fill the client area
        ' less lblInfo's width; a 1000x700 client with a 24-high menu and 200-wide label gives
        ' 800x676.
        HLcWnd = CreateWindow(Me.Handle, 3, 0, MenuStrip1.Height, 100, 100)
        Lcad.GetClientSize(Me.Handle, Wfrm, Hfrm)
        WndResize(HLcWnd, 0, MenuStrip1.Height, Wfrm - lblInfo.Width, Hfrm - MenuStrip1.Height)
        WndRedraw(HLcWnd)
        HLcDrw = Lcad.CreateDrawing()
        DwgObj.WndHdl = HLcWnd
    End Sub

    Private Sub DrawGrid()
        Dim ErrSection As Int16 = 0
        Try
            Dim X1 As Long
            Dim Deep As Single

            Dim Interval As Int16
            ' Makes LGrid the current layer so the axes and ticks below are placed on it.
            Lcad.PropPutHandle(HLcDrw, Lcad.PROP_TYPE.LC_DF_LAYERS, LGrid)
            ErrSection = 1
            Deep = 0 ' the property depth below mgl of sitting bolt hight above mgl
            ' the deep for poles could be greater than 0
            If dt_ground.Rows.Count > 1 Then
                MinX = GroundLine.Xmin
                MaxX = GroundLine.Xmax
                MinY = GroundLine.Ymin
                MaxY = GroundLine.YMax
                Dim cc As Single = GroundLine.GlTable.AsEnumerable.Max(Function(row) CSng(row("clearance1")))
                Dim cc2 As Single = GroundLine.GlTable.AsEnumerable.Max(Function(row) CSng(row("clearance2")))
                Deep = Math.Max(cc, cc2)
                MaxY += (Deep * 1.1)
            Else
                MinX = 0
                MaxX = PROP_WIDTH
                MinY = 0
                MaxY = 10
            End If
            ErrSection = 2
            clsFontsInProfiler.MaxLength = MaxX
            ' For ground types 3 and 4 the axes always include chainage 0 and level 0.
            If gndType = 4 Or gndType = 3 Then
                MinX = 0
                If MinY > 0 Then MinY = 0
                If MaxY < 0 Then MaxY = 0
            End If
            ErrSection = 3
            MaxY = MaxPoleLine(MaxY)

            ' The horizontal axis runs 20 units past MaxX; every y value is multiplied by Vs.
            BlockAddLine(hBLock, MinX, MinY * Vs, MaxX + 20, MinY * Vs)
            BlockAddLine(hBLock, MinX, MinY * Vs, MinX, MaxY * Vs)
            ErrSection = 5

            Interval = 50
            If MaxX - MinX > 5000 Then
                Interval = 400
            ElseIf MaxX - MinX > 2000 Then
                Interval = 100
            End If
            Interval = 50
            ' Ticks hang 2 units below the axis, with labels at 2.5 units. X1 is Long, so MinX is
            ' rounded on entry; a MinX of 12.4 labels 12, 62, 112.
            For X1 = MinX To MaxX + 20 Step Interval
                BlockAddLine(hBLock, X1, MinY * Vs, X1, MinY * Vs - 2)
                BlockAddText2(hBLock, CStr(X1), X1, MinY * Vs - 2.5, 7, clsFontsInProfiler.CCTLabel, 1, 0, 0)
            Next
            ErrSection = 6
            ' Level ticks every 5 units: labels show the true level while positions are scaled, so
            ' MinY -3 and MaxY 12 label -3, 2, 7 and 12.
            For X1 = MinY To MaxY Step 5
                BlockAddLine(hBLock, MinX, X1 * Vs, MinX - 2, X1 * Vs)
                BlockAddText2(hBLock, CStr(X1), MinX - 2.5, X1 * Vs, 5, clsFontsInProfiler.CCTLabel, 1, 0, 0)
            Next
            ErrSection = 7


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns maxY, or the top of the tallest pole plus 0.5. Each pole is compared against the
    ''' running result, so maxY 20 with a pole at ground 10 and height 12 gives 22.5.
    ''' </summary>
    Private Function MaxPoleLine(ByVal maxY As Single) As Single
        Try
            MaxPoleLine = maxY
            For Each pole As PoleDetails In PolesDet
                If pole.gndLevel + pole.HtAG > MaxPoleLine Then
                    MaxPoleLine = pole.gndLevel + pole.HtAG + 0.5
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same extents as DrawGrid but with a default top of 20, no clearances and a 2-unit
    ''' margin above the tallest pole. It draws full-length grid lines at Vs_DXF_ and returns the
    ''' grid origin, which is (0,0) if an exception is caught.
    ''' </summary>
    Private Function DrawGrid_DXF() As Drawing.Point
        Dim X1 As Single
        Dim X2 As Single
        Dim Y1 As Single
        Dim Y2 As Single
        Dim i As Long
        Try

            If dt_ground.Rows.Count > 1 Then
                X1 = GroundLine.Xmin
                X2 = GroundLine.Xmax
                Y1 = GroundLine.Ymin
                Y2 = GroundLine.YMax
            Else
                X1 = 0
                X2 = PROP_WIDTH
                Y1 = 0
                Y2 = 20
            End If
            For Each pole As PoleDetails In PolesDet
                If pole.gndLevel + pole.HtAG > Y2 Then
                    Y2 = pole.gndLevel + pole.HtAG
                End If
            Next
            Y2 += 2
            ' Only OVERHEAD and POLESTANDALONE move the grid start to chainage 0.
            Select Case gndType
                Case ProfileCommon.GROUNDTYPE.PROFILE
                Case ProfileCommon.GROUNDTYPE.GNDPLUSLINES
                Case ProfileCommon.GROUNDTYPE.OVERHEAD
                    X1 = 0
                Case ProfileCommon.GROUNDTYPE.POLESTANDALONE
                    X1 = 0
            End Select
            DXFfile.DXFLine(X1, Y1 * Vs_DXF_, "0", X2, Y1 * Vs_DXF_, "0", "-1", "GRID", "")
            DXFfile.DXFLine(X1, Y1 * Vs_DXF_, "0", X1, Y2 * Vs_DXF_, "0", "-1", "GRID", "")
            For i = X1 To X2 Step 50
                DXFfile.DXFLine(i, Y1 * Vs_DXF_ - 2, "0", i, Y2 * Vs_DXF_, "0", "-1", "GRID", "")
                DXFfile.DXFText(i, Y1 * Vs_DXF_ - 2.5, "0", "2", i, "-1", "", "GRID", "1", "3", "0")
                ' The horizontal scale note appears once, under the first tick, 8 units below the
                ' axis; Hs_DXF_ of 2 gives "SCALE - 1:500".
                If Math.Abs(i - X1) <= 1 Then DXFfile.DXFText(i, Y1 * Vs_DXF_ - 2 * 4, "0", "2", "SCALE - 1:" & (1000 / Hs_DXF_).ToString, "-1", "", "GRID", "1", "3", "0")
            Next
            For i = Y1 To Y2 Step 5
                DXFfile.DXFLine(X1 - 2, i * Vs_DXF_, "0", X2, i * Vs_DXF_, "0", "-1", "GRID", "")
                DXFfile.DXFText(X1 - 2.5, i * Vs_DXF_, "0", "2", i, "-1", "", "GRID", "2", "2", "0")
                ' The vertical scale note is placed once, beside the first level line, rotated 90
                ' degrees and computed as 1000 / Vs_DXF_.
                If Math.Abs(i - Y1) <= 1 Then DXFfile.DXFText(X1 - 2 * 3.5, i * Vs_DXF_, "0", "2", "SCALE - 1:" & (1000 / Vs_DXF_).ToString, "-1", "", "GRID", "1", "3", "90")
            Next
            Return New Point(X1, Y1)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
#End Region
End Class
