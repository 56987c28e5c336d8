''' <summary>
''' The calculations of the sag-tension window on the model (api): sags and tensions for no wind,
''' wind 1, wind 2 and blowout from a stringing tension, the stringing tension from a sag, and the
''' longest span for a sag. The inputs are set through the properties first; the results are rows
''' of dtResults (Description, Result), emptied by Clear whenever an input changes.
''' </summary>
Public Class clsSagTensCalcs
    Public Property NowindIce As String
    Public Property W1Ice As String
    Public Property W2Ice As String
    Public Property ActTemp As Single
    Public Property W1Temp As Single
    Public Property W2Temp As Single
    Public Property StringingTension As Single
    Public Property MES As Single
    Public Property ConductorCode As String
    Public Property W1Pressure As Single
    Public Property W2Pressure As Single
    Public Property SpanLength As Single
    Public Property Vert As Single
    Public Property BlowoutTemp As Single
    Public Property BlowoutPressure As Single
    Public Property ThisCond As CondParameters
    Public Property Sag As Single

    Public ReadOnly Property dtResults As New DataTable

    ''' <summary>
    ''' The conductor codes of the working set, for the code box's list.
    ''' </summary>
    Public ReadOnly Property dv As List(Of String)
        Get
            Dim codes As New List(Of String)
            For Each cond As CondParameters In clspnwmodel.CondDB
                codes.Add(cond.Code)
            Next
            Return codes
        End Get
    End Property

    Public Sub New()
        dtResults.Columns.Add("Description")
        dtResults.Columns.Add("Result")
    End Sub

    Public Sub Clear()
        dtResults.Rows.Clear()
    End Sub

    Private ReadOnly Property LengthUnit As String
        Get
            Return If(Metric, " m", " ft")
        End Get
    End Property

    Private ReadOnly Property TensionUnit As String
        Get
            Return If(Metric, " kN", " lb")
        End Get
    End Property

    ''' <summary>
    ''' "None" in a loading combo means no loading, which the model takes as an empty name.
    ''' </summary>
    Private Shared Function LoadingName(sLoading As String) As String
        Return If(sLoading = "None", "", sLoading)
    End Function

    ''' <summary>
    ''' Sags and tensions from the stringing tension, as the stand-alone window's calculation
    ''' (SagTensionModule clsSagTenCalc): each model call uses the loading set just before it.
    ''' </summary>
    Public Sub CalculateSagFromTension()
        Dim maxTempForIce As Single = If(Metric, 0, 32)
        For Each c In {(NowindIce, ActTemp), (W1Ice, W1Temp), (W2Ice, W2Temp)}
            If c.Item1 <> "None" And c.Item2 > maxTempForIce Then MsgBox("Warning - Temperature with loading is above " & maxTempForIce.ToString, vbInformation, "Sag Tension")
        Next
        api.PartialIce = 1
        api.Loading = LoadingName(W1Ice)
        Dim wind1Ten As Single = api.ActTensCalc(StringingTension, MES, W1Temp, ConductorCode, W1Pressure, SpanLength, 0)
        Dim hwsWind1 As Single = api.HorCondLoad(SpanLength, ConductorCode, W1Pressure)
        api.Loading = LoadingName(W2Ice)
        Dim wind2Ten As Single = api.ActTensCalc(StringingTension, MES, W2Temp, ConductorCode, W2Pressure, SpanLength, 0)
        Dim hwsWind2 As Single = api.HorCondLoad(SpanLength, ConductorCode, W2Pressure)
        Dim blowout As Single = api.CalcBlowout(Vert, SpanLength, BlowoutTemp, StringingTension, MES, ConductorCode, BlowoutPressure)
        api.Loading = ""
        Dim stdSag As Single = api.SagCalc(StringingTension, api.CondLoad(ConductorCode, 0, SpanLength, 0), SpanLength, Vert)
        api.Loading = LoadingName(NowindIce)
        Dim noWindTen As Single = api.ActTensCalc(StringingTension, MES, ActTemp, ConductorCode, 0, SpanLength, 0)
        Dim noWindSag As Single = api.SagCalc(noWindTen, api.CondLoad(ConductorCode, 0, SpanLength, 0), SpanLength, Vert)

        Clear()
        With dtResults.Rows
            .Add("Sag @ standard temperature", stdSag & LengthUnit)
            .Add("Sag (no wind condition)", noWindSag & LengthUnit)
            .Add("Sag as % of span length", Math.Round(noWindSag / SpanLength * 100, 2))
            For Each t In {("no wind", noWindTen), ("Wind 1", wind1Ten), ("Wind 2", wind2Ten)}
                .Add("Actual tension (Hor) " & t.Item1, t.Item2 & TensionUnit)
                .Add("Actual tension (Hor) " & t.Item1, Math.Round(t.Item2 / ThisCond.CBL * 100, 1) & " %CBL")
            Next
            .Add("Blowout", blowout & LengthUnit)
            .Add("Transverse load 1", hwsWind1 & TensionUnit)
            .Add("Transverse load 2", hwsWind2 & TensionUnit)
            .Add("Total load 1", Math.Round(Math.Sqrt(wind1Ten ^ 2 + hwsWind1 ^ 2), 2) & TensionUnit)
            .Add("Total load 2", Math.Round(Math.Sqrt(wind2Ten ^ 2 + hwsWind2 ^ 2), 2) & TensionUnit)
        End With
    End Sub

    ''' <summary>
    ''' The stringing tension that gives the sag at the no-wind temperature.
    ''' </summary>
    Public Function TensionFromSag() As Single
        Dim strTens As Single = clspnwmodel.StrTensfromSag(Sag, ActTemp, SpanLength, ConductorCode, MES, Vert)
        Clear()
        dtResults.Rows.Add("Stringing Tension", Math.Round(strTens, 2) & TensionUnit)
        dtResults.Rows.Add("%CBL", Math.Round(strTens / ThisCond.CBL * 100, 1))
        dtResults.Rows.Add("Table", api.kN2Table(strTens, ConductorCode))
        Return strTens
    End Function

    ''' <summary>
    ''' The longest span whose no-wind sag at the no-wind temperature is no more than the sag, at
    ''' the stringing tension on the MES: the span is halved in on until it is within 0.01 of a
    ''' length unit.
    ''' </summary>
    Public Function MaxSpanFromSag() As Single
        api.Loading = LoadingName(NowindIce)
        Dim noWindTen As Single = api.ActTensCalc(StringingTension, MES, ActTemp, ConductorCode, 0, SpanLength, 0)
        Dim condLoad As Single = api.CondLoad(ConductorCode, 0, SpanLength, 0)
        Dim lo As Single = 0
        Dim hi As Single = Math.Max(SpanLength, 1)
        Do While api.SagCalc(noWindTen, condLoad, hi, Vert) <= Sag
            lo = hi
            hi *= 2
        Loop
        Do While hi - lo > 0.01
            Dim mid As Single = (lo + hi) / 2
            If api.SagCalc(noWindTen, condLoad, mid, Vert) <= Sag Then lo = mid Else hi = mid
        Loop
        Clear()
        dtResults.Rows.Add("Maximum span", Math.Round(lo, 2) & LengthUnit)
        dtResults.Rows.Add("Actual tension (Hor) no wind", noWindTen & TensionUnit)
        Return lo
    End Function
End Class
