' A WPF dialog for editing the eight sector factors and the wind-only option that TopographicMult
' reads. On load it records the canvas size, then draws a border, eight dashed sector boundaries
' with one text box per sector, and a NORTH label, and finally fills the boxes from the stored
' options. Grd turns centred, y-up coordinates into canvas pixels for all of this drawing. Saving
' writes boxes 1 to 8 and the windonly flag, sets ValuesSaved and closes; Cancel closes without
' writing anything.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Markup
Imports System.Windows.Shapes

Public Class topomult
    ''' <summary>
    ''' Set in Window_Loaded before any drawing; Grd and the radius use them, so until then
    ''' everything would collapse onto the origin.
    ''' </summary>
    Private canvasHt, canvasW As Int16
    ''' <summary>
    ''' Slots 1 to 8 hold the sector boxes and slot 0 stays unused, so a box index equals the sector
    ''' number in TopographicMult.
    ''' </summary>
    Dim theTextBoxes(8) As TextBox
    ''' <summary>
    ''' Lets the caller tell a save from a Cancel or a plain close, because it turns True only after
    ''' every option has been written.
    ''' </summary>
    Public ValuesSaved As Boolean = False
    ''' <summary>
    ''' Mirrors the radio buttons and is stored as 2 when True and 1 when False.
    ''' </summary>
    Dim WindOnly As Boolean = False
    Public Sub New(ByRef TheApi As PnWModel.clspnwmodel)
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' LoadFactors must run after CardinalLines, because it writes into the text boxes that
    ''' CardinalLines creates.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        canvasHt = canvas1.Height
        canvasW = canvas1.Width
        CanvasBorder()
        CardinalLines()
        Lbls()
        LoadFactors()
    End Sub
    Private Sub CanvasBorder()
        Try
            Dim NewLine As System.Windows.Shapes.Rectangle = New System.Windows.Shapes.Rectangle
            With NewLine
                .Stroke = System.Windows.Media.Brushes.Green
                .HorizontalAlignment = HorizontalAlignment.Left
                .VerticalAlignment = VerticalAlignment.Top
                .Height = canvasHt
                .Width = canvasW
            End With
            canvas1.Children.Add(NewLine)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub CardinalLines()
        Try
            Dim radiusOfLine As Single = canvasHt * 0.45
            Dim indexOfFactor As Int16 = 1
            Const Angle45Degrees As Single = Math.PI / 4
            ' Steps i through 0, π/4 … 7π/4, giving eight passes; the bound sits just under 2π so
            ' that a ninth pass at 2π is excluded.
            For i As Single = 0 To (6.281185#) Step Angle45Degrees
                ' Sine gives x and cosine gives y, so angles run clockwise from north like compass
                ' bearings; the added π/8 (22.5°) puts each line on a boundary halfway between two
                ' sectors.
                Dim xco As Single = Math.Sin(i + 0.39269908169872414)
                Dim yco As Single = Math.Cos(i + 0.39269908169872414)
                Dim NewLine As Line = New Line
                With NewLine
                    .Stroke = Brushes.Blue
                    .X1 = Grd(New System.Drawing.Point(0, 0)).X
                    .Y1 = Grd(New System.Drawing.Point(0, 0)).Y
                    .X2 = Grd(New System.Drawing.Point(radiusOfLine * xco, radiusOfLine * yco)).X
                    .Y2 = Grd(New System.Drawing.Point(radiusOfLine * xco, radiusOfLine * yco)).Y

                    Debug.Print("{0} {1}", .X2, .Y2)
                    .StrokeThickness = 2
                    .StrokeDashArray = New DoubleCollection(New Double() {5, 3})
                End With
                canvas1.Children.Add(NewLine)
                ' The label uses the unshifted angle, so box n sits at bearing (n−1)×45°, the
                ' centre of sector n: box 1 is north and box 3 is east.
                xco = Math.Sin(i)
                yco = Math.Cos(i)
                ' Boxes sit at 85% of the line length, inside the dashed boundaries.
                Dim LabelLocation As System.Drawing.Point = Grd(New System.Drawing.Point(radiusOfLine * 0.85 * xco, radiusOfLine * 0.85 * yco))
                Dim NewText As TextBox = New TextBox
                With NewText
                    .Width = 30
                    .Text = "1.0"
                    .TextAlignment = TextAlignment.Center
                    .Name = "txtF" & indexOfFactor.ToString
                End With
                theTextBoxes(indexOfFactor) = NewText
                indexOfFactor = indexOfFactor + 1
                Canvas.SetTop(NewText, LabelLocation.Y)
                ' Subtracting half of the 30-pixel width centres the box horizontally on its
                ' point.
                Canvas.SetLeft(NewText, LabelLocation.X - (NewText.Width / 2))
                canvas1.Children.Add(NewText)
            Next i

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the origin to the canvas centre and flips y so that positive is up. For example, on a
    ''' 200×200 canvas, (0, 90) becomes (100, 10). Zoom is 1, so x is not scaled, and Point holds
    ''' integers, so coordinates are rounded.
    ''' </summary>
    Private Function Grd(ByVal coord As System.Drawing.Point) As System.Drawing.Point
        Try
            Dim gridPoint As New System.Drawing.Point
            Dim Zoom As Single = 1
            Dim negval As Single = -1
            gridPoint.X = ((coord.X * Zoom) + (canvasW / 2))
            gridPoint.Y = ((coord.Y * negval) + (canvasHt / 2))

            Return gridPoint
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub Lbls()
        Try

            Dim NewLbl As Label = New Label
            With NewLbl
                .Content = "NORTH"
                .Foreground = System.Windows.Media.Brushes.Red
                .HorizontalAlignment = HorizontalAlignment.Center
            End With
            ' These are fixed offsets, not derived from the canvas size.
            Canvas.SetTop(NewLbl, 5)
            Canvas.SetLeft(NewLbl, 105)
            canvas1.Children.Add(NewLbl)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            SaveFactors()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub SaveFactors()
        Try
            For i As Int16 = 1 To 8
                ' Each box's text is stored under its sector number, which is the key
                ' TopographicMult reads.
                PnWModel.clspnwmodel.SetPnWOpt("topomult", i.ToString, theTextBoxes(i).Text)
            Next i
            ' 2 means wind only and 1 means all wind cases, matching the test in TopographicMult.
            PnWModel.clspnwmodel.SetPnWOpt("topomult", "windonly", If(WindOnly, 2, 1))


            MsgBox("Saved", MsgBoxStyle.Information, "Save Factors")
            ' An exception before this point skips it and leaves the window open, so ValuesSaved
            ' stays False.
            ValuesSaved = True
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub LoadFactors()
        Try
            For i As Int16 = 1 To 8
                ' An unset sector shows 1.
                theTextBoxes(i).Text = PnWModel.clspnwmodel.GetPnWOpt("topomult", i.ToString, 1.0!)
            Next i
            ' Stored as TopographicMult reads it: 1 is all wind cases, 2 (or unset) wind only.
            Dim LoadedTopo As Boolean = PnWModel.clspnwmodel.GetPnWOpt("topomult", "windonly", 2) <> 1
            radWindOnly.IsChecked = LoadedTopo
            radAllWind.IsChecked = Not LoadedTopo
            ' Keeps the field in step with the loaded option, so saving without touching the
            ' radios writes back the same value.
            WindOnly = LoadedTopo
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Using ImageOfScreen As System.Drawing.Bitmap = PnWModel.clsScreenUtilities.ControlToImage(canvas1, 200, 200)
                ' GetTempFileName creates an empty file; the PNG goes to a separate ".png" path,
                ' so the empty file is deleted afterwards.
                Dim emptyTempFile As String = System.IO.Path.GetTempFileName
                Dim tempFileName As String = emptyTempFile & ".png"
                ImageOfScreen.Save(tempFileName, System.Drawing.Imaging.ImageFormat.Png)
                System.IO.File.Delete(emptyTempFile)
                ' Opens the PNG with whatever program the shell associates with that file type.
                Diagnostics.Process.Start(tempFileName)
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Only the boxes change; nothing is stored until Save, and the wind-only choice is left as
        ' it is.
        For i As Int16 = 1 To 8
            theTextBoxes(i).Text = "1"
        Next i
    End Sub

    Private Sub radAllWind_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        WindOnly = False
    End Sub

    Private Sub radWindOnly_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        WindOnly = True
    End Sub
End Class
