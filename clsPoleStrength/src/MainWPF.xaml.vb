' Code-behind for a WPF pole strength window that fills its inputs with defaults, many read from
' the option store through api.GetPnWOpt, and hands calculation, saving and printing to the
' clsWPFController built with a reference to this window. Window_Loaded sets the defaults first,
' then wires control events to the controller, then calls the controller handlers once directly so
' its state matches the starting selections. The controller returns results through
' PSInterface.LoadInResults, which reads clsCont.colResults. The section-shape radio buttons
' record their choice in Ground_section. A one-second timer closes the window once
' Globals.PoleStrengthClose is set.
Option Compare Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports System.Reflection
Imports Microsoft.Win32
Imports BririRex
Partial Public Class MainWPF
    Implements PSInterface
    ''' <summary>
    ''' Polls the shared close flag; MainWPF_Closed stops it and detaches its handler.
    ''' </summary>
    Dim tmr As New System.Windows.Threading.DispatcherTimer

    Dim clsCont As New clsPoleStrength.clsWPFController(Me)
    'Declare API 
    Dim api As New clsBririRex
    Dim LSCalc As Boolean = False
    ''' <summary>
    ''' Section shape code set by the radio handlers: 1 solid, 2 centre, 3 one-sided, 4 two-sided, 5
    ''' rectangular.
    ''' </summary>
    Friend Ground_section As Int16


    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try


            tmr.Interval = TimeSpan.FromSeconds(1)
            AddHandler tmr.Tick, AddressOf tmr_tick
            tmr.Start()
            ' Checking this fires radSolid_Checked, so Ground_section starts at 1 with the decay
            ' and solid boxes disabled.
            radSolid.IsChecked = True

            'Load List of Species into dropbox and select default 
            Dim cSp As New List(Of String)
            cSp = clsCont.SpeciesList()

            For Each s As String In cSp
                cmbSpecies.Items.Add(s)
            Next
            ' SelectionChanged is not wired yet, so this does not reach the controller;
            ' SpeciesSelectionChanged is called explicitly at the end instead.
            cmbSpecies.SelectedIndex = 0

            'defaults
            txtLen.Text = api.GetPnWOpt("poles", "defaultpolelen", "11")
            ' Sunk depth is length times sinka plus sinkb, and the text is converted to numbers
            ' implicitly; with the fallbacks, 11 * 0.1 + 0.6 = 1.7, so the height on the next line
            ' is 11 - 1.7 = 9.3.
            txtSunk.Text = Math.Round(txtLen.Text * api.GetPnWOpt("poles", "sinka", ".1") + api.GetPnWOpt("poles", "sinkb", ".6"), 2)
            txtHt.Text = Math.Round(txtLen.Text - txtSunk.Text, 2)
            txtGnd.Text = "300"


            txtk20.Text = "1"
            txtAveDiam.Text = "250"
            txtWindPress.Text = "750"
            txtPT.Text = "1.1"
            lblUnits.Content = "Units:" & vbNewLine &
                                "Length, height, sunk: metres" & vbNewLine &
                                "section distances: mm" & vbNewLine &
                                "Loads: kN,  kN.m"

            ' Maps each visible caption to a suffix; each generated TextBox is named "txt" plus
            ' the suffix, for example "txtdensity".
            Dim dict As New Dictionary(Of String, String)
            dict.Add("Diameter taper", "diamtaper")
            dict.Add("Mid Length taper", "midtaper")
            dict.Add("Timber Density", "density")
            dict.Add("Duration factor 1", "duration1")
            dict.Add("Duration factor 2", "duration2")
            dict.Add("Compressive factor", "compressive")
            dict.Add("Effective length factor", "efflen")
            dict.Add("Immaturity factor", "immaturity")
            dict.Add("Degradation factor", "degrad")

            Dim row As RowDefinition
            Dim lbl As Label
            Dim txt As TextBox
            ' Lays the pairs out two per grid row: row r holds the entries at positions r and r+1,
            ' with labels in columns 0 and 2 and text boxes in columns 1 and 3. With nine entries,
            ' r runs 0, 2, 4, 6, 8, and the last row holds only "Degradation factor" because
            ' position 9 fails the Count check.
            For r As Int16 = 0 To dict.Count - 1 Step 2
                row = New RowDefinition
                LSgrid.RowDefinitions.Add(row)
                For c As Int16 = 0 To 1
                    If r + c < dict.Count Then
                        lbl = New Label
                        lbl.Content = dict.Keys(r + c)
                        txt = New TextBox
                        txt.Name = "txt" & dict(dict.Keys(r + c))

                        Grid.SetRow(lbl, LSgrid.RowDefinitions.Count - 1)
                        Grid.SetColumn(lbl, 0 + (c * 2))
                        Grid.SetRow(txt, LSgrid.RowDefinitions.Count - 1)
                        Grid.SetColumn(txt, 1 + (c * 2))
                        LSgrid.Children.Add(lbl)
                        LSgrid.Children.Add(txt)
                    End If
                Next
            Next


            With cmbDegrad
                .Items.Add("Full length softwood")
                .Items.Add("Full length hardwood")
                .Items.Add("Durability class 1")
                .Items.Add("Durability class 2")
            End With
            ' As with the species list, Calckd is not wired yet and is called directly below.
            cmbDegrad.SelectedIndex = 0


            'Handlers
            AddHandler btnCalc.Click, AddressOf clsCont.CalcPS
            AddHandler tabMethod.SelectionChanged, AddressOf tabMethod_SelectionChanged
            AddHandler cmbDegrad.SelectionChanged, AddressOf clsCont.Calckd
            AddHandler chkShaved.Checked, AddressOf clsCont.ShavedTicked
            AddHandler chkShaved.Unchecked, AddressOf clsCont.ShavedTicked
            AddHandler chkSteamed.Checked, AddressOf clsCont.SteamedTicked
            AddHandler chkSteamed.Unchecked, AddressOf clsCont.SteamedTicked
            AddHandler cmbSpecies.SelectionChanged, AddressOf clsCont.SpeciesSelectionChanged
            AddHandler mnuSavePole.Click, AddressOf clsCont.SavePoletoDB
            clsCont.LSCalc = False
            ' Option Compare Text makes this string comparison case-insensitive; any stored value
            ' other than "20" selects the 50-year option.
            If api.GetPnWOpt("polestrength", "defyears", "20") = "20" Then
                rad20.IsChecked = True
            Else
                rad50.IsChecked = True
            End If
            txtphi.Text = "0.9"
            txtdur1.Text = 1
            txtdur2.Text = 0.57
            txtaddLoad.Text = api.GetPnWOpt("polestrength", "addload", "2000").ToString
            txtcompress.Text = "1.2"
            txtefflen.Text = "1.15"

            clsCont.LSCalc = False
            ' Called without event arguments to bring the controller into line with the defaults
            ' set above.
            clsCont.ShavedTicked()
            clsCont.SteamedTicked()
            clsCont.Calckd()
            clsCont.SpeciesSelectionChanged()
        Catch ex As Exception
            ' Every handler in this window reports failures this way, with the failing method's
            ' name as the caption.
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub ClearResults()
        txtResults.Text = ""
        txtResults2.Text = ""
    End Sub
    ''' <summary>
    ''' Takes no parameters; VB relaxed delegate conversion still lets AddHandler attach it to Tick.
    ''' </summary>
    Private Sub tmr_tick()
        If Globals.PoleStrengthClose Then Close()
    End Sub

    ''' <summary>
    ''' Stops the timer so it no longer ticks for a window that has closed.
    ''' </summary>
    Private Sub MainWPF_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        tmr.Stop()
        RemoveHandler tmr.Tick, AddressOf tmr_tick
    End Sub

    ''' <summary>
    ''' Each shape handler enables only the decay and solid inputs that shape uses and sets
    ''' Ground_section; this one disables all four.
    ''' </summary>
    Private Sub radSolid_Checked(sender As Object, e As RoutedEventArgs) Handles radSolid.Checked
        Try

            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = False
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Ground_section = 1
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Centre shape: both solid inputs are on and both decay inputs are off.
    ''' </summary>
    Private Sub radCentre_Checked(sender As Object, e As RoutedEventArgs) Handles radCentre.Checked
        Try

            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = True
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Ground_section = 2
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' One-sided shape: only the first decay and first solid inputs are on.
    ''' </summary>
    Private Sub rad1Sided_Checked(sender As Object, e As RoutedEventArgs) Handles rad1Sided.Checked
        Try

            txtDecay1.IsEnabled = True
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Ground_section = 3
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Two-sided shape: all four inputs are on.
    ''' </summary>
    Private Sub rad2Sided_Checked(sender As Object, e As RoutedEventArgs) Handles rad2Sided.Checked
        Try

            txtDecay1.IsEnabled = True
            txtDecay2.IsEnabled = True
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = True
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Ground_section = 4
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rectangular shape: the ground and first-section labels are renamed to face and side, and
    ''' only the first solid input is used.
    ''' </summary>
    Private Sub radRect_Checked(sender As Object, e As RoutedEventArgs) Handles radRect.Checked
        Try

            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Face"
            lblS1.Content = "Side"
            Ground_section = 5
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Builds two aligned columns from the controller's result dictionary: names go under a
    ''' "RESULTS" header and values under a blank line, so each value sits level with its name. For
    ''' example, one entry {"Moment","12.3"} gives "RESULTS/Moment/" and "/12.3/".
    ''' </summary>
    Sub LoadInResults() Implements PSInterface.LoadInResults
        Try

            Dim dict As New Dictionary(Of String, String)
            ' The empty dictionary created above is replaced by the controller's collection.
            dict = clsCont.colResults
            Dim res As String = ""
            Dim vals As String = ""
            With dict.Keys
                For i As Int16 = 0 To .Count - 1
                    res = res & .ElementAtOrDefault(i) & vbNewLine
                    vals = vals & dict.Item(.ElementAtOrDefault(i)) & vbNewLine

                Next
            End With
            txtResults.Text = "RESULTS" & vbNewLine & res
            txtResults2.Text = vbNewLine & vals

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub PrintMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try

            clsCont.PrintPDF()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnuSwitch_Click(sender As Object, e As RoutedEventArgs) Handles mnuSwitch.Click
        Try

            ' Stores window option "1" and reloads the options before opening the Version2 window,
            ' which receives the shared Globals, and then closes this one.
            api.SetPnWOpt("polestrength", "window", "1")
            api.LoadOpts()
            Dim f As New Version2(Globals)
            f.LoadWindow()
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub tabMethod_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            ' Only the "Safety Factor Method" tab clears LSCalc; any other tab sets it.
            If tabMethod.SelectedItem.header = "Safety Factor Method" Then
                clsCont.LSCalc = False
            Else
                clsCont.LSCalc = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub mnuClear_Click(sender As Object, e As RoutedEventArgs) Handles mnuClear.Click
        ClearResults()
    End Sub

    Private Sub txtLen_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtLen.TextChanged
        ' Height is refreshed only when both length and sunk parse as Single; otherwise the old
        ' height is left in place. For example, 11 and 1.7 give 9.3.
        If TxtValidSingle(txtLen) And TxtValidSingle(txtSunk) Then
            txtHt.Text = Math.Round((TxtToSingle(txtLen) - TxtToSingle(txtSunk)), 2).ToString()
        Else
        End If
    End Sub


    ''' <summary>
    ''' Same calculation as txtLen_TextChanged, so editing either input refreshes the height.
    ''' </summary>
    Private Sub txtSunk_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSunk.TextChanged
        If TxtValidSingle(txtLen) And TxtValidSingle(txtSunk) Then
            txtHt.Text = Math.Round((TxtToSingle(txtLen) - TxtToSingle(txtSunk)), 2).ToString()
        Else
        End If
    End Sub

    Private Sub Menu_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        MsgBox("Module version " + Assembly.GetExecutingAssembly().GetName().Version.ToString(), MsgBoxStyle.Information, "Module version")
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
        Try

            Dim FileDialog As New OpenFileDialog
            With FileDialog
                ' Filter entries come in description and pattern pairs, giving separate .xls and
                ' .xlsx choices.
                .Filter = "*.xls|*.xls|*.xlsx|*.xlsx"
                .FileName = txtFilename.Text
                ' The dialog result is not checked; the text box gets whatever FileName holds
                ' afterwards, and FileName starts as the current box text.
                .ShowDialog()
                txtFilename.Text = .FileName
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Returns whether the text parses as a Single under the current culture; the parsed value
    ''' itself is discarded.
    ''' </summary>
    Private Function TxtValidSingle(ByVal tb As TextBox) As Boolean
        Dim str As String = tb.Text
        Dim val As Single
        If Single.TryParse(str, val) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Empty text gives 0; the callers here use it only after TxtValidSingle has accepted both
    ''' boxes.
    ''' </summary>
    Private Function TxtToSingle(ByVal tb As TextBox) As Single
        If tb.Text.Length > 0 Then
            Return CSng(tb.Text)
        Else
            Return 0
        End If
    End Function

    Private Sub mnuClose_Click(sender As Object, e As RoutedEventArgs) Handles mnuClose.Click
        Close()
    End Sub

    Private Sub btnProcessBatch_Click(sender As Object, e As RoutedEventArgs)
        MsgBox("Not functional", MsgBoxStyle.Information, "Batch process")
    End Sub
End Class
