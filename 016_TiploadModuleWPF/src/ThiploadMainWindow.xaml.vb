Imports System.Windows
Imports System.Windows.Controls
Imports System.Math
Imports TiploadModuleWPF.modVariables
Imports TiploadModel

Partial Public Class TiploadMainWindow
    Inherits Window

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause for these fields receive their events.
    ''' Assigning a new control to a field moves those handlers to it, and setting the field to
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents TiploadMain As TiploadMainWindow
    Friend WithEvents DockPanel As System.Windows.Controls.Menu
    Friend WithEvents mnuFile As MenuItem
    Friend WithEvents mnuClose As MenuItem
    Friend WithEvents mnuFullReport As MenuItem
    Friend WithEvents mnuCharts As MenuItem
    Friend WithEvents mnuClear As MenuItem
    Friend WithEvents mnuClose2 As MenuItem
    Friend WithEvents mnuSave2Profile As MenuItem
    Friend WithEvents lblVersion As System.Windows.Controls.Label
    Friend WithEvents stkBack As Controls.StackPanel
    Friend WithEvents gridInfo As Controls.Grid
    Friend WithEvents btnChangeFilter As Controls.Button
    Friend WithEvents txtID As Controls.TextBox
    Friend WithEvents txtContraflex As WPFCustom.MyTextbox
    Friend WithEvents txtComment As Controls.TextBox
    Friend WithEvents gridLoads As Controls.DataGrid
    Friend WithEvents IncludeLoad As Controls.DataGridCheckBoxColumn
    Friend WithEvents Loadcase As Controls.DataGridTemplateColumn
    Friend WithEvents srf As Controls.DataGridTextColumn
    Friend WithEvents inini As Controls.DataGridTextColumn
    Friend WithEvents gridStays As Controls.Grid
    Friend WithEvents lblStaySRF As Controls.Label
    Friend WithEvents txtAttHtStay1 As WPFCustom.MyTextbox
    Friend WithEvents txtAttHtStay2 As WPFCustom.MyTextbox
    Friend WithEvents txtAngleStay1 As WPFCustom.MyTextbox
    Friend WithEvents txtAngleStay2 As WPFCustom.MyTextbox
    Friend WithEvents cmbStay1 As Controls.ComboBox
    Friend WithEvents cmbStay2 As Controls.ComboBox
    Friend WithEvents cmbPoleClass As Controls.ComboBox
    Friend WithEvents lblFixedLoad As Controls.Label
    Friend WithEvents cmbPlant1 As Controls.ComboBox
    Friend WithEvents cmbPlant2 As Controls.ComboBox
    Friend WithEvents chkPlant1 As Controls.CheckBox
    Friend WithEvents chkPlant2 As Controls.CheckBox
    Friend WithEvents txtAttHtPlant1 As WPFCustom.MyTextbox
    Friend WithEvents txtAttHtPlant2 As WPFCustom.MyTextbox
    Friend WithEvents txtDirPlant1 As WPFCustom.MyTextbox
    Friend WithEvents txtDirPlant2 As WPFCustom.MyTextbox
    Friend WithEvents txtFixedLoad As WPFCustom.MyTextbox
    Friend WithEvents chkFilterPlant As Controls.CheckBox
    Friend WithEvents gridFoundation As Controls.Grid
    Friend WithEvents txtFootingFactor As WPFCustom.MyTextbox
    Friend WithEvents cmbSoilTypes As Controls.ComboBox
    Friend WithEvents btnSelectFile As Controls.Button
    Friend WithEvents btnClearFile As Controls.Button
    Friend WithEvents canvas1 As Controls.Canvas
    Friend WithEvents stkRadio1 As Controls.StackPanel
    Friend WithEvents radAllWind As Controls.RadioButton
    Friend WithEvents radWindOnly As Controls.RadioButton
    Friend WithEvents lblStdTemp As Controls.Label
    Friend WithEvents lblUnits As Controls.Label
    Friend WithEvents lblPoint As Controls.Label
    Friend WithEvents CircuitID As Controls.DataGridTextColumn
    Friend WithEvents NumConductors As Controls.DataGridTextColumn
    Friend WithEvents attht As Controls.DataGridTextColumn
    Friend WithEvents span As Controls.DataGridTextColumn
    Friend WithEvents tenstype As Controls.DataGridComboBoxColumn
    Friend WithEvents vert As Controls.DataGridTextColumn
    Friend WithEvents sectlen As Controls.DataGridTextColumn
    Friend WithEvents iceperc As Controls.DataGridTextColumn
    Friend WithEvents tensionkn As Controls.DataGridTextColumn

    ''' <summary>
    ''' Pairs a parse outcome with its value. A default TxtBool has ValidSingle False and ToSingle
    ''' 0, so an unfilled result reads as invalid rather than as a valid zero.
    ''' </summary>
    Private Structure TxtBool
        Dim ValidSingle As Boolean
        Dim ToSingle As Single
    End Structure

End Class

''' <summary>
''' A Label that exposes its content as a String Value and takes a TextAlignment for its horizontal
''' content alignment.
''' </summary>
Friend Class ThingToUse
    Inherits System.Windows.Controls.Label

    Private _Text As String
    ''' <summary>
    ''' Value has no storage of its own. It reads and writes the label's Content, so setting either
    ''' one changes the other, and reading converts Content from Object to String.
    ''' </summary>
    Public Property Value() As String
        Get
            Return Me.Content
        End Get
        Set(ByVal value As String)
            Me.Content = value
        End Set
    End Property
    ''' <summary>
    ''' Align has no getter, so the current alignment must be read from HorizontalContentAlignment.
    ''' </summary>
    Public WriteOnly Property Align As TextAlignment
        Set(ByVal value As TextAlignment)
            Me.HorizontalContentAlignment = value
        End Set
    End Property
End Class
