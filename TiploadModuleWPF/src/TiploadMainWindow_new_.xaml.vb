' Prepares the window's diagram canvas: SetupTopoGUI stores the canvas size in fields, then runs
' the drawing and loading helpers. CanvasBorder reads those stored fields rather than the canvas
' itself, so the size must be captured first.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Shapes

Partial Public Class TiploadMainWindow
    Inherits Window

    ''' <summary>
    ''' Canvas size, rounded to whole units. A dimension above 32767 does not fit in Int16.
    ''' </summary>
    Private canvasHt As Int16, canvasW As Int16
    Private theTextBoxes(8) As Object
    Public ValuesSaved As Boolean
    Private WindOnly As Boolean
    Private _api As PnWModel.clspnwmodel
    Private CondSource As New List(Of String)
    Private dt_type As DataTable
    Private bJustClearing As Boolean
    Private Const TrialNum As Int16 = 2
    Private mse As String
    Private _PolarD As clsDrawing
    Private mTipResult As String
    Private MRUlist As MRU_WPF.MRU_WPF
    Private MRUfile As String
    Private iniOptions As New iniReader.Inireader(CStr(PnWModel.clspnwmodel.CommonInfo("optionsinipath")))
    Private _RunSilent As Boolean
    Private WorkingSetFilter As String
    Private _PolarDiag As TipPolarDiagram.clsDrawing
    Private cvs As CollectionViewSource
    Private ShowOrNot As Boolean
    Private lsd As ListSortDirection


    Private Sub SetupTopoGUI()
        ' The Double height is converted implicitly to Int16, which rounds half to even. For
        ' example, 300.5 becomes 300.
        canvasHt = canvas1.Height
        canvasW = canvas1.Width
        CanvasBorder()
        CardinalLines()
        Lbls()
        LoadFactors()
        'forcedradiodisable
        stkRadio1.IsEnabled = False
    End Sub

    Private Sub CanvasBorder()
        Try
            Dim Border1 As New Rectangle
            With Border1
                .Stroke = Brushes.Green
                .HorizontalAlignment = Windows.HorizontalAlignment.Left
                .VerticalAlignment = Windows.VerticalAlignment.Top
                .Height = canvasHt
                .Width = canvasW
            End With
            ' The rectangle matches the stored size, so it outlines the canvas from its top-left
            ' corner.
            canvas1.Children.Add(Border1)
        Catch ex As Exception
            ' The failure is shown, not rethrown, so SetupTopoGUI continues to its next step.
            MsgBox(ex.Message, MsgBoxStyle.Information, Assembly.GetExecutingAssembly().GetName().Name + ":" + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
