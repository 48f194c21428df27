' Stand-in for what this machine lacks: the Contoso media servers on the network (devices) and
' the vendor's serial lookup site. Not the real products: each device from devices.txt answers the
' roll call on UDP 3662 from its own loopback address and serves its web page and commands over
' HTTP; the lookup site looks serials up in the same list.
' Usage: mono ContosoDevices.exe [devices.txt] [lookup port, 8090]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Module ContosoDevices
    Public Class Device
        Public IP, Name, Serial, Hwaddr, ProductFamily, WebPort, Firmware, Domain, LastUpdate As String
    End Class

    Public Devices As New List(Of Device)

    Sub Main(args As String())
        Start(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "devices.txt")),
              If(args.Length > 1, CInt(args(1)), 8090))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(listFile As String, lookupPort As Integer)
        For Each line In File.ReadAllLines(listFile)
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim f = line.Split("|"c)
            Dim d As New Device With {.IP = "127.0.0." & (Devices.Count + 2), .Name = f(0), .Serial = f(1), .Hwaddr = f(2),
                .ProductFamily = f(3), .WebPort = f(4), .Firmware = f(5), .Domain = f(6), .LastUpdate = f(7)}
            Devices.Add(d)
            Serve("http://" & d.IP & ":" & d.WebPort & "/", Function(req) DevicePage(d, req))
        Next
        Serve("http://127.0.0.1:" & lookupPort & "/tools/", AddressOf Lookup)
        Dim udp As New UdpClient()
        udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        udp.Client.Bind(New IPEndPoint(IPAddress.Any, 3662))
        Dim t As New Thread(Sub() AnswerRollCalls(udp)) With {.IsBackground = True}
        t.Start()
        Console.WriteLine("Contoso stand-ins: " & Devices.Count & " devices on UDP 3662, lookup on 127.0.0.1:" & lookupPort)
    End Sub

    ' Every device replies to each roll call, from its own address, to the sender on port 3661.
    Private Sub AnswerRollCalls(udp As UdpClient)
        While True
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim data = udp.Receive(from)
            If Not Encoding.ASCII.GetString(data).StartsWith("ARQFIND ROLLCALL:") Then Continue While
            For Each d In Devices
                Dim reply = Encoding.UTF8.GetBytes("ROLLCALL REPLY:" & vbLf & "arqname:" & d.Name & vbLf & "serialnum:" & d.Serial &
                    vbLf & "hwaddr:" & d.Hwaddr & vbLf & "productfamily:" & d.ProductFamily & vbLf & "webport:" & d.WebPort &
                    vbLf & "firmware:" & d.Firmware & vbLf)
                Using sender As New UdpClient(New IPEndPoint(IPAddress.Parse(d.IP), 0))
                    sender.Send(reply, reply.Length, New IPEndPoint(from.Address, 3661))
                End Using
            Next
        End While
    End Sub

    Private Function DevicePage(d As Device, req As HttpListenerRequest) As String
        Console.WriteLine(d.Name & " (" & d.IP & "): " & req.Url.PathAndQuery)
        Select Case req.Url.AbsolutePath
            Case "/"
                Return "<html><body>Contoso " & d.ProductFamily & " " & d.Name & ", serial " & d.Serial & "</body></html>"
            Case "/shared/taskmanager.php", "/shared/mediatransport.php"
                Return "OK " & req.Url.Query
        End Select
        Return Nothing
    End Function

    Private Function Lookup(req As HttpListenerRequest) As String
        If req.Url.AbsolutePath <> "/tools/lookup.asp" Then Return Nothing
        Dim serial = If(req.QueryString("serial"), "")
        Dim d = Devices.FirstOrDefault(Function(x) serial <> "" AndAlso String.Equals(x.Serial, serial, StringComparison.OrdinalIgnoreCase))
        If d Is Nothing Then Return "{""status"":""fail""}"
        Return "{""status"":""success"",""hwaddr"":""" & d.Hwaddr & """,""domain"":""" & d.Domain & """,""priv_ip"":""" & d.IP &
            """,""lastupdate"":""" & d.LastUpdate & """,""webport"":""" & d.WebPort & """,""swver"":""" & d.Firmware &
            """,""firmwareversion"":""" & d.Firmware & """,""name"":""" & d.Name & """,""serial"":""" & d.Serial & """}"
    End Function

    ' Answers each request on prefix with what handler returns, or 404 when it returns Nothing.
    Private Sub Serve(prefix As String, handler As Func(Of HttpListenerRequest, String))
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim t As New Thread(
            Sub()
                While True
                    Dim ctx = listener.GetContext()
                    Dim body = handler(ctx.Request)
                    If body Is Nothing Then ctx.Response.StatusCode = 404 : body = "Not found"
                    Dim bytes = Encoding.UTF8.GetBytes(body)
                    ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                    ctx.Response.Close()
                End While
            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub
End Module
