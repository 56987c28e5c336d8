' Provides the WPF window for editing a profile's poles: a pole grid, a details tab with conductor
' attachment points, constructions, tipload text and a polar diagram, and a photo or PDF preview.
' The grid, list and sub-grids are bound to DataViews over the shared tables dt_profpoles,
' dt_seg_attpt and dt_constr, and most domain work is handed to clsUI, which must be assigned
' before Window_Loaded runs. The constructor sets FormLoading, and Window_Loaded clears it, so row
' validation in dgPoles_RowEditEnding only starts once the views are wired. Handlers that call
' CommitEdit detach themselves first, so the commit does not re-enter them. Option Compare Text
' makes every = and <> on strings in this file case-insensitive, including column headers, file
' extensions and the pole-ID rename check.
Option Compare Text
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports PnWModel.DataTablesFunctions
Imports SetFilter
Imports Xceed.Wpf.Toolkit
Imports System.Windows.Automation.Peers
Imports System.Reflection
Imports PnWModel
Imports ProfileFunctions.modSegmentStuff
Imports ProfileFunctions.modCommonStuff
Imports ProfileFunctions.modProfile
Imports ProfileFunctions
Imports TipPolarDiagram
Imports TiploadModel
Imports Structures
Imports PNWCommon
Public Class frmPoles
    ''' <summary>
    ''' Grid view over dt_profpoles, separate from the table's DefaultView that feeds the list box,
    ''' so the list's distance sort does not reorder the grid.
    ''' </summary>
    Private dvPoles As New DataView


    ''' <summary>
    ''' Raised directly by AdjustAttHts and relayed by RedrawNow1 for the importer and clsUI, so an
    ''' owner needs only this one subscription.
    ''' </summary>
    Public Event RedrawNow()
    Public Event PolesFormClosed()

    ''' <summary>
    ''' Refiltered per pole in UpdateGUIforCurrentPole to that pole's included attachment points.
    ''' </summary>
    Private dv_seg_attpts As New DataView
    ''' <summary>
    ''' Lets tabPoles_SelectionChanged do its automatic first-pole refresh only on the first visit
    ''' to the details tab.
    ''' </summary>
    Private DetailsTabHasBeenClicked As Boolean = False
    ''' <summary>
    ''' Set in Window_Closing; nothing in this class resets it.
    ''' </summary>
    Public HasBeenClosed As Boolean = False
#Region "Properties"

    ''' <summary>
    ''' Stored on clsUI rather than on the form, so the value is shared with anything else holding
    ''' the same clsPolesUI instance.
    ''' </summary>
    Public Property WorkingSetsSelected As List(Of String)
        Get
            Return clsUI.mWorkingSetsSelected
        End Get
        Set(value As List(Of String))
            clsUI.mWorkingSetsSelected = value
        End Set
    End Property
    Public Property TbPoles As TabControl
        Get
            Return tabPoles
        End Get
        Set(value As TabControl)
            tabPoles = value
        End Set
    End Property
    Public Property LstPoles As ListBox
        Get
            Return lstPolesList
        End Get
        Set(value As ListBox)
            lstPolesList = value
        End Set
    End Property
    ''' <summary>
    ''' Window_Loaded and most handlers call through clsUI, so this must be set before the window
    ''' loads.
    ''' </summary>
    Public Property TheUIcls As clsPolesUI
        Get
            Return clsUI
        End Get
        Set(value As clsPolesUI)
            clsUI = value

        End Set
    End Property
#End Region
    ''' <summary>
    ''' Order matters here: the grids are wired first, then the combo sources, then the list, and
    ''' FormLoading is cleared last so row validation is not triggered during setup.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try


            ConnectGridToDatasource()


            poletype.ItemsSource = clsUI.ListOfPoleTypes()
            cmbPlant.ItemsSource = clsUI.ListOfPlantTypes
            cmbStayType.ItemsSource = clsUI.ListOfStayTypes

            ' An empty constructions code list disables the whole constructions grid rather than
            ' leaving it with an empty Code combo.
            Dim WorkStrl As New List(Of String)
            WorkStrl = clsUI.SetSourceForConstructionsCombo
            If WorkStrl.Count > 0 Then
                ConstrCode.ItemsSource = WorkStrl
            Else
                grdConstructions.IsEnabled = False
            End If

            'check for the spacing rules
            If dtConstrRules.Rows.Count <= 0 Then mnuApplyRules.Visibility = Visibility.Hidden

            ' The window's DataContext and the list both use the table's DefaultView sorted by
            ' distance, so index 0 is the pole with the lowest chainage.
            Dim dv_pole As DataView = dt_profpoles.DefaultView
            Me.DataContext = dv_pole
            dv_pole.Sort = "distance"
            lstPolesList.ItemsSource = Me.DataContext
            lstPolesList.SelectedIndex = 0


            ' Runs before clsUI.RedrawNow is subscribed below, so redraw requests raised during
            ' this setup are not relayed.
            clsUI.SetupAveDiameters()

            ' Until this line dgPoles_RowEditEnding exits immediately.
            FormLoading = False
            AddHandler clsUI.RedrawNow, AddressOf RedrawNow1

        Catch ex As Exception
            ' Each handler in this window reports errors the same way, titling the box with
            ' assembly name and method name.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try


    End Sub
    ''' <summary>
    ''' Binds the three grids to their views and hooks clsUI to table events, so it sees every
    ''' change to dt_profpoles, including the programmatic ones made by the cell-edit handlers
    ''' below.
    ''' </summary>
    Private Sub ConnectGridToDatasource()
        Try


            dvPoles.Table = dt_profpoles
            dgPoles.DataContext = dvPoles
            AddHandler dt_profpoles.RowChanged, AddressOf clsUI.PoleRowChanged

            dv_seg_attpts.Table = dt_seg_attpt
            grdConductors.DataContext = dv_seg_attpts
            'constructions
            dv_constructions.Table = dt_constr
            grdConstructions.DataContext = dv_constructions
            ' Lets clsUI fill in each new construction row as soon as the grid creates it.
            AddHandler dt_constr.TableNewRow, AddressOf clsUI.ConstructionNewRow
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try


    End Sub
    Private Sub columnHeader_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub


    ''' <summary>
    ''' A fresh importer is created on each click, and its RedrawNow is relayed so imported poles
    ''' get drawn.
    ''' </summary>
    Private Sub MnuImportPoles_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim PoleImporter As New ImportExportPoles
            AddHandler PoleImporter.RedrawNow, AddressOf RedrawNow1
            PoleImporter.ImportPoles()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try


    End Sub
    ''' <summary>
    ''' Relays child redraw requests as this window's own RedrawNow event.
    ''' </summary>
    Private Sub RedrawNow1()
        RaiseEvent RedrawNow()
    End Sub

    Private Sub MnuExportPoles_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim P As New ImportExportPoles
            P.ExportPoles()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Starts the dialog at the current photo path; only a confirmed choice replaces the text, and
    ''' that change triggers TxtPhoto_TextChanged to refresh the preview.
    ''' </summary>
    Private Sub btnPhotoBrowse_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim OFD As New OpenFileDialog
            With OFD
                .FileName = txtPhoto.Text
                .CheckFileExists = True
                .Title = "Select File"
                Dim nextbyte As Boolean = .ShowDialog()
                If nextbyte Then
                    txtPhoto.Text = .FileName
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try


    End Sub

    ''' <summary>
    ''' Drops the stored image keyed by the current text; clearing the text then makes
    ''' TxtPhoto_TextChanged blank the preview, because no file exists at an empty path.
    ''' </summary>
    Private Sub BtnRemPic_Click(sender As Object, e As RoutedEventArgs)
        If collImages.Contains(txtPhoto.Text) Then collImages.Remove(txtPhoto.Text)
        txtPhoto.Text = ""
    End Sub
    ''' <summary>
    ''' FormLoading stays True from here until Window_Loaded finishes; _apiModel is later used by
    ''' FilterNameWindow and CalcAveDiam.
    ''' </summary>
    Public Sub New(PnwModel As clspnwmodel)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _apiModel = PnwModel
        FormLoading = True
    End Sub

    ''' <summary>
    ''' The checkbox state is passed in, then reset to whatever clsUI.ExternalTipload reports;
    ''' result text is only shown when the tipload was external.
    ''' </summary>
    Private Sub BtnOpenTip_Click(sender As Object, e As RoutedEventArgs)

        '---basic tipload call
        clsUI.OpenTipload(chkExternalTipload.IsChecked)
        ' Cleared before either branch, so results from a previous run never remain visible after
        ' an internal calculation.
        txtTipResults.Document.Blocks.Clear()
        If clsUI.ExternalTipload Then
            chkExternalTipload.IsChecked = True
            FormatForRTbox(clsUI.TipResultString)
        Else
            chkExternalTipload.IsChecked = False
        End If


    End Sub
    ''' <summary>
    ''' Builds a FlowDocument with a fixed heading paragraph and then one paragraph holding a Run
    ''' per input line, and installs it in txtTipResults.
    ''' </summary>
    Private Function FormatForRTbox(ByVal Strin As String) As String
        Try

            Dim FlowDoc As New FlowDocument
            Dim pps As New Paragraph

            pps.Inlines.Add(New Run("Tipload has been calculated externally."))
            FlowDoc.Blocks.Add(pps)

            pps = New Paragraph
            ' Splits on CR LF only; lines separated by a bare LF stay joined in one Run.
            Dim lines As String() = Split(Strin, vbNewLine)

            Dim Run1 As Run

            '---new code calculated internally by regularex expression
            For Each L In lines

                Run1 = New Run

                ' IndexOf and Contains are case-sensitive string methods, so only a line holding
                ' uppercase "<B>" is bolded; the regexes then strip <b> and </b> in any case, e.g.
                ' "<B>Total FAIL</B>" becomes a bold red "Total FAIL".
                If L.IndexOf("<B>") > -1 Then
                    L = L.Replace("<B>", "").Replace("</b>", "")
                    Dim rEx As New System.Text.RegularExpressions.Regex("<b>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    L = rEx.Replace(L, "")
                    rEx = New System.Text.RegularExpressions.Regex("</b>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    L = rEx.Replace(L, "")

                    Run1.FontWeight = FontWeights.Bold
                End If
                ' PASS is tested first, so a line containing both PASS and FAIL is shown green.
                If L.Contains("PASS") Then
                    Run1.Foreground = Brushes.Green
                ElseIf L.Contains("FAIL") Then
                    Run1.Foreground = Brushes.Red
                End If

                ' Runs in one paragraph flow inline, so each needs its own newline to keep the
                ' lines apart.
                Run1.Text = L & vbNewLine
                pps.Inlines.Add(Run1)

            Next
            '---------------------------------------------end of the new code

            FlowDoc.Blocks.Add(pps)
            txtTipResults.Document = FlowDoc
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' Resets only the checkbox and the display; clsUI's stored tipload is not touched.
    ''' </summary>
    Private Sub BtnResetTip_Click(sender As Object, e As RoutedEventArgs)
        chkExternalTipload.IsChecked = False
        txtTipResults.Document.Blocks.Clear()
    End Sub

    Private Sub BtnSaveTip_Click(sender As Object, e As RoutedEventArgs)
        clsUI.SaveTipload()
    End Sub

    ''' <summary>
    ''' The details controls are only refreshed while the details tab (index 1) is showing; its
    ''' first visit is handled in tabPoles_SelectionChanged.
    ''' </summary>
    Private Sub LstPolesList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try


            If tabPoles.SelectedIndex = 1 Then
                UpdateGUIforCurrentPole()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Refreshes everything on the details tab for clsUI.dr_CurrentPole, filtering the sub-grids by
    ''' clsUI.ID_polesummary, which txtID_TextChanged keeps equal to txtID's text.
    ''' </summary>
    Public Sub UpdateGUIforCurrentPole()
        'EVENT HANDLER
        Try


            ' With no current pole, nothing is refreshed and the previous pole's details stay on
            ' screen.
            If IsNothing(clsUI.dr_CurrentPole) Then Exit Sub


            '---restore the tipload page output
            Dim DrawPair = clsUI.LoadTiploadResults
            txtTipResults.Document.Blocks.Clear()

            ' Item1 tells whether stored results exist; if so the diagram is redrawn and the
            ' HTML-like Item2 is flattened, e.g. "<font
            ' style='font-size:x-small'><br>A<br>B</font>" becomes "A", CR, "B", CR LF.
            If DrawPair.Item1 Then
                DrawPolar()
                Dim ttWork As String = DrawPair.Item2
                ttWork = ttWork.Replace("<font style='font-size:x-small'><br>", "")
                ttWork = ttWork.Replace("<br>", vbCr)
                ttWork = ttWork.Replace("</font>", vbNewLine)
                txtTipResults.AppendText(ttWork)

            Else
                ' With no stored results, the previous pole's diagram is cleared.
                TipPic.Children.Clear()
            End If

            ' Quotes are doubled for the RowFilter literal (O'Neil becomes 'O''Neil'), and "AND
            ' include" keeps only rows whose include flag is true; the highest attachment comes
            ' first.
            dv_seg_attpts.RowFilter = "id='" & clsUI.ID_polesummary.Replace("'", "''") & "' AND include"
            dv_seg_attpts.Sort = "attht DESC"

            '---tipload grid
            Dim dt_ccgloads As DataTable = CreateCCTLoadsTable(clsUI.ID_polesummary)
            ' The circuit-loads table is rebuilt from the pole ID on every refresh rather than
            ' filtered.
            grdCCTloads.ItemsSource = dt_ccgloads.DefaultView

            'constructions
            dv_constructions.RowFilter = "pole='" & clsUI.ID_polesummary.Replace("'", "''") & "'"
            dv_constructions.Sort = "attht DESC"
            'deviations
            If PolesDet.Contains(clsUI.ID_polesummary) Then
                ' Deviations are recomputed only when PolesDet holds an entry for this ID.
                PolesDet(clsUI.ID_polesummary).getdeviations()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Describes the pole cross-section for clsTipPolarDiagram and draws the tipload polar diagram
    ''' onto TipPic.
    ''' </summary>
    Private Sub DrawPolar(Optional Blank As Boolean = False)
        Try


            '-----DRAW polar Diagram for the Details Tab
            Dim d As New clsDrawing(TipPic)
            Dim cTip As New clsTipPolarDiagram(TipPic)
            Dim Pl As New PoleObject
            With Pl
                ' Array Contains uses ordinal equality, not Option Compare Text, so ToLower is
                ' what lets "None" or "User Defined" match; these and a blank structure are drawn
                ' as a round pole of glDiameter.
                If ({"", "none", "user defined"}).Contains(clsUI.dr_CurrentPole("structure").ToString.ToLower) Then
                    .Round = True
                    .Face = clsUI.dr_CurrentPole("glDiameter")
                    .Side = 0

                Else
                    Dim stru = PnWModel.DataTablesFunctions.GetPoleStructure(clsUI.dr_CurrentPole("structure").ToString.ToLower)
                    .Round = stru.Item1.Value.geometry
                    .Face = stru.Item1.Value.diamAvLong
                    ' Side is only taken from the library for non-round structures; round ones
                    ' keep the PoleObject's own value.
                    If Not .Round Then .Side = stru.Item1.Value.diamAvTrans
                End If

                .Orientation = clsUI.dr_CurrentPole("strOrient")
            End With

            ' The "0" prefix turns a blank staydir into "0"; "45" becomes "045".
            cTip.DrawResultsPolarDiagram(clsUI.dr_CurrentPole("stayed"), False, d, Nothing, tTipTable, Pl, Nothing, Nothing, TipPic, "0" & clsUI.dr_CurrentPole("staydir"), Nothing, Blank)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' A key found in collImages is resolved to its stored path; otherwise the text itself is used
    ''' as the path.
    ''' </summary>
    Private Sub TxtPhoto_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try


            ' Cleared first, so a missing file or an unsupported extension leaves the preview
            ' blank.
            picPhoto.Source = Nothing
            Dim ps As String
            If collImages.Contains(txtPhoto.Text) Then

                ps = collImages(txtPhoto.Text)

            Else
                ps = txtPhoto.Text
            End If

            If IO.File.Exists(ps) Then
                Dim ext = IO.Path.GetExtension(ps)
                ' Because of Option Compare Text these tests ignore case, so ".JPG" matches as
                ' well as ".jpg".
                If ext = ".bmp" OrElse ext = ".gif" OrElse ext = ".jpg" OrElse ext = ".jpeg" OrElse ext = ".png" Then
                    picPhoto.Source = New BitmapImage(New Uri(ps, UriKind.Absolute))
                ElseIf ext = ".pdf" Then


                    ' A PDF is shown via a JPEG thumbnail rendered next to a temp file name; both
                    ' temp files are deleted afterwards.
                    Dim pt As New PDFthumbnail.PDFthumbnail
                    Dim tmp As String = IO.Path.GetTempFileName
                    Dim thumb As String = tmp & ".jpg"
                    pt.PDFThumbnail(ps, thumb)
                    Dim bi As New BitmapImage
                    bi.BeginInit()
                    ' OnLoad reads the whole image during EndInit, which is what allows the
                    ' thumbnail file to be deleted straight after.
                    bi.CacheOption = BitmapCacheOption.OnLoad
                    bi.UriSource = New Uri(thumb, UriKind.Absolute)
                    bi.EndInit()
                    picPhoto.Source = bi
                    IO.File.Delete(thumb)
                    IO.File.Delete(tmp)


                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Resolves the path the same way as TxtPhoto_TextChanged and opens an existing file with its
    ''' associated application.
    ''' </summary>
    Private Sub Cc1_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Dim ps As String
        If collImages.Contains(txtPhoto.Text) Then

            ps = collImages(txtPhoto.Text)

        Else
            ps = txtPhoto.Text
        End If

        If IO.File.Exists(ps) Then
            Process.Start(ps)
        End If


    End Sub

    Private Sub ColorPicker1_SelectedColorChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Color?))
        Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub


    ''' <summary>
    ''' Only committed edits are handled; for the Code column, clsUI fills the row's details and the
    ''' row is committed.
    ''' </summary>
    Private Sub GrdConstructions_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction <> DataGridEditAction.Commit Then Exit Sub
        Try
            Dim dr As DataRow = e.Row.Item.row

            Select Case e.Column.Header
                Case "Code"
                    ' Detached around CommitEdit so the nested CellEditEnding from the commit does
                    ' not run this logic a second time.
                    RemoveHandler grdConstructions.CellEditEnding, AddressOf GrdConstructions_CellEditEnding
                    clsUI.UpdateConstructionDetails(dr)
                    grdConstructions.CommitEdit(DataGridEditingUnit.Row, True)
                    AddHandler grdConstructions.CellEditEnding, AddressOf GrdConstructions_CellEditEnding

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    ''' <summary>
    ''' Applies side effects of pole-grid edits; val comes from a TextBox editor and stays "" for
    ''' any other editor.
    ''' </summary>
    Private Sub dgPoles_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction <> DataGridEditAction.Commit Then Exit Sub
        Try

            Dim header As String = e.Column.Header.ToString
            Dim dr As DataRow = e.Row.Item.row
            Dim tb = TryCast(e.EditingElement, TextBox)
            Dim val As String = ""
            If Not IsNothing(tb) Then val = tb.Text

            Dim id As String = dr.Item("id").ToString
            Dim [structure] As String = dr.Item("structure").ToString

            Select Case header
                Case "ID"
                    ' A pole ID changed by CleanInput holds invalid characters, so the edit is
                    ' cancelled; for existing rows the old ID is kept for the rename in
                    ' dgPoles_RowEditEnding.
                    If val <> CleanInput(val) Then
                        MsgBox("Replace invalid characters in Pole ID", MsgBoxStyle.Information, "Pole ID")
                        e.Cancel = True
                    End If
                    If Not e.Row.IsNewItem Then clsUI.IDoldValue = id
                Case Else

                    ' Detached so the CommitEdit calls below cannot re-enter this handler; it is
                    ' re-added after the inner Select.
                    RemoveHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
                    Select Case header.ToLower
                        Case "pole type"


                            ' Committed first so the row already holds the new pole type when
                            ' DoStru reads it, then committed again after DoStru and the height
                            ' adjustment.
                            dgPoles.CommitEdit(DataGridEditingUnit.Row, True)
                            clsUI.DoStru(dr)
                            AdjustAttHts(dr.Item("id"), dr.Item("heightag"))
                            dgPoles.CommitEdit(DataGridEditingUnit.Row, True)


                        Case "height"

                            ' Only rows without a structure are handled; e.g. length 12 with new
                            ' height 10.2 gives sunk 1.8, while a zero length takes the height as
                            ' length with sunk 0.
                            If [structure] = "" Then
                                If dr.Item("length") > 0 Then
                                    dr.Item("sunk") = Math.Round(dr.Item("length") - val, 2)
                                Else
                                    dr.Item("length") = val
                                    dr.Item("sunk") = 0
                                End If

                                AdjustAttHts(dr.Item("id"), val)
                                dgPoles.CommitEdit(DataGridEditingUnit.Row, True)
                            End If


                        Case "sunk"
                            ' The inverse relation: length 12 with sunk 1.8 gives heightag 10.2,
                            ' and attachments are adjusted to that height.
                            dr.Item("heightag") = Math.Round(dr.Item("length") - val, 2)
                            AdjustAttHts(dr.Item("id"), dr.Item("heightag"))
                            dgPoles.CommitEdit(DataGridEditingUnit.Row, True)
                        Case "length"
                            If [structure] = "" Then
                                dr.Item("heightag") = Math.Round(val - dr.Item("sunk"), 2)
                                AdjustAttHts(dr.Item("id"), dr.Item("heightag"))
                                dgPoles.CommitEdit(DataGridEditingUnit.Row, True)
                            End If


                        Case "chainage"


                            ' Only segment chainages are updated here; easting and northing are
                            ' recalculated in dgPoles_RowEditEnding.
                            UpdateSegmentPoleChainage(id, val)


                    End Select
                    AddHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            End Select
        Catch ex As Exception
            ' Remove then Add leaves exactly one subscription whichever point the failure came
            ' from, since RemoveHandler on a detached handler does nothing.
            RemoveHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            AddHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' NewHt is converted to Single on entry, so a DBNull height fails here and is reported;
    ''' RedrawNow is raised only when clsUI reports that some attachment moved.
    ''' </summary>
    Private Sub AdjustAttHts(ID As Object, NewHt As Single)
        Try

            Dim ChangeMade As Boolean = clsUI.CheckForAdjustHt(ID, NewHt)
            If ChangeMade Then RaiseEvent RedrawNow()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Takes the row from the clicked element's DataContext; a ReturnValue above -9999 means the
    ''' dialog produced a chainage, which is written and committed.
    ''' </summary>
    Private Sub CellDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try


            Dim dr As DataRow = e.OriginalSource.datacontext.row

            Dim WdwDist As New wdwRelativeDistance(dr.Item("id"))
            WdwDist.ShowDialog()
            If WdwDist.ReturnValue > -9999 Then
                dr.Item("distance") = WdwDist.ReturnValue
                dgPoles.CommitEdit(DataGridEditingUnit.Cell, True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub


    Private Sub dgPoles_BeginningEdit(sender As Object, e As DataGridBeginningEditEventArgs)
        Try


            ' New rows get sentinels: an empty IDoldValue skips the rename, and OldChainage -1000
            ' makes any valid chainage differ by more than 0.05, so coordinates are always
            ' computed.
            If e.Row.IsNewItem Then
                clsUI.HtOldValue = -1
                clsUI.IDoldValue = ""
                clsUI.OldChainage = -1000
            Else
                Dim dr As DataRow = e.Row.DataContext.row
                clsUI.HtOldValue = dr("heightag")
                clsUI.IDoldValue = dr("id")
                clsUI.OldChainage = dr("distance")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub mnuApplyRules_Click(sender As Object, e As RoutedEventArgs)
        '----apply spacing rules to all the points
        clsUI.ApplySpacingRules()
    End Sub
    ''' <summary>
    ''' On Yes, each selected pole is first removed from the segments and the grid's own delete then
    ''' goes ahead; No or Cancel marks the command handled, which blocks it.
    ''' </summary>
    Private Sub dgPoles_PreviewExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        Try

            Dim Result As MsgBoxResult
            If e.Command.Equals(DataGrid.DeleteCommand) Then
                Result = MsgBox("Are you sure you want to delete this pole?", MsgBoxStyle.YesNoCancel, "Delete Pole")
                If Result = MsgBoxResult.Yes Then

                    For Each row As Object In sender.selectedItems
                        Dim dr As DataRow = row.row
                        Dim id As String = dr.Item("ID")
                        DeleteaPoleFromSegs(id)
                    Next

                Else
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub grdConstructions_RowEditEnding(ByVal sender As Object, ByVal e As System.Windows.Controls.DataGridRowEditEndingEventArgs)
        '' e.Row is the row that is trying to be committed.
        Try
            clsUI.ConstructionRowFinalise(e.Row)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    Private Sub grdConstructions_SelectedCellsChanged(sender As Object, e As SelectedCellsChangedEventArgs)
        Try


            Dim i As Integer = 0
            Debug.Print("sender {0}", sender.ToString)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    Private Sub txtID_TextChanged(sender As Object, e As TextChangedEventArgs)
        clsUI.ID_polesummary = txtID.Text
    End Sub

    ''' <summary>
    ''' Unlike the pole grid, the rows are removed from dt_constr here and the command is marked
    ''' handled, so the grid does not delete them a second time.
    ''' </summary>
    Private Sub grdConstructions_PreviewExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        Try


            Dim Result As MsgBoxResult
            If e.Command.Equals(DataGrid.DeleteCommand) Then
                Result = MsgBox("Are you sure you want to delete this Construction?", MsgBoxStyle.YesNoCancel, "Delete Construction")
                If Result <> MsgBoxResult.Yes Then
                    e.Handled = True
                Else

                    ' SelectedItems is copied first because removing rows changes the live
                    ' selection while it is being enumerated.
                    For Each row As Object In New System.Collections.ArrayList(CType(sender, DataGrid).SelectedItems)
                        Dim dr As DataRow = row.row
                        dt_constr.Rows.Remove(dr)
                    Next
                    e.Handled = True

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Records the description before editing for clsUI, using "" for DBNull.
    ''' </summary>
    Private Sub grdConstructions_BeginningEdit(sender As Object, e As DataGridBeginningEditEventArgs)
        Try


            '---user goes in to edit the description
            If Not IsDBNull(e.Row.Item("descr")) Then
                clsUI.ConstrOldValue = e.Row.Item("descr")
            Else
                clsUI.ConstrOldValue = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' A plant name found in PlantDB fills direction and height and ticks chkPlant1; an unknown
    ''' name leaves the fields as they are.
    ''' </summary>
    Private Sub cmbPlant_DropDownClosed(sender As Object, e As EventArgs)
        Try


            If PlantDB.Contains(cmbPlant.Text) Then
                Dim Ap As aPlant = CType(PlantDB.Item(cmbPlant.Text), aPlant)
                With Ap
                    txtPlantDir.Text = .orientation
                    txtPlantHt.Text = .attachHt
                    chkPlant1.IsChecked = True
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub
    Private Sub mnuAddPoleTypeSet_Click(sender As Object, e As RoutedEventArgs)
        Try


            ' FilterName is read after the modal dialog closes and is passed to
            ' clsUI.InsertPoleTypesByFilter.
            Dim WD As New FilterNameWindow(_apiModel)

            WD.ShowDialog()
            Dim strng As String = WD.FilterName
            WD = Nothing

            clsUI.InsertPoleTypesByFilter(strng)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try

    End Sub

    Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        HasBeenClosed = True
    End Sub



    Private Sub tabPoles_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try

            ' The details tab cannot be shown with no poles; on its first visit the first pole is
            ' selected if none is and the details are refreshed.
            If tabPoles.SelectedIndex = 1 Then
                If dt_profpoles.Rows.Count = 0 Then
                    tabPoles.SelectedIndex = 0
                Else
                    If Not DetailsTabHasBeenClicked Then
                        If lstPolesList.SelectedIndex < 0 Then lstPolesList.SelectedIndex = 0
                        DetailsTabHasBeenClicked = True
                        UpdateGUIforCurrentPole()
                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Validates a finished pole row (ID present, chainage not negative) and fills derived columns;
    ''' it is skipped while FormLoading is True.
    ''' </summary>
    Private Sub dgPoles_RowEditEnding(sender As Object, e As DataGridRowEditEndingEventArgs)
        Try
            If FormLoading Then
                Exit Sub
            End If


            RemoveHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            With e
                Dim row = .Row
                If IsDBNull(row.Item("id")) OrElse row.Item("id").ToString.Trim.Length = 0 Then
                    MsgBox("Insert a Pole ID", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
                    e.Cancel = True
                ElseIf IsDBNull(row.Item("distance")) OrElse row.Item("distance") < 0 Then
                    MsgBox("Insert a valid Chainage", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
                    e.Cancel = True
                Else

                    ' Coordinates are recomputed only if the chainage moved more than 0.05: from
                    ' 120.00 to 120.04 keeps them, while 120.10 looks them up on GroundLine.
                    If Math.Abs(row.Item("distance") - clsUI.OldChainage) > 0.05 Then
                        '---renumber the pole according to its chainage -------------------
                        Dim XY As XY = GroundLine.GetENfromChainage(row.Item("distance"))
                        row.Item("easting") = XY.X
                        row.Item("northing") = XY.Y

                    End If

                    ' A row given only a height gets that as its length with nothing sunk.
                    If IsDBNull(row.Item("length")) And Not IsDBNull(row.Item("heightag")) Then
                        row.Item("length") = row.Item("heightag")
                        row.Item("sunk") = 0
                    End If


                    ' A missing diameter on a round pole is derived from its length by _apiModel.
                    If IsDBNull(row.Item("diam")) And Not IsDBNull(row.Item("length")) Then
                        If IsPoleRound(row.Item("structure")) Then
                            row.Item("diam") = _apiModel.CalcAveDiam(row.Item("length"))
                        Else

                        End If

                    End If
                End If
                ' Under Option Compare Text a change only in case, such as "p1" to "P1", does not
                ' count as a new ID, so RenamePole is not called.
                If clsUI.IDoldValue <> "" AndAlso Not e.Cancel Then
                    If row.Item("id") <> clsUI.IDoldValue Then

                        Dim NewId As String = row.Item("id")
                        RenamePole(NewId, clsUI.IDoldValue)

                    End If
                End If
                AddHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            End With

        Catch ex As Exception
            RemoveHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            AddHandler dgPoles.CellEditEnding, AddressOf dgPoles_CellEditEnding
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' Cancelling keeps the row in edit mode after an error, so the failed values are not
            ' committed.
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Tells the owner the window has gone, after Window_Closing has already set HasBeenClosed.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs)

        RaiseEvent PolesFormClosed()
    End Sub


End Class
