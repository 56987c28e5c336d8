' Connects the pole-strength WPF form to a shared calculation model (clsCalcModel) and parameter
' object (ParametersObj). It copies text-box values into them, runs the calculations and writes
' derived factors back to the form. CalculateOnePoleStrengthCaseFromForm drives the sequence:
' Calckd first, then a ground-line run, a run at 1.3 m and a run at SectionHt2. Each later step
' reads form boxes that earlier steps or event handlers have filled. Most methods show an
' exception in a message box titled with the method name and then carry on; GetLSData rethrows the
' exception to its caller.
Option Compare Text
Imports QuabeNoModel
Imports Structures

Public Class clsWPFController


    Private _theForm As PoleStrengthWPF

    Public Property TheForm As PoleStrengthWPF
        Get
            Return _theForm
        End Get
        Set(value As PoleStrengthWPF)
            _theForm = value
        End Set
    End Property

    ''' <summary>
    ''' Returns _dictResults, which DoAGroundLineRun replaces only when neither a second nor a third
    ''' calculation is flagged; otherwise it still holds an earlier run's results.
    ''' </summary>
    Public Property colResults As Dictionary(Of String, String)
        Get
            Return _dictResults
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the model's flag, which DoAGroundLineRun uses to choose the
    ''' limit-state calculation or the safety-factor calculation.
    ''' </summary>
    Public Property LSCalc As Boolean
        Get
            Return clsCalcModel.LScalc
        End Get

        Set(value As Boolean)
            clsCalcModel.LScalc = value
        End Set
    End Property


    Public CalcFactorsCount As Short

    Private _setname As String
    Public Property SetName() As String
        Get
            Return _setname
        End Get
        Set(value As String)
            _setname = value
        End Set
    End Property

    Private _PoleID As String
    Public Property PoleID() As String
        Get
            Return _PoleID
        End Get
        Set(ByVal Value As String)
            _PoleID = Value
            ' Also copied to the model so its ID stays in step without a separate call.
            clsCalcModel.ID = Value
        End Set
    End Property


    ''' <summary>
    ''' Each controller replaces the shared clsCalcModel with a fresh model and subscribes to its
    ''' UpdateSecondFactor event.
    ''' </summary>
    Sub New(ByRef aFrm As PoleStrengthWPF)
        _theForm = aFrm
        clsCalcModel = New PoleStrengthClassCalc()
        AddHandler clsCalcModel.UpdateSecondFactor, AddressOf UpdateSecondFactorValue

    End Sub

    ''' <summary>
    ''' Writes the factor rounded to one decimal, and GetLSData later reads this box as
    ''' EffectLenFactor, so later runs use the rounded value: 2.34 becomes "2.3".
    ''' </summary>
    Private Sub UpdateSecondFactorValue()
        _theForm.txtefflenFactor.Text = ParametersObj.SecondFactor.ToString("0.0")

    End Sub

    ''' <summary>
    ''' Calckd must come first because GetLSData reads the kd it writes into txtkd. An exception
    ''' escaping any run skips the runs after it.
    ''' </summary>
    Friend Sub CalculateOnePoleStrengthCaseFromForm()
        Try
            'Get parameters and/or variables from form. 
            'Use local form parameters to do the calcs

            Calckd()

            DoAGroundLineRun()

            DoASecondRun()

            DoAThirdRun()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Has no handler of its own, so a failure here reaches the caller's message box. The heading
    ''' key is built from SectionHt2, e.g. 2 gives "AT 2.0m". Add throws if the model's result
    ''' already holds that heading key.
    ''' </summary>
    Private Sub DoAThirdRun()
        If clsCalcModel.Is3rdCalc Then
            SendDataToModel(3)
            GetLSData()
            dictResultsAt3rdHt = New Dictionary(Of String, String)
            dictResultsAt3rdHt.Add("AT " & ParametersObj.SectionHt2.ToString("0.0") & "m", "")
            Dim result = clsCalcModel.calcLimitState(False)
            For Each entry In result
                dictResultsAt3rdHt.Add(entry.Key, entry.Value)
            Next

        End If


    End Sub

    ''' <summary>
    ''' The heading key is added first, so Add throws if the model result contains "AT 1.3m". A
    ''' rethrow from GetLSData is shown once there and again here.
    ''' </summary>
    Private Sub DoASecondRun()
        Try

            If clsCalcModel.Is2ndCalc Then
                SendDataToModel(2)
                GetLSData()
                dictResultsAt13 = New Dictionary(Of String, String)
                dictResultsAt13.Add("AT 1.3m", "")
                Dim result = clsCalcModel.calcLimitState(False)
                For Each entry In result
                    dictResultsAt13.Add(entry.Key, entry.Value)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Run-1 geometry is always sent, even when a later run is flagged, because the early exit only
    ''' skips the calculation.
    ''' </summary>
    Private Sub DoAGroundLineRun()
        strTempVariables = ""

        SendDataToModel(1)

        If clsCalcModel.Is2ndCalc OrElse clsCalcModel.Is3rdCalc Then Exit Sub
        If clsCalcModel.LScalc = True Then
            GetLSData()
            _dictResults = clsCalcModel.calcLimitState(False)
        Else
            GetWSData()
            _dictResults = clsCalcModel.CalcSafetyfactor()
        End If

    End Sub

    ''' <summary>
    ''' RunNo selects which boxes supply the section geometry. Any other value leaves those four
    ''' model properties as they were. The common properties below are set for every run.
    ''' </summary>
    Private Sub SendDataToModel(ByVal RunNo As Short)
        Try
            With clsCalcModel

                Select Case RunNo
                    Case 1
                        .Height = TextBoxToSingle(_theForm.txtHt)
                        .GroundlineDiameter = TextBoxToSingle(_theForm.txtGnd)
                        .FirstSolidSection = TextBoxToSingle(_theForm.txtSolid1)
                        .SecondSolidSection = ParametersObj.Gets2(_theForm)
                    Case 2
                        ' Measures from 1.3 m up, e.g. a pole height of 11 gives 9.7. The decay
                        ' boxes then stand in for the diameter and first solid section.
                        .Height = TextBoxToSingle(_theForm.txtHt) - 1.3
                        .GroundlineDiameter = TextBoxToSingle(_theForm.txtDecay1)

                        .FirstSolidSection = TextBoxToSingle(_theForm.txtDecay2)
                        .SecondSolidSection = ParametersObj.Gets2(_theForm)
                    Case 3
                        ' Same pattern as run 2, but measured from SectionHt2 using the boxes for
                        ' that height.
                        .Height = TextBoxToSingle(_theForm.txtHt) - ParametersObj.SectionHt2
                        .GroundlineDiameter = TextBoxToSingle(_theForm.txtDiam10)
                        .FirstSolidSection = TextBoxToSingle(_theForm.txtGW10)
                        .SecondSolidSection = ParametersObj.Gets2(_theForm)
                End Select

                .Sink = TextBoxToSingle(_theForm.txtSunk)
                .Len = TextBoxToSingle(_theForm.txtLen)
                ' PoleHt always gets the full height, unlike Height above.
                .PoleHt = TextBoxToSingle(_theForm.txtHt)

                ' Looks up the species by the combo box text. An exception here is caught below,
                ' so the run goes on with the model's previous values.
                .aSpec = CType(QuabeNoModelApi.SpeciesDB.Item(_theForm.cmbSpecies.Text), aSpecies)

                .TipDiameter = TextBoxToSingle(_theForm.txtTipDiam)
                .GroundSection = _theForm.Ground_section
                .ID = PoleID
                .FirstDecay = TextBoxToSingle(_theForm.txtDecay1)
                .SecondDecay = TextBoxToSingle(_theForm.txtDecay2)
                ._singleSpanPole = _theForm.chkSSP.IsChecked.Value


            End With

            'make sure its in parameters
            ParametersObj.PoleAge = TextBoxToSingle(_theForm.txtPoleAge)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the inputs used by the safety-factor (non-limit-state) path. CSng throws on
    ''' non-numeric text, which is shown and swallowed.
    ''' </summary>
    Private Sub GetWSData()


        Try
            With clsCalcModel

                .MSF1 = CSng(_theForm.txtMSF1.Text)
                .MSF2 = CSng(_theForm.txtMSF2.Text)

                .SubtractPole = _theForm.chkSubtractWind.IsChecked.Value

                .WindPr = CSng(_theForm.txtWindPress.Text)
                .PTallowance = CSng(_theForm.txtPT.Text)
                ' Scaled by 1/1000, e.g. 250 gives 0.25. The limit-state path instead takes
                ' AveDiam from ParametersObj.
                .AveDiam = CDbl(_theForm.txtAveDiam.Text) / 1000

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Takes the values on the form and puts the values in the correct properties of the LS calculation class
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetLSData()
        Try


            With clsCalcModel

                .UseEnteredPhiValue = _theForm.chkUsePhi.IsChecked.Value
                .ResistanceFactor = ParametersObj.GetPhi(_theForm.txtphi.Text)
                ' Written back at full precision, as this text is what GetPhi reads on the next run.
                _theForm.txtphi.Text = .ResistanceFactor.ToString
                .midtaper = CSng(_theForm.txtmidtaper.Text)
                .Density = CSng(_theForm.txtdensity.Text)

                .K1LoadCase1 = CSng(_theForm.txtdur1.Text)
                .K1LoadCase2 = CSng(_theForm.txtdur2.Text)
                .Comp = CSng(_theForm.txtcompress.Text)
                .EffectLenFactor = CSng(_theForm.txtefflenFactor.Text)
                .SizeFactor = CSng(_theForm.txtk20.Text)

                ' Reads the kd that Calckd wrote at full precision, not the two-decimal label.
                .DegradationFactor = CSng(_theForm.txtkd.Text)

                .AveDiam = ParametersObj.AverageDiameter
                .AddLoad = CSng(_theForm.txtaddLoad.Text)
            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Rethrown so the calling run stops rather than calculating with partly updated
            ' inputs.
            Throw
        End Try
    End Sub

    Sub PrintPDF()
        Try

            clsCalcModel.PrintPDF()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' gets the inputs from the form put them in the parameter object and recalculates the kd value
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Calckd()
        Try
            'get the 20 years degradation
            ParametersObj.Degradation_20years = _theForm.rad20.IsChecked.Value
            'set the pole type
            ParametersObj.TypeOfPole = _theForm.cmbDegrad.SelectedIndex + 1

            'recalcs and updates form
            clsCalcModel.DegradationFactor = ParametersObj.Calculatekd

            _theForm.txtkd.Text = clsCalcModel.DegradationFactor.ToString
            _theForm.lblkdResult.Content = (clsCalcModel.DegradationFactor.ToString("0.00"))


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the bending factor for shaved poles by species wood type; the compression factor is 1
    ''' in every branch. With a null check state the comparison is not True, so the Else (shaved)
    ''' branch runs.
    ''' </summary>
    Sub ShavedTicked()
        Try
            Dim kb As Single
            Dim kc As Single
            If _theForm.chkShaved.IsChecked = False Then
                kb = 1
                kc = 1
            Else
                ' Uses ParametersObj.PoleSpecies, not the model's aSpec, to decide softwood.
                If ParametersObj.PoleSpecies.Softwood = False Then
                    kb = 0.85
                    kc = 1
                Else

                    kb = 0.75
                    kc = 1
                End If
            End If


            clsCalcModel.k21_bend = kb
            clsCalcModel.k21_comp = kc


            _theForm.txtbending.Text = CStr(kb)
            _theForm.txtcompressionShave.Text = CStr(kc)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A null check state counts as not steamed, giving 1.
    ''' </summary>
    Sub SteamedTicked()
        Try
            Dim value As Single
            If _theForm.chkSteamed.IsChecked.GetValueOrDefault Then
                value = 0.85
            Else
                value = 1
            End If

            _theForm.txtprocessing.Text = CStr(value)
            clsCalcModel.ReliabilityFactor = value

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the boxes that GetWSData and GetLSData later read (MSF1, MSF2, midtaper, density). A
    ''' name missing from SpeciesDB leaves the model and the form unchanged.
    ''' </summary>
    Public Sub SpeciesSelectionChanged()

        Dim strName As String = CStr(_theForm.cmbSpecies.SelectedItem)

        Try

            If QuabeNoModelApi.SpeciesDB.Contains(strName) Then
                clsCalcModel.aSpec = QuabeNoModelApi.SpeciesDB.Item(strName)
                _theForm.txtMSF1.Text = clsCalcModel.aSpec.MSF_no_wind.ToString
                _theForm.txtMSF2.Text = clsCalcModel.aSpec.MSF_wind.ToString
                _theForm.txtmidtaper.Text = clsCalcModel.aSpec.midtaper
                _theForm.txtdensity.Text = clsCalcModel.aSpec.gammat
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Sub SavePoletoDB(ByVal Permanent As Boolean)


        Try

            ' With Option Compare Text in effect, this compares case-insensitively. InputBox
            ' returns an empty string on cancel, which leads to the "Pole needs an ID" message
            ' below.
            If PoleID = "" Then
                Dim enteredId = InputBox("Enter a pole ID", "Pole ID")
                _theForm.txtID.Text = enteredId
                Me.PoleID = enteredId
            End If

            If PoleID <> "" Then
                clsCalcModel.ID = PoleID

                ' Maps the checked height option to test number 1, 2 or 3. When none is checked,
                ' it uses 1.
                If _theForm.radGnd.IsChecked = True Then
                    ParametersObj.SaveTestNumber = 1
                ElseIf _theForm.rad13.IsChecked = True Then
                    ParametersObj.SaveTestNumber = 2
                ElseIf _theForm.rad10.IsChecked = True Then
                    ParametersObj.SaveTestNumber = 3

                Else
                    ParametersObj.SaveTestNumber = 1
                End If


                clsCalcModel.SavePoletoDB(SetName, Permanent)
            Else
                MsgBox("Pole needs an ID", MsgBoxStyle.Information, "Save")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, when SpeciesDB is empty or an error occurs, so callers
    ''' must check for it.
    ''' </summary>
    Public Function SpeciesList() As List(Of String)

        Try


            Dim lst As New List(Of String)

            If QuabeNoModelApi.SpeciesDB.Count > 0 Then

                ' The items are indexed from 1 to Count, and each one is listed by its Code.
                For i = 1 To QuabeNoModelApi.SpeciesDB.Count

                    Dim aSpecies As aSpecies
                    aSpecies = CType(QuabeNoModelApi.SpeciesDB.Item(i), Structures.aSpecies)
                    lst.Add(aSpecies.Code)

                Next

            Else
                Return Nothing
            End If
            Return lst

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return Nothing
        End Try

    End Function


End Class
