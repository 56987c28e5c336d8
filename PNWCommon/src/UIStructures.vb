Imports System.Windows.Controls
Public Module UIStructures

    Public Function WrappedText(data As String, Optional style As String = "wrapped") As TextBlock
        'makes a textblock with wrapped set to true
        Dim TB As New TextBlock
        TB.Inlines.Add(data)
        ' Wrapping comes from the named style, not from a property set on the TextBlock here.
        TB.Style = StylesDict.Styles(style)
        Return TB

    End Function

End Module
