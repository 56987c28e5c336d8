''' <summary>
''' Stand-in for the tension table plug-in tensiontable.dll, which the model loads by reflection
''' from the program's folder and which is not here. It holds no tension tables: no tension has a
''' table value (kN2Table gives ""), no table value is valid, and a table value converts to no
''' tension.
''' </summary>
Public Class tensiontable
    Implements PnWModel.Table2Tension

    Public Function Table2kN(Valu As String, Cond As String) As Single Implements PnWModel.Table2Tension.Table2kN
        Throw New ArgumentException("No tension table holds " & Valu)
    End Function

    Public Function kN2Table(Valu As Single, Cond As String) As String Implements PnWModel.Table2Tension.kN2Table
        Return ""
    End Function

    Public Function Valid(Valu As Object) As Boolean Implements PnWModel.Table2Tension.Valid
        Return False
    End Function

    Public Sub OnStart(Something As Object) Implements PnWModel.Table2Tension.OnStart
    End Sub
End Class
