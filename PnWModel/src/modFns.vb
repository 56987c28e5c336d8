Imports Structures
Imports APICommon
''' <summary>
''' Most functions here return -1 when the calculation throws and 0 when mSecurityOK is False, so
''' callers cannot tell those results from a real zero or negative quantity.
''' </summary>
Public Module modFns
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Converts a measured sag into a standard tension: the sag gives the actual tension, which is
    ''' then solved back to the standard-temperature tension.
    ''' </summary>
    Public Function mStrTensfromSag(Sag As Single, Temperature As Single, Span As Single, Mass As Single, InitMass As Single, CSA As Single, ExpCoeff As Single, ModElast As Single,
                                    CBL As Single, Diam As Single, MES As Single, VertDiff As Single) As Single
        If mSecurityOK Then
            Try
                Dim tens As Single
                ' Mass times G_Metric turns mass per metre into the weight per metre that
                ' mTensCalc expects in newtons.
                tens = mTensCalc(Sag, Mass * mAPICommon.G_Metric, Span, VertDiff)
                If tens = -1 Then Return -1
                Dim StrTens As Single

                StrTens = mStdTensCalc(tens, MES, Temperature, CSA, ExpCoeff, ModElast, Mass, InitMass, CBL, Diam)   'metric
                Return StrTens
            Catch ex As Exception
                Return -1
            End Try
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' An unknown conductor name that makes mCondParams throw returns -1 here.
    ''' </summary>
    Public Function mStrTensfromSag(Sag As Single, Temperature As Single, Span As Single, Conductor As String, MES As Single, VertDiff As Single) As Single
        Try
            Dim cp As New Structures.CondParameters
            cp = mCondParams(Conductor)
            Return mStrTensfromSag(Sag, Temperature, Span, cp.Mass, cp.InitMass, cp.CSA, cp.ExpCoeff, cp.ModElast, cp.CBL, cp.Diam, MES, VertDiff)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Wind pressure is reduced to a vertical conductor load (True flag) over SpanforSRF before the
    ''' shared calculation.
    ''' </summary>
    Friend Function mActTensCalc(StdTens As Single, MES As Single, Temperature As Single, CSA As Single, ExpCoeff As Single, ModElast As Single,
                                          mass As Single, diam As Single, initMass As Single, WindPress As Single, SpanforSRF As Single, Optional k0 As Single = 0) As Single
        Dim condVertLoad As Single
        condVertLoad = ModWindPressForConductors(WindPress, SpanforSRF, True)
        Return mAPICommon.mActTensCalc(StdTens, MES, Temperature, CSA, ExpCoeff, ModElast, mass, diam, initMass, condVertLoad, k0)

    End Function

    Friend Function mActTensCalc(StdTens As Single, MES As Single, Temperature As Single, Conductor As String, WindPress As Single, SpanforSRF As Single, Optional k As Single = 0) As Single
        Try
            Dim cp As Structures.CondParameters = mCondParams(Conductor)
            Return mActTensCalc(StdTens, MES, Temperature, cp.CSA, cp.ExpCoeff, cp.ModElast, cp.Mass, cp.Diam, cp.InitMass, WindPress, SpanforSRF, k)

        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The sign is handled by hand because a negative base raised to a fractional power gives NaN;
    ''' -8 becomes 8, then 2, then -2.
    ''' </summary>
    Private Function Cube(what As Single) As Single
        Dim sRet As Single
        If what < 0 Then
            sRet = -what
            sRet = sRet ^ 0.333333333333333
            sRet = -sRet
        Else
            sRet = what ^ 0.333333333333333
        End If
        Return sRet
    End Function
    ''' <summary>
    ''' The metric branch is four times the free-fall time sqrt(2·sSag/g); sSag 1, Num 1 gives
    ''' sqrt(32/9.81) = 1.806, rounded to 1.8.
    ''' </summary>
    Public Function mSag2Time(sSag As Single, Num As Short) As Single
        '###################################################################################
        'PURPOSE: Calculates the time to enervate conservatively
        'PARAMETERS:                    
        '   sSag- Input
        '       Single
        '       Mid Span Sag
        '   Num - Input
        '       Integer 
        'RETURNS: Single
        '       Time to enervate (secs.)
        '###################################################################################
        If clspnwmodel.Metric Then
            Return Math.Round(Num * Math.Sqrt(32 * sSag / mAPICommon.G_Metric), 1)
        Else
            ' Sag 1 and Num 1 give 2·sqrt(12/48.3) = 0.997, rounded to 1.0.
            Return Math.Round((2 * Num) * Math.Sqrt((sSag * 12) / 48.3), 1)
        End If
    End Function
    Public Function mHorCondLoad(SpanforSRF As Single, Conductor As String, WindPress As Single) As Single

        Try
            Dim cp As Structures.CondParameters = mCondParams(Conductor)
            ' DragFactorCond is shared state in mAPICommon and stays set to this conductor's drag
            ' after this call.
            mAPICommon.DragFactorCond = cp.Drag
            ' SpanforSRF 100, Diam 20 and pressure 500 give 50 · 0.02 · 500 / 1000 = 0.5.
            Return Math.Round(SpanforSRF / 2 * (cp.Diam / 1000) * ModWindPressForConductors(WindPress, SpanforSRF, False) / 1000, 2)
        Catch ex As Exception
            Return -1
        End Try

    End Function
    Friend Function mSagCalc(ActTens As Single, CondLoad As Single, Span As Single, VertDiff As Single) As Single
        'EX for legacy purposes...
        Try
            If mSecurityOK Then
                Dim CatConst As Single
                ' Tension times 1000 divided by load per metre gives the constant in metres; 10
                ' and 5 give 2000. A CondLoad of 0 gives Infinity rather than an exception.
                CatConst = (ActTens * 1000) / CondLoad
                'FIGURE OUT CATENARY CONSTANT
                Return mSagCalc(CatConst, Span, VertDiff)
            End If
        Catch ex As Exception
            Return -1
        End Try

    End Function
    Friend Function mSagCalc(CatConst As Single, Span As Single, VertDiff As Single) As Single
        Return mAPICommon.mSagCalc(CatConst, Span, VertDiff)

    End Function
    Private Function Arsh(x As Single) As Single
        ' Inverse hyperbolic sine; Arsh(0) is 0.
        Return Math.Log(x + Math.Sqrt(x ^ 2 + 1))
    End Function
    ''' <summary>
    ''' Uses the parabolic form w·L²/(8·sag), with the sag scaled by span over chord length for
    ''' sloped spans.
    ''' </summary>
    Public Function mTensCalc(Sag As Single, CondLoad As Single, Span As Single, VertDiff As Single) As Single
        'PURPOSE: Calculated tension at mid span, from Sag Mid Span.
        'PARAMETERS: Sag - conductor Sag Mid span, 
        '   CondLoad Newton per metre.
        '   span in metres, Vertical difference Ends and Mid span, 
        'RETURNS: tension in KiloNewtons
        'HORIZONTAL DIFFERENCE; Single; Horizontal Difference between Ends of span
        'VERTICAL DIFFERENCE; Single; vertical difference between Ends of span
        If mSecurityOK Then
            Try

                Dim HorizontalDifference As Single
                Dim tmp1 As Single
                Dim Term As Single
                'find horizontal difference between support at each end of span()
                HorizontalDifference = Math.Sqrt(Span ^ 2 + VertDiff ^ 2)
                ' With VertDiff 0 the ratio is 1 and tmp1 equals Sag.
                tmp1 = Sag / (HorizontalDifference / Span)
                'using the line:Normal stress = (conductor weight) x (span)2/(8xSag) x 0.225 / 0.1

                'Tens = Cond Load converted to Nat /1000, * SPan(mtres)^2 / 8*sag(m) * metric load factor
                If Sag <> 0 Then
                    ' CondLoad 10, Span 100, VertDiff 0 and Sag 2 give 10·10000/(8·2·1000) = 6.25.
                    Term = Math.Round((CondLoad * (Span ^ 2)) / (8 * tmp1 * 1000), 2)
                    Return Term
                Else
                    Return -1
                End If
            Catch ex As Exception
                Return -1
            End Try
        Else
        End If
    End Function
    ''' <summary>
    ''' Unlike the other lookups, there is no Try here, so a failing mCondParams propagates to the
    ''' caller.
    ''' </summary>
    Friend Function mCondLoad(sCond As String, Windpr As Single, SpanforSRF As Single, Optional k As Single = 0) As Single
        Dim cp As Structures.CondParameters
        cp = mCondParams(sCond)
        Dim condVertLoader As Single = ModWindPressForConductors(Windpr, SpanforSRF, True)

        Return mAPICommon.mCondLoad(condVertLoader, cp, k)

    End Function
    ''' <summary>
    ''' Searches for the standard tension whose actual tension at Temperature, with no wind, equals
    ''' ActTens. The step is stepped back and divided by 10 at each overshoot until it is below the
    ''' threshold.
    ''' </summary>
    Public Function mStdTensCalc(ActTens As Single, MES As Single, Temperature As Single, CSA As Single, ExpCoeff As Single, ModElast As Single, Mass As Single,
                          InitMass As Single, CBL As Single, Diam As Single) As Single
        If mSecurityOK Then

            Dim Tmp4 As Single
            Dim ActLoad As Single
            Dim Temp As Single = Conv_F2C(clspnwmodel.StandardTemperature)

            ' The sign of this difference only picks the direction of the first step; equal
            ' temperatures start downward.
            Tmp4 = Temperature - Temp

            Dim sad As Single
            Dim sActTens As Double
            Try
                sActTens = ActTens
                ' Initial value for HoldK
                Dim HoldK As Double

                If Tmp4 > 0 Then

                    ' ActTens 10 gives steps 2.5, 0.25, 0.025, 0.0025 and 0.00025, the last being
                    ' the first below the threshold.
                    HoldK = sActTens / 4 ' Adjust factor as needed
                Else
                    HoldK = -sActTens / 4 ' Adjust factor as needed
                End If

                Dim threshold As Double = 0.0003
                Dim loopCounter As Long = 0
                Dim NegWhenPos As Boolean = False
                Dim posWhenNeg As Boolean = False
                ' And binds tighter than Or, so the loop ends when an overshoot is flagged with a
                ' step below the threshold, or after 1001 passes.
                Do While Not ((NegWhenPos Or posWhenNeg) And Math.Abs(HoldK) < threshold Or loopCounter > 1000)

                    ActLoad = mActTensCalc(CSng(sActTens), MES, Temperature, CSA, ExpCoeff, ModElast, Mass, Diam, InitMass, 0, MES, 0)

                    sad = ActTens - ActLoad
                    'looking for the change from negative to positive...

                    If sad < 0 And HoldK > 0 Or sad > 0 And HoldK < 0 Then
                        'get out of Loop, as we've bounced around the value we're after, Acttens, the tension that the StdTensCalc needs to calculate to give the same ActTens
                        'with the various loads that might be acting on the conductor, eg Wind,Ice, etc.
                        NegWhenPos = True
                    End If
                    ' A trial outside (0, CBL] counts as an overshoot, which keeps the search
                    ' within the breaking load.
                    If sActTens > CBL Or sActTens <= 0.0 Then posWhenNeg = True
                    ' Once the step is below the threshold the flags stay set, so the loop exits
                    ' after the next add.
                    If (NegWhenPos Or posWhenNeg) And Math.Abs(HoldK) > threshold Then
                        sActTens = sActTens - HoldK
                        HoldK = HoldK / 10
                        NegWhenPos = False
                        posWhenNeg = False
                    End If

                    sActTens = sActTens + HoldK

                    ' Increment the loop counter
                    loopCounter += 1
                Loop
                Dim sgn As Single
                ' Undoes the step added on the final pass.
                sgn = CSng(sActTens - HoldK)
                ' A negative result is reported as 0.001, so callers see a positive tension.
                If sgn < 0 Then sgn = 0.001
                Return Math.Round(sgn, 3)
            Catch ex As Exception
                Return -1
            End Try
        Else
        End If
    End Function
    Public Function mStdTensCalc(ActTens As Single, MES As Single, Temperature As Single, Conductor As String) As Single
        Try
            Dim cp As Structures.CondParameters = mCondParams(Conductor)

            Return mStdTensCalc(ActTens, MES, Temperature, cp.CSA, cp.ExpCoeff, cp.ModElast, cp.Mass, cp.InitMass, cp.CBL, cp.Diam)
        Catch ex As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Sag is one quarter of the span times the sum of the two slopes from the measured point to
    ''' each pole top.
    ''' </summary>
    Public Function mSagFromMeas(Pole1Ht As Single, Pole2Ht As Single, DistP1 As Single, InSpan As Single, Span As Single, GndOffset As Single) As Single
        'PURPOSE: Calculates Sag, given measurements, assumes good orientation, not rubbish
        'PARAMETERS: Pole1Ht — Measured Pole Height 1
        'Pole2Ht AS Single — Measured Pole Height 2
        'DistP1 AS Single — Measured Distance to the Inspan from Pole 1
        'InSPAN As Single — Measured Inspan (from the pole typically to ground)
        'Span As Single — calculated pole to pole distance
        'GndOffset As Single — ground difference in Pole heights at either end of span

        'RETURNS:Conductor Sag in metres
        If mSecurityOK Then

            Dim Diste As Single 'distance inspan to pole 2

            Dim resultSag As Single = -1
            ' DistP1 equal to Span leaves Diste at zero, which is kept out of the division below.
            Diste = Span - DistP1

            Dim VertDiff As Single
            VertDiff = (InSpan + GndOffset)
            If DistP1 > 0 And VertDiff > 0 And Span > 0 And Diste <> 0 Then
                ' Span 100, DistP1 50, InSpan 8, offset 0 and both poles 10 give 25·(2/50 + 2/50)
                ' = 2.00.
                resultSag = Math.Round(Span / 4 * ((Pole1Ht - (VertDiff)) / DistP1 + (Pole2Ht - (VertDiff)) / Diste), 2)
            End If

            If resultSag < 0 Then
                Return -1
            Else
                Return resultSag
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Assumes the measurement was taken at mid span on level ground.
    ''' </summary>
    Public Function mSagFromMeas(Pole1Ht As Single, Pole2Ht As Single, MidSpan As Single, Span As Single) As Single
        'overload for downward compatible calls
        Return mSagFromMeas(Pole1Ht, Pole2Ht, Span / 2, MidSpan, Span, 0)
    End Function
    Public Function mBlowout(Vertical As Single, Span As Single, Temperature As Single, CondTension As Single, MES As Single, Conductor As String, BlowWindPress As Single) As Single
        'gamma = Asin(verload/horload)
        'verload = conductor weight for Ice loading etc, in Newtons.
        'horload = conductor weight for wind loading etc. pounds, or using appropriate gravity const
        'VERLOAD is a straight value not an addition (or solved for) to the other load.
        Dim cp As Structures.CondParameters = mCondParams(Conductor)

        ' The False flag asks for the horizontal wind load, the counterpart of the vertical load
        ' used in mActTensCalc.
        Dim LD As Single = ModWindPressForConductors(BlowWindPress, Span, False)

        Dim retVal As Single = mAPICommon.mBlowoutEX(Vertical, Span, Temperature, CondTension, MES, Conductor, cp, LD)

        Return retVal

    End Function
    ''' <summary>
    ''' Bisection between 0.0001 and Span·100, relying on sag falling as the catenary constant
    ''' rises. It stops within 0.0001 of the sag or after 102 evaluations.
    ''' </summary>
    Public Function mCalcCatConst(Sag As Single, VertDiff As Single, Span As Single) As Single
        'PURPOSE: Returns a Catenary Constant to the maximum sig figs, pretty
        'but could be expensive
        'PARAMETERS: Sag - Input
        '       Single
        '       relevant sag (Max Sag, EDS Sag, etc.)
        '   VertDiff - Input
        '       Single
        '       Vertical Difference between ends of a span
        '   Span - Input
        '       Single
        '       Apparent length of conductor if it did not sag
        'RETURNS: Catenary Constant 
        '       Single
        'INCLUDES:   Sagcalc()
        If mSecurityOK Then

            Try

                Dim HorizontalDifference As Single

                Dim ProposedSag As Single
                HorizontalDifference = Math.Sqrt(VertDiff ^ 2 + Span ^ 2)
                Dim Precision As Single = 0.0001
                'some guesses at upper and lower bounds
                Dim LowPossible As Single
                Dim HighPossible As Single
                Dim loops As Int16
                loops = 0

                Dim CatConst As Single
                LowPossible = 0.0001
                HighPossible = Span * 100
                'ensure negs are never received
                Dim rSag As Single
                rSag = Sag
                ' A sag near zero would need a constant beyond the upper bound, so it is raised to
                ' 0.01.
                If rSag < 0.001 Then rSag = 0.01 'Stops infinite recursion loop
                While 1 = 1

                    CatConst = (LowPossible + HighPossible) / 2
                    ProposedSag = mSagCalc(CatConst, Span, VertDiff)
                    If Math.Abs(ProposedSag - rSag) < Precision Or loops > 100 Then Exit While
                    If ProposedSag > rSag Then 'that is too low
                        LowPossible = CatConst
                    Else
                        HighPossible = CatConst
                    End If
                    loops += 1
                End While

                Return Math.Round(CatConst, 3)


            Catch ex As Exception

                Return -1
            End Try
        Else

        End If

    End Function
    ''' <summary>
    ''' Length is the chord of the arc, 2C·sinh(S/2C), combined with VertDiff; C 1000, S 100,
    ''' VertDiff 0 give 100.0417.
    ''' </summary>
    Public Function mCalcCondLen(CatConst As Single, Span As Single, Vertdiff As Single) As Single
        'PURPOSE: Returns the conductor length of a span
        'PARAMETERS: CatConst - Input
        '       Single
        '       Catenary Constant
        '   Span - Input
        '       Single
        '       Horizontal distance between ends of a span
        '   Vertdiff - Input
        '       Single
        '       Vertical Difference between ends of a span
        'RETURNS: Conductor length
        '       Single
        If mSecurityOK Then
            'using x=C *cosh(t/c)+y
            'if we set y = 0
            'and solve for half the span = x at both pole and end of span,
            'we calculate t, half the conductor length and then set it as = k
            'then add the vert distance = k+Vertdif

            mCalcCondLen = Math.Round(Math.Sqrt((2 * CatConst * Math.Sinh(Span / (2 * CatConst))) ^ 2 + (Vertdiff) ^ 2), 4)

        Else

        End If
    End Function
    ''' <summary>
    ''' The window is added to OpenForms before the cast, so a non-Window argument is added and then
    ''' makes the cast throw.
    ''' </summary>
    Public Sub WPFWindow(ByRef WPF1 As Object)
        'OPENFORMS is a collection of windows, that, when closing, closes the application if the window is a 
        'mainwindow.
        clspnwmodel.OpenForms.Add(WPF1)
        ' Keyboard input reaches a modeless WPF window hosted by a Windows Forms application only
        ' through this call.
        Integration.ElementHost.EnableModelessKeyboardInterop(CType(WPF1, System.Windows.Window))
    End Sub
End Module
