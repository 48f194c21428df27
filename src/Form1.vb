' Main window for finding servers on the local network, opening their web pages, sending
' quality-control commands to a selected device and looking up a serial number through a web
' service. A scan builds a new ARQFind whose scanning event drives the progress panel and, once
' the scan ends, refills the grid from FoundDevices. Network results and serial lookups share the
' same grid, each showing a different column set. Background events from ARQFind, the label timer
' and WebClient are marshalled back to the UI thread before they touch controls.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports System.Net.Sockets
Imports System.Timers

Public Class Form1
    ''' <summary>
    ''' Used both as the ARQFind timeout and as the interval after which the result label is
    ''' blanked.
    ''' </summary>
    Const arqfind_timeout As Integer = 3000
    ''' <summary>
    ''' QC mode widens the form past this value to show the QC controls, and turning it off restores
    ''' it.
    ''' </summary>
    Dim OriginalWidth = 456  ' width without qcMode enabled
    Dim af As ARQFind
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, which is why ClearResult has
    ''' to marshal back to the form.
    ''' </summary>
    Private WithEvents tmrResult As New Timers.Timer(arqfind_timeout)
    ''' <summary>
    ''' Replaced by a fresh WebClient on every serial search, with its completion handler attached
    ''' each time.
    ''' </summary>
    Dim wc_serialSearch As WebClient

    ''' <summary>
    ''' Embedded resources are prepared first so that the Newtonsoft.Json types can be resolved when
    ''' later code needs them.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Put the embedded (renamed) Newtonsoft.Json.dll into the .exe as a resource, so it doesn't have to be carried along
        PrepEmbeddedResources()
        ' Watch for new file in program directory called "closeme.txt"
        Dim fswCloseMe As New FileSystemWatcher With {
            .Path = Directory.GetCurrentDirectory,
            .Filter = "closeme.txt",
            .NotifyFilter = NotifyFilters.LastWrite
        }
        ' A LastWrite change to closeme.txt in the current directory ends the application through
        ' fswCloseMe_Changed.
        AddHandler fswCloseMe.Changed, AddressOf fswCloseMe_Changed
        fswCloseMe.EnableRaisingEvents = True
        Me.Width = OriginalWidth
        Me.Text += " (" & Application.ProductVersion & ")"

        ' My network layer will often act up badly when there are multiple IP addresses on the host computer
        ' https://stackoverflow.com/a/1068584
        If (Networking.GetLocalIPs() > 1) Then
            MsgBox("Your computer has multiple IP addresses. The FindMyServer app may not locate devices while the host computer has multiple addresses", MsgBoxStyle.Critical, "Multiple IP addresses detected")
        End If
    End Sub

    Private Sub PrepEmbeddedResources()
        EmbeddedAssembly.Load("FindMyServer.Newtonsoft.Json.dll", "Newtonsoft.Json.dll")
        ' The runtime raises AssemblyResolve only when normal probing fails, so the embedded copy
        ' is used only when no Newtonsoft.Json.dll is found on disk.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
    End Sub

    Private Shared Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
        ' Looks up the requested full assembly name in EmbeddedAssembly and returns whatever it
        ' gives back.
        Return EmbeddedAssembly.Get(args.Name)
    End Function

#Region "FindServers"
    ' Start scan
    Private Sub btnScan_Click(sender As Object, e As EventArgs) Handles btnScan.Click
        ' Each scan builds a new ARQFind and attaches the handler to it, so ListDevices reads the
        ' latest object's results.
        af = New ARQFind(arqfind_timeout)
        AddHandler af.scanning, AddressOf scanning
        af.RollCall()
    End Sub

    ' ARQFind object will raise this event
    Private Sub scanning(status As Boolean, percent As Integer)
        ' Invoke runs the update synchronously on the UI thread, because the event can be raised
        ' from another thread.
        Me.Invoke(
            Sub()
                ' With status True the progress panel shows and the scan button and grid are
                ' disabled; with False this reverses and the grid is refilled.
                Me.panelProgress.Visible = status
                Me.btnScan.Enabled = status = False
                ' Connect is disabled in both states, and ListDevices turns it back on only when
                ' devices were found.
                Me.btnConnect.Enabled = False
                Me.ProgressBar1.Value = percent
                Me.grid.Enabled = status = False
                If status = False Then
                    ListDevices()
                End If
            End Sub
        )
    End Sub

    ' Populate datagrid with results
    Private Sub ListDevices()
        grid.Rows.Clear()
        ' Network results show the server name and hide lastupdate, which is the reverse of the
        ' serial-search layout.
        grid.Columns("lastupdate").Visible = False
        grid.Columns("colServerName").Visible = True
        For i = 0 To af.FoundDevices.Count - 1
            ' FoundDevices is read as key/value pairs, and only each Value (a ReQuestServer) is
            ' turned into a row.
            Dim rq As ReQuestServer = af.FoundDevices.ElementAt(i).Value
            Dim result As New SearchResult(rq)
            grid.Rows.Add(result.AsRowObject)
        Next
        btnConnect.Enabled = af.FoundDevices.Count > 0
        chkQCMode.Enabled = af.FoundDevices.Count > 0
        grid.Sort(grid.Columns("colServerName"), ListSortDirection.Ascending)
        ' After sorting no row is selected, so Connect and the QC buttons do nothing until the
        ' user clicks a row.
        grid.ClearSelection()
    End Sub

    ' Wasn't raising at DoubleClick event, so I'm just using this. Selecting any element will update the action buttons for every selected server
    Private Sub grid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellClick
        ' Header clicks come in with index -1 and are ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim row As DataGridViewRow = grid.Rows(e.RowIndex)
            btnConnect.Enabled = True
            ' QC controls are disabled for any device whose serial begins with "MP".
            grpQCControls.Enabled = Not row.Cells("colserial").Value.ToString().StartsWith("MP")
            Debug.WriteLine("Datagrid cell click: " + row.Cells("colserial").Value.ToString())
        End If
    End Sub

    ' Double-click any row to launch web browser
    Private Sub grid_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grid.CellMouseDoubleClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim row As DataGridViewRow = grid.Rows(e.RowIndex)
            Dim url As String = "http://" & row.Cells("colIP").Value
            System.Diagnostics.Process.Start("explorer.exe", url)
        End If
    End Sub

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        If grid.SelectedRows.Count = 0 Then Exit Sub
        Dim row As DataGridViewRow = grid.SelectedRows(0)
        Dim url As String = "http://" & row.Cells("colIP").Value
        System.Diagnostics.Process.Start("explorer.exe", url)
    End Sub
#End Region

#Region "Quality Control"
    ' QC controls
    Private Sub chkQCMode_CheckedChanged(sender As CheckBox, e As EventArgs) Handles chkQCMode.CheckedChanged
        If sender.Checked Then
            ' For example, 456 + 200 gives a width of 656 when QC mode is on.
            Me.Width = OriginalWidth + 200
        Else
            Me.Width = OriginalWidth
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all five buttons and picks the action from each button's Tag string.
    ''' </summary>
    Private Sub QCButtons_Click(sender As Button, e As EventArgs) Handles btnAllZonesStop.Click, btnAllZonesPlay.Click,
        btnReboot.Click, btnPowerOff.Click, btnEject.Click
        If grid.SelectedRows.Count = 0 Then Exit Sub

        Dim row As DataGridViewRow = grid.SelectedRows(0)
        Dim ip_address As String = row.Cells("colIP").Value

        ' The Tag must match one of these lowercase strings exactly; any other value does nothing.
        Select Case sender.Tag
            Case "stop"
                lblResult.Text = "All zones STOP on " & ip_address
                qualitycontrol.AllZones("stop", ip_address)
            Case "play"
                lblResult.Text = "All zones PLAY on " & ip_address
                qualitycontrol.AllZones("play", ip_address)
            Case "reboot"
                ' Reboot and power-off need a Yes in the confirmation dialog, while the other
                ' actions run at once.
                Dim n = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Reboot device at " & ip_address & "?")
                If n = MsgBoxResult.Yes Then
                    qualitycontrol.Reboot(ip_address)
                    lblResult.Text = "Reboot " & ip_address
                End If
            Case "poweroff"
                Dim n = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Power off device at " & ip_address & "?")
                If n = MsgBoxResult.Yes Then
                    lblResult.Text = "Power off " & ip_address
                    qualitycontrol.Poweroff(ip_address)
                End If
            Case "eject"
                lblResult.Text = "Eject " & ip_address
                qualitycontrol.Eject(ip_address)
        End Select

    End Sub
#End Region

    ' no servers found? notify user
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Static help text shown when a scan finds nothing; it does not change any state.
        MsgBox("This app sends out a Contoso-specific UDP data packet on port 3662 and expects a response on port 3661. The Contoso device must be online and fully booted to be detected and listed here." & vbCrLf & vbCrLf & "Possible reasons for finding no results:" & vbCrLf & vbCrLf & "1) There are no Contoso devices operational on the network." & vbCrLf & vbCrLf & _
               "2) The FindMyServer app may be blocked by your computer's firewall." & vbCrLf & vbCrLf & "3) The computer is not connected to the same network as the Contoso device(s)." & vbCrLf & vbCrLf & "4) This computer may have multiple IP addresses which prevents the broadcast and response." & vbCrLf & vbCrLf & " ", MsgBoxStyle.OkOnly, "Help finding Contoso devices on the network")
    End Sub


    ' Blank results label after 3 seconds
    ' Not ideal but good fallback
    Private Sub lblResult_TextChanged(sender As Object, e As EventArgs) Handles lblResult.TextChanged
        ' Stopping and restarting means the 3000 ms countdown runs from the most recent text
        ' change.
        tmrResult.Stop()
        tmrResult.Start()
    End Sub

    Private Sub tmrResult_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tmrResult.Elapsed
        ClearResult()
    End Sub
    Private Delegate Sub ClearResultDelegate()
    Private Sub ClearResult()
        If Me.InvokeRequired Then
            ' This re-enters ClearResult on the UI thread, where InvokeRequired is False and the
            ' label is cleared.
            Me.Invoke(New ClearResultDelegate(AddressOf ClearResult))
        Else
            Me.lblResult.Text = ""
        End If
    End Sub

    ' Serial number lookup from the vendor website
    Private Sub btnSerialSearch_Click(sender As Object, e As EventArgs) Handles btnSerialSearch.Click
        wc_serialSearch = New WebClient
        ' Stays disabled until the completion handler runs, which prevents overlapping searches.
        btnSerialSearch.Enabled = False
        lblResult.Text = "Searching for " & txtSerialSearch.Text
        AddHandler wc_serialSearch.DownloadStringCompleted, AddressOf webClient_DownloadStringCompleted
        ' The typed serial is appended directly to the configured base URL.
        Dim strApiUrl As String = My.Settings.SerialLookupUrl & txtSerialSearch.Text
        wc_serialSearch.DownloadStringAsync(New Uri(strApiUrl))
    End Sub

    Private Sub webClient_DownloadStringCompleted(sender As Object, e As System.Net.DownloadStringCompletedEventArgs)
        ' WebClient raises this on the context captured when DownloadStringAsync was called, here
        ' the UI thread, so controls can be updated directly.
        btnSerialSearch.Enabled = True
        ' e.Result throws when the download failed or was cancelled.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            MsgBox("Search for serial " & txtSerialSearch.Text.ToUpper() & " failed" & If(e.Error Is Nothing, "", ": " & e.Error.Message), MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim strJsonResult As String = e.Result
        ' The JSON response is deserialized straight into a SearchResult, and a status of "fail"
        ' means the serial was not found.
        Dim mySearchResult As SearchResult = JsonConvert.DeserializeObject(Of SearchResult)(strJsonResult)
        If mySearchResult.status = "fail" Then
            MsgBox("No results for serial " & txtSerialSearch.Text.ToUpper())
        Else
            grid.Rows.Clear()
            grid.Columns("colServerName").Visible = False
            grid.Columns("lastupdate").Visible = True
            ' A successful lookup replaces all scan results with a single row.
            grid.Rows.Add(mySearchResult.AsRowObject)
            grid.ClearSelection()
        End If
    End Sub

    ' Bail on user request
    Private Sub fswCloseMe_Changed(sender As Object, e As FileSystemEventArgs)
        ' Runs on the watcher's event thread rather than through the form.
        Application.Exit()
    End Sub
End Class
