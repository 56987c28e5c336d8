''' <summary>
''' Stand-in for the ice loading plug-in ice.dll, which the model loads by reflection from the
''' program's folder and which is not here. It offers no ice loadings: the list is empty and a
''' conductor keeps its own diameter and mass.
''' </summary>
Public Class IceLoading
    Implements PnWModel.IceLoading

    Public Function Diameter(LoadingSetting As String, OrigMass As Single, OrigDiam As Single, mPartial As Single) As Single Implements PnWModel.IceLoading.Diameter
        Return OrigDiam
    End Function

    Public Function Mass(LoadingSetting As String, OrigMass As Single, OrigDiam As Single, mPartial As Single) As Single Implements PnWModel.IceLoading.Mass
        Return OrigMass
    End Function

    Public Function LoadingList() As List(Of String) Implements PnWModel.IceLoading.LoadingList
        Return New List(Of String)
    End Function
End Class
