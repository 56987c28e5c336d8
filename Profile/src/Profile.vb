' Holds part of the profile form and a helper class that draws one span's curve. The form part
' declares a parameterless delegate type, plus the menu items and a timer as WithEvents fields, so
' handlers elsewhere in the partial class can bind to them with Handles clauses. plotCCT is built
' with a span's left and right X limits, a value for each end, a sag, a starting point and a
' polyline handle. DoTheDraw then walks X forward from the starting point, asks ProfilePoint for
' the height at each step, and appends the scaled point through PlineAddVer. All drawing state
' lives in the instance, so DoTheDraw must be called after the constructor.
Imports iniReader
Imports DevExpress.Charts
Imports System.Reflection.Assembly
Imports Microsoft.SqlServer.Server
Imports Microsoft.Office.Interop.Excel
Imports System.Threading
Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Math
Imports ExcelWrapper.ExcelWrapperCommon
Imports CustomControls.WaitCursor
Imports ProfilerCommonWPF
Imports TiploadModule
Imports TiploadModuleWPF
Imports PNWCommon.PNWCommonDataAccess
Imports modProfile

Partial Public Class frmProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameterless signature, so any event declared with it passes no data to its subscribers.
    ''' </summary>
    Public Delegate Sub ProfileIsClosedEventHandler()
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextCommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetensionSpanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PDFReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToDXFToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PoleScheduleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConductorScheduleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PolePositionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllSegmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectLoadCasesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetThirdClearanceLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearThirdClearanceLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OtherObjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletePoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SnapPoleLeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SnapPoleRightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetensionfromRclickmenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PDFReportIsGeneratingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A WinForms Timer raises Tick on the UI thread, so its handlers can touch the form's controls
    ''' directly.
    ''' </summary>
    Friend WithEvents tmrPDF As System.Windows.Forms.Timer
    Friend WithEvents CircuitDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PLanViewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenamePolesInSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttachmentHeightsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemarksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSagToMatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayTiploadsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShareMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffsetCurveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

Friend Class plotCCT

    ''' <summary>
    ''' mX, mY, mlastX and mlastY change during DoTheDraw; the others keep the values the
    ''' constructor set.
    ''' </summary>
    Private mRch, mLch, mX, mlastX, mY, mlastY, mSag, mRatt, mLatt As Single
    ''' <summary>
    ''' Passed unchanged as the first argument of every PlineAddVer call.
    ''' </summary>
    Private mhct As Integer

    ''' <summary>
    ''' Only copies the arguments; nothing is drawn until DoTheDraw is called.
    ''' </summary>
    Public Sub New(aRch As Single, aLch As Single, aX As Single, alastX As Single, aY As Single, alastY As Single, aSag As Single, aRatt As Single, aLatt As Single, ahct As Integer)

        mRch = aRch
        mLch = aLch
        mX = aX
        mlastX = alastX
        mY = aY
        mlastY = alastY
        mSag = aSag
        mRatt = aRatt
        mLatt = aLatt
        mhct = ahct

    End Sub

    ''' <summary>
    ''' Adds one vertex per whole unit of span width. For example, mLch 100, mRch 103 and alastX 100
    ''' give vertices at X 101, 102 and 103, while a width under 1 adds nothing. Because mlastX ends
    ''' at mRch, a second call clamps every step to mRch and repeats that vertex.
    ''' </summary>
    Public Sub DoTheDraw()
        'plots the catenary curve one Lcad unit at a time

        For i = 1 To mRch - mLch

            ' Steps from the previous X rather than from the loop counter, so the starting point
            ' given to the constructor decides where the vertices begin.
            mX = mlastX + 1
            ' The clamp keeps the last vertex from passing the right end when the starting point
            ' lies near it.
            If mX > mRch Then mX = mRch

            ' ProfilePoint receives the offset from the left end, not the absolute X, so the first
            ' step from mLch passes 1.
            mY = ProfilePoint(mLch, mLatt, mRch, mRatt, mX - mLch, mSag)
            ' The height is multiplied by Vs before plotting, while X is plotted unscaled.
            Call PlineAddVer(mhct, 0, mX, mY * Vs)
            ' The next step's mlastX + 1 builds on the X saved here.
            mlastX = mX
            mlastY = mY

        Next


    End Sub

End Class
