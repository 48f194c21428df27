' Stand-in for explorer.exe, Windows' shell, which Form1 asks to open a device's page in the
' default browser. Not the real thing: it fetches the URL it is given and prints the URL, the
' HTTP status and the page's first line. Mono's Process.Start finds it on PATH and runs it as
' "mono explorer.exe", so the program's working directory must hold it (stubs/run sees to that).
Imports System.IO
Imports System.Net

Module Explorer
    Sub Main(args As String())
        Try
            Using response = CType(WebRequest.Create(args(0)).GetResponse(), HttpWebResponse),
                  reader As New StreamReader(response.GetResponseStream())
                Console.WriteLine(args(0) & " " & CInt(response.StatusCode) & " " & reader.ReadLine())
            End Using
        Catch ex As WebException
            Console.WriteLine(args(0) & " " & ex.Message)
        End Try
    End Sub
End Module
