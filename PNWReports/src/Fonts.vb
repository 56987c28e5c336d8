''' <summary>
''' PDFsharp 6 finds no fonts by itself. Under Windows it is told to take the system fonts (Times
''' New Roman, Tahoma...); elsewhere every face falls back to the Segoe WP fonts that ship with
''' PDFsharp. PDFsharp takes this once, before the first text is laid out, so every report calls it
''' before it renders.
''' </summary>
Public Module Fonts

    Public Sub SetFontResolver()
        If GlobalFontSettings.FallbackFontResolver Is Nothing Then
            GlobalFontSettings.UseWindowsFontsUnderWindows = True
            GlobalFontSettings.FallbackFontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver
        End If
    End Sub

End Module
