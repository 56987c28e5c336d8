''' <summary>
''' General interfaces for the PnW API
''' </summary>
''' <remarks></remarks>
Public Module Interfaces
    ''' <summary>
    ''' Interface for the SRF calulations
    ''' This needs to be implemented in PnW used to control how the SRF is calculated
    ''' </summary>
    ''' <remarks>PnW using API implements this interface and assigns it to a variable in SAG/TENSION calculator</remarks>
    Public Interface I_SRF
        Function getSRF(ByVal reg As String, ByVal spanLen As Single, Optional ByVal spare As String = "", Optional ByVal spare2 As String = "") As Single
        Function GetSRFlist() As System.Array
        Function OptionsString() As String
    End Interface
    ''' <summary>
    ''' Interface for calculating the revised diameter and mass of a conductor
    ''' to be implemented in PnW and passed to PnW using API
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IceLoading
        ''' <summary>
        ''' mCondParams calls Diameter and Mass by name through reflection on a type from ice.dll,
        ''' so these names and the parameter order must stay as here; both receive the unloaded mass
        ''' and diameter.
        ''' </summary>
        Function Diameter(ByVal LoadingSetting As String, ByVal OrigMass As Single, ByVal OrigDiam As Single, ByVal mPartial As Single) As Single
        Function Mass(ByVal LoadingSetting As String, ByVal OrigMass As Single, ByVal OrigDiam As Single, ByVal mPartial As Single) As Single
        ''' <summary>
        ''' Returns a list of Ice loadings such as Lt_1H1, etc.
        ''' </summary>
        Function LoadingList() As List(Of String)
    End Interface
    ''' <summary>
    ''' for conversion of Everything-tables to a tension value
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface Table2Tension
        ''' <summary>
        ''' Table2kN and kN2Table convert between a table value and kN for the given conductor.
        ''' </summary>
        Function Table2kN(ByVal Valu As String, ByVal Cond As String) As Single
        Function kN2Table(ByVal Valu As Single, ByVal Cond As String) As String
        Function Valid(ByVal Valu As Object) As Boolean
        Sub OnStart(ByVal Something As Object)
    End Interface


    Public Interface GroundImport
        Function GndImp() As Collection
        Function Desc() As String
    End Interface
End Module
