' Counts the IPv4 addresses that DNS resolves for this machine's host name, writes the count to
' debug output and returns it.
Imports System.Net
Imports System.Net.Sockets

Module Networking
    Public Function GetLocalIPs() As Integer
        Dim Addresses As IPAddress()
        Addresses = Dns.GetHostAddresses(Dns.GetHostName)
        ' Keeps only InterNetwork (IPv4) entries, so IPv6 addresses are not counted; the query is
        ' deferred and runs again on each Count.
        Dim IPv4Addresses = From x As IPAddress In Addresses Where x.AddressFamily = AddressFamily.InterNetwork
        System.Diagnostics.Debug.WriteLine("IPv4 Addresses On This Host: " & IPv4Addresses.Count)

        Return IPv4Addresses.Count
    End Function
End Module
