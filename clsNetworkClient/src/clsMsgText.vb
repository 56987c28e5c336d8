Public Class clsMsgText
    Private _text As String
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property

    Public Sub Clear()
        _text = ""
    End Sub
    ''' <summary>
    ''' Appends one timestamped line ending in CRLF; text accumulates until Clear is called.
    ''' </summary>
    Public Sub Add(ByVal s1 As String)
        _text = _text & System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss.fff tt") & " " & s1 & vbCrLf
    End Sub
End Class
