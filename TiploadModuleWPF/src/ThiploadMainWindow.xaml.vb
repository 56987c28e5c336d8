' Extends the main window with a private pairing of a parse-success flag and its Single result,
' and defines a Label subclass that exposes its content as a string.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Math
Imports TiploadModuleWPF.modVariables
Imports TiploadModel

Partial Public Class TiploadMainWindow
    Inherits Window


    Private Structure TxtBool
        Dim ValidSingle As Boolean
        Dim ToSingle As Single
    End Structure

End Class

Friend Class ThingToUse
    Inherits System.Windows.Controls.Label

    Private _Text As String
    ''' <summary>
    ''' Stores text straight into the label's Content, so getting Value returns the last assigned
    ''' text converted back to String.
    ''' </summary>
    Public Property Value() As String
        Get
            Return Me.Content
        End Get
        Set(ByVal value As String)
            Me.Content = value
        End Set
    End Property
    Public WriteOnly Property Align As TextAlignment
        Set(ByVal value As TextAlignment)
            Me.HorizontalContentAlignment = value
        End Set
    End Property
End Class
