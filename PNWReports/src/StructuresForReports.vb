''' <summary>
''' The report document under the name the tipload PDF report imports, where MigraDoc's own
''' Section and Table are in use.
''' </summary>
Public Module StructuresForReports

    Public Class PNWDocument
        Inherits Structures.PNWDocument

        Public Sub New(ByVal Title As String)
            MyBase.New(Title)
        End Sub
    End Class

End Module
