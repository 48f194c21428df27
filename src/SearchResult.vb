''' <summary>
''' Flattens a ReQuestServer into string fields and a six-column row for display. Fields with no
''' source on ReQuestServer are set to empty strings.
''' </summary>
Public Class SearchResult
    Public status As String
    Public hwaddr As String
    Public domain As String
    Public priv_ip As String
    Public lastupdate As String
    Public webport As String
    Public swver As String
    Public firmwareversion As String
    Public name As String
    Public serial As String
    Public ReadOnly Property AsRowObject As String()
        Get
            Return {hwaddr, name, serial, priv_ip & ":" & webport, swver, lastupdate}
        End Get
    End Property

    ''' <summary>
    ''' Leaves every field Nothing, so the caller fills them.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(_result As ReQuestServer)
        Me.status = "success"
        Me.hwaddr = _result.Hwaddr
        Me.domain = ""
        Me.priv_ip = _result.IP
        Me.lastupdate = ""
        Me.webport = _result.WebPort
        Me.swver = _result.Firmware
        Me.name = _result.Name
        ' Trim strips whitespace, including a carriage return left by line-feed splitting.
        Me.serial = _result.Serial.Trim

    End Sub
End Class
