' Window that gathers conductor geometry, voltage and insulator inputs, pushes them into the
' shared clsCalc object, and shows the result for whichever tab is selected. The first tab
' averages the two horizontal and the two vertical entries into X and Y before asking for the
' maximum allowable sag. A positive sag is kept in CalcdSag and enables handing it to the
' sag-tension dialog. The second tab loads voltage, k, insulator length and vertical values and
' shows the CalcXarm result. Defaults come from the PnW options on load and again after Clear.
Imports PnWModel
Imports System.Windows
Imports System.Windows.Controls

Public Class conductorSpacing


    ''' <summary>
    ''' Last sag from the first tab; the send button is enabled only after a positive value is
    ''' stored here, and btnSendToSag_Click passes it on.
    ''' </summary>
    Public Property CalcdSag As Single

    ''' <summary>
    ''' Stores the passed model in the module-level api, which btnSendToSag_Click later hands to the
    ''' sag-tension window.
    ''' </summary>
    Public Sub New(ByRef _api As clspnwmodel)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        api = _api


    End Sub

    Private Sub mnuFile_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub mnuClose_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Results are cleared first so that a failed or non-positive calculation never leaves a stale
    ''' value or an enabled send button. Exceptions from loading or calculating end here and are
    ''' shown in a message box.
    ''' </summary>
    Private Sub btnCalc_Click(sender As Object, e As RoutedEventArgs)
        Try
            ClearResults()

            If notfinished_ValidInputs() = True Then
                ' Tab 0 runs the sag calculation and tab 1 the xarm calculation; any other index
                ' does nothing.
                If tabMain.SelectedIndex = 0 Then
                    loadVariables()
                    CalcdSag = clsCalc.calcSag()
                    'The maximum allowable conductor sag (m) based on the selected line configuration is


                    If CalcdSag <= 0 Then
                        lblRes.Content = "Maximum Allowable Conductor Sag cannot be calculated"
                    Else
                        lblRes.Content = "Maximum Allowable Conductor Sag (m): " & CalcdSag.ToString
                        btnSendToSag.IsEnabled = True
                    End If
                ElseIf tabMain.SelectedIndex = 1 Then
                    loadVariables2()
                    Dim xArm As Single = clsCalc.CalcXarm()
                    lblXarm.Content = xArm.ToString
                Else

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Only voltage, k, insulator length and the vertical values are set here; the X, Y, X1 and Y1
    ''' values from loadVariables are left as they were.
    ''' </summary>
    Private Sub loadVariables2()
        Try
            With clsCalc
                .U = txtVolt.ToSingle
                .k = txtK.ToSingle
                .LengthInsulator = txtLinsulator.ToSingle
                .SeparationVert = txtSepV.ToSingle
                .SagVertical = txtSagV.Text
            End With
        Catch ex As Exception
            ' Rethrows so btnCalc_Click reports the failure and the calculation is not run.
            Throw
        End Try
    End Sub

    Private Sub loadVariables()
        Try
            With clsCalc
                ' X and Y are the means of the two horizontal and two vertical entries, e.g.
                ' horizontal 1.2 and 1.8 give X = 1.5.
                .X = (txtHor1.ToSingle + txtHor2.ToSingle) / 2
                .Y = (txtVer1.ToSingle + txtVer2.ToSingle) / 2
                .U = txtVolt.ToSingle
                .k = txtK.ToSingle
                .LengthInsulator = txtLinsulator.ToSingle
                ' The second entries are also passed on unaveraged as X1 and Y1.
                .X1 = txtHor2.ToSingle
                .Y1 = txtVer2.ToSingle
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Disabling the send button here means it can be used only after a new positive sag is shown.
    ''' </summary>
    Private Sub ClearResults()
        Try
            btnSendToSag.IsEnabled = False
            lblRes.Content = ""
            lblXarm.Content = ""


        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As RoutedEventArgs)
        Clear()
    End Sub

    Private Function notfinished_ValidInputs() As Boolean
        Try
            Return True

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Empties the input boxes and drops results, then reloads defaults so that voltage, k and
    ''' insulator length are refilled rather than left blank.
    ''' </summary>
    Private Sub Clear()
        Try
            Dim txtbox() As TextBox = {txtHor1, txtHor2, txtVer1, txtVer2, txtSepV, txtVolt, txtSagV, txtSagV, txtProj, txtLinsulator}

            For Each cnt As TextBox In txtbox
                cnt.Clear()
            Next

            ClearResults()

            LoadDefaults()

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub btnSendToSag_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Opens the sag-tension window modally, using the shared api and the sag from the
            ' first tab.
            Dim Sag As New SagTensionTemperature.SagTension(api)
            Sag.SagFromField = CalcdSag
            Sag.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            LoadDefaults()
            tabMain.SelectedIndex = 0

            ' Warns on non-metric settings but still lets the window open.
            If clspnwmodel.Metric = False Then
                MsgBox("This is a Metric only module", vbCritical + vbOKOnly, "Conductor Spacing")
            End If

            ' Under the EG0025 standard the common input group is hidden; the framework standard
            ' leaves it visible.
            Select Case clspnwmodel.StandardToUse
                Case clspnwmodel.PnWStandard.FrameworkForOverheadDesign
                Case clspnwmodel.PnWStandard.OverheadLineDesign_EG0025 'earth guideline
                    grpCommon.Visibility = Windows.Visibility.Hidden
            End Select

            lblVersion.Content = "Build " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub LoadDefaults()
        Try
            ' Voltage and k come from stored PnW options, with 11 and .4 given as the default
            ' arguments.
            txtVolt.Text = clspnwmodel.GetPnWOpt("ratings", "voltage", "11")
            txtK.Text = clspnwmodel.GetPnWOpt("condrat", "k", ".4")
            txtLinsulator.Text = "0"

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first horizontal and vertical entries into the second only at the moment the box
    ''' is ticked; later edits are not mirrored.
    ''' </summary>
    Private Sub chkSame_Click(sender As Object, e As RoutedEventArgs)
        Try
            If chkSame.IsChecked.GetValueOrDefault Then
                txtHor2.Text = txtHor1.Text
                txtVer2.Text = txtVer1.Text
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' Printing is offered only on the sag tab.
    ''' </summary>
    Private Sub tabMain_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tabMain.SelectionChanged
        Try
            Select Case tabMain.SelectedIndex

                Case 0 'sag
                    mnuPrint.IsEnabled = True
                Case 1 'xarm
                    mnuPrint.IsEnabled = False


            End Select
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Blocked in trial mode; otherwise clsCalc prints from the values it last received.
    ''' </summary>
    Private Sub mnuPrint_Click(sender As Object, e As RoutedEventArgs)
        Try

            If GlobalProperties.Trialmode = False Then
                clsCalc.Printout()
            Else
                MsgBox("This function is not available in Trial mode", vbInformation + vbOKOnly, "Trial")
            End If


        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub txtProj_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Keeps the module-level ProjName in step with each edit.
        ProjName = txtProj.Text
    End Sub

    ''' <summary>
    ''' Renders wnd1 to a PNG image, passing 200 and 200 to ControlToImage, then opens the file.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' GetTempFileName creates an empty file, and the image is written to that name plus
            ' .png, so the empty file is deleted afterwards.
            Dim emptyTemp = System.IO.Path.GetTempFileName
            Dim temp = emptyTemp & ".png"

            Using bmp = clsScreenUtilities.ControlToImage(wnd1, 200, 200)
                bmp.Save(temp, System.Drawing.Imaging.ImageFormat.Png)
            End Using
            System.IO.File.Delete(emptyTemp)

            Process.Start(temp)
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation + vbOKOnly, Reflection.Assembly.GetExecutingAssembly().GetName().Name & ":" & Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

End Class
