''' <summary>
''' Sends fire-and-forget HTTP GET commands to a device's taskmanager.php and mediatransport.php
''' endpoints, built from its address. Each public routine builds a URL and passes it to GetURL.
''' GetURL waits for the response, then closes it without reading the body.
''' </summary>
Module qualitycontrol

    Public Sub Reboot(ip As String)
        Dim url As String = "http://" & ip & "/shared/taskmanager.php?task=system&cmd=restart"
        GetURL(url)
    End Sub
    Public Sub Poweroff(ip As String)
        Dim url As String = "http://" & ip & "/shared/taskmanager.php?task=system&cmd=stop"
        GetURL(url)
    End Sub
    Public Sub Eject(ip As String)
        Dim url As String = "http://" & ip & "/shared/taskmanager.php?task=cd&cmd=eject"
        GetURL(url)
    End Sub
    ''' <summary>
    ''' Sends the same transport command to zones 1 through 4 one after another, e.g. cmd "play"
    ''' first requests "...?cmd=play&amp;zone=1". A failure stops the loop before the later zones.
    ''' </summary>
    Public Sub AllZones(cmd As String, ip As String)
        Dim url As String = "http://" & ip & "/shared/mediatransport.php?cmd=%CMD&zone=%ZONE"
        For i As Integer = 1 To 4
            GetURL(url.Replace("%CMD", cmd).Replace("%ZONE", i))
        Next
    End Sub
    ''' <summary>
    ''' GetResponse blocks until the device answers. Network errors and error statuses surface as
    ''' exceptions to the caller.
    ''' </summary>
    Private Sub GetURL(url)
        Dim myHttpWebRequest As System.Net.WebRequest = System.Net.WebRequest.Create(url)
        ' Sends the HttpWebRequest and waits for the response.
        Dim myHttpWebResponse As System.Net.WebResponse = myHttpWebRequest.GetResponse()
        ' Gets the stream associated with the response.
        Dim receiveStream As System.IO.Stream = myHttpWebResponse.GetResponseStream()
        ' Closing the stream and response releases the connection. The body is never read.
        receiveStream.Close()
        myHttpWebResponse.Close()
    End Sub

End Module
