''' <summary>
''' Stand-in for the HtmlLabel control of the HTML Renderer for Windows Forms, which no served package
''' offers: a plain Forms label that shows the text of the HTML it is given, a line for each &lt;br&gt;,
''' without the tags and their styles.
''' </summary>
Public Class HtmlLabel
    Inherits Label

    ''' <summary>The style sheet the real control applies; a plain label has no use for it.</summary>
    Public Property BaseStylesheet As String

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = PlainText(value)
        End Set
    End Property

    Friend Shared Function PlainText(html As String) As String
        If html Is Nothing Then Return ""
        Dim s As String = Regex.Replace(html, "<br\s*/?>", vbCrLf, RegexOptions.IgnoreCase)
        Return Net.WebUtility.HtmlDecode(Regex.Replace(s, "<[^>]*>", ""))
    End Function
End Class
