' Declares part of a Windows Forms window class: designer-created controls, declared WithEvents so
' that handler methods can bind to their events, and form-level fields that hold state such as
' loading flags and previous values. The constructor builds the controls through
' InitializeComponent, and Dispose releases the component container before the base form cleans
' up.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmPoles
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents Plant As TabPage
    Friend WithEvents cmbPlant As ComboBox
    Friend WithEvents txtPlantHt As CustomControls.clsxTextBox
    Friend WithEvents txtPlantDir As CustomControls.clsxTextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btnColour As ToolStripButton
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents chkPlant1New As CheckBox
    Friend WithEvents tabLoads As TabPage
    Friend WithEvents dgvCCTLoads As DataGridView
    Friend WithEvents Label5 As Label
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents AddPoleTypeFIlterToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Created together with the form, so it already exists before any control is bound to it.
    ''' </summary>
    Friend BindS1 As New BindingSource
    Dim ccts() As String
    Dim PoleTypeCol As Short
    Dim SummRows As New Collection
    Dim PreVal As Double
    Dim ConstrList As New Collection
    Dim JustClearing As Boolean
    Dim ID_polesummary As String
    Dim CurrCol As Short
    Dim RulesFile As Boolean
    Dim HtOldValue As Single 'placed here so won't be true after maximizing/minimizing

    Dim bJustloading As Boolean = False
    Dim FormLoading As Boolean
    Dim bForced As Boolean = False

    Dim IDOldValue As String
    Dim ConstrOldValue As String
    Dim OldChainage As Single

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on an explicit dispose. During finalization, when
            ' disposing is False, other managed objects are left alone. The Nothing check covers a
            ' form that has no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form still disposes of itself even if releasing the
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
