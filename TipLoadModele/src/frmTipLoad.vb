' Declares the tip-load form's controls and the working state its methods share. The
' DesignerGenerated attribute marks the class as maintained by the Windows Forms designer. Because
' the control fields are WithEvents, handlers can bind to them with Handles clauses. The other
' fields hold per-form values that persist between events: the open file name, the current grid
' row, several flags, and two sets of Single direction, height and angle values.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmTipLoad
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access lets other code in the same assembly reach these controls directly, and
    ''' WithEvents lets handlers bind to them with Handles clauses.
    ''' </summary>
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lblSunk As Label
    Friend WithEvents lblLength As Label
    Friend WithEvents lblHt As Label
    Friend WithEvents txtID As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents dgCcts As DataGridView
    Friend WithEvents btnCalc As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtWind2temp As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtWind2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtWind1temp As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtWind1 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtWindPole As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents ComboW2 As ComboBox
    Friend WithEvents ComboW1 As ComboBox
    Friend WithEvents comboNoW As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtWind2Pole As TextBox
    Friend WithEvents txtTemp As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label12 As Label
    Friend WithEvents CloseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label13 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents lblStdTemp As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents cmbPoles As ComboBox
    Friend WithEvents Label26 As Label
    Friend WithEvents dgLoads As DataGridView
    Friend WithEvents lblUnits As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label28 As Label
    ''' <summary>
    ''' txtLength is a clsxTextBox, not a standard TextBox, so it may not behave like the other
    ''' input boxes.
    ''' </summary>
    Friend WithEvents txtLength As CustomControls.clsxTextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents lblFootStrength As Label

    ''' <summary>
    ''' tb is not declared WithEvents, so any handler on it must be attached with AddHandler.
    ''' </summary>
    Friend tb As TextBox
    ''' <summary>
    ''' CellDoubleClick belongs to the form, not to either grid, so the grids' own events never
    ''' raise it; only RaiseEvent inside this class does.
    ''' </summary>
    Public Event CellDoubleClick As DataGridViewCellEventHandler

    Const APP_NAME As String = "Tipload Module"

    ''' <summary>
    ''' m_FileName starts as Nothing until a value is assigned.
    ''' </summary>
    Private m_FileName As String

    Dim mHTMLpanelText As String
    Dim mUserCLickedSaveDatatoProfiler As Boolean

    Dim TiploadObject As clsTiploadObject.clsTiploadObject
    ''' <summary>
    ''' JustDeleting and bJustClearing both start False.
    ''' </summary>
    Dim JustDeleting As Boolean
    Dim ComboCol As DataGridViewComboBoxColumn
    Const CR As String = vbCrLf
    ''' <summary>
    ''' CR2 is two vbCrLf line breaks, which makes a blank line in built-up text.
    ''' </summary>
    Const CR2 As String = CR & CR
    ''' <summary>
    ''' CurrRow and iRow are Short, so assigning a row index above 32767 throws an
    ''' OverflowException.
    ''' </summary>
    Dim CurrRow As Short
    Dim iRow As Short
    ''' <summary>
    ''' StDir, StHt and StAng start at zero, as does the second set below.
    ''' </summary>
    Dim StDir As Single
    Dim StHt As Single
    Dim StAng As Single

    Dim StDir2 As Single
    Dim StHt2 As Single
    Dim StAng2 As Single

    Dim TensionTypecol As Short
    Dim bJustClearing As Boolean

    ''' <summary>
    ''' plantt is a structure, so it holds its own value and is not shared by reference.
    ''' </summary>
    Dim plantt As Structures.modStructures.aPlant
    Dim checkboxHeader231 As CheckBox
    Const TrialNum As Short = 2
    Dim OldHt As Single
End Class
