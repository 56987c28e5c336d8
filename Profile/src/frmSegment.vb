' Holds the designer-declared half of a segment-editing form: its WithEvents control fields,
' private working state, constructor and disposal. The form implements INotifyPropertyChanged so
' that bound listeners can subscribe to its PropertyChanged event.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSegment
    Inherits System.Windows.Forms.Form
    Implements INotifyPropertyChanged

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _txtOptBelow_0 As CustomControls.clsxTextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnCalcMES As System.Windows.Forms.Button
    Friend WithEvents cmbTens As System.Windows.Forms.ComboBox
    Friend WithEvents btnSetLimits As System.Windows.Forms.Button
    Friend WithEvents txtSpecMES As CustomControls.clsxTextBox
    Friend WithEvents chkUseConstr As System.Windows.Forms.CheckBox
    Friend WithEvents cmbVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents chkNew As System.Windows.Forms.CheckBox
    Friend WithEvents chkSuspension As System.Windows.Forms.CheckBox
    Friend WithEvents lblCodeName As System.Windows.Forms.Label

    ''' <summary>
    ''' One clsSegmentsWindow per form, created by the field initializer before the constructor body
    ''' runs.
    ''' </summary>
    Dim clsSeg As New clsSegmentsWindow
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Dim PolesString, HtsString As String
    Dim bCBL, bkN As Boolean
    Dim knlb As String
    Dim cols As Color() = New Color() {Color.Red, Color.Green, Color.Blue, Color.Yellow}
    Dim NewSegLabel As String
    Dim CurrentSeg As String
    Dim initialStrsection As String
    Dim dvPoles As DataView
    Dim sMES As Single
    Dim ReturnedFromLimits As Boolean

    ''' <summary>
    ''' The WithEvents control fields stay Nothing until InitializeComponent creates and wires them,
    ''' so nothing may touch them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form dispose run even if disposing the components
        ' container throws.
        Try
            ' components stays Nothing when the designer created no container, so it is checked
            ' first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
