Imports System.Net
Imports System.Net.Sockets
Imports XProtocol

''' <summary>
''' Stand-in for the floating-licence server, which is outside this code. It listens on this
''' machine only (127.0.0.1; the port is the first argument, else 55001, the port that the client's
''' client.ini beside it names) and refuses every licence: "start" is answered "licence is not
''' available" and "beat" "beat is not ok", in the client's XMessage form; "stop" gets no answer.
''' </summary>
Public Module LicenceServer
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 55001)
        Start(port)
        Console.WriteLine("Stand-in licence server on 127.0.0.1:" & port & ": every licence is refused. Ctrl+C ends it.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts listening and answering; Stop on the listener returned ends it.
    ''' </summary>
    Public Function Start(ByVal port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        AcceptClients(listener)
        Return listener
    End Function

    Private Async Sub AcceptClients(ByVal listener As TcpListener)
        Try
            Do
                Answer(Await listener.AcceptTcpClientAsync())
            Loop
        Catch ex As Exception
            ' the listener was stopped
        End Try
    End Sub

    Private Async Sub Answer(ByVal client As TcpClient)
        Using client
            Try
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim m As XMessage = Await XMessage.ReadAsync(stream)
                    If m Is Nothing Then Exit Do
                    Dim reply As String = Nothing
                    Select Case CStr(m.Element.@text1).Split("^"c)(0)
                        Case "start" : reply = "licence is not available"
                        Case "beat" : reply = "beat is not ok"
                    End Select
                    If reply IsNot Nothing Then
                        Dim b() As Byte = New XMessage(<TextMessage text1=<%= reply %>/>).ToByteArray()
                        Await stream.WriteAsync(b, 0, b.Length)
                    End If
                Loop
            Catch ex As Exception
                ' the client went away
            End Try
        End Using
    End Sub
End Module
