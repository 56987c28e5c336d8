' Builds stringing tables for a chosen conductor, that is tension, sag and sag time across a range
' of temperatures and spans, and saves them as a spreadsheet. On load the form fills its inputs
' from stored options and the conductor database, and builds the code autocomplete list through
' SetupAutoCompleteConductors and PutConductorInAutoComplete. Format 1 copies its inputs into
' clsCalcFormat1 and runs it. Format 2 is metric only: it computes rows through the api, writes
' them to a temporary CSV file and converts that file to xlsx. Both formats set the shared
' TempFromSagTenForm before calculating, and the form resets it when it closes.
Option Compare Text
Imports PnWModel
Imports CSV2XLS
Imports Structures
Imports ModelForms
Imports ExcelWrapper
Imports CustomControls
Public Class frmStrTables
    ''' <summary>
    ''' Standard gravity in m/s². Format 2 multiplies the conductor's Mass by it to get the weight
    ''' value passed to SagCalc.
    ''' </summary>
    Private Const G_metric As Single = 9.80665
    ''' <summary>
    ''' Conductor codes offered as autocomplete suggestions. It is filled during Load and attached
    ''' only to txtCode, so txtCode2 gets no suggestions.
    ''' </summary>
    Dim CondSource As New AutoCompleteStringCollection
    ''' <summary>
    ''' Holds each conductor's Name1, keyed by its code. Collection keys must be unique, so a
    ''' repeated code makes Add throw, and PutConductorInAutoComplete reports that in a message box.
    ''' </summary>
    Dim CondNames As New Collection
    ''' <summary>
    ''' Set by the caller before the form is shown. Load copies it into both save-path boxes.
    ''' </summary>
    Friend InitialFileName As String
    ''' <summary>
    ''' Load fills the defaults for both tabs from fixed numbers and stored options. Any exception
    ''' stops the remaining setup and shows one message box, so later boxes can be left empty.
    ''' </summary>
    Private Sub frmStrTables_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.Icon = modVariablesStringing.api.FormIcon
            Me.Text = "Stringing Tables. Module version " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
            txtMin.Text = 20
            txtMax.Text = 200
            txtLenInc.Text = 10
            txtminTemp.Text = 0
            txtMAxTemp.Text = 100
            txtIncTemp.Text = 5
            txtTempMin2.Text = 0
            txtTempMax2.Text = 100
            txtTempInc2.Text = 5
            txtWindPress.Text = 0
            'load blowout default
            txtBlowout.Text = clspnwmodel.GetPnWOpt("windloads", "cond_blow")
            txtCode.Text = clspnwmodel.GetPnWOpt("misc", "defcond", "")
            txtCode2.Text = txtCode.Text
            txtStdTemp.Text = clspnwmodel.StandardTemperature
            txtStdTemp2.Text = txtStdTemp.Text
            txtTens.Text = clspnwmodel.GetPnWOpt("sagten", "deftension", "10")
            txtTens2.Text = txtTens.Text
            ' "None" comes first, followed by up to four ice-load labels. Labels stored as empty
            ' strings are skipped.
            cmbLoad1.Items.Add("None")
            Dim sx As String
            For i As Int16 = 1 To 4
                sx = clspnwmodel.GetPnWOpt("sagten", "icelabel" & i.ToString, "")
                If sx.Length > 0 Then cmbLoad1.Items.Add(sx)
            Next
            cmbLoad1.Text = "None"

            If clspnwmodel.Metric Then
                lblUnits.Text = "Units:" & vbCrLf & "Distances: metres" & vbCrLf & "Pressures: " & api.WindUnits & vbCrLf &
                    "Temperatures: °C" & vbCrLf & "Tensions: kN"
            Else
                lblUnits.Text = "Units:" & vbCrLf & "Distances: feet" & vbCrLf & "Pressures: lb/ft²" & vbCrLf &
                    "Temperatures: °F" & vbCrLf & "Tensions: lb"
                ' TabPages index 1 is the format 2 page. Removing it in imperial units makes
                ' cmdCalc2 unreachable, so CalculateFormat2_MetricOnly always runs with metric
                ' inputs.
                TabControl1.TabPages.RemoveAt(1) 'remove format 2, can't do imperial
            End If

            'tension types
            Dim gp As New clsGlobalProperties
            ' Both tension-type combos get the same list, so the stored default chosen next is
            ' valid on either tab.
            For Each ts As String In gp.Tensiontypes
                cmbTens.Items.Add(ts)
                cmbTens2.Items.Add(ts)
            Next

            cmbTens.Text = clspnwmodel.GetPnWOpt("sagten", "tensiontype", "%CBL")
            cmbTens2.Text = cmbTens.Text

            lblUnits2.Text = lblUnits.Text

            SetupAutoCompleteConductors()
            txtSave.Text = InitialFileName
            txtSave2.Text = txtSave.Text
        Catch ex As Exception
            MsgBox("Error loading" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stringing tables")
        End Try
    End Sub
    ''' <summary>
    ''' When a default working set is named, a first pass checks whether any conductor belongs to
    ''' it. The loop exits on the first match, so iSet ends as 0 or 1. If a match exists, only that
    ''' set is offered; otherwise every conductor is offered. Option Compare Text makes the set-name
    ''' match case-insensitive.
    ''' </summary>
    Private Sub SetupAutoCompleteConductors()
        Try
            Dim sDefSet As String = clspnwmodel.GetPnWOpt("misc", "defworkingset", "")
            ' Declared as Object, so oC.setname is resolved by late binding at run time.
            Dim oC As Object
            If sDefSet = "" Then 'all conductors
                For Each oC In clspnwmodel.CondDB_orig
                    PutConductorInAutoComplete(oC)
                Next
            Else
                Dim iSet As Int16 = 0
                For Each oC In clspnwmodel.CondDB_orig
                    If oC.setname = sDefSet Then
                        iSet = iSet + 1
                        Exit For
                    End If
                Next
                If iSet > 0 Then
                    For Each oC In clspnwmodel.CondDB_orig
                        If oC.setname = sDefSet Then
                            PutConductorInAutoComplete(oC)
                        End If
                    Next
                Else
                    For Each oC In clspnwmodel.CondDB_orig
                        PutConductorInAutoComplete(oC)
                    Next
                End If
            End If
            With txtCode
                .AutoCompleteCustomSource = CondSource
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.CustomSource
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Only conductors with both ModElast and ExpCoeff nonzero are added. Others never appear in
    ''' the autocomplete list or in CondNames, so txtCode_TextChanged shows no name for them.
    ''' </summary>
    Private Sub PutConductorInAutoComplete(ByVal sCond As modStructures.CondParameters)
        Try
            If sCond.ModElast <> 0 AndAlso sCond.ExpCoeff <> 0 Then
                'could be used with this model
                CondSource.Add(sCond.Code)
                CondNames.Add(sCond.Name1, sCond.Code)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' If the dialog returns an empty code, the existing text is kept.
    ''' </summary>
    Private Sub txtCode_DoubleClick(sender As Object, e As EventArgs) Handles txtCode.DoubleClick
        Dim sCode As String = ""
        sCode = GetaConductor()
        If sCode.Length > 0 Then txtCode.Text = sCode
    End Sub
    ''' <summary>
    ''' The current code is passed in first so the dialog can open on it. The dialog's
    ''' SelectedConductorCode is returned after it closes.
    ''' </summary>
    Private Function GetaConductor() As String
        Try
            Dim oSC As New SelectConductor(api)
            oSC.SelectedConductorCode = txtCode.Text
            oSC.ShowDialog()
            Return oSC.SelectedConductorCode
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try
    End Function
    Private Sub txtCode2_DoubleClick(sender As Object, e As EventArgs) Handles txtCode2.DoubleClick
        Dim sCode As String = ""
        sCode = GetaConductor()
        If sCode.Length > 0 Then txtCode2.Text = sCode
    End Sub
    ''' <summary>
    ''' The name label changes only when the typed text matches a key in the filtered CondNames
    ''' collection. For other text the label keeps its previous name, and errors are swallowed
    ''' silently.
    ''' </summary>
    Private Sub txtCode_TextChanged(sender As Object, e As EventArgs) Handles txtCode.TextChanged
        Try

            If CondNames.Contains(txtCode.Text) Then
                lblName1.Text = CondNames(txtCode.Text)
                Dim oC As CondParameters = api.GetCondParams(txtCode.Text)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike format 1, this checks the full CondDB, so format 2 shows the name for any conductor
    ''' in the database, whatever its set or parameters.
    ''' </summary>
    Private Sub txtCode2_TextChanged(sender As Object, e As EventArgs) Handles txtCode2.TextChanged
        Try

            If clspnwmodel.CondDB.Contains(txtCode2.Text) Then
                Dim oC As CondParameters = api.GetCondParams(txtCode2.Text)
                lblName12.Text = oC.Name1
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Trial mode blocks the calculation, and invalid entries stop it before clsCalcFormat1 is
    ''' created. Every option button and box on the tab is copied into the calculator before
    ''' Calculate is called.
    ''' </summary>
    Private Sub btnCalc1_Click(sender As Object, e As EventArgs) Handles btnCalc1.Click
        If GlobalProperties.Trialmode = False Then
            If Validat() = True Then
                Dim oCalc As New clsCalcFormat1
                With oCalc
                    .BlowWindPress = CType(txtBlowout.ToSingle(), Single)
                    .DoActTension = radActTens.Checked
                    .DoBlowout = radBlow.Checked
                    .DoSag = radSag.Checked
                    .DoTime = radTime.Checked
                    .LenIncrement = CType(txtLenInc.ToSingle(), Single)
                    .MaxLen = CType(txtMax.ToSingle(), Single)
                    .MaxTemp = CType(txtMAxTemp.ToSingle(), Single)
                    .MES = CType(txtMES.ToSingle(), Single)
                    .MinLen = CType(txtMin.ToSingle(), Single)
                    .MinTemp = CType(txtminTemp.ToSingle(), Single)
                    .TempIncrement = CType(txtIncTemp.ToSingle(), Single)
                    .TensionType = cmbTens.Text
                    ' Converted directly from the text. Validat has already checked it with
                    ' IsNumeric.
                    .TensionValue = CType(txtTens.Text, Single)
                    .UnitsString = lblUnits.Text
                    .UseMES = radMES.Checked
                    .WindPress = CType(txtWindPress.ToSingle, Single)
                    ._CondCode = txtCode.Text
                    ._Loading = cmbLoad1.Text
                    ._SaveTo = txtSave.Text
                    ' Despite the With block, this assigns the shared TempFromSagTenForm and not a
                    ' property of oCalc. It is set before Calculate runs.
                    TempFromSagTenForm = txtStdTemp.ToSingle
                    .Calculate()
                End With
            Else
                MsgBox("Error in entries. Correct and try again.", MsgBoxStyle.Information, "Stringing tables")
            End If
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub
    Private Sub cmdCalc2_Click(sender As Object, e As EventArgs) Handles cmdCalc2.Click
        If GlobalProperties.Trialmode = False Then
            CalculateFormat2_MetricOnly()
        Else
            MsgBox("This function is not available in Trial mode", MsgBoxStyle.Information, "Trial")
        End If
    End Sub
    ''' <summary>
    ''' Each output row is built as one delimited string. Every value is followed by a separator,
    ''' and the final separator is cut off with Substring. The rows are then joined with line breaks
    ''' into the CSV text.
    ''' </summary>
    Private Sub CalculateFormat2_MetricOnly()
        Dim dTab As New DataTable
        Dim sLine, sSpacing, sData As String
        Dim sPrnt As String = ""
        Try
            If Validat2() Then
                TempFromSagTenForm = CType(txtStdTemp2.ToSingle, Single)
                Dim oC As CondParameters = api.GetCondParams(txtCode2.Text)
                api.DragFactorCond = oC.Drag
                Dim listsep As String
                ' When the decimal separator is a comma, the list separator becomes a semicolon,
                ' so a value such as 12,5 stays in one cell instead of splitting across two.
                If DecSep() = "." Then
                    listsep = ","
                Else
                    listsep = ";"
                End If
                sPrnt = vbCrLf & "Stringing table for " & txtCode2.Text
                sPrnt = sPrnt & vbCrLf
                sPrnt = sPrnt & "Tension:" & listsep & txtTens2.Text & listsep & "Units: " & cmbTens2.Text
                sPrnt = sPrnt & listsep & "Std Temp: " & txtStdTemp2.Text & vbCrLf
                sPrnt = sPrnt & "Ruling Span:" & listsep & txtMES2.Text & vbCrLf
                sPrnt = sPrnt & vbCrLf
                'do the temps
                sPrnt = sPrnt & listsep & "TEMPERATURES" & vbCrLf

                Dim sngLoad, sngMass, sngSpan, sngTens, sngSag As Single
                ' Turns the tension entry into a load. For example, "%CBL" with a CBL of 100 and
                ' an entry of 20 gives 100 × 20 / 100 = 20. Option Compare Text makes these cases
                ' case-insensitive. Any other tension type leaves sngLoad at 0.
                Select Case cmbTens2.Text
                    Case "%CBL"
                        sngLoad = oC.CBL * CType(txtTens2.Text, Single) / 100
                    Case "tension"
                        sngLoad = CType(txtTens2.Text, Single)
                    Case "table"
                        sngLoad = clspnwmodel.TabletokN(txtTens2.Text, txtCode2.Text)
                End Select
                api.Loading = ""
                sngMass = oC.Mass * G_metric

                'temperatures
                sSpacing = listsep
                Dim t As Single
                ' Builds the header row. The leading separator leaves the first column blank above
                ' the row labels, so 0 to 10 step 5 gives ",0,5,10" once the trailing separator is
                ' trimmed.
                For t = CType(txtTempMin2.ToSingle, Single) To txtTempMax2.ToSingle Step txtTempInc2.ToSingle
                    sSpacing = sSpacing & t.ToString & listsep
                Next
                sSpacing = sSpacing.Substring(0, sSpacing.Length - 1)
                sPrnt = sPrnt & sSpacing

                'do the things
                sLine = "Tension (no wind)" & listsep
                sSpacing = "Sag" & listsep
                sData = "Time (sec)" & listsep
                sngSpan = txtMES2.ToSingle
                ' The loop uses the same bounds and step as the header, so each value lines up
                ' under its temperature. Sag is rounded to two decimals before Sag2Time uses it,
                ' so the time column comes from the rounded sag.
                For t = CType(txtTempMin2.ToSingle, Single) To txtTempMax2.ToSingle Step txtTempInc2.ToSingle
                    sngTens = api.ActTensCalc(sngLoad, sngSpan, t, txtCode2.Text, 0, sngSpan, 0)
                    sLine = sLine & sngTens.ToString & listsep
                    sngSag = CType(Math.Round(api.SagCalc(sngTens, sngMass, sngSpan, 0), 2), Single)
                    sSpacing = sSpacing & sngSag.ToString & listsep
                    sngSag = CType(api.Sag2Time(sngSag, 3), Single)
                    sData = sData & sngSag.ToString & listsep
                Next

                sLine = sLine.Substring(0, sLine.Length - 1)
                sSpacing = sSpacing.Substring(0, sSpacing.Length - 1)
                sData = sData.Substring(0, sData.Length - 1)
                sPrnt = sPrnt & vbCrLf & sLine & vbCrLf & sSpacing & vbCrLf & sData
                sPrnt = sPrnt & vbCrLf & vbCrLf & lblUnits2.Text
                ' GetTempFileName creates an empty file. The ".csv" name is a second file, so both
                ' are deleted in Finally, even when writing or converting fails.
                Dim sTmp As String = System.IO.Path.GetTempFileName
                Dim sf As String = sTmp & ".csv"
                Try
                    Using sw As New System.IO.StreamWriter(sf)
                        sw.WriteLine(sPrnt)
                    End Using

                    Dim oC2X As New clsCSV2XLS(False, False)
                    oC2X.Convert(sf, txtSave2.Text)
                    MsgBox("File saved", MsgBoxStyle.Information, "Stringing tables")
                Finally
                    System.IO.File.Delete(sf)
                    System.IO.File.Delete(sTmp)
                End Try
            Else
                MsgBox("Error in entries. Correct and try again.", MsgBoxStyle.Information, "Stringing tables")
            End If
        Catch ex As Exception
            MsgBox("Error in generate" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Stringing tables")
        End Try
    End Sub
    ''' <summary>
    ''' Both tabs share SD1, so FileName is reset first. If the dialog is cancelled, FileName stays
    ''' empty and the save box is cleared.
    ''' </summary>
    Private Sub cmdBr_Click(sender As Object, e As EventArgs) Handles cmdBr.Click
        With SD1
            .Filter = "Spreadsheet|*.xlsx"
            .FileName = ""
            .ShowDialog()
            txtSave.Text = .FileName
        End With
    End Sub
    Private Sub cmdBr2_Click(sender As Object, e As EventArgs) Handles cmdBr2.Click
        With SD1
            .Filter = "spreadsheet|*.xlsx"
            .FileName = ""
            .ShowDialog()
            txtSave2.Text = .FileName
        End With
    End Sub
    Private Function DecSep() As String
        Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function
    ''' <summary>
    ''' Returns False at the first failed check. An exception raised during the checks makes it
    ''' return True.
    ''' </summary>
    Private Function Validat() As Boolean
        Try
            ' These boxes must parse as Single. The code, tension and save-path boxes must be
            ' non-empty, and the tension must also be numeric.
            For Each t As clsxTextBox In {txtMin, txtMax, txtLenInc, txtminTemp, txtMAxTemp, txtIncTemp, txtStdTemp}
                If t.ValidSingle = False Then Return False
            Next
            For Each t As TextBox In {txtCode, txtTens, txtSave}
                If t.Text.Length = 0 Then Return False
            Next
            If Not IsNumeric(txtTens.Text) Then Return False
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Unlike Validat, this shows its own message for a missing save path. Trim means a path of
    ''' only spaces is rejected. As in Validat, an exception makes it return True.
    ''' </summary>
    Private Function Validat2() As Boolean
        Try
            For Each t As clsxTextBox In {txtMES2, txtTempMin2, txtTempMax2, txtTempInc2, txtStdTemp2}
                If t.ValidSingle = False Then Return False
            Next
            For Each t As TextBox In {txtCode2, txtTens2}
                If t.Text.Length = 0 Then Return False
            Next
            If txtSave2.Text.Trim = "" Then
                MsgBox("Enter a file name to save to", MsgBoxStyle.Information, "Stringing Tables")
                Return False
            End If
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function
    ''' <summary>
    ''' The MES from the sag form is written back after the dialog closes, however it was closed.
    ''' </summary>
    Private Sub txtMES_DoubleClick(sender As Object, e As EventArgs) Handles txtMES.DoubleClick
        Try
            Dim omes As New LoadMESform.frmMESfromSag
            omes.ShowDialog()
            txtMES.Text = omes.MES.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' enables calculate MES from parameters entered
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtMES2_DoubleClick(sender As Object, e As EventArgs) Handles txtMES2.DoubleClick
        Try
            Dim omes As New LoadMESform.frmMESfromSag
            omes.ShowDialog()
            txtMES2.Text = omes.MES.ToString
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
        End Try
    End Sub


    Private Sub frmStrTables_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        MsgBox("Module version " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString, MsgBoxStyle.Information, "Module version")
    End Sub

    ''' <summary>
    ''' Process.Start opens the saved spreadsheet with the application registered for its file type.
    ''' </summary>
    Private Sub txtSave_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles txtSave.MouseDoubleClick
        If txtSave.Text.Length > 0 Then Process.Start(txtSave.Text)
    End Sub
    Private Sub txtSave2_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles txtSave2.MouseDoubleClick
        If txtSave2.Text.Length > 0 Then Process.Start(txtSave2.Text)
    End Sub

    ''' <summary>
    ''' Resets the shared TempFromSagTenForm to its type's default, so the temperature set by this
    ''' form does not persist after it closes.
    ''' </summary>
    Private Sub frmStrTables_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        TempFromSagTenForm = Nothing
    End Sub
End Class
