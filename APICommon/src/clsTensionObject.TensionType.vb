Partial Public Class clsTensionObject
    ''' <summary>
    ''' The standard tension from the tension type and value, then %CBL and the table value from it.
    ''' "% Span length" takes the sag as that percentage of the span, at the object's temperature.
    ''' </summary>
    Private Sub CalcOtherValuesFromTensType()
        Try
            If IsNothing(_TensType) OrElse IsNothing(_TensValue) Then Exit Sub
            Select Case _TensType
                Case "%CBL"
                    _StandardTension = CSng(_TensValue) / 100 * aCond.CBL
                Case "Tension"
                    _StandardTension = CSng(_TensValue)
                Case "Table"
                    _StandardTension = _themodel.TabletokN(CStr(_TensValue), _Conductor)
                Case "% Span length"
                    _Sag = CSng(_TensValue) / 100 * _spanLength
                    _StandardTension = _themodel.StrTensfromSag(_Sag, _Temperature, _spanLength, _Conductor, _MES, _Vertical)
            End Select
            ValuesFromTension()
        Catch ex As Exception
        End Try
    End Sub
End Class
