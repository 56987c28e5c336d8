Option Compare Text

#Region "Imports"

Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports PnWModel
Imports PnWModel.clspnwmodel
Imports SagFromField
Imports MEScalc
Imports Structures
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports WPFCustom

#End Region

Public Class SagTension
#Region "Structures and classes"
    Dim clsModel As clsSagTensCalcs
#End Region

    Public Property SagFromField() As Single
        Get
        End Get
        Set(value As Single)
            ' txtSag is a MyTextbox, which is used as a TextBox elsewhere. Writing to it fires
            ' txtSag_TextChanged, which enables the sag buttons.
            DirectCast(txtSag, TextBox).Text = value.ToString
        End Set
    End Property

#Region "Variables"
    Private thisCond As CondParameters
    ''' <summary>
    ''' Flag to check of form has been opened from MES. Used to suppress the version message dialogue box.
    ''' </summary>
    ''' <remarks></remarks>
    Private FromMES As Boolean
#End Region

#Region "Loaded and close events"
    Sub New(ByRef Theapi As clspnwmodel)
        InitializeComponent()

        'Set the variable to our API 
        api = Theapi

        'Create new instance of clsModel
        clsModel = New clsSagTensCalcs

    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        Dim condlist As New List(Of String)

        Try

            'Tie it to the autobox.
            txtCode.ItemsSource = clsModel.dv

            'Empty the name label
            lblName1.Content = ""

            'Handlers
            AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
            ' These handlers are attached in code rather than in XAML so that the three tension
            ' handlers can detach and reattach one another. They must be attached before
            ' LoadDefaultValues runs, or the default tension would not flow into the other two
            ' boxes.
            AddHandler txtTension.TextChanged, AddressOf txtkN_TextChanged
            AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged


            ' Under the Mexico standard the editable temperature box takes the label's place in
            ' the same grid cell. Its value is shared through modVariables.TempFromSagTenForm.
            If clspnwmodel.StandardToUse = StandardsList.Mexico Then
                lblStdTemp.Visibility = Windows.Visibility.Hidden
                txtStdTemp.Visibility = Windows.Visibility.Visible
                'I think we know what they want.....
                modVariables.TempFromSagTenForm = clspnwmodel.StandardTemperature
                txtStdTemp.Text = clspnwmodel.StandardTemperature

            Else
                ' For every other standard, Nothing in the shared variable means no temperature is
                ' taken from this form.
                modVariables.TempFromSagTenForm = Nothing
            End If

            'A few default values
            LoadDefaultValues()

            SetupUnitsLabel()

            'Populate the loading combos
            SetUpLoadingCombos()

            'Initialise handlers for all textboxes and combos
            ChangedHandlers()

            'Create a new handler for the standard temp so the local variable is updated when the user changes it.
            AddHandler txtStdTemp.TextChanged, AddressOf txtStdTemp_TextChanged

            'Build
            lblBuild.Content = "Build " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Sag Tension")
        End Try

    End Sub

#End Region

#Region "Functions and methods"


    Private Sub SetupUnitsLabel()

        Dim theseUnits As String

        Try
            ' In metric, the wind pressure unit comes from the API. Imperial always shows lbs/ft².
            If Metric = True Then
                theseUnits = Join(New String() {"Units:",
                                                "Distances: metres",
                                                "Temperatures: °C",
                                                "Wind Pressures: " & api.WindUnits,
                                                "Tensions: kN"}, vbNewLine)

            Else 'Imperial

                theseUnits = Join(New String() {"Units:",
                                                "Distances: feet",
                                                "Temperatures: °F",
                                                "Wind Pressures: lbs/ft²",
                                                "Tensions: Lbs"}, vbNewLine)

            End If

            lblUnits.Content = theseUnits

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub SetUpLoadingCombos()

        'This routine populates the wind and ice drop downs with values from the API

        Dim icelist As List(Of String)

        Try
            ' "None" sits at index 0 in every combo, and SelectedIndex 0 selects it.
            ' SendDataToClass passes the combo text, so the model receives the literal string
            ' "None".
            cmbNoWindLoading.Items.Add("None")
            cmbWind1Loading.Items.Add("None")
            cmbWind2Loading.Items.Add("None")

            'Gert the list of combined loadings
            icelist = api.IceList

            'Add to each combo
            For Each loading As String In icelist
                cmbNoWindLoading.Items.Add(loading)
                cmbWind1Loading.Items.Add(loading)
                cmbWind2Loading.Items.Add(loading)
            Next

            'Set to a blank line
            cmbNoWindLoading.SelectedIndex = 0
            cmbWind1Loading.SelectedIndex = 0
            cmbWind2Loading.SelectedIndex = 0

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub LoadDefaultValues()

        'Loads some default values

        Dim thisValue As String

        Try
            'Set up the default conductor
            txtCode.Text = GetPnWOpt("misc", "defcond")

            'Standard temp
            If clspnwmodel.StandardToUse = StandardsList.Mexico Then
                modVariables.TempFromSagTenForm = clspnwmodel.StandardTemperature
            Else
                modVariables.TempFromSagTenForm = Nothing
            End If

            lblStdTemp.Content = clspnwmodel.StandardTemperature
            txtStdTemp.Text = clspnwmodel.StandardTemperature


            'We could just feed it the table, or % or the diameter.
            'e.g. feed percent or tension will PnWModel derive table value and other things.

            thisValue = GetPnWOpt("sagten", "deftension")

            'Tension
            Select Case GetPnWOpt("sagten", "tensiontype")
                ' The configured tension type decides which box holds the default. Calling its
                ' handler directly fills in the other two boxes.
                Case "%CBL"
                    txtPerCBL.Text = GetPnWOpt("sagten", "deftension")  'Tension
                    txtPerCBL_TextChanged(Nothing, Nothing)
                Case "tension"
                    txtTension.Text = GetPnWOpt("sagten", "deftension")  'Tension
                    txtkN_TextChanged(Nothing, Nothing)
                Case "table"
                    txtTable.Text = GetPnWOpt("sagten", "deftension")  'Tension
                    txtTable_TextChanged(Nothing, Nothing)
                Case Else

            End Select

            'Span Length
            txtSpanLength.Text = GetPnWOpt("sagten", "defspan")

            'Temp
            txtnoWindtemp.Text = lblStdTemp.Content

            'Vertical span - always zero - the control sets itself.
            'Just make sure. Be careful with formatting here.
            txtVertical.Text = 0

            'MES
            txtMES.Text = txtSpanLength.Text

            'Wind Pressures. Use the defaults from config
            txtWind1.Text = GetPnWOpt("windloads", "cond_wind1", "500")
            txtWind2.Text = GetPnWOpt("windloads", "cond_wind2", "900")
            txtBlowout.Text = GetPnWOpt("windloads", "cond_blow")


            'Temps. Wind has tow ways to tell the temp differences
            txtWind1Temp.Text = GetPnWOpt("sagten", "wind1temp", lblStdTemp.Content)
            txtWind2Temp.Text = GetPnWOpt("sagten", "wind2temp", lblStdTemp.Content)
            txtBlowoutTemp.Text = GetPnWOpt("sagten", "blowtemp", lblStdTemp.Content)

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtTable_TextChanged(sender As Object, e As TextChangedEventArgs)

        Dim sglTension As Single

        Try
            If api.TableValid(txtTable.Text) Then

                'Remove the 2 other textchangedhandlers to avoid conflict
                RemoveHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                RemoveHandler txtTension.TextChanged, AddressOf txtkN_TextChanged
                Try

                    'Find the tension
                    sglTension = TabletokN(txtTable.Text, txtCode.Text)

                    'And update textboxes

                    txtTension.Text = sglTension.ToString

                    'Find the % of CBL
                    Dim places As Integer = CInt(GetPnWOpt("sagten", "percblplaces", "0"))  'Round to zero decimal places

                    ' Example: a tension of 20 kN on a conductor with a CBL of 80 kN gives 20 / 80 *
                    ' 100 = 25 %. The result is rounded to the "percblplaces" setting, which defaults
                    ' to 0 places.
                    txtPerCBL.Text = Math.Round(CSng(sglTension / thisCond.CBL * 100), places).ToString

                Finally
                    'Restore handlers
                    AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                    AddHandler txtTension.TextChanged, AddressOf txtkN_TextChanged
                End Try

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtkN_TextChanged(sender As Object, e As TextChangedEventArgs)

        Dim places As Integer

        Try
            If txtTension.ValidSingle Then

                'Stop other handler stomping.
                RemoveHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                RemoveHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                Try

                    'Find the % of CBL
                    places = CInt(GetPnWOpt("sagten", "percblplaces", "0"))  'Round to zero decimal places

                    txtPerCBL.Text = Math.Round(CSng(txtTension.ToSingle / thisCond.CBL * 100), places).ToString

                    txtTable.Text = api.kN2Table(txtTension.ToSingle, txtCode.Text)

                Finally
                    'Restore handler
                    AddHandler txtPerCBL.TextChanged, AddressOf txtPerCBL_TextChanged
                    AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                End Try

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtPerCBL_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try
            ' Without a selected conductor there is no CBL to convert from, so the other boxes are
            ' left as they are.
            If Not IsNothing(thisCond.Code) Then

                If txtPerCBL.ValidSingle Then

                    'Ignore the other handler
                    RemoveHandler txtTension.TextChanged, AddressOf txtkN_TextChanged
                    RemoveHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                    Try

                        ' Example: 25 %CBL of a conductor with a CBL of 80 kN gives 25 / 100 * 80 = 20
                        ' kN, rounded to 2 places.
                        txtTension.Text = Math.Round(txtPerCBL.ToSingle / 100 * thisCond.CBL, 2).ToString

                        txtTable.Text = api.kN2Table(txtTension.ToSingle, txtCode.Text)

                    Finally
                        'Restore handlers
                        AddHandler txtTension.TextChanged, AddressOf txtkN_TextChanged
                        AddHandler txtTable.TextChanged, AddressOf txtTable_TextChanged
                    End Try

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "Buttons"
    Private Sub cmdSagFromTension_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        Try
            SendDataToClass()

            'Call the function to calculate the sag
            clsModel.CalculateSagFromTension()

            'Display the datatable
            grdResults.ItemsSource = clsModel.dtResults.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub cmdSagFromField_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        Try
            ' One param 
            Dim fsag As New SagFromField.SagFromField("dfgh")

            'Show
            fsag.ShowDialog()

            ' A sag of zero or less leaves the existing sag box unchanged.
            If fsag.MidSpanSag > 0 Then
                'Send the result to the text box
                SagFromField = CSng(fsag.MidSpanSag.ToString)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtCode_TextChanged(sender As Object, e As RoutedEventArgs)

        Try
            'Clear all results and datagrid contents
            clsModel.clear()

            'check here if code is in the db
            If clspnwmodel.CondDB.Contains(txtCode.Text) Then

                'Update main label
                lblName1.Content = clspnwmodel.CondDB(txtCode.Text).Name1

                ' An unrecognised code leaves thisCond and the drag factor set from the previous
                ' conductor.
                thisCond = clspnwmodel.CondDB(txtCode.Text)

                'If there is a percentage, update the tension..
                If Not String.IsNullOrWhiteSpace(txtPerCBL.Text) Then
                    ' While the tension handler is attached, this write also recalculates the %CBL
                    ' and table values.
                    txtTension.Text = Math.Round(txtPerCBL.ToSingle / 100 * thisCond.CBL, 2)
                End If

                'Now set the drag factor for this conductor
                api.DragFactorCond = thisCond.Drag

            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub cmdTensionFromSag_Click(sender As Object, e As RoutedEventArgs)

        Dim sglTension As Single

        Try
            SendDataToClass()

            'Call the function to calculate the sag
            sglTension = clsModel.TensionFromSag()

            'Display the datatable
            grdResults.ItemsSource = clsModel.dtResults.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtCode_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)

        'This gives the selection of an installed conductor in case the user does not know the code.

        Dim condcode As String

        Try
            'Select a conductor and show the code
            Dim fconductor As New ModelForms.SelectConductor(api)

            'Show the current conductor
            fconductor.SelectedConductorCode = txtCode.Text

            'Show modal
            fconductor.ShowDialog()

            'Use it
            condcode = fconductor.SelectedConductorCode

            'If one was picked, use it ofcourse.
            If condcode.Length > 0 Then
                txtCode.Text = condcode
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Shows module version
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>This needs to be replicated in every module</remarks>
    Private Sub Window_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' The MES double click sets FromMES. The next window double click shows nothing and clears
        ' the flag, so later double clicks show the version again.
        If Not FromMES Then
            MsgBox("Module version " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, vbInformation, "Module version")
        End If
        FromMES = False
    End Sub

#End Region

#Region "clsModel events"

    ''' <summary>
    ''' Every input is copied to the model before each calculation, so the model never works from
    ''' values left over from an earlier edit.
    ''' </summary>
    Private Sub SendDataToClass()

        'Sends data tp the class ready to calculate a sag or tension

        Try
            With clsModel

                .NowindIce = cmbNoWindLoading.Text
                .W1Ice = cmbWind1Loading.Text
                .W2Ice = cmbWind2Loading.Text
                .ActTemp = txtnoWindtemp.ToSingle
                .W1Temp = txtWind1Temp.ToSingle
                .W2Temp = txtWind2Temp.ToSingle
                .StringingTension = txtTension.ToSingle
                .MES = txtMES.ToSingle
                .ConductorCode = txtCode.Text
                .W1Pressure = txtWind1.ToSingle
                .W2Pressure = txtWind2.ToSingle
                .SpanLength = txtSpanLength.ToSingle
                .Vert = txtVertical.ToSingle
                .BlowoutTemp = txtBlowoutTemp.ToSingle
                .BlowoutPressure = txtBlowout.ToSingle
                .ThisCond = thisCond

                'Initially none found, sag entered or calculted.
                .Sag = txtSag.ToSingle
            End With

        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Value changed events"
    Private Sub txtSpanLength_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Any change to the span overwrites the MES, including a value returned from the MES
        ' calculator.
        txtMES.Text = txtSpanLength.Text
    End Sub

    Private Sub txtMES_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)

        Try

            'Cancel da vesion message.
            FromMES = True

            'MES needs the Member cost, use default configured values
            'When the call is unloaded get the MES value
            Dim thisMES As New MEScalc.MEScalc

            ' The MES value is read only after the modal dialog has closed.
            thisMES.ShowDialog()

            'Set the mes
            txtMES.Text = thisMES.MES.ToString

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "Clear events"
    Private Sub btnPrint_Click(sender As Object, e As RoutedEventArgs)

        Try
            ' The buttons are hidden so they do not appear in the captured image. They are shown
            ' again once the viewer starts or an error has been reported.
            btnPrint.Visibility = Windows.Visibility.Hidden
            btnClear.Visibility = Windows.Visibility.Hidden

            'Create a bitmap of the scroll viewer and print from there
            Using bitMap As System.Drawing.Bitmap = clsScreenUtilities.ControlToImage(scrl1, 200, 200)
                ' GetTempFileName creates its own empty file, which is removed. Appending ".png"
                ' gives a separate name, which the bitmap is saved under.
                Dim empty_file As String = System.IO.Path.GetTempFileName
                Dim temp_file As String = empty_file & ".png"
                System.IO.File.Delete(empty_file)

                'Save and print..
                bitMap.Save(temp_file, System.Drawing.Imaging.ImageFormat.Png)

                'Start the viewer
                System.Diagnostics.Process.Start(temp_file)
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        Finally
            btnPrint.Visibility = Windows.Visibility.Visible
            btnClear.Visibility = Windows.Visibility.Visible
        End Try

    End Sub

    Private Sub btnClear_Click(sender As Object, e As RoutedEventArgs)

        Try
            clsModel.Clear()
            ClearForm()

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub ClearForm()

        Try

            'Clear all fields, set up the defaults and empty the grid
            For Each Input As TextBox In New TextBox() {txtSpanLength,
            txtVertical, txtMES, txtPerCBL, txtTension, txtTable,
            txtnoWindtemp, txtWind1Temp, txtWind2Temp,
            txtBlowout, txtWind1, txtWind2, txtBlowoutTemp,
            txtSag
                          }
                ' Clearing each box fires its TextChanged handlers, including clsModel.Clear and
                ' the tension conversions.
                Input.Clear()
            Next

            lblName1.Content = ""

            ' The conductor code is not in the list above. LoadDefaultValues resets it to the
            ' configured default conductor.
            LoadDefaultValues()

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

    Private Sub ChangedHandlers()

        'Sets handlers for all input controls so we can clear the clear result on change
        Dim txts As TextBox()
        Dim cmbs As ComboBox()

        Try
            txts = New TextBox() {txtSpanLength,
                                  txtVertical,
                                  txtMES,
                                  txtPerCBL,
                                  txtTension,
                                  txtTable,
                                  txtnoWindtemp,
                                  txtWind1Temp,
                                  txtWind2Temp,
                                  txtBlowout,
                                  txtWind1,
                                  txtWind2,
                                  txtBlowoutTemp,
                                  txtSag,
                                  txtStdTemp}

            For Each Input As TextBox In txts
                ' Any edit to an input clears the model's results, so a result shown on screen
                ' always matches the inputs on screen.
                AddHandler Input.TextChanged, AddressOf clsModel.Clear
            Next

            cmbs = New ComboBox() {cmbNoWindLoading, cmbWind1Loading, cmbWind2Loading}

            For Each combo As ComboBox In cmbs
                AddHandler combo.SelectionChanged, AddressOf clsModel.Clear
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub txtStdTemp_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try
            modVariables.TempFromSagTenForm = txtStdTemp.ToSingle
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub Window_Unloaded(sender As Object, e As RoutedEventArgs)

        ' Reset
        modVariables.TempFromSagTenForm = Nothing

    End Sub

    Private Sub cmdMaxSpanFromSag_Click(sender As Object, e As RoutedEventArgs)

        Dim sglSpan As Single

        Try
            SendDataToClass()

            'Call the function to calculate the sag
            Cursor = Input.Cursors.Wait

            'PnWMODEL
            sglSpan = clsModel.MaxSpanFromSag()

            'Display the datatable
            grdResults.ItemsSource = clsModel.dtResults.DefaultView

            Cursor = Input.Cursors.Arrow

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Cursor = Input.Cursors.Arrow
        End Try

    End Sub

    Private Sub txtSag_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try

            ' A sag made only of whitespace counts as empty, so both sag buttons stay disabled.
            If txtSag.Text.Trim = "" Then
                cmdMaxSpanFromSag.IsEnabled = False
                cmdTensionFromSag.IsEnabled = False
            Else
                cmdMaxSpanFromSag.IsEnabled = True
                cmdTensionFromSag.IsEnabled = True
            End If


        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
End Class
