' Holds state shared across the pole strength code: the model API, controller, calculation object,
' named result dictionaries, factors and load names. Add2 records each intermediate value both as
' a text line and in a dictionary.
Imports System.Security.Permissions
Imports PnWCommon2.WPFCommonfrm
Imports PnWModel
Imports System.Windows

Module PoleStrengthGlobals
    Friend _api As PnWModelApi
    Friend WPFController As clsWPFController
    Friend clsCalcModel As PoleStrengthClassCalc

    Friend dtFactors As DataTable
    Friend ID As String = ""

    Friend _dictResults As New Dictionary(Of String, String)
    Friend dictResultsAt13 As New Dictionary(Of String, String)
    Friend dictResultsAt3rdHt As New Dictionary(Of String, String)
    Friend dictIntermediates As New Dictionary(Of String, Single)
    Private isLS As Boolean
    Private sVers As String
    ''' <summary>
    ''' Upper bound 2 gives indexes 0 to 2; GetLoadNames fills only 1 and 2, leaving 0 unset.
    ''' </summary>
    Friend loadnames(2) As String
    Friend sSpecies As String = ""
    Friend sLen As Single, sSunk As Single
    Friend Height As Single
    Friend sRemarks As String = ""
    Friend GndSection As Short


    Public bClose As Boolean

    Friend ParametersObj As clsParameters

    Friend Factor20 As Single, Factor12 As Single,
        Factor22 As Single, _k21_bend As Single, _k21_comp As Single,
        Factor1LoadCase1 As Single, Factor1LoadCase2 As Single, DiameterFactor As Single,
        Phi As Single, _Density As Single, _AddLoad As Single,
        _Comp As Single, _EffectLenFactor As Single,
        Ftip_cap_LC1 As Single, Ftip_cap_LC2 As Single,
        MomentPhiLoadCase1 As Single, MomentPhiLoadCase2 As Single

    Friend strTempVariables As String

    Sub GetLoadNames()
        Try
            loadnames(1) = "Loading 1"
            loadnames(2) = "Loading 2"

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "GetLoadNames")
        End Try
    End Sub

    Friend Function TextBoxToSingle(tb As Windows.Controls.TextBox) As Single
        Return TextBoxToSingle(tb.Text)
    End Function

    ''' <summary>
    ''' Returns 0 when the text does not parse as a Single, so empty or invalid input reads as zero
    ''' instead of raising; parsing follows the current culture.
    ''' </summary>
    Friend Function TextBoxToSingle(txt As String) As Single
        Dim res As Single
        If Single.TryParse(txt, res) Then
            Return res
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' A repeated name adds another text line but replaces the dictionary entry, so the dictionary
    ''' keeps only the latest value per name.
    ''' </summary>
    Friend Sub Add2(s1 As String, s2 As Single)
        strTempVariables += s1 + ";" + s2.ToString + vbCrLf
        If dictIntermediates.ContainsKey(s1) Then dictIntermediates.Remove(s1)
        dictIntermediates.Add(s1, s2)
    End Sub

    Friend Function GetVers() As String
        Dim s As String
        s = "v" + PnWModelApi.CommonInfo("version").ToString
        s += "/" + FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
        Return s
    End Function

End Module
