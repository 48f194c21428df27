Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the program's Form1 against the stand-ins in stubs/, with the settings pointed at this machine.
Module Peers
    Private ReadOnly deviceLog As New StringWriter()
    Private ReadOnly deviceOut As TextWriter = TextWriter.Synchronized(deviceLog)

    ' What the stand-in devices were asked, one line a request.
    Function Requests() As String
        SyncLock deviceOut
            Return deviceLog.ToString()
        End SyncLock
    End Function

    Private form As Form1

    ' The program makes its one Form1 once (its Load embeds Newtonsoft.Json once), so the tests share it.
    Function TheForm() As Form1
        If form Is Nothing Then
            Console.SetOut(deviceOut)
            ContosoDevices.ContosoDevices.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "devices.txt"), 8090)
            FindMyServer.My.MySettings.Default("BroadcastAddress") = "127.255.255.255"
            FindMyServer.My.MySettings.Default("SerialLookupUrl") = "http://127.0.0.1:8090/tools/lookup.asp?serial="
            ' Mono starts explorer.exe as "mono explorer.exe": the working directory holds the stand-in.
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
            form = New Form1()
            form.Show()
        End If
        ' As under Application.Run: the serial search's WebClient completes on the form's thread.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Return form
    End Function

    Function Scanned() As Form1
        Dim form = TheForm()
        form.btnScan.PerformClick()
        Assert.True(WaitFor(Function() form.btnScan.Enabled))
        Return form
    End Function

    Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Function Column(form As Form1, name As String) As String()
        Return form.grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    ' Selects the row of the named device and clicks (or double-clicks) it, as a user does.
    Sub ClickRow(form As Form1, name As String, Optional twice As Boolean = False)
        Dim index = Array.IndexOf(Column(form, "colServerName"), name)
        form.grid.Rows(index).Selected = True
        Dim handler = If(twice, "OnCellMouseDoubleClick", "OnCellClick")
        Dim args As Object = If(twice, New DataGridViewCellMouseEventArgs(1, index, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)),
                                New DataGridViewCellEventArgs(1, index))
        GetType(DataGridView).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.grid, {args})
    End Sub

    ' Runs action, answers the message box it shows with the button of that result, and returns
    ' the box's caption and text (Mono's message box keeps the text in msgbox_text).
    Function Answer(result As DialogResult, action As Action) As String
        Dim seen As String = Nothing
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                If box Is Nothing Then Return
                timer.Stop()
                seen = box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                box.DialogResult = result
            End Sub
        timer.Start()
        action()
        WaitFor(Function() seen IsNot Nothing)
        timer.Stop()
        Return seen
    End Function
End Module
