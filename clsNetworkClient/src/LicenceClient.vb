Imports System.Net.Sockets
Imports SSLclient


Public Class LicenceClient
    ''' <summary>
    ''' Both successful replies (licence available, beat ok) reset this to 1; ProcessInMsg raises
    ''' InitialResponseFromServerReceived for an available licence only while it is at most 1, so
    ''' with its default of 0 the first "licence is available" reply raises the event.
    ''' </summary>
    Private AttemptsCount As Short
    Public Event SessionIDAssigned()
    Public Event ConnectionToServerLost1()
    Public Event ConnectionToServerLost2()
    Public Event ConnectionToServerLost3()
    Public Event ConnectionToServerLost4()
    Public Event InitialResponseFromServerReceived()
    Public Event BeatReceivedOK()

    ''' <summary>
    ''' Set True only by ConnectWithSSL, when a refused reply contains the text "True".
    ''' </summary>
    Public NoSpareLicences As Boolean = False

    Public Property MsgText As clsMsgText
        Get
            Return _msgText
        End Get
        Set(value As clsMsgText)
            _msgText = value
        End Set
    End Property

    Public Property UniqueID As Integer
        Get
            Return _uniqueID
        End Get
        Set(value As Integer)
            _uniqueID = value
        End Set
    End Property

    Public Property LicenceAvailable As Boolean
        Get
            Return _LicenceAvailable

        End Get
        Set(value As Boolean)
            _LicenceAvailable = value
        End Set
    End Property

    Private _LicenceAvailable As Boolean

    ''' <summary>
    ''' Replies are matched as exact, case-sensitive strings; any other text falls through Case Else
    ''' and is ignored, and exceptions are swallowed, so a bad reply never reaches the caller.
    ''' </summary>
    Private Sub ProcessInMsg(ByVal v As String)
        Try
            Select Case v
                Case "licence is available"
                    _LicenceAvailable = True
                    Threading.Thread.Sleep(2000) 'wait 2 seconds to ensure that server has started new client
                    StartSEndingBeat()
                    If AttemptsCount <= 1 Then RaiseEvent InitialResponseFromServerReceived()
                    AttemptsCount = 1
                Case "beat is ok"
                    AttemptsCount = 1
                    RaiseEvent BeatReceivedOK()
                Case "licence is not available"
                    _LicenceAvailable = False
                    RaiseEvent InitialResponseFromServerReceived()
                    ' Closing the client after a refusal makes the pending read in ReceiveReplies
                    ' end, which stops the reply loop.
                    client.Close()
                Case "beat is not ok"
                    RaiseEvent ConnectionToServerLost3()
                    client.Close()
                Case Else

            End Select
        Catch ex As Exception

        End Try
    End Sub

    Public Property CompanyName As String
        Get
            Return _CompanyName
        End Get
        Set(value As String)
            _CompanyName = value
        End Set
    End Property

    Public Property ServerPort As Integer
        Get
            Return _ServerPort
        End Get
        Set(value As Integer)
            _ServerPort = value
        End Set
    End Property

    Public Property ServerHostName As String
        Get
            Return _ServerHostName
        End Get
        Set(value As String)
            _ServerHostName = value
        End Set
    End Property

    Public Sub New()
        GetServerIPandPort()
    End Sub

    ''' <summary>
    ''' Makes one request-reply over cl1. Only the exact reply "licence is OK" grants the licence
    ''' and starts the timed beats. InitialResponseFromServerReceived is raised in every outcome,
    ''' including an exception, and the return value equals LicenceAvailable.
    ''' </summary>
    Private Function ConnectWithSSL() As Boolean
        Try
            ' Unlike the TCP path in InitialSend, SessionIDAssigned is not raised here.
            UniqueID = GetUniqueSessionID()
            cl1.LicenceDomain = ServerHostName
            Dim s = cl1.SendMsgToSSL("start^" & CommonMsg())
            If s = "licence is OK" Then
                LicenceAvailable = True
                SetUpBeatsSSL()
            Else
                LicenceAvailable = False
                If s.Contains("True") Then NoSpareLicences = True
            End If
            RaiseEvent InitialResponseFromServerReceived()
            Return LicenceAvailable
        Catch ex As Exception
            LicenceAvailable = False
            RaiseEvent InitialResponseFromServerReceived()
            Return LicenceAvailable
        End Try

    End Function
    ''' <summary>
    ''' CloseSSL sets this to Nothing, so any later SSL send throws and is caught by the surrounding
    ''' Try.
    ''' </summary>
    Private cl1 As New clsSSLclient
    Private WithEvents timSSL As New System.Timers.Timer

    Private Sub SetUpBeatsSSL()
        Try
            ' The interval is in milliseconds, e.g. SecondsForBeat = 30 gives 30000 ms; AutoReset
            ' repeats the beat until the timer is stopped.
            timSSL.Interval = 1000 * SecondsForBeat
            timSSL.AutoReset = True
            timSSL.Start()
        Catch ex As Exception
            RaiseEvent ConnectionToServerLost1()
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a timer thread, so handlers of ConnectionToServerLost3 are called off the UI thread;
    ''' any reply other than exactly "beat is OK", or a send failure, is treated as a lost
    ''' connection.
    ''' </summary>
    Private Sub timSSL_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles timSSL.Elapsed
        Try
            Dim s = cl1.SendMsgToSSL("beat^" & CommonMsg())
            If s = "beat is OK" Then
            Else
                RaiseEvent ConnectionToServerLost3()
            End If
        Catch ex As Exception
            RaiseEvent ConnectionToServerLost3()
        End Try
    End Sub

    Private Sub CloseSSL()
        Try
            ' The reply to the stop message is not examined.
            Dim s = cl1.SendMsgToSSL("stop^" & CommonMsg())
            cl1 = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Being Async Sub, callers cannot await completion; port 443 picks the SSL path, matching the
    ''' choice made in InitialSend.
    ''' </summary>
    Public Async Sub CloseCLient()
        Try
            If ServerPort = 443 Then
                CloseSSL()
            Else

                Await SendStopMessage()

                client.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces client with a fresh TcpClient and logs progress to MsgText; failure is reported as
    ''' False with the exception message logged.
    ''' </summary>
    Private Async Function CreateAndConnectNewClient() As Task(Of Boolean)
        Try
            MsgText.Add("starting New client")
            client = New TcpClient

            Await client.ConnectAsync(ServerIPAddress, ServerPort)
            Return True
        Catch ex As Exception
            MsgText.Add("Error creating new client:" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' On port 443 everything goes through ConnectWithSSL. Otherwise it assigns the session ID,
    ''' connects, sends "start", and listens for replies only if that send succeeded.
    ''' </summary>
    Public Async Sub InitialSend()
        If ServerPort = 443 Then ConnectWithSSL() : Return
        UniqueID = GetUniqueSessionID()
        RaiseEvent SessionIDAssigned()
        Await CreateAndConnectNewClient()
        Dim b = Await SendMsgToServer("start^" & CommonMsg())
        If b Then ReceiveReplies()
    End Sub

    ''' <summary>
    ''' Hands each reply of the server to ProcessInMsg until the connection ends or is closed.
    ''' </summary>
    Private Async Sub ReceiveReplies()
        Try
            ' Reads messages until ReadAsync returns Nothing at the end of the stream; a closed or
            ' broken connection ends the loop through the silent Catch.
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim m As XProtocol.XMessage = Await XProtocol.XMessage.ReadAsync(stream)
                If m Is Nothing Then Exit Do
                ' The reply text is carried in the text1 attribute of the message element.
                ProcessInMsg(m.Element.@text1)
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Async Function SendStopMessage() As Task(Of Boolean)
        Dim b = Await SendMsgToServer("stop^" & CommonMsg())
        ' Blocks the calling thread for 2 seconds, so in CloseCLient client.Close() runs at least
        ' that long after the stop message; True is returned whatever the send result was.
        Threading.Thread.Sleep(2000)
        Return True
    End Function
End Class
