Imports System.Net.Security
Imports System.Net.Sockets
Imports XProtocol

Namespace Global.SSLclient
    ''' <summary>
    ''' Licence messages over SSL (port 443): each message is sent on its own connection to
    ''' LicenceDomain, whose certificate must be valid for that name, and the server's reply is
    ''' returned.
    ''' </summary>
    Public Class clsSSLclient
        Public Property LicenceDomain As String

        ''' <summary>
        ''' Sends the text as a TextMessage and returns the reply's text1 ("" when none comes).
        ''' </summary>
        Public Function SendMsgToSSL(ByVal WhatToSend As String) As String
            Using client As New TcpClient(LicenceDomain, 443), ssl As New SslStream(client.GetStream())
                ssl.AuthenticateAsClient(LicenceDomain)
                Dim request() As Byte = New XMessage(<TextMessage text1=<%= WhatToSend %>/>).ToByteArray()
                ssl.Write(request, 0, request.Length)
                Dim reply As XMessage = XMessage.ReadAsync(ssl).Result
                If reply Is Nothing Then Return ""
                Return CStr(reply.Element.@text1)
            End Using
        End Function
    End Class
End Namespace
