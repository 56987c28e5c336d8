' Code-behind for a WPF window that lets a user set up a tipload calculation for a pole and feeds
' that setup into a TiploadModel.clsTiploadModel built around the clspnwmodel passed to the
' constructor. Setup runs once through GetWindowReady, either from Window_Loaded or at once when a
' caller sets OpenedFromProfilePoles to True. GetWindowReady calls SetUpForm, which fills the
' conductor grid, tension combo, loads grid, pole-type combo and tabs from ini options and the
' model, then applies defaults. The model itself is stored in modVariables, not on the window.
' Helper routines also draw an eight-sector compass of topographic multiplier boxes on canvas1,
' using Grd to map centre-origin coordinates to canvas pixels.
Option Compare Text
Imports System.IO
Imports System.Math
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports TiploadModel.clsTiploadModel
Imports PnWModel
Imports iniReader

Partial Public Class TiploadMainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Draws eight dashed spokes and places eight multiplier boxes, stored as theTextBoxes(1) to
    ''' theTextBoxes(8). The angle loop runs eight times because the ninth step, 8 × 0.7853982 =
    ''' 6.2831856, is past the 6.281185 limit. X uses sine and Y uses cosine, so angle 0 points
    ''' north and later indexes go clockwise: index 1 is north and index 3 (angle π/2) is east.
    ''' Spokes are turned by π/8 so they fall between boxes and mark the sector edges.
    ''' </summary>
    Private Sub CardinalLines()
        Try
            ' With canvasHt = 300 the radius is 135. For angle 0 the spoke end is (135·sin π/8,
            ' 135·cos π/8) ≈ (52, 125). With canvasW = 400, Grd maps this to pixel (252, 25).
            Dim radius As Single = CSng(canvasHt * 0.45)
            Dim index As Short = 1
            For angle As Single = 0 To 6.281185 Step 0.7853982
                Dim sinA As Single = CSng(Sin(angle + PI / 8))
                Dim cosA As Single = CSng(Cos(angle + PI / 8))
                Dim ln As New System.Windows.Shapes.Line
                Dim pt As System.Drawing.Point
                Dim tb As ThingToUse
                With ln
                    .Stroke = Brushes.Blue
                    .X1 = Grd(New System.Drawing.Point(0, 0)).X
                    .Y1 = Grd(New System.Drawing.Point(0, 0)).Y
                    .X2 = Grd(New System.Drawing.Point(CInt(radius * sinA), CInt(radius * cosA))).X
                    .Y2 = Grd(New System.Drawing.Point(CInt(radius * sinA), CInt(radius * cosA))).Y
                    Debug.Print("{0} {1}", .X2, .Y2)
                    .StrokeThickness = 2
                    .StrokeDashArray = New DoubleCollection(New Double() {5, 3})
                End With
                canvas1.Children.Add(ln)
                ' Sine and cosine are recomputed without the π/8 offset, so each box sits at 85%
                ' of the radius along the sector's centre line.
                sinA = CSng(Sin(angle))
                cosA = CSng(Cos(angle))
                pt = Grd(New System.Drawing.Point(CInt(radius * 0.85 * sinA), CInt(radius * 0.85 * cosA)))
                tb = New ThingToUse
                With tb
                    .Width = 30
                    .Value = "1.0"
                    .Align = TextAlignment.Center
                    .Name = "txtF" & index.ToString
                End With
                theTextBoxes(index) = tb
                index += 1
                ' Lifts the box 5 pixels and moves it left by half its width of 30, so it sits
                ' roughly centred on the sector point.
                Canvas.SetTop(tb, pt.Y - 5)
                Canvas.SetLeft(tb, pt.X - tb.Width / 2)
                canvas1.Children.Add(tb)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Turns logical coordinates, with the origin at the canvas centre and Y pointing up, into
    ''' canvas pixels. For example, (50, 20) on a 400×300 canvas gives (250, 130). CInt rounds
    ''' fractional centres.
    ''' </summary>
    Private Function Grd(ByVal coord As System.Drawing.Point) As System.Drawing.Point
        Try
            Dim result As System.Drawing.Point
            result = New System.Drawing.Point
            Dim xScale As Single = 1
            ' The negative scale flips Y, because WPF canvas Y grows downward.
            Dim yScale As Single = -1
            result.X = CInt(coord.X * xScale + canvasW / 2)
            result.Y = CInt(coord.Y * yScale + canvasHt / 2)
            Return result
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Places a red NORTH caption at the top middle of canvas1. The 20-pixel left shift roughly
    ''' centres the caption on the vertical axis.
    ''' </summary>
    Private Sub Lbls()
        Try
            Dim lbl As New Label
            lbl.Content = "NORTH"
            lbl.Foreground = Brushes.Red
            lbl.HorizontalAlignment = Windows.HorizontalAlignment.Center
            Canvas.SetTop(lbl, 0)
            Canvas.SetLeft(lbl, canvasW / 2 - 20)
            canvas1.Children.Add(lbl)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the eight multiplier boxes from the "topomult" ini section, using keys "1" to "8" with
    ''' a default of 1.0. It also sets the wind radio buttons.
    ''' </summary>
    Private Sub LoadFactors()
        Try
            Dim windOnlySetting As Short
            For index As Short = 1 To 8
                theTextBoxes(index).value = clspnwmodel.GetPnWOpt("topomult", index.ToString, 1.0!)
            Next
            ' The default windonly value is 2. Only a stored 1 selects all-wind; any other value,
            ' including the default, selects wind-only. radAllWind is always set to the opposite
            ' of radWindOnly.
            windOnlySetting = clspnwmodel.GetPnWOpt("topomult", "windonly", 2)
            If windOnlySetting = 1 Then
                radWindOnly.IsChecked = False
            Else
                radWindOnly.IsChecked = True
            End If
            radAllWind.IsChecked = Not radWindOnly.IsChecked
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Public Sub New(ByRef TheApi As clspnwmodel)

        Try
            ' This WPF compatibility switch can no longer be changed once the framework has sealed
            ' it, so the exception is ignored. That lets further windows still be constructed.
            FrameworkCompatibilityPreferences.KeepTextBoxDisplaySynchronizedWithTextProperty = False
        Catch ex As Exception

        End Try

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        api = TheApi
        ClsModel = New TiploadModel.clsTiploadModel(api)
        ' These flags are written on the model directly, not through the window's property. Going
        ' through the property when the value is True would trigger GetWindowReady before the
        ' caller is ready.
        ClsModel.OpenedFromProfilePoles = False
        RunSilent = False
        ClsModel.TipReportsFromProfile = False

    End Sub

    Private Property SelectedCode As String
        Get
            Return mse
        End Get
        Set(value As String)
            mse = value
        End Set
    End Property

    Public Property RunSilent As Boolean
        Get
            Return _RunSilent
        End Get
        Set(value As Boolean)
            _RunSilent = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the model. The window keeps no copy.
    ''' </summary>
    Public Property TipReportsFromProfile As Boolean
        Get
            Return ClsModel.TipReportsFromProfile
        End Get
        Set(value As Boolean)
            ClsModel.TipReportsFromProfile = value
        End Set
    End Property
    ''' <summary>
    ''' Also backed by the model. Setting True runs the full window setup at once, so profile data
    ''' can be pushed in before the window is shown. Window_Loaded then skips the setup when the
    ''' flag is True.
    ''' </summary>
    Public Property OpenedFromProfilePoles As Boolean
        Get
            Return ClsModel.OpenedFromProfilePoles
        End Get
        Set(value As Boolean)
            ClsModel.OpenedFromProfilePoles = value
            If value Then GetWindowReady()  'Used to make sure it is ready to accept any calls to fill in profile data, etc.
        End Set
    End Property

    Public Property api As clspnwmodel
        Get
            Return _api
        End Get
        Set(value As clspnwmodel)
            _api = value
        End Set
    End Property

    Public Property TipResult As String
        Get
            Return mTipResult
        End Get
        Set(value As String)
            mTipResult = value
        End Set
    End Property


    Public ReadOnly Property SavedStream As System.IO.MemoryStream
        Get
            Return mSavedStream
        End Get
    End Property

    Public ReadOnly Property UserCLickedSaveDatatoProfiler As Boolean
        Get
            Return mUserCLickedSaveDatatoProfiler
        End Get
    End Property

    ''' <summary>
    ''' The model lives in modVariables._clsModel, not in a field of this window. Any code reading
    ''' that variable sees whichever model was assigned last.
    ''' </summary>
    Public Property ClsModel As TiploadModel.clsTiploadModel
        Get
            Return modVariables._clsModel
        End Get
        Set(value As TiploadModel.clsTiploadModel)
            modVariables._clsModel = value
        End Set
    End Property

    Public Property PolarDiag As TipPolarDiagram.clsDrawing
        Get
            Return _PolarDiag
        End Get
        Set(value As TipPolarDiagram.clsDrawing)
            _PolarDiag = value
        End Set
    End Property

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If Not OpenedFromProfilePoles Then
                GetWindowReady()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form first, then draws the cleared results diagram (the same call ClearResults
    ''' makes), loads the recent-files menu, and only then subscribes to the model's
    ''' NewPoleTypeToAdd event.
    ''' </summary>
    Public Sub GetWindowReady()
        Try
            SetUpForm()
            DrawResultsPolarDiagram(True)
            SetUpMRUList()
            AddHandler ClsModel.NewPoleTypeToAdd, AddressOf AddNewPoleTypeToCombo
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Row filter for a collection view. With ShowOrNot set, every row passes; otherwise only rows
    ''' whose "include" column is True pass. If reading the row throws, for example when the value
    ''' cannot be read as a Boolean, Accepted is left as it was.
    ''' </summary>
    Private Sub cvsFilter(ByVal sender As Object, e As System.Windows.Data.FilterEventArgs)
        Try
            Dim drv As DataRow = e.Item
            If ShowOrNot Then
                e.Accepted = True
            Else
                If drv("include") Then
                    e.Accepted = True
                Else
                    e.Accepted = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub 'cvsFilter

    ''' <summary>
    ''' Called when the model raises NewPoleTypeToAdd. It appends the model's NewPoleType to the
    ''' combo without reloading the whole list.
    ''' </summary>
    Private Sub AddNewPoleTypeToCombo()
        Try
            cmbPoleType.Items.Add(ClsModel.NewPoleType)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SetUpMRUList()
        Try
            ' options.ini is expected in the same folder as the path stored under
            ' "polesnwiresinipath".
            MRUfile = Path.GetDirectoryName(clspnwmodel.CommonInfo("polesnwiresinipath")) & "\options.ini"
            MRUlist = New MRU_WPF.MRU_WPF("Tipload Module", 10, mnuFile)
            MRUlist.LoadfromSavedList(MRUfile)
            AddHandler MRUlist.MenuClicked, AddressOf MenuClicked
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each recent-file entry holds text separated by "|", and the second part is opened as the
    ''' file path. An entry without "|" makes astring(1) throw, and the exception is reported in the
    ''' message box.
    ''' </summary>
    Private Sub MenuClicked()
        Try
            Dim ss As String = MRUlist.ClickedItem
            Dim astring() As String
            astring = Split(ss, "|", , CompareMethod.Text)
            OpenAFileIfNotTrialmode(astring(1), False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' The order of steps matters. The conductor grid must be bound before Clear resets its
    ''' RowFilter. Clear must run before LoadDefaults, because Clear empties the length, height and
    ''' sunk boxes that LoadDefaults fills. PassPoleInfoToModel then sends the defaulted values on.
    ''' </summary>
    Private Sub SetUpForm()
        Try
            Handlers_Create()
            ' The working set name from ini is reused as the filter for the pole-type list, the
            ' plant tabs and the stays tab.
            WorkingSetFilter = PutConductorsintoAutocompletesource()
            ConnectGridToDatasource()
            SetSourceForTensionTypeCombo()
            Clear()
            api.NumStays = 0
            api.Stay1_attht = 0.0!
            api.Stay2_attht = 0.0!
            SetUpGeneralTab()
            SetUpLoadsGrid()
            LoadPoleTypeCombo(WorkingSetFilter)
            SetUpPlantTabs(WorkingSetFilter)
            SetUpStaysTab(WorkingSetFilter)
            SetUpFoundationTab()
            LoadDefaults()
            PassPoleInfoToModel()
            If OpenedFromProfilePoles Then
                mnuSave2Profile.Visibility = Windows.Visibility.Visible
            Else
                mnuSave2Profile.Visibility = Windows.Visibility.Hidden
            End If
            SetBackColour()
            ' Only when StandardToUse is 4 is the kN tension column kept. Otherwise grid column 13
            ' and the table's "tensionkN" column are both removed. The Contains check means this
            ' removal happens only once for a given table.
            If clsPnwModel.StandardToUse = 4 Then
                tensionkn.Visibility = Windows.Visibility.Visible
            Else
                If ClsModel.dt_Tip.Columns.Contains("tensionkN") Then
                    Dim column As DataGridColumn
                    column = gridCCTs.Columns(13)
                    gridCCTs.Columns.Remove(column)
                    ClsModel.dt_Tip.Columns.Remove("tensionkN")
                    tensionkn.Visibility = Windows.Visibility.Collapsed
                End If
            End If
            lblVersion.Content = "Build " & MyBuild
            SetupTopoGUI()
            ' These handlers are attached last, so checkbox changes made earlier during setup do
            ' not rebuild the plant tabs.
            AddHandler chkFilterPlant.Checked, AddressOf PlantDropdownFilter
            AddHandler chkFilterPlant.Unchecked, AddressOf PlantDropdownFilter
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the plant tabs with the same working set filter each time the plant filter checkbox
    ''' is ticked or cleared.
    ''' </summary>
    Private Sub PlantDropdownFilter(sender As Object, e As RoutedEventArgs)
        SetUpPlantTabs(WorkingSetFilter)
    End Sub
    ''' <summary>
    ''' Reads an ARGB colour string from ini section "windows", key "wpftipload". The default
    ''' #22C2B8E6 is mostly transparent, with alpha 0x22. A stored fully transparent value is
    ''' replaced by the default. A string BrushConverter cannot parse throws, and the background
    ''' stays unchanged.
    ''' </summary>
    Private Sub SetBackColour()
        Try
            Dim o As String
            Dim sDefault As String
            sDefault = "#22C2B8E6"
            o = iniOptions.ReadString("windows", "wpftipload", sDefault)
            If o = "#00000000" Then o = sDefault 'for some reason some machines write this instead of transparent
            Dim mySolidColorBrush As SolidColorBrush
            mySolidColorBrush = New BrushConverter().ConvertFrom(o)
            stkBack.Background = mySolidColorBrush
            gridCCTs.Background = stkBack.Background
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Derives the default pole geometry from ini options. With the defaults, length 11, sinka .1
    ''' and sinkb .6, sunk = 0.1 × 11 + 0.6 = 1.7 and height = 11 − 1.7 = 9.3. The average diameter
    ''' comes from the api for that length.
    ''' </summary>
    Private Sub LoadDefaults()
        Try
            Dim Maxlen As Single
            Maxlen = clspnwmodel.GetPnWOpt("poles", "defaultpolelen", "11")
            txtLen.Text = Maxlen.ToString
            txtSunk.Text = clspnwmodel.GetPnWOpt("poles", "sinka", ".1") * Maxlen + clspnwmodel.GetPnWOpt("poles", "sinkb", ".6") 'contract sunk
            txtHt.Text = (Maxlen - CSng(txtSunk.Text)).ToString
            txtAveDiam.Text = api.CalcAveDiam(Maxlen, "").ToString
            cmbPoleType.Text = "User Defined"

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Adds every conductor code from CondDB_orig, upper-cased, to the source of the code column's
    ''' autocomplete. It returns the "defworkingset" option, which is an empty string when that
    ''' option is absent.
    ''' </summary>
    Private Function PutConductorsintoAutocompletesource() As String
        Try
            Dim wset As String
            wset = clspnwmodel.GetPnWOpt("misc", "defworkingset", "")
            ' The rows are typed as Object, so row.Code is resolved by late binding at run time.
            For Each row As Object In clspnwmodel.CondDB_orig
                CondSource.Add(row.Code.ToUpper)
            Next
            code.ItemsSource = CondSource
            Return wset 'backwards compatibility if not existing--later change to all
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' The circuit grid is bound through dvCCTsGrid, a DataView over the model's dt_Tip table. Rows
    ''' the user adds, edits or deletes go straight into the model's table.
    ''' </summary>
    Private Sub ConnectGridToDatasource()
        Try
            GridCCTs.CanUserAddRows = True
            With dvCCTsGrid
                .AllowNew = True
                .AllowEdit = True
                .AllowDelete = True
            End With

            dvCCTsGrid.Table = ClsModel.dt_Tip
            GridCCTs.DataContext = dvCCTsGrid
            ' Clipboard copies include the column headers, so pasted data keeps its labels.
            GridCCTs.ClipboardCopyMode = DataGridClipboardCopyMode.IncludeHeader
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub SetSourceForTensionTypeCombo()
        Try
            Dim arr As New List(Of String)
            Dim c As New clsGlobalProperties
            For Each item As String In c.Tensiontypes
                arr.Add(item)
            Next
            tenstype.ItemsSource = arr
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the results, checkboxes, combos, text boxes and the model itself. bJustClearing is
    ''' True only while this runs, so other code can tell these changes come from clearing.
    ''' </summary>
    Public Sub Clear()
        Try
            bJustClearing = True
            ClearResults()
            chkStay1.IsChecked = False
            chkStay2.IsChecked = False
            chkPlant1.IsChecked = False
            chkPlant2.IsChecked = False
            PoleLengthsLock(True)
            ClsModel.ClearModel()
            ' Removes any row filter so that all rows of the cleared table show.
            dvCCTsGrid.RowFilter = ""
            cmbPoleClass.Text = ""
            cmbPoleType.Text = ""
            txtID.Text = ""
            txtFileName.Text = ""
            lsd = System.ComponentModel.ListSortDirection.Ascending

            For Each tb As WPFCustom.MyTextbox In {txtAttHtStay1, txtAttHtStay2, txtDirStay1, txtDirStay2, txtAngleStay1, txtAngleStay2, txtAttHtPlant1, txtAttHtPlant2, txtDirPlant1, txtDirPlant2, txtFixedLoad, txtFooting, txtFootingFactor, txtHt, txtLen, txtSunk}
                tb.Text = ""
            Next
            bJustClearing = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub ClearResults()
        Try
            txtResults.Text = ""
            DrawResultsPolarDiagram(True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters. The table must have its columns and rows before it is bound, and the grid
    ''' must have generated its columns before FormatLoadGrid indexes them.
    ''' </summary>
    Private Sub SetUpLoadsGrid()
        Try
            CreateLoadTable()
            PutLoadsIntoGrid()
            FormatLoadGrid()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub CreateLoadTable()
        'This builds the datatable that will be bound to the load grid on the general tab
        Try
            ' Columns are added only on the first call, so running setup again does not add
            ' duplicate columns. Their order, include, loadcase, srf and loadininini, fixes the
            ' grid column indexes that FormatLoadGrid uses.
            If dt_LoadGrid.Columns.Count = 0 Then


                Dim dcInclude As New DataColumn
                dcInclude.Caption = "Include"
                dcInclude.DataType = GetType(Boolean)
                dcInclude.ColumnName = "include"
                dt_LoadGrid.Columns.Add(dcInclude)

                Dim dc_loadname As New DataColumn
                dc_loadname.Caption = "Load"
                dc_loadname.ColumnName = "loadcase"
                dc_loadname.DataType = GetType(String)
                dt_LoadGrid.Columns.Add((dc_loadname))

                Dim dcSRF As New DataColumn
                dcSRF.Caption = "Strength Reduction Factor"
                dcSRF.DataType = GetType(Single)
                dcSRF.ColumnName = "srf"
                dt_LoadGrid.Columns.Add(dcSRF)


                Dim dcIniname As New DataColumn
                dcIniname.Caption = "LoadingInIni"
                dcIniname.DataType = GetType(String)
                dcIniname.ColumnName = "loadininini"
                dt_LoadGrid.Columns.Add(dcIniname)


            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Checks ini sections loading1 to loading7. Each section with a non-empty name becomes one
    ''' row: selected (default False), the name, srf (default 1.0), and the section name itself. The
    ''' section name is kept so each row can be matched back to its ini section.
    ''' </summary>
    Private Sub PutLoadsIntoGrid()
        'Fills in the data grid based on what is in the ini file

        Dim ss() As String = {"loading1", "loading2", "loading3", "loading4", "loading5", "loading6", "loading7"}
        Dim sz As String

        Try
            For Each s As String In ss
                sz = clspnwmodel.GetPnWOpt(s, "name", "")
                If sz.Length > 0 Then  'load exists
                    dt_LoadGrid.Rows.Add(CBool(clspnwmodel.GetPnWOpt(s, "selected", False)), sz, clspnwmodel.GetPnWOpt(s, "srf", 1.0!), s)
                Else
                    'items that are going to combine get processed in the other module,
                    'but if they aren't in the combine list and aren't in the Datagridview, then
                    'They won't be bound to the model
                End If
            Next
            gridLoads.ItemsSource = dt_LoadGrid.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Column indexes follow the DataTable's column order: 0 include, 1 loadcase, 2 srf, 3
    ''' loadininini.
    ''' </summary>
    Private Sub FormatLoadGrid()
        ' Sets up column names, formats, etc. to put load data into the grid

        Try
            'include is the first column

            Dim column As DataGridColumn = gridLoads.Columns(0)
            column.Header = "Select"
            column = gridLoads.Columns(1)
            column.Header = "Load"
            column.MaxWidth = 200
            column = gridLoads.Columns(2)
            column.Header = "Strength Reduction Factor"

            column = gridLoads.Columns(3)
            column.Visibility = Windows.Visibility.Hidden  'this should have the name in the ini, hidden from user

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' "User defined" is always the first entry. It is followed by the model's pole types for the
    ''' given working set filter, in the order the model returns them.
    ''' </summary>
    Private Sub LoadPoleTypeCombo(ByVal SetFilter As String)
        Dim p As List(Of String)
        Try
            cmbPoleType.Items.Add("User defined")
            p = New List(Of String)
            p = ClsModel.GetListOfPoleTypes(SetFilter)
            For Each s As String In p
                cmbPoleType.Items.Add(s)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
End Class
