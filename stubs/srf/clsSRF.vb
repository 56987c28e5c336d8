''' <summary>
''' Stand-in for the span reduction factor plug-in srf.dll, which the model loads by reflection from
''' the program's folder and which is not here. It offers no reduction method: "None", or no
''' method, gives the factor 1 (wind on the whole span); any other method is refused.
''' </summary>
Public Class clsSRF
    Implements PnWModel.I_SRF

    Public Function getSRF(reg As String, spanLen As Single, Optional spare As String = "", Optional spare2 As String = "") As Single Implements PnWModel.I_SRF.getSRF
        If reg = "" OrElse reg = "None" Then Return 1
        Throw New ArgumentException("No span reduction method " & reg)
    End Function

    Public Function GetSRFlist() As Array Implements PnWModel.I_SRF.GetSRFlist
        Return New String() {"None"}
    End Function

    Public Function OptionsString() As String Implements PnWModel.I_SRF.OptionsString
        Return ""
    End Function
End Class
