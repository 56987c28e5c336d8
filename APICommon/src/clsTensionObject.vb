' Holds one tension specification for a named conductor, given as a type from TensionTypes and a
' value, and keeps the derived standard tension, percent of CBL and table for reading. Setting
' Conductor, TensType or TensValue reruns CalcOtherValuesFromTensType, so each assignment
' recomputes from whatever the other fields hold at that moment. Span, vertical, MES and
' temperature are stored without recomputing. Conductor data comes from the shared _themodel in
' modConv.
Partial Public Class clsTensionObject
    Private _Conductor, _TensType As String, _TensValue As Object, _spanLength, _Vertical, _MES, _Temperature As Single
    Private _StandardTension, _PerCBL As Single, _Table As String, _Sag As Single

    Private aCond As Structures.modStructures.CondParameters
    Public Shared TensionTypes() As String = {"%CBL", "Tension", "Table", "% Span length"}


    Public WriteOnly Property Conductor As String
        Set(value As String)
            _Conductor = value
            ' An unknown conductor name leaves aCond holding the previous conductor's parameters,
            ' while _Conductor already has the new name.
            If _themodel.CondDB.Contains(_Conductor) Then _
                aCond = _themodel.CondDB.Item(_Conductor)
            CalcOtherValuesFromTensType()
        End Set
    End Property

    Public Property TensType As String
        Get
            Return _TensType
        End Get
        Set(value As String)
            _TensType = value
            ' An unlisted type only raises a message box; it is still stored and the recalculation
            ' below still runs.
            If Not TensionTypes.Contains(_TensType) Then
                MsgBox("Invalid tension type: " & _TensType, MsgBoxStyle.Information, "clsTensionObject")
            End If
            CalcOtherValuesFromTensType()
        End Set
    End Property

    Public Property TensValue As Object
        Get
            Return _TensValue
        End Get
        Set(value As Object)
            _TensValue = value
            CalcOtherValuesFromTensType()
        End Set
    End Property

    Public WriteOnly Property SpanLength As Single
        Set(value As Single)
            _spanLength = value
        End Set
    End Property

    Public ReadOnly Property StandardTension As Single
        Get
            Return _StandardTension
        End Get
    End Property

    Public ReadOnly Property PerCBL As Single
        Get
            Return _PerCBL
        End Get
    End Property

    Public ReadOnly Property Table As String
        Get
            Return _Table
        End Get
    End Property
    Public WriteOnly Property Vertical As Single
        Set(value As Single)
            _Vertical = value
        End Set
    End Property

    Public WriteOnly Property MES As Single
        Set(value As Single)
            _MES = value
        End Set
    End Property

    Public WriteOnly Property Temperature As Single
        Set(value As Single)
            _Temperature = value
        End Set
    End Property

    ''' <summary>
    ''' The three setters run in this order, so the first two recalculations see the type and value
    ''' still unset; only the last one sees the full input.
    ''' </summary>
    Public Sub New(Conductor As String, TensType As String, TensValue As Single)
        Me.Conductor = Conductor
        Me.TensType = TensType
        Me.TensValue = TensValue

    End Sub

    Private Sub ValuesFromTension()
        Try
            ' Percent of CBL to one decimal, computed in Double: a standard tension of 25 with a
            ' CBL of 90 gives 27.777…, rounded to 27.8.
            _PerCBL = CSng(Math.Round(1.0 * _StandardTension / aCond.CBL * 100, 1))
            ' If kN2Table throws, _Table is cleared so the new _PerCBL is not paired with the
            ' old _Table.
            _Table = _themodel.kN2Table(_StandardTension, _Conductor)

        Catch ex As Exception
            _Table = String.Empty
        End Try
    End Sub


End Class
