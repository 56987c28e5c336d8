Public Class clsMsgText
    Private _text As String
    Private ReadOnly _textLock As New Object()
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            SyncLock _textLock
                _text = value
            End SyncLock
        End Set
    End Property

    Public Sub Clear()
        SyncLock _textLock
            _text = ""
        End SyncLock
    End Sub
    ''' <summary>
    ''' Returns the text and clears it in one step, so a line added meanwhile is not lost.
    ''' </summary>
    Public Function TakeText() As String
        SyncLock _textLock
            TakeText = _text
            _text = ""
        End SyncLock
    End Function
    ''' <summary>
    ''' Appends one timestamped line ending in CRLF; text accumulates until Clear is called.
    ''' </summary>
    Public Sub Add(ByVal s1 As String)
        SyncLock _textLock
            _text = _text & System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss.fff tt") & " " & s1 & vbCrLf
        End SyncLock
    End Sub
End Class
