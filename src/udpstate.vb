' Holds an endpoint and UDP client together as one state object.
Imports System.Net.Sockets
Imports System.Net
Public Class UDPState
    Public Sub New()

    End Sub
    Public e As IPEndPoint
    Public u As UdpClient
End Class
