Imports System.Net
Imports System.Net.Sockets

''' <summary>One test for each job of the listener, driven through its own Form1.</summary>
Public Class ListenerTests
    Implements IDisposable

    ''' <summary>
    ''' The listener the running test drives; Dispose closes it, and a test that starts a second
    ''' listener closes the first before assigning this again.
    ''' </summary>
    Private form As Form1

    ''' <summary>
    ''' Settings saves pairs from the last back to the first, so a pair the caller gives overrides
    ''' comPort 1, which overrides the default 0. comPort 1 matches the COM1 link the Unit makes.
    ''' labelVT changes only after a settings reply, and the unit sends one only on a V.
    ''' </summary>
    Private Sub StartOnUnit(ByVal ParamArray settingPairs() As String)
        Settings(settingPairs.Concat({"comPort", "1"}).ToArray())
        form = StartListener()
        Assert.True(WaitFor(Function() form.labelVT.Text.StartsWith("Ver 1.2 ")), "no settings reply from the unit")
    End Sub

    <Fact>
    Public Sub StartRestoresTheSavedSettings()
        Dim port As Integer = NewPort()
        Dim log As String = IO.Path.GetFullPath("start.log")
        ' No comPort is given, so the default 0 starts a Net Client, and nethost defaults to
        ' 127.0.0.1.
        form = StartNetClient(port, "logFile", log, "logIsChecked", "1", "popsIsChecked", "1", "netBrodcast", "1",
                 "popFColor", CStr(Color.Red.ToArgb()), "popBColor", CStr(Color.Yellow.ToArgb()), "popTime", "7")
        Assert.Equal({"Net Client", CStr(port), "127.0.0.1", log, "7 sec"},
                     Read(Function() {form.ComboBox1.Text, form.textPort.Text, form.ComboBox2.Text, form.textLog.Text, form.Label10.Text}))
        Assert.Equal({True, True, True}, Read(Function() {form.checkLog.Checked, form.checkPop.Checked, form.checkBroadcast.Checked}))
        ' Colours are compared by ARGB because a Color made from a number does not equal the named
        ' Color.Red, though both hold the same value.
        Assert.Equal({Color.Red.ToArgb(), Color.Yellow.ToArgb(), 7}, Read(Function() {form.linkColor.LinkColor.ToArgb(), form.linkBcolor.LinkColor.ToArgb(), form.TrackBar1.Value}))
    End Sub

    <Fact>
    Public Sub SerialConnectionShowsTheUnitsVersionAndOptions()
        Using unit As New Unit()
            StartOnUnit()
            Assert.Equal("Ver 1.2 EcxUdasobkT", Read(Function() form.labelVT.Text))
            ' A box is on when its letter has the case it has in "ecXudASOBKt". Against
            ' "EcxUdasobkT", only c at index 1 and d at index 4 match.
            Assert.Equal({False, True, False, False, True, False, False, False, False, False, False}, Toggles(form))
        End Using
    End Sub

    <Fact>
    Public Sub APortThatCannotOpenShowsConnectionErrorAndStaysUsable()
        ' No Unit links COM2, and Load is expected to show the Connection Error box. BroadCaster
        ' being set marks that Load went on past that box.
        Settings("comPort", "2")
        form = StartPastBox("Connection Error", Function(started) started.BroadCaster IsNot Nothing)
        Run(Sub() form.Button1.PerformClick())
        Assert.StartsWith("Window Cleared: ", Read(Function() form.RichTextBox1.Text))
    End Sub

    <Fact>
    Public Sub RecordsFromTheUnitFillTheirRowAndTheHistory()
        Using unit As New Unit()
            StartOnUnit()
            Dim record As String = Comprehensive("02", "O", "S", "770-555-1212", "JOHN SMITH")
            unit.Type(record)
            ' Names are padded to 15 characters: "JOHN SMITH" is 10 long, so five spaces follow.
            Assert.True(WaitFor(Function() form.textName2.Text = "JOHN SMITH     "))
            Assert.Equal({"02", "10:30 AM", "770-555-1212   "}, Read(Function() {form.textLine2.Text, form.textTime2.Text, form.textPhone2.Text}))
            Assert.Equal(Color.LightGreen, Read(Function() form.textName2.BackColor))
            Assert.Contains(record, Read(Function() form.RichTextBox1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingAnOptionBoxSwitchesItOnTheUnit()
        Using unit As New Unit()
            StartOnUnit()
            Assert.False(Read(Function() form.toggleBox9.Enabled))
            ' Box 3 sends u, which the unit stores at index 3, so "EcxUdasobkT" becomes
            ' "EcxudasobkT". The label shows this only after a new settings reply, so the listener
            ' must have asked again; box 9 then enables.
            Click(form.toggleBox3)
            Assert.True(WaitFor(Function() form.labelVT.Text = "Ver 1.2 EcxudasobkT" AndAlso form.toggleBox3.Checked AndAlso form.toggleBox9.Enabled))
            Assert.True(Read(Function() form.toggleBox6.Enabled))
            ' Box 5 sends A to index 5, giving "EcxudAsobkT", and box 6, enabled a moment ago,
            ' must turn disabled.
            Click(form.toggleBox5)
            Assert.True(WaitFor(Function() form.labelVT.Text = "Ver 1.2 EcxudAsobkT" AndAlso form.toggleBox5.Checked AndAlso Not form.toggleBox6.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub TheVersionLinkAsksTheUnitAgain()
        Using unit As New Unit()
            StartOnUnit()
            ' Clearing first means the reply text found below can only come from the request the
            ' link sends.
            Run(Sub() form.Button1.PerformClick())
            Click(form.labelVT)
            ' The raw reply is the version, the options, three spaces and the line "01", then a
            ' date and time that the check leaves out.
            Assert.True(WaitFor(Function() form.RichTextBox1.Text.Contains("1.2 EcxUdasobkT   01 ")))
        End Using
    End Sub

    <Fact>
    Public Sub ASerialListenerRebroadcastsEachRecord()
        ' Above 32767, which a Short can't hold.
        Dim port As Integer = NewPort() + 32768
        Using unit As New Unit(), receiver As New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
            ' Without a timeout, Receive would block for good if nothing came; with one, it throws
            ' and the test fails.
            receiver.Client.ReceiveTimeout = 5000
            StartOnUnit("netBrodcast", "1", "netBrodcastPort", CStr(port))
            Dim record As String = Comprehensive("02", "I", "E", "770-555-1212", "JOHN SMITH")
            unit.Type(record)
            Dim sender As IPEndPoint = Nothing
            Dim received As String
            ' The unit's settings reply, which begins with its version "1.2 ", may be broadcast
            ' ahead of the record, so such datagrams are skipped until the record comes.
            Do
                received = Text.Encoding.ASCII.GetString(receiver.Receive(sender))
            Loop While received.StartsWith("1.2 ")
            ' The unit added CR LF, so equality also shows that the broadcast carries the record
            ' without its line end.
            Assert.Equal(record, received)
        End Using
    End Sub

    <Fact>
    Public Sub NetClientShowsRecordsWithTheirSenderAndFollowsThePort()
        Dim port As Integer = NewPort()
        form = StartNetClient(port)
        Run(Sub() form.checkSender.Checked = True)
        Dim record As String = Comprehensive("01", "O", "S", "770-555-1212", "JOHN SMITH")
        SendRecord(port, record)
        Assert.True(WaitFor(Function() form.RichTextBox1.Text.Contains("[127.0.0.1]  " & record)))
        Dim movedTo As Integer = NewPort()
        ' Changing the port text moves the listener to the new port, and the sleep gives it time
        ' to bind there before the record is sent.
        Run(Sub() form.textPort.Text = CStr(movedTo))
        Threading.Thread.Sleep(300)
        SendRecord(movedTo, Comprehensive("01", "O", "S", "404-555-0000", "JANE DOE"))
        Assert.True(WaitFor(Function() form.textName1.Text = "JANE DOE       "))
    End Sub

    <Fact>
    Public Sub SwitchingConnectOnReopensTheRightSide()
        Dim port As Integer = NewPort()
        Using unit As New Unit()
            StartOnUnit("netBrodcastPort", CStr(port))
            Run(Sub() form.ComboBox1.SelectedIndex = 0)
            Assert.False(Read(Function() form.toggleBox0.Enabled))
            Threading.Thread.Sleep(300)
            SendRecord(port, Comprehensive("03", "O", "S", "770-555-1212", "JOHN SMITH"))
            Assert.True(WaitFor(Function() form.textName3.Text = "JOHN SMITH     "))
            ' Clearing first means the reply found below must come from reopening the serial side
            ' at index 1.
            Run(Sub() form.Button1.PerformClick())
            Run(Sub() form.ComboBox1.SelectedIndex = 1)
            Assert.True(WaitFor(Function() form.RichTextBox1.Text.Contains("1.2 EcxUdasobkT") AndAlso form.toggleBox0.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub LoggingAppendsEveryHistoryLineToTheLogFile()
        Dim port As Integer = NewPort()
        Dim log As String = IO.Path.GetFullPath("listener.log")
        ' A line written before the listener starts shows that the log is appended to, not
        ' replaced.
        IO.File.WriteAllText(log, "earlier" & Environment.NewLine)
        form = StartNetClient(port, "logIsChecked", "1", "logFile", log)
        Dim record As String = Comprehensive("01", "O", "S", "770-555-1212", "JOHN SMITH")
        SendRecord(port, record)
        Assert.True(WaitFor(Function() form.RichTextBox1.Text.Contains(record)))
        Close(form)
        Dim lines As String() = IO.File.ReadAllLines(log)
        Assert.Equal("earlier", lines(0))
        Assert.StartsWith("LOGFILE STARTED: ", lines(1))
        Assert.Contains(record, lines)

        ' A log file that can't be opened: after its box, logging is off and records still show.
        Settings("logIsChecked", "1", "logFile", IO.Path.GetFullPath("missing/listener.log"), "netBrodcastPort", CStr(port), "popTime", "7")
        ' The folder "missing" does not exist, so the log cannot be opened and Load shows a box
        ' with an empty caption. popTime 7 lets the wait tell that Load has ended.
        form = StartPastBox("", Function(started) started.TrackBar1.Value = 7)
        Assert.Equal({False, True}, Read(Function() {form.checkLog.Checked, form.textLog.Enabled}))
        SendRecord(port, record)
        Assert.True(WaitFor(Function() form.RichTextBox1.Text.Contains(record)))
    End Sub

    <Fact>
    Public Sub AnInboundCallPopsUpInTheChosenColoursForTheChosenSeconds()
        Dim port As Integer = NewPort()
        form = StartNetClient(port, "popsIsChecked", "1", "popFColor", CStr(Color.Red.ToArgb()), "popBColor", CStr(Color.Yellow.ToArgb()))
        Run(Sub()
                ' Setting Value from code raises no Scroll, so OnScroll is called as a user's drag
                ' would call it, and Label10 then shows 2 sec.
                form.TrackBar1.Value = 2
                Raise(form.TrackBar1, "OnScroll", EventArgs.Empty)
            End Sub)
        Assert.Equal("2 sec", Read(Function() form.Label10.Text))
        ' This is posted, not run, because the colour dialog is modal: a Run would wait on the UI
        ' thread until the dialog closed.
        Post(Sub() Press(form.linkColor))
        Assert.True(WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = "Color")), "no colour dialog")
        Run(Sub() Application.OpenForms.Cast(Of Form)().First(Function(f) f.Text = "Color").Close())

        SendRecord(port, Comprehensive("03", "I", "S", "770-555-1212", "JOHN SMITH"))
        Assert.True(WaitFor(Function() OpenForm(Of Form3)() IsNot Nothing))
        Dim popup As Form3 = Read(Function() OpenForm(Of Form3)())
        ' The popup text is the line number without its leading zero, then the name and the number
        ' with their padding removed.
        Assert.Equal("3: JOHN SMITH 770-555-1212", Read(Function() popup.labelPhone.Text))
        Assert.Equal({Color.Red.ToArgb(), Color.Yellow.ToArgb()}, Read(Function() {popup.labelPhone.ForeColor.ToArgb(), popup.labelPhone.BackColor.ToArgb()}))
        Assert.Equal(New Point(0, 90), Read(Function() popup.Location))
        Assert.True(Read(Function() form.Enabled))
        ' The popup closes by itself within 5 seconds, past its 2-second time, and the listener
        ' stays enabled throughout.
        Assert.True(WaitFor(Function() OpenForm(Of Form3)() Is Nothing, 5))
        Assert.True(Read(Function() form.Enabled))
    End Sub

    <Fact>
    Public Sub ClearWindowCompactModeAndTheSettingsTab()
        Dim port As Integer = NewPort()
        form = StartNetClient(port)
        Dim record As String = Comprehensive("01", "O", "S", "770-555-1212", "JOHN SMITH")
        SendRecord(port, record)
        Assert.True(WaitFor(Function() form.textName1.Text <> ""))
        ' Mono lays the form out again from its font: Clear Window must stay inside its page, and a
        ' link lower than its font shows no text.
        Assert.True(Read(Function() form.TabPage1.ClientRectangle.Contains(form.Button1.Bounds)), "Clear Window lies outside the Activity page")
        Assert.True(Read(Function() form.linkSize.Height >= form.linkSize.Font.Height), "the Compact Mode link is lower than its font")
        Run(Sub() form.Button1.PerformClick())
        Assert.StartsWith("Window Cleared: ", Read(Function() form.RichTextBox1.Text))
        Assert.DoesNotContain(record, Read(Function() form.RichTextBox1.Text))
        Assert.Equal({"", Color.LightGray.Name}, Read(Function() {form.textName1.Text, form.textName1.BackColor.Name}))

        Click(form.linkSize)
        ' Compact Mode shrinks the form to 176 pixels. With the settings tab selected, clicking
        ' the tab control brings back 440.
        Assert.Equal({"176", "Full Mode"}, Read(Function() {CStr(form.Height), form.linkSize.Text}))
        Run(Sub() form.TabControl1.SelectedIndex = 1)
        Click(form.TabControl1)
        Assert.Equal({"440", "Compact Mode"}, Read(Function() {CStr(form.Height), form.linkSize.Text}))
    End Sub

    <Fact>
    Public Sub ALineThatIsNoRecordAfterClearWindowLeavesTheListenerRunning()
        Using unit As New Unit()
            StartOnUnit()
            Run(Sub() form.Button1.PerformClick())
            ' A line that is no record reaches the listener first, and the record after it must
            ' still fill row 2.
            unit.Type("hello unit")
            unit.Type(Comprehensive("02", "O", "S", "770-555-1212", "JOHN SMITH"))
            Assert.True(WaitFor(Function() form.textName2.Text = "JOHN SMITH     "))
        End Using
    End Sub

    <Fact>
    Public Sub MinimisingHidesToTheTrayWhoseMenuShowsAndExits()
        form = StartNetClient(NewPort())
        Run(Sub() form.WindowState = FormWindowState.Minimized)
        Assert.True(WaitFor(Function() Not form.Visible), "minimised but not hidden")
        Run(Sub() form.MenuItem1.PerformClick())
        ' Long enough for the window manager's answers, and a Resize that would hide it again.
        Threading.Thread.Sleep(1000)
        ' The values are boxed as Object because they are a Boolean and a FormWindowState.
        Assert.Equal({True, FormWindowState.Normal}, Read(Function() New Object() {form.Visible, form.WindowState}))
        Run(Sub() form.MenuItem2.PerformClick())
        Assert.True(Read(Function() form.IsDisposed))
    End Sub

    <Fact>
    Public Sub CloseSavesTheSettingsForTheNextStart()
        ' The listener starts on one port and is then given another, so the saved port can only
        ' come from the text box.
        form = StartNetClient(NewPort())
        Dim port As Integer = NewPort()
        Run(Sub()
                form.textPort.Text = CStr(port)
                form.ComboBox2.Text = "localhost"
                form.checkPop.Checked = True
                form.TrackBar1.Value = 3
                form.linkBcolor.LinkColor = Color.Green
            End Sub)
        Close(form)
        Assert.Equal({CStr(port), "localhost", "1", "3", "0"},
                     {"netBrodcastPort", "nethost", "popsIsChecked", "popTime", "comPort"}.Select(Function(key) GetSetting("WCListenerNET", "settings", key)).ToArray())
        ' There is no Settings call here, so this listener starts from what Close saved. The
        ' colour, which is not among the saved strings checked above, is checked on the form.
        form = StartListener()
        Assert.Equal({CStr(port), "localhost", "True", "3", Color.Green.ToArgb().ToString()},
                     Read(Function() {form.textPort.Text, form.ComboBox2.Text, CStr(form.checkPop.Checked), CStr(form.TrackBar1.Value), form.linkBcolor.LinkColor.ToArgb().ToString()}))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the test class after each test, so the listener is closed even when an
        ' assert fails, freeing its port and COM1 for the next test.
        If form IsNot Nothing Then Close(form)
    End Sub

End Class
