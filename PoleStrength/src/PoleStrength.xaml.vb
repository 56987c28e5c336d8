' Runs a WPF window where a user enters a timber pole's dimensions, species, section type and
' design factors, calculates its strength, and shows, saves or batch-processes the results.
' Window_Loaded fills defaults, the species and degradation lists and the limit-state grid, then
' adds handlers and adjusts the controls for the selected standard. The calculate button copies
' form values into clsCalcModel and ParametersObj. It then runs WPFController's calculation for
' the ground line and, when ParametersObj.WP is set, again at 1.3 m and at a second height, before
' listing each section's results. State is shared through WPFController, ParametersObj,
' clsCalcModel and PoleStrengthGlobals, so the constructor must create WPFController before any
' handler runs. With Option Compare Text, every = and <> string test in this file ignores case.
Option Compare Text

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports WPFcommon.clsWPFcommon


Public Class PoleStrengthWPF
    Private LSCalc As Boolean = False

    ''' <summary>
    ''' Backed by the shared PoleStrengthGlobals._api, so every instance of this window reads and
    ''' writes the same model object.
    ''' </summary>
    Public Property api As PnWModel.clspnwmodel
        Get
            Return PoleStrengthGlobals._api
        End Get
        Set(value As PnWModel.clspnwmodel)
            PoleStrengthGlobals._api = value
        End Set
    End Property


    ''' <summary>
    ''' ID of ground section. 1 = solid round. 2 = centre decay round. 3 = 1 sided decayed round. 4 = 2 sided decayed round. 5 = solid rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Friend Ground_section As Short


    ''' <summary>
    ''' InitializeComponent must run first so the named controls exist. WPFController is built here,
    ''' before Loaded fires, because every later handler calls it. It is not an instance member,
    ''' since the Shared ControllerInit uses it.
    ''' </summary>
    Public Sub New(ByRef TheApi As PnWModel.clspnwmodel)
        InitializeComponent()
        api = TheApi
        WPFController = New clsWPFController(Me)
    End Sub

    ''' <summary>
    ''' The order matters. Checking radSolid fires radSolid_Checked before ParametersObj is assigned
    ''' further down, which is why ResetForWP tests it for Nothing. Defaults are written before
    ''' AddHandlers, so they do not set off the length and height handlers. The standard-specific
    ''' setup runs last, after ControllerInit, so its changes override the generic state.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            radSolid.IsChecked = True

            Call GetLoadNames()

            If LoadSpecies() Then

                Call TextboxDefault()

                lblUnits.Content = "Units:" & vbNewLine &
                                      "Length, height, sunk: metres" & vbNewLine &
                                      "section distances: mm" & vbNewLine &
                                      "Loads: kN,  kN.m"

                Call SetupLSGrid()

                Call SetupComboDegradation()

                Call AddHandlers()

                ' Any stored value other than "20" selects the 50-year option.
                If PnWModel.clspnwmodel.GetPnWOpt("polestrength", "defyears", "20") = "20" Then
                    rad20.IsChecked = True
                Else
                    rad50.IsChecked = True
                End If

                ParametersObj = clsParameters.GetOne
                ControllerInit()

                ' PNW, Lorsalia and Idaho hide the extra wind inputs. DraveNex rearranges the form
                ' and also hides them. Portland and any unknown standard show them, and an unknown
                ' standard also shows a message first.
                Select Case PnWModel.clspnwmodel.StandardToUse
                    Case PnWModel.clspnwmodel.Standards.PNW, PnWModel.clspnwmodel.Standards.Lorsalia, PnWModel.clspnwmodel.Standards.Idaho
                        Call ShowLanvevo(False)
                    Case PnWModel.clspnwmodel.Standards.DraveNex
                        Call SetUpFormForDraveNex()
                        Call ShowLanvevo(False)
                    Case PnWModel.clspnwmodel.Standards.Portland
                        Call ShowLanvevo(True)
                    Case Else
                        MsgBox("Invalid Standard selected", MsgBoxStyle.Information, "Pole Strength")
                        Call ShowLanvevo(True)
                End Select
                lblBuild.Header = "Build " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
            Else
                MsgBox("There is no data in the Database for this module", MsgBoxStyle.Information, "Pole Strength")
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try


    End Sub

    ''' <summary>
    ''' Collapsed, rather than Hidden, lets the remaining controls close up into the space the
    ''' hidden ones used.
    ''' </summary>
    Private Sub ShowLanvevo(ByVal Show As Boolean)

        Try

            For Each itm As Control In {lblLanvevo, lblEn1, lblEn2, lblEn3, chkSubtractWind, txtWindPress, txtPT, txtAveDiam}
                If Show Then
                    itm.Visibility = Visibility.Visible
                Else
                    itm.Visibility = Visibility.Collapsed
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ' load species
    Private Function LoadSpecies() As Boolean
        ' Any exception, including a Nothing species list in the For Each, returns False.
        ' Window_Loaded then reports that there is no data and closes the window.
        Try
            Dim ThisList As New List(Of String)
            ThisList = WPFController.SpeciesList
            For Each species As String In ThisList
                cmbSpecies.Items.Add(species)
            Next
            cmbSpecies.SelectedIndex = 0
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets LSCalc to False before calling the controller's refresh methods, so the initial state
    ''' matches the safety-factor method whatever tab the form opens on.
    ''' </summary>
    Private Shared Sub ControllerInit()
        Try
            WPFController.LSCalc = False
            WPFController.ShavedTicked()
            WPFController.SteamedTicked()
            WPFController.SpeciesSelectionChanged()
            WPFController.Calckd()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the nine entries two per row: y steps 0, 2, 4, 6, 8, giving five rows. Label x goes
    ''' in column 2x and its text box in column 2x+1. In the last row only index 8 ("Degradation
    ''' factor") exists, so the y + x &lt; Count test skips its second pair. Pairs follow the
    ''' dictionary's enumeration order.
    ''' </summary>
    Private Sub SetupLSGrid()
        Try
            Dim Items As New Dictionary(Of String, String) From {
                {"Diameter taper", "diamtaper"},
                {"Mid Length taper", "midtaper"},
                {"Timber Density", "density"},
                {"Duration factor 1", "duration1"},
                {"Duration factor 2", "duration2"},
                {"Compressive factor", "compressive"},
                {"Effective length factor", "efflen"},
                {"Immaturity factor", "immaturity"},
                {"Degradation factor", "degrad"}
            }

            Dim RowDef As RowDefinition
            Dim lbl As Label
            Dim txt As TextBox
            Dim x, y As Short

            For y = 0 To Items.Count - 1 Step 2
                RowDef = New RowDefinition()
                LSgrid.RowDefinitions.Add(RowDef)

                For x = 0 To 1
                    If y + x < Items.Count Then
                        lbl = New Label
                        lbl.Content = Items.Keys(y + x)
                        txt = New TextBox
                        ' Each dynamic text box is named "txt" plus the dictionary value, for
                        ' example "txtdiamtaper".
                        txt.Name = "txt" & Items(Items.Keys(y + x))
                        ' RowDefinitions.Count - 1 is the row just added, so rows already defined
                        ' on LSgrid stay above the generated ones.
                        Call Grid.SetRow(lbl, LSgrid.RowDefinitions.Count - 1)
                        Call Grid.SetColumn(lbl, 0 + x * 2)
                        Call Grid.SetRow(txt, LSgrid.RowDefinitions.Count - 1)
                        Call Grid.SetColumn(txt, 1 + x * 2)
                        LSgrid.Children.Add(lbl)
                        LSgrid.Children.Add(txt)
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    Private Sub TextboxDefault()
        Try
            txtLen.Text = PnWModel.clspnwmodel.GetPnWOpt("poles", "defaultpolelen", "12.5")
            ' Sunk depth = length × sinka + sinkb, rounded to 2 places. With the defaults: 12.5 ×
            ' 0.1 + 0.6 = 1.85 m, so the height above ground below is 12.5 − 1.85 = 10.65 m. The
            ' text values are converted to numbers implicitly.
            txtSunk.Text = Math.Round((txtLen.Text * PnWModel.clspnwmodel.GetPnWOpt("poles", "sinka", ".1")) + PnWModel.clspnwmodel.GetPnWOpt("poles", "sinkb", ".6"), 2)
            txtHt.Text = Math.Round(txtLen.Text - txtSunk.Text, 2)
            txtGnd.Text = "300"
            txtk20.Text = "1"
            txtAveDiam.Text = "250"
            txtWindPress.Text = "750"
            txtPT.Text = "1.1"
            txtphi.Text = "0.9"
            txtdur1.Text = 1
            txtdur2.Text = 0.57
            txtaddLoad.Text = PnWModel.clspnwmodel.GetPnWOpt("polestrength", "addload", "2000").ToString
            txtcompress.Text = "1.2"
            txtefflenFactor.Text = "1.15"
            txtID.Text = ""


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' Sample inputs that agree with each other: 12.5 − 1.85 = 10.65.
    ''' </summary>
    Private Sub tempvals()
        txtLen.Text = "12.5"
        txtSunk.Text = "1.85"
        txtHt.Text = "10.65"
        txtGnd.Text = "383"
        txtSolid1.Text = "55"
    End Sub

    ''' <summary>
    ''' The handlers go on only after the defaults and lists are filled, so loading does not trigger
    ''' them. ControllerInit makes the first calls to these controller methods itself. txtSunk
    ''' shares the length handler because both feed the height calculation.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler tabMethod.SelectionChanged, AddressOf tabMethod_SelectionChanged
        AddHandler cmbDegrad.SelectionChanged, AddressOf WPFController.Calckd

        AddHandler chkShaved.Checked, AddressOf WPFController.ShavedTicked
        AddHandler chkShaved.Unchecked, AddressOf WPFController.ShavedTicked
        AddHandler chkSteamed.Checked, AddressOf WPFController.SteamedTicked
        AddHandler chkSteamed.Unchecked, AddressOf WPFController.SteamedTicked
        AddHandler cmbSpecies.SelectionChanged, AddressOf WPFController.SpeciesSelectionChanged
        AddHandler txtLen.TextChanged, AddressOf txtLen_TextChanged
        AddHandler txtSunk.TextChanged, AddressOf txtLen_TextChanged
        AddHandler txtHt.TextChanged, AddressOf txtHt_TextChanged
    End Sub

    ''' <summary>
    ''' Runs after AddHandlers, so setting SelectedIndex to 1 raises tabMethod_SelectionChanged.
    ''' That resets WPFController.LSCalc from that tab's header, replacing the False set by
    ''' ControllerInit.
    ''' </summary>
    Private Sub SetUpFormForDraveNex()
        Try
            tabMethod.SelectedIndex = 1
            lblS1.Content = "Good Wood"
            lblD1.Content = "Diameter @ 1.3"
            lblD2.Content = "Good Wood @ 1.3"

            lblD1.Background = Brushes.Khaki
            lblD2.Background = lblD1.Background
            txtDecay1.Background = lblD1.Background
            txtDecay2.Background = lblD1.Background

            lblDiam10.Background = Brushes.PaleGoldenrod
            lblGW10.Background = lblDiam10.Background
            txtDiam10.Background = lblDiam10.Background
            txtGW10.Background = lblDiam10.Background
            txtSectionHt2.Background = lblDiam10.Background

            ' Widens the first label column of the generated limit-state grid to a fixed 120
            ' pixels.
            LSgrid.ColumnDefinitions(0).Width = New GridLength(120, GridUnitType.Pixel)

            tabMethod.Width = tabMethod.Width + 30


            Dim objarray As Object()
            ' The arrays are typed Object, so the Visibility assignments are late-bound.
            objarray = {lblEffLen, lblS2, txtSolid2, cmbDegrad}
            For Each ctrl In objarray
                ' Hidden keeps the controls' layout space, unlike the Collapsed used in
                ' ShowLanvevo.
                ctrl.Visibility = Windows.Visibility.Hidden
            Next

            objarray = {chkSSP, txtGW10, txtDiam10, lblDiam10, lblPoleAge, txtPoleAge, radGnd, stkHt2, lblGW10, rad10, rad13, lblSave, chkUsePhi, txtSecondFactorLabel, lblkdFactor, lblkdResult}
            For Each ctrl In objarray
                ctrl.Visibility = Windows.Visibility.Visible
            Next

            ' These inputs stay visible but read-only, so their default values still show.
            For Each ctrl As Control In {chkShaved, chkSteamed, rad1Sided, rad2Sided, radRect, WStab, txtk20, txtefflenFactor, txtbending, txtprocessing, txtcompressionShave, txtkd, txtdiamtaper, txtmidtaper, txtdur1, txtdur2, txtcompress, txtdensity}
                ctrl.IsEnabled = False
            Next

            rad20.IsEnabled = False
            ' DraveNex runs are fixed to the 50-year life.
            rad50.IsChecked = True


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub


    ''' <summary>
    ''' The list order fixes the SelectedIndex each degradation class has: 0 is treated softwood,
    ''' through 3 for untreated class 2.
    ''' </summary>
    Private Sub SetupComboDegradation()
        With cmbDegrad
            .Items.Add("Treated Softwood")
            .Items.Add("Treated Hardwood")
            .Items.Add("Untreated, Class 1")
            .Items.Add("Untreated, Class 2")
        End With
        cmbDegrad.SelectedIndex = 0
    End Sub

    Private Sub ClearResults()
        txtResults.Text = ""
        txtResults2.Text = ""
        lblkdResult.Content = ""
    End Sub

    ''' <summary>
    ''' Any change to an input clears the shown results, so old results never sit beside edited
    ''' inputs. It is wired with Handles, so it also fires while TextboxDefault writes the defaults
    ''' at load.
    ''' </summary>
    Private Sub ResetResults() Handles txtLen.TextChanged, txtSunk.TextChanged, txtHt.TextChanged,
            cmbSpecies.DropDownClosed, chkSSP.Click, chkBolted.Click,
            radSolid.Click, radCentre.Click, rad1Sided.Click, rad2Sided.Click, radRect.Click,
            txtSolid1.TextChanged, txtDecay1.TextChanged, txtSolid2.TextChanged, txtDecay2.TextChanged,
            txtGnd.TextChanged, txtTipDiam.TextChanged, txtDiam10.TextChanged, txtGW10.TextChanged,
            txtPoleAge.TextChanged, rad20.Click, rad50.Click, chkShaved.Click, chkSteamed.Click,
            txtdensity.TextChanged, txtcompress.TextChanged, txtcompressionShave.TextChanged
        ClearResults()
    End Sub

    ''' <summary>
    ''' A solid round section uses no decay or solid-core measurements, so all four boxes are
    ''' disabled. ResetForWP may then re-enable the decay boxes.
    ''' </summary>
    Private Sub radSolid_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles radSolid.Checked
        Try
            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = False
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Ground_section = 1
            ResetForWP()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' With ParametersObj.WP set, both decay boxes are enabled and S1 is relabelled "Good Wood",
    ''' whatever section radio is chosen. DoTheCalcFromTheForm uses txtDecay1 being filled to decide
    ''' on the 1.3 m calculation.
    ''' </summary>
    Private Sub ResetForWP()
        If Not IsNothing(ParametersObj) Then
            If ParametersObj.WP Then
                txtDecay1.IsEnabled = True
                txtDecay2.IsEnabled = True
                lblS1.Content = "Good Wood"
            End If
        End If
    End Sub

    ''' <summary>
    ''' A centre-decayed section needs both solid-core widths but no decay depths.
    ''' </summary>
    Private Sub radCentre_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles radCentre.Checked
        Try
            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = True
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Call ResetForWP()
            Ground_section = 2
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' A decay on one side needs only the first decay and solid pair.
    ''' </summary>
    Private Sub rad1Sided_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles rad1Sided.Checked
        Try
            txtDecay1.IsEnabled = True
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Call ResetForWP()
            Ground_section = 3
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' A decay on both sides enables all four section measurements.
    ''' </summary>
    Private Sub rad2Sided_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles rad2Sided.Checked
        Try
            txtDecay1.IsEnabled = True
            txtDecay2.IsEnabled = True
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = True
            lblGnd.Content = "Ground Diameter"
            lblS1.Content = "Solid 1"
            Call ResetForWP()

            Ground_section = 4
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' A rectangular section reuses the ground and solid-1 boxes as face and side widths, so only
    ''' their labels change.
    ''' </summary>
    Private Sub radRect_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles radRect.Checked
        Try
            txtDecay1.IsEnabled = False
            txtDecay2.IsEnabled = False
            txtSolid1.IsEnabled = True
            txtSolid2.IsEnabled = False
            lblGnd.Content = "Face"
            lblS1.Content = "Side"
            Call ResetForWP()

            Ground_section = 5
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' Builds two parallel columns: names go into txtResults and values into txtResults2. Each
    ''' block (ground line, 1.3 m, second height) starts with a newline, and a Nothing dictionary
    ''' adds an empty block. The values come from _dictResults, not from the argument.
    ''' </summary>
    Private Sub DisplayResults(Optional ByVal dictResults As Dictionary(Of String, String) = Nothing)
        Try

            Dim dictResultsTopSection As New Dictionary(Of String, String)

            txtResults.Text = "RESULTS"
            txtResults2.Text = ""

            ' add values to textbox
            dictResultsTopSection = _dictResults

            For Each cl In {dictResultsTopSection, dictResultsAt13, dictResultsAt3rdHt}
                Dim results() As String
                results = GetResultsString(cl)
                txtResults.Text &= vbNewLine & results(0)
                txtResults2.Text &= vbNewLine & results(1)

            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    ''' <summary>
    ''' Returns {names, values}. Each line ends in a newline, so row n of one column matches row n
    ''' of the other. Keys starting with "_" are skipped, and "weightAboveCritical" is never listed.
    ''' Example: keys {"_a", "Moment", "phiN"} with WP False gives names "Moment" plus a newline.
    ''' </summary>
    Private Function GetResultsString(ByVal cl As Dictionary(Of String, String)) As String()
        Dim Results As String = ""
        Dim Values As String = ""

        If Not IsNothing(cl) Then
            With cl.Keys
                For i As Short = 0 To .Count - 1
                    If Not .ElementAtOrDefault(i).StartsWith("_") Then
                        ' Under WP, phiN is shown as compression capacity and replaces "Vertical
                        ' strength", which is skipped below. Otherwise phiN is omitted.
                        If .ElementAtOrDefault(i) = "phiN" Then
                            If ParametersObj.WP Then
                                Results &= "Compression Capacity (ΦN)" & vbNewLine
                                Values &= cl(.ElementAtOrDefault(i)) & vbNewLine
                            End If

                        Else
                            If (.ElementAtOrDefault(i) = "Vertical strength") AndAlso ParametersObj.WP Then
                                Continue For
                            ElseIf Not {"weightAboveCritical", "phiN"}.Contains(.ElementAtOrDefault(i)) Then
                                Results &= .ElementAtOrDefault(i) & vbNewLine
                                Values &= cl(.ElementAtOrDefault(i)) & vbNewLine
                            End If
                        End If


                    End If
                Next
            End With
            Return {Results, Values}
        Else
            Return {"", ""}
        End If

    End Function

    Private Sub PrintMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            WPFController.PrintPDF()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' Only the tab whose header is "Safety Factor Method" (case-insensitive) turns LSCalc off, and
    ''' every other tab turns it on. The handler reads tabMethod.SelectedItem rather than the event
    ''' args, so a SelectionChanged bubbling up from a selector inside the tabs gives the same
    ''' result.
    ''' </summary>
    Private Sub tabMethod_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If tabMethod.SelectedItem.header = "Safety Factor Method" Then
                WPFController.LSCalc = False
            Else
                WPFController.LSCalc = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try

    End Sub

    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles mnuClear.Click
        ClearResults()

        Call ClearEntries()


    End Sub

    Private Sub ClearEntries()
        Try
            ClearAllVisibleTextboxes(Me)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub

    ''' <summary>
    ''' Keeps height = length − sunk, rounded to 2 places, but only when both boxes parse as Single.
    ''' For example, 12.5 and 1.85 give 10.65.
    ''' </summary>
    Private Sub txtLen_TextChanged(sender As Object, e As TextChangedEventArgs)
        If TxtValidSingle(txtLen) And TxtValidSingle(txtSunk) Then
            txtHt.Text = Math.Round(TxtToSingle(txtLen) - TxtToSingle(txtSunk), 2).ToString
        End If
    End Sub

    ''' <summary>
    ''' Works the other way: sunk = length − height. Writing txtSunk fires txtLen_TextChanged, which
    ''' then rewrites txtHt from the new sunk value.
    ''' </summary>
    Private Sub txtHt_TextChanged(sender As Object, e As TextChangedEventArgs)
        If TxtValidSingle(txtHt) And TxtValidSingle(txtLen) Then
            txtSunk.Text = Math.Round(TxtToSingle(txtLen) - TxtToSingle(txtHt), 2).ToString
        End If
    End Sub

    Private Sub Menu_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)

        MsgBox("Module version " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString,
               MsgBoxStyle.Information, "Module version")
    End Sub

    ''' <summary>
    ''' The dialog's result is not checked, so the box receives whatever FileName holds after the
    ''' dialog closes.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
        Try
            Dim dlg As New Microsoft.Win32.OpenFileDialog
            With dlg
                .Filter = "*.xls|*.xls|*.xlsx|*.xlsx"
                .FileName = txtFilename.Text
                .ShowDialog()
                txtFilename.Text = .FileName
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name())
        End Try
    End Sub


    ''' <summary>
    ''' Parses with the current culture, and the parsed value is thrown away.
    ''' </summary>
    Private Function TxtValidSingle(ByVal tb As TextBox) As Boolean
        Dim T As Single
        If Single.TryParse(tb.Text, T) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' An empty box gives 0. Any other text goes through CSng, which throws if it is not numeric,
    ''' so callers test TxtValidSingle first.
    ''' </summary>
    Private Function TxtToSingle(ByVal tb As TextBox) As Single
        If tb.Text.Length > 0 Then
            Return CSng(tb.Text)
        End If
        Return 0
    End Function

    Private Sub mnuClose_Click(sender As Object, e As RoutedEventArgs) Handles mnuClose.Click, mnuExit2.Click
        Me.Close()
    End Sub

    Private Sub btnCalc_Click(sender As Object, e As RoutedEventArgs)

        Call DoTheCalcFromTheForm()

    End Sub

    ''' <summary>
    ''' Each case runs with the flags set for its section. Is2ndCalc and Is3rdCalc are set in
    ''' opposite pairs, so only one is True during the later runs. SectionDims collects a heading
    ''' per run, for example "At ground line", "At 1.3m", "At 3.0m" when SectionHt2 is 3. Results
    ''' are displayed, and the factor table is built, only after all runs finish.
    ''' </summary>
    Private Sub DoTheCalcFromTheForm()

        clsCalcModel.ResetForCalc()

        PushAnyValuesToController()
        SectionDims = "At ground line" & vbNewLine
        WPFController.CalculateOnePoleStrengthCaseFromForm()


        ' At 1.3m
        If ParametersObj.WP AndAlso txtDecay1.Text <> "" Then
            Add2("calc at 1.3", 0)
            clsCalcModel.Is2ndCalc = True
            clsCalcModel.Is3rdCalc = False

            SectionDims &= vbNewLine & "At 1.3m" & vbNewLine
            WPFController.CalculateOnePoleStrengthCaseFromForm()
        End If

        If ParametersObj.WP AndAlso txtDiam10.Text <> "" Then
            Add2("calc at 3rd ht", 0)
            clsCalcModel.Is3rdCalc = True
            clsCalcModel.Is2ndCalc = False
            SectionDims &= vbNewLine & "At " & ParametersObj.SectionHt2.ToString("0.0") & "m" & vbNewLine
            WPFController.CalculateOnePoleStrengthCaseFromForm()
        End If

        DisplayResults(_dictResults)  ' display the results from section 1

        clsCalcModel.GenerateTableFromFactors()
    End Sub

    ''' <summary>
    ''' Calls the section-height handler directly with Nothing arguments, since it ignores them.
    ''' This copies the height into ParametersObj even if the text never changed.
    ''' </summary>
    Private Sub PushAnyValuesToController()
        txtSectionHt2_TextChanged(Nothing, Nothing)
        clsCalcModel.GroundlineDiameter = TextBoxToSingle(txtGnd)
        clsCalcModel.TipDiameter = TextBoxToSingle(txtTipDiam)

    End Sub
    Private Sub mnuFactors_Click(sender As Object, e As RoutedEventArgs)
        ShowFactors()
    End Sub

    ''' <summary>
    ''' Opens a modal window bound to the default view of the shared factor table.
    ''' </summary>
    Private Sub ShowFactors()

        Dim w As New DisplayFactors
        w.gridFactors.ItemsSource = PoleStrengthGlobals.dtFactors.DefaultView
        w.ShowDialog()

    End Sub

    Private Sub rad20_Click(sender As Object, e As RoutedEventArgs)

    End Sub
    Private Sub rad50_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub chkBolted_Click(sender As Object, e As RoutedEventArgs)

        ParametersObj.Bolted = chkBolted.IsChecked


    End Sub

    ''' <summary>
    ''' ParametersObj.PoleAge is updated after the enable state, and a Nothing ParametersObj ends up
    ''' in the Catch message.
    ''' </summary>
    Private Sub txtPoleAge_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try

            ' Blank or "0" means a new pole, so the pole life choice (50 years only under DraveNex)
            ' and tip diameter become editable. Any other text, including " 0" or "00", disables them.
            If txtPoleAge.Text = "0" Or txtPoleAge.Text = "" Then
                rad20.Content = "20 years"
                rad50.Content = "50 years"
                rad20.IsEnabled = PnWModel.clspnwmodel.StandardToUse <> PnWModel.clspnwmodel.Standards.DraveNex
                rad50.IsEnabled = True
                txtTipDiam.IsEnabled = True
            Else
                rad20.IsEnabled = False
                rad50.IsEnabled = False
                txtTipDiam.IsEnabled = False
            End If
            ParametersObj.PoleAge = TextBoxToSingle(txtPoleAge)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "txtPoleAge_TextChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Both objects can still be Nothing when the text changes during load, so the diameter is only
    ''' passed on once they exist.
    ''' </summary>
    Private Sub txtGnd_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Not IsNothing(clsCalcModel) AndAlso (Not IsNothing(ParametersObj))) Then
            clsCalcModel.GroundlineDiameter = TextBoxToSingle(txtGnd)
        End If
    End Sub

    ''' <summary>
    ''' The label always follows the text. The height reaches ParametersObj only after Window_Loaded
    ''' has assigned it.
    ''' </summary>
    Private Sub txtSectionHt2_TextChanged(sender As Object, e As TextChangedEventArgs)
        lblGW10.Content = "Good Wood @ " & txtSectionHt2.Text.Trim

        If Not IsNothing(ParametersObj) Then _
            ParametersObj.SectionHt2 = TextBoxToSingle(txtSectionHt2)
    End Sub

    ''' <summary>
    ''' The set name is stored on the controller first, so later single-pole saves in GetSetName
    ''' default to it.
    ''' </summary>
    Private Sub btnProcessBatch_Click(sender As Object, e As RoutedEventArgs)
        Try

            With New ProcessBatchFile
                .FileToProcess = txtFilename.Text
                .SavePolesToDB = chkSavePoles.IsChecked
                .PermTemp = radPermSave.IsChecked
                WPFController.SetName = txtSetname.Text
                .SetName3 = WPFController.SetName
                .Process()
            End With


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Removing the window from the shared OpenForms list stops that list from holding on to the
    ''' closed window.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs)
        PnWModel.clspnwmodel.OpenForms.Remove(Me)
    End Sub

    Private Sub mnuSavePoleTemp_Click(sender As Object, e As RoutedEventArgs)
        Call GetSetName()

        WPFController.SavePoletoDB(False)
    End Sub

    Private Sub mnuSavePole_Click(sender As Object, e As RoutedEventArgs)
        Call GetSetName()

        WPFController.SavePoletoDB(True)
    End Sub

    ''' <summary>
    ''' An empty set name defaults to "Custom". InputBox returns an empty string on Cancel, so a
    ''' cancelled prompt still saves with a blank set name, and the next prompt offers "Custom"
    ''' again.
    ''' </summary>
    Private Sub GetSetName()
        If WPFController.SetName = "" Then
            WPFController.SetName = "Custom"
        End If

        WPFController.SetName = InputBox("Enter a set name for this pole", "Save Pole", WPFController.SetName)
    End Sub

    ''' <summary>
    ''' Keeps the controller's pole ID in step with every keystroke. TextboxDefault sets it to empty
    ''' at load.
    ''' </summary>
    Private Sub txtID_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try

            WPFController.PoleID = txtID.Text
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ":" & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
End Class
