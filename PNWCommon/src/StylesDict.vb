' Loads a ResourceDictionary from a relative component URI and exposes it as the public Styles
' field, which the builders read by key.
Imports System.Reflection, System.Windows

Public Module StylesDict

    Public DefaultStyles = New PNWStylesDict("PNWCommon;component/Styles.xaml")
    Public Styles As PNWStylesDict = DefaultStyles

    Public Class PNWStylesDict
        Inherits ResourceDictionary
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As Style
            Get
                Dim oitem = MyBase.Item(key)
                ' DirectCast throws if the resource under this key is not a Style.
                Return DirectCast(oitem, Style)
            End Get
        End Property


        Public Sub New(ByVal newSource As String)
            Me.Source = New Uri(newSource, UriKind.Relative)
        End Sub

    End Class


End Module
