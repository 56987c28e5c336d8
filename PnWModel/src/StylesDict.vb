' Loads WPF styles from a relative component resource into a dictionary that returns Style-typed
' entries; Styles starts as the shared default instance.
Imports System.Windows

Public Module StylesDict
    Public Class PNWStylesDict
        Inherits ResourceDictionary

        Public Sub New(newSource As String)
            Me.Source = New Uri(newSource, UriKind.Relative)
        End Sub
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As Style
            Get
                ' CType throws when the stored entry exists but is not a Style.
                Return CType(MyBase.Item(key), Style)
            End Get
        End Property
    End Class

    Public DefaultStyles = New PNWStylesDict("Styles;component/Styles.xaml")
    Public Styles As PNWStylesDict = DefaultStyles

End Module
