''' <summary>
''' Declares four interfaces in one module so callers can depend on contracts rather than concrete
''' classes. GroundImport returns a Collection with a description. I_SRF gives a Single for a reg
''' string and span length, plus its choice list and options text. IceLoading adjusts mass and
''' diameter for a named loading setting. Table2Tension converts between table strings and kN
''' values, with validation and a start-up hook.
''' </summary>
Public Module Interfaces
    Public Interface GroundImport
        Function GndImp() As Collection
        Function Desc() As String
    End Interface
    Public Interface I_SRF
        Function getSRF(reg As String, spanLen As Single, Optional spare As String = "", Optional spare2 As String = "") As Single
        Function GetSRFlist() As System.Array
        Function OptionsString() As String
    End Interface
    Public Interface IceLoading
        Function Diameter(ByVal LoadingSetting As String, ByVal OrigMass As Single, ByVal OrigDiam As Single, ByVal mPartial As Single) As Single
        Function Mass(ByVal LoadingSetting As String, ByVal OrigMass As Single, ByVal OrigDiam As Single, ByVal mPartial As Single) As Single
        Function LoadingList() As List(Of String)
    End Interface
    Public Interface Table2Tension
        Function Table2kN(Valu As String, Cond As String) As Single
        Function kN2Table(Valu As Single, Cond As String) As String
        Function Valid(Valu As Object) As Boolean
        Sub OnStart(Something As Object)
    End Interface
End Module
