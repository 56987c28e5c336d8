''' <summary>The first page of a PDF as a small picture.</summary>
Public Class PDFthumbnail
    ''' <summary>Writes the first page of the PDF at PDFfile as a JPEG at JPGfile.</summary>
    Public Sub PDFThumbnail(ByVal PDFfile As String, ByVal JPGfile As String)
        Using pdf As IO.FileStream = IO.File.OpenRead(PDFfile)
            PDFtoImage.Conversion.SaveJpeg(JPGfile, pdf, page:=0)
        End Using
    End Sub
End Class
