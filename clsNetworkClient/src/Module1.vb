' Reads the server host name and port from a local ini file, keeps a rolling session counter on
' disk, and sends caret-separated text to the server over a TcpClient. StartSEndingBeat starts a
' repeating timer whose Elapsed handler sends a "beat" message built by CommonMsg. Each send is
' first recorded in the shared _msgText buffer, which LogIt empties into a temp-folder log when
' logging is enabled. While client is Nothing or not connected, SendMsgToServer returns False
' without sending.
Imports System.IO
Imports System.IO.Pipes
Imports System.Net
Imports System.Threading
Imports System.Net.Sockets

Imports XProtocol
Imports System.Xml.Linq
Imports System.Reflection

Public Module Module1
    ''' <summary>
    ''' Seconds between beats: 1 * 60 = 60, so the timer interval is 1000 * 60 = 60000 ms.
    ''' </summary>
    Public SecondsForBeat As Int16 = 1 * 60

    Friend _ServerPort As Integer = 55001
    Friend client As TcpClient
    Friend _uniqueID As Integer
    Friend _msgText As New clsMsgText

    Friend _CompanyName As String
    Private _ServerIPAddress As IPAddress
    Friend _ServerHostName As String
    Private DataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SylaVia\polesnwires"

    Public Property ServerIPAddress As IPAddress
        Get
            Return _ServerIPAddress
        End Get
        Set(value As IPAddress)
            _ServerIPAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Expects the host name on the first line of client.ini and the port on the second. Any
    ''' failure is swallowed. For example, a missing file leaves the port at 55001 and the address
    ''' unset.
    ''' </summary>
    Friend Sub GetServerIPandPort()
        Try

            Dim sr As New StreamReader("client.ini")
            Dim hostAddress As String = sr.ReadLine()
            _ServerHostName = hostAddress
            Dim hostInfo As IPHostEntry = Dns.GetHostEntry(hostAddress)
            Dim ipAddress As IPAddress() = hostInfo.AddressList
            Dim ipaddressstring As String = sr.ReadLine()
            _ServerPort = Convert.ToInt32(ipaddressstring)
            sr.Close()

            ' Uses the first address that DNS returned for the host.
            ServerIPAddress = ipAddress(0)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Stores the last ID in ids.txt and returns it plus one, wrapping past 10000. A stored 10000
    ''' becomes 10001, which is reset to 1. A missing file is created holding 1. Any other error
    ''' returns 0.
    ''' </summary>
    Friend Function GetUniqueSessionID() As Integer
        Dim iID As Integer
        Try
            Dim sr As New StreamReader(DataDir & "\ids.txt")
            Dim idString As String = sr.ReadLine()
            sr.Close()

            iID = Convert.ToInt32(idString)

            iID += 1

            If iID > 10000 Then iID = 1

            Dim sw As New StreamWriter(DataDir & "\ids.txt", False)
            sw.WriteLine(iID.ToString)
            sw.Close()
            GetUniqueSessionID = iID

        Catch exfnotfnd As FileNotFoundException

            Dim sw As New StreamWriter(DataDir & "\ids.txt")
            sw.WriteLine("1")
            sw.Close()
            GetUniqueSessionID = 1

        Catch ex As Exception
            GetUniqueSessionID = 0
        End Try

    End Function

    Friend Function CommonMsg() As String
        ' Fields are joined with "^". The trailing Rnd value makes repeated messages differ.
        Return _CompanyName & "^" & Environment.MachineName & "^" & _uniqueID.ToString & "^" & Environment.UserName & "^" & Rnd().ToString
    End Function

    Friend WithEvents timerForBeat As New Timers.Timer
    Friend Sub StartSEndingBeat()
        _msgText.Add("starting sending beats")

        Randomize()
        With timerForBeat
            .AutoReset = True
            .Interval = 1000 * SecondsForBeat
            .Start()
            AddHandler .Elapsed, AddressOf SendBeatAsync
        End With

    End Sub


    ''' <summary>
    ''' The send result is ignored. LogIt then writes out the buffered "sending" line.
    ''' </summary>
    Private Async Sub SendBeatAsync()
        Dim bSucceeded As Boolean = Await Module1.SendMsgToServer("beat^" & CommonMsg())
        LogIt()
    End Sub

    Friend Async Function SendMsgToServer(ByVal WhatToSend As String) As Task(Of Boolean)
        Try
            _msgText.Add("sending:" & WhatToSend)
            LogIt()

            If client IsNot Nothing Then
                If client.Connected Then

                    Dim stream As NetworkStream = client.GetStream()

                    Dim BeadElement As XElement
                    Dim BeadMsg As XMessage

                    ' The text becomes attribute text1 of an XML element. XMessage turns that
                    ' element into the bytes written to the stream.
                    BeadElement = <TextMessage text1=<%= WhatToSend %>/>
                    BeadMsg = New XMessage(BeadElement)
                    Dim requestBytes() As Byte = BeadMsg.ToByteArray()

                    ' Write failures return False instead of throwing. Only errors before the
                    ' write reach the outer handler, which shows a message box.
                    Try
                        ' Send the message
                        Await stream.WriteAsync(requestBytes, 0, requestBytes.Length)
                    Catch exIO As IOException
                        Return False
                    Catch exObjDisp As ObjectDisposedException
                        Return False
                    Catch Ex As Exception
                        Return False

                    End Try
                    Return (True)
                End If
            End If
            Return (False)
        Catch Ex As Exception
            MsgBox(Ex.Message, vbInformation, MethodBase.GetCurrentMethod.Name)
            Return (False)

        End Try
    End Function

    ''' <summary>
    ''' TakeText empties the buffer, so each line is appended to netlog.txt only once.
    ''' </summary>
    Friend Sub LogIt()
        If ThingsToSet.DoLogging Then
            Dim Path As String
            Path = System.IO.Path.GetTempPath
            Dim sw As New IO.StreamWriter(Path & "netlog.txt", True)
            sw.WriteLine(_msgText.TakeText())
            sw.Close()
        End If
    End Sub


End Module
