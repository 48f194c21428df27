''' <summary>
''' Parses one ARQFind reply text into a key/value dictionary and copies the main fields into typed
''' public members. The constructor does all the work. If the text lacks the reply marker, every
''' field keeps its empty default. Reachable is never set here.
''' </summary>
Public Class ReQuestServer
    Public Properties As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public Name As String = ""
    Public Serial As String = ""
    Public Hwaddr As String = ""
    Public IP As String = ""
    Public Firmware As String = ""
    Public ProductFamily As String = ""
    Public WebPort As Integer = 0
    Public Reachable As Boolean = False

    Sub New(arqfindresponse As String, ipaddress As String)


        ' Without the marker the constructor returns early, so Properties stays empty and every
        ' field keeps its default.
        If Not arqfindresponse.Contains(ARQFind.REPLY_MESSAGE) Then
            Debug.WriteLine("Not an ARQFind response")
            Exit Sub
        End If

        ' Stored before parsing, so a reply line keyed "ipaddress" makes Add throw a duplicate-key
        ' exception.
        Properties.Add("ipaddress", ipaddress)

        ' build a dictionary for easier parsing
        For Each line In arqfindresponse.Split(Chr(10))
            ' Splitting on line feed only, so any carriage return stays at the end of the value.
            Dim parts() = line.Split({":"c}, 2)


            ' Lines without a colon, such as blank lines, are skipped.
            If parts.Length < 2 Then
                Continue For
            End If

            ' Lowercasing lets "ArqName:Studio" match the "arqname" lookup below. A repeated key
            ' makes Add throw.
            Dim key As String = parts(0).ToLower
            ' The value is everything after the first colon, further colons included.
            Dim value As String = parts(1)

            Properties.Add(key, value)
        Next


        ' populate important properties
        If Properties.ContainsKey("arqname") Then Name = Properties("arqname")
        If Properties.ContainsKey("serialnum") Then Serial = Properties("serialnum")
        If Properties.ContainsKey("hwaddr") Then Hwaddr = Properties("hwaddr")
        If Properties.ContainsKey("ipaddress") Then IP = Properties("ipaddress")
        If Properties.ContainsKey("productfamily") Then ProductFamily = Properties("productfamily")
        ' Implicit String-to-Integer conversion, so a non-numeric webport value throws.
        If Properties.ContainsKey("webport") Then WebPort = Properties("webport")
        If Properties.ContainsKey("firmware") Then Firmware = Properties("firmware")

    End Sub
End Class
