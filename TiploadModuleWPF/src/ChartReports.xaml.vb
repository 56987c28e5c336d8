' Plots tipload results for each wind loading in a LiveCharts line chart. It shows the unstayed
' load magnitude, the stayed load magnitude when a stay is included, and the unstayed load
' direction on a second Y axis. On load, SetUpChart builds the series, SetUpData precomputes one
' table per loading into dictTables, and DisplayGraph fills the series from the table named in the
' combo box. SetUpChart must run before any filling, because SetUp_Y_Axis and ClearCollections
' reach series by position. Option Compare Text makes the loading-name match in SetUpData ignore
' case.
Option Compare Text

Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Media
Imports LiveCharts
Imports LiveCharts.Defaults
Imports LiveCharts.Wpf
Imports PnWModel
Imports TiploadModel

Public Class ChartReports

    ''' <summary>
    ''' Model object from the constructor; GetAdirection uses its ReturnResultAngle to turn x/y load
    ''' components into an angle.
    ''' </summary>
    Private TheApi As clspnwmodel

#Region "Constructor"
    Public Sub New(ByRef _api As clspnwmodel)

        ' This call is required by the designer.
        InitializeComponent()

        TheApi = _api

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' DataContext is set to this window in SetUpChart, so chart bindings resolve against these
    ''' four properties.
    ''' </summary>
    Public Property MySeriesCollection As SeriesCollection
    Public Property MyLabels As New List(Of String)
    Public Property MyFormatter As Func(Of Double, String)
    Public Property Formatter2 As Func(Of Double, String)

#End Region

#Region "Setup Chart"
    ''' <summary>
    ''' Series order is fixed: index 0 is unstayed tipload, then stayed tipload only when
    ''' IncludedStays is true, and the direction series is always last (index 1 or 2).
    ''' </summary>
    Private Sub SetUpChart()

        Try
            MySeriesCollection = New SeriesCollection()

            Dim lCase As LineSeries

            lCase = New LineSeries
            With lCase
                .StrokeThickness = 2
                .Stroke = Brushes.BlueViolet
                .PointForeground = .Stroke
                .Fill = Brushes.Transparent
                .Title = "Unstayed Tipload"
                .Values = New ChartValues(Of Single)
                ' Both magnitude series share Y axis 0, and the direction series uses axis 1, so
                ' degrees never share the force scale.
                .ScalesYAt = "0"
            End With
            MySeriesCollection.Add(lCase)

            ' 1st Series if includedly stayed
            If IncludedStays() Then
                lCase = New LineSeries
                With lCase
                    .PointGeometry = DefaultGeometries.Diamond
                    .Stroke = Brushes.DarkRed
                    .PointForeground = .Stroke
                    .Fill = Brushes.Transparent
                    .Title = "Stayed Tipload"
                    .Values = New ChartValues(Of Single)
                    .ScalesYAt = "0"
                End With
                MySeriesCollection.Add(lCase)
            End If

            lCase = New LineSeries
            With lCase
                .StrokeThickness = 2
                .Stroke = Brushes.Orange
                .PointForeground = .Stroke
                .Fill = Brushes.Transparent
                .Title = "Unstayed Tipload Direction"
                .Values = New ChartValues(Of Single)
                .ScalesYAt = "1"
            End With
            MySeriesCollection.Add(lCase)

            ' "N" formats axis values with group separators and the culture's default decimals,
            ' and Formatter2 appends a degree sign for the direction axis.
            MyFormatter = Function(value) value.ToString("N")
            Formatter2 = Function(value) value.ToString + "°"

            DataContext = Me

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub


#End Region

#Region "Setup Series"

    ''' <summary>
    ''' True when either stay has Include set; "Or" evaluates both operands. Any exception is shown
    ''' and treated as no stays.
    ''' </summary>
    Private Function IncludedStays() As Boolean
        Try
            If _clsModel.oStay1.Include Or _clsModel.oStay2.Include Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Column 0 holds the wind direction in degrees, so each row yields one X label such as "0",
    ''' "10" or "20".
    ''' </summary>
    Private Sub SetUp_X_axis(SrcTable As DataTable)
        '
        ' setups the x-axis labels
        '

        ' get the row count
        For cRow As Int16 = 0 To SrcTable.Rows.Count - 1
            MyLabels.Add(SrcTable.Rows(cRow)(0).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Clears the old values and resets the direction axis range before adding one point per row to
    ''' each series.
    ''' </summary>
    Private Sub SetUp_Y_Axis(SrcTable As DataTable)

        '
        ' sets up the y-axis data values
        '

        Try
            ClearCollections()
            SetupTipDirRange(SrcTable)


            For cRow As Int16 = 0 To SrcTable.Rows.Count - 1

                ' Column 1 always feeds series 0. With stays, column 2 goes to series 1 and column
                ' 3 to series 2. Without stays, the stayed column is skipped and column 3 goes to
                ' series 1.
                MySeriesCollection.Item(0).Values.Add(SrcTable.Rows(cRow).Item(1))
                If IncludedStays() Then
                    MySeriesCollection.Item(1).Values.Add(SrcTable.Rows(cRow).Item(2))
                    MySeriesCollection.Item(2).Values.Add(SrcTable.Rows(cRow).Item(3))
                Else
                    MySeriesCollection.Item(1).Values.Add(SrcTable.Rows(cRow).Item(3))
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

    ''' <summary>
    ''' Sizes the direction axis to a 360-degree window centred on the data. Padding is 180 minus
    ''' half the spread. For example, a min of 170 and max of 230 gives a spread of 60, padding 150,
    ''' and axis 20..380; the limits clamp to 0 and 720.
    ''' </summary>
    Private Sub SetupTipDirRange(SrcTab As DataTable)

        Dim MaxRange As Object
        Dim MinRange As Object

        Try
            MaxRange = (From Row As DataRow In SrcTab.AsEnumerable() Select Row(3)).Max()


            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'THE FORCE AXIS IS USED TO SHOW THE RANGE VALUE
            'THE DIRECTION AXIS IN LEFT SCALED AT "1" IS USED TO SHOW
            'ANGLES (0-360) SO AS TO AVOID CONFUSING ON GRAPH READING
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            MinRange = (From Row As DataRow In SrcTab.AsEnumerable() Select Row(3)).Min()
            ' Assigning a Double to Int16 rounds, so odd spreads lose the half degree.
            Dim DirRange As Int16 = Math.Abs(MaxRange - MinRange)

            Dim Diff1 As Int16 = Math.Min(720, MaxRange + (180 - (DirRange / 2)))
            Dim Diff2 As Int16 = Math.Max(0, MinRange - (180 - (DirRange / 2)))

            AxisTipDir.MaxValue = Diff1
            AxisTipDir.MinValue = Diff2

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A third series exists only when stays are included, so it is cleared conditionally.
    ''' </summary>
    Private Sub ClearCollections()

        Try
            MySeriesCollection.Item(0).Values.Clear()
            MySeriesCollection.Item(1).Values.Clear()
            If MySeriesCollection.Count > 2 Then MySeriesCollection.Item(2).Values.Clear()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' All four columns are Single: direction, unstayed magnitude, stayed magnitude and unstayed
    ''' direction angle, in the column order SetUp_Y_Axis reads.
    ''' </summary>
    Private Sub SetupTable(aTbl As DataTable)

        '
        ' setups up data table for x-y axis data
        '

        aTbl.Columns.Add(New DataColumn("xaxis", GetType(Single)))

        aTbl.Columns.Add(New DataColumn("unstayed_tipload", GetType(Single)))
        aTbl.Columns.Add(New DataColumn("stayed_tipload", GetType(Single)))
        aTbl.Columns.Add(New DataColumn("unstayed_tipload_direction", GetType(Single)))

        FlipFlag = False
        FlipFlag2 = False

    End Sub

    ''' <summary>
    ''' Angular step between rows, read from the "tiploads"/"step" option with 10 as the default.
    ''' </summary>
    Private TipStep As Int16 = clspnwmodel.GetPnWOpt("tiploads", "step", 10)

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        SetUpChart()

        SetUpData()

        cmbCases.SelectedIndex = 0
        ' Only wind loadings have tables, so a non-wind first item leaves the series empty.
        If clsMisc.NotaWindLoad(cmbCases.Text) Then
            Exit Sub
        End If
        DisplayGraph()

    End Sub

    ''' <summary>
    ''' Builds a table for each combo item by walking loading option slots 1 to 7 in order.
    ''' </summary>
    Private Sub SetUpData()
        '
        ' loads the data tables that are different
        ' for each wind loading.
        '

        Dim LCase As DataTable
        Dim LCaseName As String

        Try

            Dim I As Int16 = 1

            For cLoad As Int16 = 1 To 7

                ' get the loading name
                If Not I > cmbCases.Items.Count Then

                    LCaseName = clspnwmodel.GetPnWOpt("loading" & cLoad.ToString, "name")
                    If LCaseName = cmbCases.Items.Item(I - 1) Then

                        LCase = New DataTable

                        SetupTable(LCase)

                        ' With a step of 10 this gives 36 rows, 0 to 350. Each magnitude is
                        ' sqrt(x² + y²) rounded to 2 decimals, so x=3, y=4 gives 5.
                        For cDir As Int16 = 0 To 359 Step TipStep

                            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                            'THE FORCE AXIS IS USED TO SHOW THE RANGE VALUE
                            'THE DIRECTION AXIS IS USED TO SHOW ANGLES (0-360) SO AS TO AVOID
                            'CONFUSING ON GRAPH READING
                            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                            LCase.Rows.Add({cDir, Math.Round(Math.Sqrt(ASource(I, cDir).xMWL_unstayed ^ 2 + ASource(I, cDir).yMWL_unstayed ^ 2), 2), Math.Round(Math.Sqrt(ASource(I, cDir).xMWL ^ 2 + ASource(I, cDir).yMWL ^ 2), 2), GetAdirection(I, cDir)})
                        Next

                        dictTables.Add(LCaseName, LCase)

                        I += 1

                    End If

                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Loads indexed by combo position (from 1) and by direction in degrees, so the second
    ''' dimension must reach the largest direction produced by the step.
    ''' </summary>
    Property ASource As Structures1.loadsByWindAngle(,)
    Dim dt As DataTable
    ''' <summary>
    ''' One table per loading, keyed by its option name; DisplayGraph looks it up by combo text.
    ''' </summary>
    Dim dictTables As New Dictionary(Of String, DataTable)

    Dim FlipFlag As Boolean = False
    Dim FlipFlag2 As Boolean = False
    ''' <summary>
    ''' Result angle of the unstayed x/y components at the given position and direction. After an
    ''' error the function returns 0.
    ''' </summary>
    Private Function GetAdirection(_cnt As Int16, _i1 As Int16) As Single

        Dim tmp As Single

        Try

            Dim aret As Single = TheApi.ReturnResultAngle(ASource(_cnt, _i1).xMWL_unstayed, ASource(_cnt, _i1).yMWL_unstayed)

            tmp = aret

            Return tmp

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' For a non-wind item, a message is shown and the plotted values are cleared instead of
    ''' drawing.
    ''' </summary>
    Private Sub CmbCases_DropDownClosed(sender As Object, e As EventArgs)

        If clsMisc.NotaWindLoad(cmbCases.Text) Then

            ' the selected item is not a wind load
            MsgBox("No wind load cases cannot be displayed", MsgBoxStyle.Information, "Loads")

            ClearCollections()
            Exit Sub
        End If

        DisplayGraph()
    End Sub

    Private Sub DisplayGraph()

        Dim SrcTable As DataTable

        Try
            ' A name with no table throws here, and the message box reports it.
            SrcTable = dictTables(cmbCases.Text)

            SetUp_X_axis(SrcTable)

            SetUp_Y_Axis(SrcTable)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Renders the chart to a bitmap and saves it as a PNG with a random name in the temp folder.
    ''' </summary>
    Private Sub BtnSaveImage_Click(sender As Object, e As RoutedEventArgs)

        Dim tmpImagePath As String

        Try
            Using LImage As System.Drawing.Bitmap = clsScreenUtilities.ControlToImage(Mychart, 200, 200)

            tmpImagePath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName() + ".png")
            LImage.Save(tmpImagePath, System.Drawing.Imaging.ImageFormat.Png)
            ' Opens the PNG with the shell's default handler. The bitmap is disposed after this,
            ' but the file stays in the temp folder.
            System.Diagnostics.Process.Start(tmpImagePath)
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetCallingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
