' Draws onto a WPF Canvas that it clears and gives a white background when it is constructed. Each
' Draw method builds one shape or label and adds it as a child of the canvas. Lines are placed by
' their own end coordinates. Ellipses, rectangles and labels are placed through a top-left Margin
' offset instead of the Canvas.Left and Canvas.Top properties. Errors are shown in a message box
' and are not passed on to the caller. The Alignment values 1 to 3 are the same numbers that
' DrawText's Aligned parameter checks.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Public Class clsDrawing
    Private mCanvas As Canvas
    Public Enum Alignment
        Left = 1
        Centred = 2
        Right = 3
    End Enum
    Public Sub New(ByRef _Canvas As Canvas)
        mCanvas = _Canvas
        ' Clearing here means every new clsDrawing starts with a blank canvas and drops anything
        ' drawn before.
        mCanvas.Children.Clear()
        mCanvas.Background = Brushes.White
    End Sub
    Public Sub DrawLine(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, _
                        _Colour As SolidColorBrush, _Thickness As Double, Optional ByVal DashType As DoubleCollection = Nothing)
        Try
            Dim myLine As New Line
            myLine.Stroke = _Colour
            myLine.X1 = X1
            myLine.X2 = X2
            myLine.Y1 = Y1
            myLine.Y2 = Y2
            myLine.HorizontalAlignment = HorizontalAlignment.Left
            myLine.VerticalAlignment = VerticalAlignment.Top
            myLine.StrokeThickness = _Thickness
            ' When DashType is Nothing, the line is drawn solid.
            myLine.StrokeDashArray = DashType
            mCanvas.Children.Add(myLine)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' X and Y are the full width and height, not radii. For example, a centre of (50,40) with X=20
    ''' and Y=10 gives a margin of (40,35).
    ''' </summary>
    Public Sub DrawEllipse(CentreX As Double, CentreY As Double, X As Double, Y As Double, _
                           _Colour As SolidColorBrush, Optional ByVal bSolid As Boolean = True)
        Try
            Dim myEllipse As New Ellipse
            myEllipse.Stroke = _Colour
            myEllipse.StrokeThickness = 2
            ' When bSolid is False, only the outline is drawn.
            If bSolid Then myEllipse.Fill = _Colour
            myEllipse.HorizontalAlignment = HorizontalAlignment.Left
            myEllipse.VerticalAlignment = VerticalAlignment.Top
            myEllipse.Width = X
            myEllipse.Height = Y
            myEllipse.Margin = New Thickness(CentreX - X / 2, CentreY - Y / 2, 0, 0)
            mCanvas.Children.Add(myEllipse)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Public Sub DrawRectangle(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, _
                           _Colour As SolidColorBrush, _Thickness As Double)
        Try
            Dim rect As New Rectangle
            rect.Stroke = _Colour
            rect.StrokeThickness = _Thickness
            rect.Fill = Nothing
            rect.HorizontalAlignment = HorizontalAlignment.Left
            rect.VerticalAlignment = VerticalAlignment.Top
            ' (X1,Y1) is always used as the top-left corner. The size comes from the absolute
            ' differences, so passing X2 smaller than X1 still draws the shape to the right of X1.
            rect.Margin = New Thickness(X1, Y1, 0, 0)
            rect.Height = Math.Abs(Y2 - Y1)
            rect.Width = Math.Abs(X2 - X1)
            mCanvas.Children.Add(rect)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Public Sub DrawText(ByVal sString As String, ByVal X As Double, ByVal Y As Double, ByVal font_size As Double, ByVal Aligned As Short)
        Try
            Dim myLabel As New Label
            myLabel.Content = sString
            myLabel.FontSize = font_size
            mCanvas.Children.Add(myLabel)
            ' The label is measured with no size limit so that DesiredSize is available before
            ' layout. The alignment offsets below depend on it.
            myLabel.Measure(New Size(Double.MaxValue, Double.MaxValue))
            ' Any value other than 1 to 3 leaves X unchanged, which gives the same result as left
            ' alignment.
            Select Case Aligned
                Case 1 'left
                    X = X
                Case 2 'centred
                    X = X - myLabel.DesiredSize.Width / 2
                Case 3 'right
                    X = X - myLabel.DesiredSize.Width
            End Select
            ' Y is taken as the label's vertical centre. For example, with Aligned=2, X=100 and a
            ' label 40 wide, the label's left edge is placed at 80.
            Y = Y - myLabel.DesiredSize.Height / 2
            myLabel.Margin = New Thickness(X, Y, 0, 0)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
