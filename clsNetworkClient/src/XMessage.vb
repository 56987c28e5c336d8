Namespace Global.XProtocol
    ''' <summary>
    ''' One XML message on a licence connection. On the wire: the length of the UTF-8 text as four
    ''' bytes (little-endian), then the text.
    ''' </summary>
    Public Class XMessage
        Public ReadOnly Property Element As XElement

        Public Sub New(ByVal Element As XElement)
            Me.Element = Element
        End Sub

        Public Function ToByteArray() As Byte()
            Dim body() As Byte = Text.Encoding.UTF8.GetBytes(Element.ToString(SaveOptions.DisableFormatting))
            Return BitConverter.GetBytes(body.Length).Concat(body).ToArray()
        End Function

        ''' <summary>
        ''' Reads the next message from the stream; Nothing when the stream ends first.
        ''' </summary>
        Public Shared Async Function ReadAsync(ByVal stream As IO.Stream) As Task(Of XMessage)
            Dim head() As Byte = Await ReadBytesAsync(stream, 4).ConfigureAwait(False)
            If head Is Nothing Then Return Nothing
            Dim body() As Byte = Await ReadBytesAsync(stream, BitConverter.ToInt32(head, 0)).ConfigureAwait(False)
            If body Is Nothing Then Return Nothing
            Return New XMessage(XElement.Parse(Text.Encoding.UTF8.GetString(body)))
        End Function

        Private Shared Async Function ReadBytesAsync(ByVal stream As IO.Stream, ByVal count As Integer) As Task(Of Byte())
            Dim buf(count - 1) As Byte
            Dim got As Integer = 0
            While got < count
                Dim n As Integer = Await stream.ReadAsync(buf, got, count - got).ConfigureAwait(False)
                If n = 0 Then Return Nothing
                got += n
            End While
            Return buf
        End Function
    End Class
End Namespace
