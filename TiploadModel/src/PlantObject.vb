''' <summary>
''' Attached item with no members beyond those it inherits from AttachedObject.
''' </summary>
Public Class PlantObject
    Inherits AttachedObject
    Public Sub New()
        MyBase.New
    End Sub
End Class
