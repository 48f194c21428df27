' Finds devices on the network by broadcasting a UDP roll-call on port 3662 and collecting replies
' on port 3661 until a timeout. RollCall sends the broadcast and calls StartListener, which starts
' both timers and a thread running UdpListener; that loop turns each datagram into a ReQuestServer
' and stores replies in FoundDevices. progressTimer reports a percentage through the scanning
' event every 100 ms, while searchTimer ends the scan after the timeout by setting stopped and
' closing Listener. ListenerThread is created with the instance and a Thread can be started only
' once, so each instance runs one scan.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Public Class ARQFind
    ''' <summary>
    ''' Keyed by Hwaddr and filled from the listener thread while a scan runs.
    ''' </summary>
    Public FoundDevices As Dictionary(Of String, ReQuestServer)

    Public Shared REPLY_MESSAGE As String = "ROLLCALL REPLY:"
    ''' <summary>
    ''' Raised with status True and a percent from 0 to 100 during a scan, then with False and 100
    ''' at timeout; the timer raises come from thread-pool threads.
    ''' </summary>
    Public Event scanning(status As Boolean, percent As Integer)

    Public messageReceived As Boolean = False

    Private BROADCAST_PORT As Integer = 3662

    Private Broadcast As UdpClient = New UdpClient(BROADCAST_PORT)

    Private BroadcastEndpoint As IPEndPoint = New IPEndPoint(IPAddress.Parse(My.Settings.BroadcastAddress), BROADCAST_PORT)

    Private BROADCAST_MESSAGE As String = "ARQFIND ROLLCALL:" & vbNullChar

    Private ListenerThread As Thread = New Thread(AddressOf UdpListener)

    Private LISTEN_PORT As Short = 3661

    Private Listener As UdpClient

    Private ListenerEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Any, LISTEN_PORT)

    Private stopped As Boolean = False

    Private timeout As Integer = 5000
    Private WithEvents searchTimer As Timers.Timer = New Timers.Timer()
    Private WithEvents progressTimer As Timers.Timer = New Timers.Timer(100)
    Private elapsed As Integer = 0

    Public Sub New(xtimeout As Integer)
        timeout = xtimeout
        ' Replacing the WithEvents field keeps the Handles wiring, so the timer that fires
        ' searchTimer_Elapsed has the interval given here.
        searchTimer = New Timers.Timer(timeout)
        Listener = New UdpClient(LISTEN_PORT)
        FoundDevices = New Dictionary(Of String, ReQuestServer)
    End Sub

    Public Sub RollCall()
        Broadcast.EnableBroadcast = True
        Dim sendBuffer() As Byte = Encoding.ASCII.GetBytes(BROADCAST_MESSAGE)
        ' Listener was bound in the constructor, so replies that arrive before the listener thread
        ' starts wait in its socket buffer.
        Broadcast.Send(sendBuffer, sendBuffer.Length, BroadcastEndpoint)
        StartListener()
        Broadcast.Close()
    End Sub

    Public Sub StartListener()
        RaiseEvent scanning(True, 0)
        stopped = False
        searchTimer.Start()
        progressTimer.Start()
        ' A foreground thread keeps the process alive until the loop ends, which
        ' searchTimer_Elapsed forces by closing Listener.
        ListenerThread.IsBackground = False
        ListenerThread.Start()
    End Sub

    Public Sub StopListener()
        stopped = True
    End Sub

    Public Sub UdpListener()
        Try
            Dim requestData As Byte()
            Dim receivedMessage As String
            Dim receivedMessageIpAddress As String
            While (Not stopped)
                ' Receive blocks, and stopped is read only between datagrams. Closing Listener in
                ' searchTimer_Elapsed makes Receive throw, which ends the loop.
                requestData = Listener.Receive(ListenerEndPoint)
                receivedMessage = Encoding.UTF8.GetString(requestData)
                ' Get IPAdress as String from ListenerEndPoint
                receivedMessageIpAddress = ListenerEndPoint.Address.ToString()
                Dim rqserver As New ReQuestServer(receivedMessage, receivedMessageIpAddress)
                ' Datagrams without the reply marker are not device replies. A second reply with the same
                ' Hwaddr replaces the first.
                If (receivedMessage.Contains(REPLY_MESSAGE) AndAlso (rqserver.Serial <> "ARQ750RnD")) Then
                    Me.FoundDevices(rqserver.Hwaddr) = rqserver
                End If
                Threading.Thread.Sleep(100)
            End While
            Listener.Close()
            Debug.WriteLine("Listener is closed")
        Catch se As SocketException
            Debug.WriteLine(se.Message)
            ' stopping Thread...
        Catch e As Exception
            Debug.WriteLine(e.Message)
            ' stopping Thread...
        End Try
    End Sub


    Private Sub searchTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles searchTimer.Elapsed
        Debug.WriteLine("Timer elapsed")
        searchTimer.Stop()
        progressTimer.Stop()
        stopped = True
        Listener.Close()
        RaiseEvent scanning(False, 100)
    End Sub

    Private Sub progressTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles progressTimer.Elapsed
        elapsed += progressTimer.Interval
        ' With timeout 5000 and elapsed 2500 this is 2500 / 5000 * 100 = 50; after 5100 ms it
        ' would be 102 and is clamped to 100.
        Dim value As Integer = (elapsed / timeout * 100)
        If (value > 100) Then
            value = 100
        End If
        RaiseEvent scanning(True, value)
    End Sub
End Class
