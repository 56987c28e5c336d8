' Bundles everything known about one span between a left and a right pole into a single object:
' ground levels, attachments, chainages, span length, tension and sag-related figures, and the
' outer-range values. The constructor takes every value at once. Only the trial chainage can be
' changed afterwards.
Imports System.Data
Imports System.Math

Public Class OneSpan2
    Dim tempcnt As Short
    Dim drTemps(1) As DataRow
    Dim strsect As String
    Dim cond As String
    Dim dr As DataRow, LeftPole As String, Rightpole As String
    Dim lPolegnd As Single
    Dim lAtt As String
    Dim lPolech As Single, rPolegnd As Single
    Dim rAtt As String
    Dim rPolech As Single
    Dim spLen, MEStouse, stdten, VertDiff As Single
    Dim ut As Single
    Dim ShowUplCCT As Boolean
    Dim Loutr, Routr As Single
    Dim _TrialChainage As Single
    Public Sub New(
                  ByVal _tempcnt As Short,
                    ByVal _drTemps() As DataRow,
                    ByVal _strsect As String,
    ByVal _cond As String,
    ByVal _dr As DataRow,
    ByVal _LeftPole As String,
    ByVal _Rightpole As String,
    ByVal _lPolegnd As Single,
    ByVal _lAtt As String,
    ByVal _lPolech As Single,
    ByVal _rPolegnd As Single,
    ByVal _rAtt As String,
    ByVal _rPolech As Single,
    ByVal _spLen As Single,
    ByVal _MEStouse As Single,
    ByVal _stdten As Single,
    ByVal _VertDiff As Single,
    ByVal _ut As Single,
    ByVal _ShowUplCCT As Boolean,
    ByVal _Loutr As Single,
    ByVal _Routr As Single)
        Try

            tempcnt = _tempcnt
            ' ReDim sizes the field to the incoming array so Array.Copy takes every element;
            ' replacing elements in the caller's array later leaves this one unchanged, though
            ' both arrays point at the same DataRow objects.
            ReDim drTemps(_drTemps.Length - 1)
            Array.Copy(_drTemps, drTemps, _drTemps.Length)
            strsect = _strsect
            cond = _cond
            dr = _dr
            LeftPole = _LeftPole
            Rightpole = _Rightpole
            lPolegnd = _lPolegnd
            lAtt = _lAtt
            lPolech = _lPolech
            rPolegnd = _rPolegnd
            rAtt = _rAtt
            rPolech = _rPolech
            spLen = _spLen
            MEStouse = _MEStouse
            stdten = _stdten
            VertDiff = _VertDiff
            ut = _ut
            ShowUplCCT = _ShowUplCCT
            Loutr = _Loutr
            Routr = _Routr
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Only value that can be set after construction.
    ''' </summary>
    Public Property TrialChainage As Single
        Get
            Return _TrialChainage
        End Get
        Set(ByVal value As Single)
            _TrialChainage = value
        End Set
    End Property
End Class
