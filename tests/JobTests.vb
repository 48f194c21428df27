' One test a job of FindMyServer, through Form1 as the program joins it, against the stand-ins.
Public Class JobTests
    <Fact>
    Sub StartShowsTitledWindowAndLoadsJsonFromTheExe()
        Dim form = TheForm()
        ' The title must end in a dotted numeric version in parentheses, such as (1.4.2), and the
        ' window opens at its narrow width of 456.
        Assert.Matches("^Contoso Media LLC - FindMyServer \(\d+(\.\d+)*\)$", form.Text)
        Assert.Equal(456, form.Width)
        Assert.NotNull(form.Icon)
        ' The library must resolve by its full name while no Newtonsoft.Json.dll sits beside the
        ' binaries, so it can only have come from inside the executable.
        Assert.NotNull(EmbeddedAssembly.Get("Newtonsoft.Json, Version=13.0.0.0, Culture=neutral, PublicKeyToken=30ad4fe6b2a6aeed"))
        Assert.False(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Newtonsoft.Json.dll")))
    End Sub

    <Fact>
    Sub ScanListsDevicesByNameWithoutTheRnDOne()
        Dim form = Scanned()
        ' Rows are sorted by name, not by the order in which the replies arrived.
        Assert.Equal({"Lobby", "Studio A", "Studio B"}, Column(form, "colServerName"))
        Assert.Equal({"MP300-0451", "ARQ750-1001", "ARQ750-1002"}, Column(form, "colSerial"))
        Assert.Equal({"127.0.0.3:8081", "127.0.0.5:8080", "127.0.0.2:8080"}, Column(form, "colIP"))
        Assert.Equal({"3.4.0", "7.2.1", "7.2.1"}, Column(form, "colFirmware"))
        Assert.True(form.btnConnect.Enabled AndAlso form.chkQCMode.Enabled)
        ' A device that answers twice is listed once, and replies after it are still read.
        form.btnScan.PerformClick()
        Using device As New Net.Sockets.UdpClient()
            For Each name In {"Den", "Den", "Eve"}
                Dim reply = Text.Encoding.UTF8.GetBytes("ROLLCALL REPLY:" & vbLf & "arqname:" & name & vbLf & "hwaddr:" & name & vbLf)
                device.Send(reply, reply.Length, "127.0.0.1", 3661)
            Next
        End Using
        ' Scan enables its button again only once it has stopped listening. WaitFor pumps window
        ' messages until then.
        Assert.True(WaitFor(Function() form.btnScan.Enabled))
        Assert.Equal({"Den", "Eve", "Lobby", "Studio A", "Studio B"}, Column(form, "colServerName"))
    End Sub

    <Fact>
    Sub SelectingARowEnablesConnectAndControlsButForMPSerials()
        Dim form = Scanned()
        ClickRow(form, "Studio A")
        ' Studio A's serial ARQ750-1001 enables both Connect and the control group. Lobby's
        ' MP300-0451 leaves Connect enabled but the control group off.
        Assert.True(form.btnConnect.Enabled AndAlso form.grpQCControls.Enabled)
        ClickRow(form, "Lobby")
        Assert.True(form.btnConnect.Enabled)
        Assert.False(form.grpQCControls.Enabled)
    End Sub

    <Fact>
    Sub ConnectAndDoubleClickOpenTheDevicePage()
        Dim form = Scanned()
        form.btnConnect.PerformClick() ' no row selected: nothing is opened
        ClickRow(form, "Studio B")
        form.btnConnect.PerformClick()
        Assert.True(WaitFor(Function() Requests().Contains("Studio B (127.0.0.2): /" & Environment.NewLine), 20))
        ClickRow(form, "Lobby", twice:=True)
        Assert.True(WaitFor(Function() Requests().Contains("Lobby (127.0.0.3): /" & Environment.NewLine), 20))
    End Sub

    <Fact>
    Sub ControlsWidenTheWindow()
        Dim form = TheForm()
        form.chkQCMode.Checked = True
        ' Checking the box widens the form by 200 pixels, and unchecking it restores the width.
        Assert.Equal(656, form.Width)
        form.chkQCMode.Checked = False
        Assert.Equal(456, form.Width)
    End Sub

    <Fact>
    Sub AllZonesPlayAndStopReachZonesOneToFour()
        Dim form = Scanned()
        ClickRow(form, "Studio A")
        form.btnAllZonesPlay.PerformClick()
        ' The label names the selected device's address and webport.
        Assert.Equal("All zones PLAY on 127.0.0.5:8080", form.lblResult.Text)
        form.btnAllZonesStop.PerformClick()
        ' All eight requests must already be logged when the clicks return, with no waiting, so
        ' both buttons send before PerformClick comes back.
        For Each cmd In {"play", "stop"}
            For zone = 1 To 4
                Assert.Contains("Studio A (127.0.0.5): /shared/mediatransport.php?cmd=" & cmd & "&zone=" & zone & Environment.NewLine, Requests())
            Next
        Next
        ' The result label clears itself a few seconds later.
        Assert.True(WaitFor(Function() form.lblResult.Text = "", 5))
    End Sub

    <Fact>
    Sub EjectReachesTheSelectedDevice()
        Dim form = Scanned()
        Dim before = Requests()
        form.btnEject.PerformClick() ' no row selected: nothing is sent
        ClickRow(form, "Studio B")
        form.btnEject.PerformClick()
        ' Only the log added since `before` is compared, which shows that the click without a
        ' selection sent nothing and the second click sent just the eject request.
        Assert.Equal("Studio B (127.0.0.2): /shared/taskmanager.php?task=cd&cmd=eject" & Environment.NewLine, Requests().Substring(before.Length))
    End Sub

    <Fact>
    Sub RebootAndPoweroffAreSentOnlyAfterYes()
        Dim form = Scanned()
        ClickRow(form, "Studio B")
        Dim before = Requests()
        ' Answering No must leave the log unchanged. The box's caption is built from the selected
        ' row's address and webport.
        Assert.Equal("Reboot device at 127.0.0.2:8080?: Are you sure?", Answer(DialogResult.No, AddressOf form.btnReboot.PerformClick))
        Assert.Equal(before, Requests())
        Answer(DialogResult.Yes, AddressOf form.btnReboot.PerformClick)
        Assert.Equal("Power off device at 127.0.0.2:8080?: Are you sure?", Answer(DialogResult.Yes, AddressOf form.btnPowerOff.PerformClick))
        ' Yes sends restart for reboot and stop for power off, in that order and nothing more.
        Assert.Equal("Studio B (127.0.0.2): /shared/taskmanager.php?task=system&cmd=restart" & Environment.NewLine &
                     "Studio B (127.0.0.2): /shared/taskmanager.php?task=system&cmd=stop" & Environment.NewLine, Requests().Substring(before.Length))
    End Sub

    <Fact>
    Sub SerialSearchShowsTheMatchWithLastUpdate()
        Dim form = TheForm()
        form.txtSerialSearch.Text = "arq750-1002"
        form.btnSerialSearch.PerformClick()
        ' The button stays disabled until the asynchronous lookup completes on the form's thread.
        Assert.True(WaitFor(Function() form.btnSerialSearch.Enabled))
        Assert.Equal({"ARQ750-1002"}, Column(form, "colSerial"))
        Assert.Equal({"127.0.0.2:8080"}, Column(form, "colIP"))
        Assert.Equal({"2026-11-30 09.15"}, Column(form, "lastupdate"))
        ' Search results show the last-update column and hide the server-name column that scan
        ' rows use.
        Assert.True(form.grid.Columns("lastupdate").Visible)
        Assert.False(form.grid.Columns("colServerName").Visible)
    End Sub

    <Fact>
    Sub SerialSearchWithoutMatchSaysNoResults()
        Dim form = TheForm()
        For Each serial In {"nope1", ""}
            form.txtSerialSearch.Text = serial
            Assert.EndsWith(": No results for serial " & serial.ToUpper(), Answer(DialogResult.OK, AddressOf form.btnSerialSearch.PerformClick))
        Next
        ' The lookup site can't be reached: the failure is told.
        FindMyServer.My.MySettings.Default("SerialLookupUrl") = "http://127.0.0.1:8091/tools/lookup.asp?serial="
        form.txtSerialSearch.Text = "nope1"
        Try
            Assert.Contains(": Search for serial NOPE1 failed: ", Answer(DialogResult.OK, AddressOf form.btnSerialSearch.PerformClick))
        Finally
            FindMyServer.My.MySettings.Default("SerialLookupUrl") = "http://127.0.0.1:8090/tools/lookup.asp?serial="
        End Try
        ' The button must be enabled again after a failed search too.
        Assert.True(form.btnSerialSearch.Enabled)
    End Sub

    <Fact>
    Sub HelpLinkExplainsThePorts()
        Dim form = TheForm()
        ' OnLinkClicked is protected, so it is invoked through reflection with the label's first
        ' link, as a click would do.
        Dim shown = Answer(DialogResult.OK, Sub() form.LinkLabel1.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(form.LinkLabel1, {New LinkLabelLinkClickedEventArgs(form.LinkLabel1.Links(0))}))
        Assert.StartsWith("Help finding Contoso devices on the network: This app sends out a Contoso-specific UDP data packet on port 3662 and expects a response on port 3661.", shown)
    End Sub

    <Fact>
    Sub ProgramStartsAndEndsWhenClosemeIsWritten()
        ' A new temporary folder serves as the working directory, so the closeme.txt written here
        ' lands where the program runs and nowhere shared.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FindMyServer.exe") & """") With {
            .WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        Using program = Process.Start(start)
            ' Standard error is read asynchronously while the program runs, so a full pipe cannot
            ' stall it before it exits.
            Dim errors = program.StandardError.ReadToEndAsync()
            Dim deadline = DateTime.Now.AddSeconds(30)
            ' closeme.txt is rewritten every half second until the program exits or 30 seconds
            ' pass.
            While Not program.WaitForExit(500) AndAlso DateTime.Now < deadline
                File.WriteAllText(Path.Combine(folder, "closeme.txt"), DateTime.Now.ToString())
            End While
            Assert.True(program.HasExited)
            Assert.Equal(0, program.ExitCode)
            Assert.DoesNotContain("Exception", errors.Result & program.StandardOutput.ReadToEnd())
        End Using
    End Sub
End Class
