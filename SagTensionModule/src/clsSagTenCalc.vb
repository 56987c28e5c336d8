' Computes sag, tension, blowout, horizontal wind load and uplift results for one conductor span
' by driving a shared clsBririRex calculator. Callers set the span, conductor code, reference
' tension, MES, temperatures, wind pressures and loading names through the properties, then call
' CalculateResults. That method sets the calculator's Loading before most calls. Each result
' therefore depends on the order of those assignments. All values come back in one named tuple.
Imports System.Reflection
Imports BririRex.clsBririRex
Imports Structures.modStructures

Public Class clsSagTenCalc
    Private _NoWindLoading As String
    Private _Wind1Loading As String
    Private _Wind2Loading As String
    Private _ActTemp As Single
    Private _Wind1Temp As Single
    Private _Wind2Temp As Single
    Private _Wind1WindPressure As Single
    Private _Wind2WindPressure As Single
    Private _TensionkN As Single
    Private _MES As Single
    Private _CondCode As String
    Private _spanLen As Single
    Private _BlowoutTemp As Single
    Private _BlowoutWindPress As Single
    Private _VertDiff As Single
    ''' <summary>
    ''' Calculator received in the constructor and mutated by CalculateResults, which leaves its
    ''' Loading set to the wind2 loading name when it finishes.
    ''' </summary>
    Private api As BririRex.clsBririRex
    ''' <summary>
    ''' Holds the conductor parameters last fetched in CalculateResults; only the Mass member is
    ''' read, and it ends holding the wind2 fetch.
    ''' </summary>
    Private thisCond As CondParameters

    ''' <summary>
    ''' A Nothing argument is not rejected here; it leads to an exception inside CalculateResults,
    ''' which is caught there and shown in a message box.
    ''' </summary>
    Public Sub New(_api As BririRex.clsBririRex)
        api = _api
    End Sub

    ''' <summary>
    ''' NoWindLoading, Wind1Loading and Wind2Loading name the loading for each case; the value
    ''' "None" is turned into an empty string before it reaches the calculator.
    ''' </summary>
    Public Property NoWindLoading() As String
        Get
            Return _NoWindLoading
        End Get
        Set(ByVal value As String)
            _NoWindLoading = value
        End Set
    End Property
    Public Property Wind1Loading() As String
        Get
            Return _Wind1Loading
        End Get
        Set(ByVal value As String)
            _Wind1Loading = value
        End Set
    End Property
    Public Property Wind2Loading() As String
        Get
            Return _Wind2Loading
        End Get
        Set(ByVal value As String)
            _Wind2Loading = value
        End Set
    End Property
    ''' <summary>
    ''' ActTemp, Wind1Temp and Wind2Temp are the temperatures for the no-wind, wind1 and wind2
    ''' cases; each is checked against the ice temperature limit in CalculateResults.
    ''' </summary>
    Public Property ActTemp() As Single
        Get
            Return _ActTemp
        End Get
        Set(ByVal value As Single)
            _ActTemp = value
        End Set
    End Property
    Public Property Wind1Temp() As Single
        Get
            Return _Wind1Temp
        End Get
        Set(ByVal value As Single)
            _Wind1Temp = value
        End Set
    End Property
    Public Property Wind2Temp() As Single
        Get
            Return _Wind2Temp
        End Get
        Set(ByVal value As Single)
            _Wind2Temp = value
        End Set
    End Property
    Public Property Wind1WindPressure() As Single
        Get
            Return _Wind1WindPressure
        End Get
        Set(ByVal value As Single)
            _Wind1WindPressure = value
        End Set
    End Property
    Public Property Wind2WindPressure() As Single
        Get
            Return _Wind2WindPressure
        End Get
        Set(ByVal value As Single)
            _Wind2WindPressure = value
        End Set
    End Property
    ''' <summary>
    ''' Passed with MES to every ActTensCalc and CalcBlowout call, and used directly for the no-wind
    ''' sag.
    ''' </summary>
    Public Property TensionkN() As Single
        Get
            Return _TensionkN
        End Get
        Set(ByVal value As Single)
            _TensionkN = value
        End Set
    End Property
    Public Property MES() As Single
        Get
            Return _MES
        End Get
        Set(ByVal value As Single)
            _MES = value
        End Set
    End Property
    Public Property CondCode() As String
        Get
            Return _CondCode
        End Get
        Set(ByVal value As String)
            _CondCode = value
        End Set
    End Property
    Public Property SpanLen() As Single
        Get
            Return _spanLen
        End Get
        Set(ByVal value As Single)
            _spanLen = value
        End Set
    End Property
    Public Property BlowoutTemp() As Single
        Get
            Return _BlowoutTemp
        End Get
        Set(ByVal value As Single)
            _BlowoutTemp = value
        End Set
    End Property
    Public Property BlowoutWindPress() As Single
        Get
            Return _BlowoutWindPress
        End Get
        Set(ByVal value As Single)
            _BlowoutWindPress = value
        End Set
    End Property
    ''' <summary>
    ''' Used by the sag, blowout and uplift calls alike.
    ''' </summary>
    Public Property VertDiff() As Single
        Get
            Return _VertDiff
        End Get
        Set(ByVal value As Single)
            _VertDiff = value
        End Set
    End Property
    ''' <summary>
    ''' Runs every case in a fixed order and packs the results into one tuple; if any step throws,
    ''' the message is shown and the function falls through, returning the tuple's default with
    ''' every field zero.
    ''' </summary>
    Public Function CalculateResults() _
        As (NoWindSag As Single, ActTempSag As Single, ActTempTen As Single, Wind1Ten As Single, Wind2Ten As Single, Minblo As Single,
            Wind1HorLoad As Single, Wind2HorLoad As Single,
            Wind1TensUplift As Single, Wind2TensUplift As Single,
            UpliftNoWind1 As Single, UpliftNoWind2 As Single,
            UpliftWind1_1 As Single, UpliftWind1_2 As Single,
            UpliftWind2_1 As Single, UpliftWind2_2 As Single)

        Try
            Dim noWindSag As Single
            Dim actSag As Single
            Dim noWindTen As Single
            Dim wind1Ten As Single
            Dim wind2Ten As Single
            Dim uplift As ValueTuple(Of Single, Single)
            ' IIf returns Object, so the chosen value is converted to String on assignment; any
            ' loading other than "None" is passed through unchanged.
            Dim strNoWind As String = IIf(NoWindLoading = "None", "", NoWindLoading) ' Loading with _
            Dim strWind1 As String = IIf(Wind1Loading = "None", "", Wind1Loading)    ' wind used in _
            Dim strWind2 As String = IIf(Wind2Loading = "None", "", Wind2Loading)    ' wires pages
            Dim maxTempForIce As Single
            ' Average Temperature of conductor for _
            ' calculations with ice or wind on ice
            If Metric = False Then
                maxTempForIce = 32
            Else
                maxTempForIce = 0
            End If
            If NoWindLoading <> "None" And ActTemp > maxTempForIce Then MsgBox("Warning - Temperature with loading is above " _
                                                                                    & maxTempForIce.ToString, vbInformation, "Sag Tension")
            If Wind1Loading <> "None" And Wind1Temp > maxTempForIce Then MsgBox("Warning - Temperature with loading is above " _
                                                                                     & maxTempForIce.ToString, vbInformation, "Sag Tension")
            If Wind2Loading <> "None" And Wind2Temp > maxTempForIce Then MsgBox("Warning - Temperature with loading is above " _
                                                                                     & maxTempForIce.ToString, vbInformation, "Sag Tension")
            ' Set once before any calculator call so every following calculation runs with this
            ' PartialIce value.
            api.PartialIce = 1

            ' Loading is state on the calculator that each call reads, so it must be assigned
            ' right before the call meant to use that case's loading.
            api.Loading = strWind1
            wind1Ten = api.ActTensCalc(TensionkN, MES, Wind1Temp, CondCode, Wind1WindPressure, _
                                       SpanLen, 0)
            api.Loading = strWind2
            wind2Ten = api.ActTensCalc(TensionkN, MES, Wind2Temp, CondCode, Wind2WindPressure, _
                                       SpanLen, 0)
            ' Loading is not reset before this call, so CalcBlowout runs with the wind2 loading
            ' assigned above.
            Dim blowoutTens As Single = api.CalcBlowout(VertDiff, SpanLen, BlowoutTemp, TensionkN, MES, CondCode,
                              BlowoutWindPress)

            api.Loading = strWind1
            Dim hwsWind1 As Single = api.HorCondLoad(SpanLen, CondCode, Wind1WindPressure)
            api.Loading = strWind2
            Dim hwsWind2 As Single = api.HorCondLoad(SpanLen, CondCode, Wind2WindPressure)

            ' An empty Loading gives the sag at the reference tension with no loading applied,
            ' whatever the no-wind loading name is.
            api.Loading = ""
            noWindSag = api.SagCalc(TensionkN,
                                    api.CondLoad(CondCode, 0, SpanLen, 0), SpanLen, VertDiff)  ''quicker with current load

            ' The no-wind tension at ActTemp uses zero wind pressure; actSag then computes
            ' CondLoad under this same Loading, so its sag reflects the no-wind loading.
            api.Loading = strNoWind
            noWindTen = api.ActTensCalc(TensionkN, MES, ActTemp, CondCode, 0, SpanLen, 0)
            actSag = api.SagCalc(noWindTen, _
                                 api.CondLoad(CondCode, 0, SpanLen, 0), SpanLen, VertDiff)

            ' Right-angle sum of each case's tension and horizontal load, e.g. wind1Ten 30 and
            ' hwsWind1 40 give 50; it is rounded to two places on return.
            Dim wind1ResTen As Single = Math.Sqrt(wind1Ten ^ 2 + hwsWind1 ^ 2)
            Dim wind2ResTen As Single = Math.Sqrt(wind2Ten ^ 2 + hwsWind2 ^ 2)

            ' This begins the uplift
            ' get it for noWind case
            ' get it for wind1 case
            ' get it for wind2 case

            ' first get the tension for no wind and ice
            api.Loading = strNoWind
            ' Parameters are fetched again after each Loading change so the mass passed to
            ' CalcUplift matches that case's loading.
            thisCond = api.GetCondParams(CondCode)
            uplift = api.CalcUplift(SpanLen, VertDiff, actSag, noWindTen, thisCond.Mass)
            '----------------------------------------------

            'then the tension for wind1
            api.Loading = strWind1
            thisCond = api.GetCondParams(CondCode)
            Dim upliftWind1 As ValueTuple(Of Single, Single)
            ' Each uplift case pairs actSag, the no-wind sag at ActTemp, with that case's own
            ' tension.
            upliftWind1 = api.CalcUplift(SpanLen, VertDiff, actSag, wind1Ten, thisCond.Mass)

            'then the tension for wind2
            api.Loading = strWind2
            thisCond = api.GetCondParams(CondCode)
            Dim upliftWind2 As ValueTuple(Of Single, Single)
            upliftWind2 = api.CalcUplift(SpanLen, VertDiff, actSag, wind2Ten, thisCond.Mass)

            ' Uplift items are negated and rounded to two places, e.g. an Item1 of 1.236 becomes
            ' -1.24; sags, tensions, blowout and horizontal loads are returned unrounded.
            Return (noWindSag, actSag, noWindTen, wind1Ten, wind2Ten, blowoutTens,
                    hwsWind1, hwsWind2,
                    Math.Round(wind1ResTen, 2),
                    Math.Round(wind2ResTen, 2),
                    Math.Round(-1 * uplift.Item1, 2),
                    Math.Round(-1 * uplift.Item2, 2),
                    Math.Round(-1 * upliftWind1.Item1, 2),
                    Math.Round(-1 * upliftWind1.Item2, 2),
                    Math.Round(-1 * upliftWind2.Item1, 2),
                    Math.Round(-1 * upliftWind2.Item2, 2))
        Catch ex As Exception
            ' The error is shown with the method name as the title instead of being rethrown, so a
            ' caller receives the all-zero default tuple.
            MsgBox(ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

End Class
