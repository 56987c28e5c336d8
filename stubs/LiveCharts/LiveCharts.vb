' Stand-in for LiveCharts 0.9 (LiveCharts, LiveCharts.Wpf): the chart keeps its series and axes and draws nothing.
Namespace LiveCharts
    Public Enum LegendLocation
        None
        Top
        Bottom
        Left
        Right
    End Enum
    Public Class ChartValues(Of T)
        Inherits System.Collections.ObjectModel.ObservableCollection(Of T)
    End Class
    Public Class SeriesCollection
        Inherits System.Collections.ObjectModel.ObservableCollection(Of Wpf.Series)
    End Class
End Namespace
Namespace LiveCharts.Wpf
    Public Class DefaultGeometries
        Public Shared ReadOnly Diamond As Geometry = Geometry.Parse("M 1,0 L 2,1 1,2 0,1 z")
    End Class
    Public Class Series
        Inherits FrameworkElement
        Public Property Title As String
        Public Property Values As IList
        Public Property Stroke As Brush
        Public Property Fill As Brush
        Public Property StrokeThickness As Double
        Public Property PointForeground As Brush
        Public Property PointGeometry As Geometry
        Public Property ScalesYAt As Integer
    End Class
    Public Class LineSeries
        Inherits Series
    End Class
    Public Class Axis
        Inherits FrameworkElement
        Public Shared ReadOnly LabelsProperty As DependencyProperty = DependencyProperty.Register("Labels", GetType(IList(Of String)), GetType(Axis))
        Public Shared ReadOnly LabelFormatterProperty As DependencyProperty = DependencyProperty.Register("LabelFormatter", GetType(Func(Of Double, String)), GetType(Axis))
        Public Property Labels As IList(Of String)
            Get
                Return GetValue(LabelsProperty)
            End Get
            Set(value As IList(Of String))
                SetValue(LabelsProperty, value)
            End Set
        End Property
        Public Property LabelFormatter As Func(Of Double, String)
            Get
                Return GetValue(LabelFormatterProperty)
            End Get
            Set(value As Func(Of Double, String))
                SetValue(LabelFormatterProperty, value)
            End Set
        End Property
        Public Property Title As String
        Public Property Foreground As Brush
        Public Property MinValue As Double = Double.NaN
        Public Property MaxValue As Double = Double.NaN
    End Class
    Public Class AxesCollection
        Inherits System.Collections.ObjectModel.ObservableCollection(Of Axis)
    End Class
    ''' <summary>
    ''' Unlike the LiveCharts chart, which plots its series against its axes and draws a legend,
    ''' this stub is a bare Canvas: it keeps the series, axes and legend location it is given but
    ''' never draws them.
    ''' </summary>
    Public Class CartesianChart
        Inherits Canvas
        Public Shared ReadOnly SeriesProperty As DependencyProperty = DependencyProperty.Register("Series", GetType(LiveCharts.SeriesCollection), GetType(CartesianChart))
        Public Property Series As LiveCharts.SeriesCollection
            Get
                Return GetValue(SeriesProperty)
            End Get
            Set(value As LiveCharts.SeriesCollection)
                SetValue(SeriesProperty, value)
            End Set
        End Property
        Public Property LegendLocation As LiveCharts.LegendLocation
        Public ReadOnly Property AxisX As New AxesCollection
        Public ReadOnly Property AxisY As New AxesCollection
    End Class
End Namespace
