''' <summary>
''' Writes report lines to a text file only when WriteOut is true; set it before Create and keep it
''' unchanged until Close, so the writer exists.
''' </summary>
Friend Class TiploadReportFile
    Public WriteOut As Boolean = False
    Private outf As System.IO.StreamWriter
    Public Sub Create(ByVal aFile As String)
        If WriteOut Then
            outf = New System.IO.StreamWriter(aFile)
        End If
    End Sub
    Public Sub Write(ByVal aStr As String)
        If WriteOut Then
            outf.WriteLine(aStr)
        End If
    End Sub
    Public Sub Close()
        If WriteOut Then
            outf.Close()
        End If
    End Sub
End Class
