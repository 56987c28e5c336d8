''' <summary>
''' Stand-in for the HtmlPanel control of the HTML Renderer for Windows Forms, which no served package
''' offers: a scrolling panel that shows the plain text of the HTML it is given, as HtmlLabel does.
''' Text gives back the HTML as it was set.
''' </summary>
Public Class HtmlPanel
    Inherits Panel

    Private ReadOnly lbl As New Label With {.AutoSize = True}
    Private mText As String = ""

    ''' <summary>The real control's style sheet and drawing switches; a plain panel has no use for them.</summary>
    Public Property BaseStylesheet As String
    Public Property AvoidGeometryAntialias As Boolean
    Public Property AvoidImagesLateLoading As Boolean

    Public Sub New()
        Controls.Add(lbl)
    End Sub

    Public Overrides Property Text As String
        Get
            Return mText
        End Get
        Set(value As String)
            mText = If(value, "")
            lbl.Text = HtmlLabel.PlainText(value)
        End Set
    End Property
End Class
