' The rules the scan rests on: reading a roll call reply, and turning it into a grid row.
Public Class RuleTests
    Private Const Reply = "ROLLCALL REPLY:" & vbLf & "ARQNAME:Den" & vbLf & "serialnum: X1 " & vbLf & "hwaddr:00:11" & vbLf &
        "webport:8081" & vbLf & "firmware:2.0" & vbLf

    <Fact>
    Sub ReplyIsReadOnlyWithTheMarkerAsKeyValueLines()
        ' Without the leading "ROLLCALL REPLY:" line nothing is parsed: the name is empty, the
        ' webport is 0 and there are no properties.
        Dim ignored As New ReQuestServer("arqname:Den" & vbLf & "webport:8081", "127.0.0.9")
        Assert.Equal("", ignored.Name)
        Assert.Equal(0, ignored.WebPort)
        Assert.Empty(ignored.Properties)
        Dim server As New ReQuestServer(Reply, "127.0.0.9")
        ' The key ARQNAME still fills Name, so keys match in any case, while the serial keeps its
        ' spaces.
        Assert.Equal({"Den", " X1 ", "00:11", "127.0.0.9", "2.0"}, {server.Name, server.Serial, server.Hwaddr, server.IP, server.Firmware})
        Assert.Equal(8081, server.WebPort)
    End Sub

    <Fact>
    Sub RowHoldsTrimmedSerialAndIPWithWebport()
        Assert.Equal({"00:11", "Den", "X1", "127.0.0.9:8081", "2.0", ""}, New SearchResult(New ReQuestServer(Reply, "127.0.0.9")).AsRowObject)
    End Sub
End Class
