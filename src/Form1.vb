' Runs the main window of a listener for call records (line, time, phone and name fields), which
' come either from a serial device through Rs232 or, in Net Client mode, from the network through
' Nsock. Serial bytes are gathered into lines in moRS232_CommEvent, and network text arrives in
' BroadCaster_DataArrival. Both paths end in ParseData, which picks a record layout, fills the
' shared cd structure and optionally rebroadcasts the line. It then drives the four line rows, the
' coloured history, the log file and the popup. The toggle check boxes send one-letter commands
' followed by a V request, and parseVersion and setToggles decode version records to set the boxes
' again. Settings are read with GetSetting in Form1_Load and written with SaveSetting in
' Form1_Closing.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so each assignment of a new Nsock detaches DataArrival from the old
    ''' instance and attaches it to the new one; the code closes and replaces it whenever the mode
    ''' or the port changes.
    ''' </summary>
    Public WithEvents BroadCaster As Nsock

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Custom Events "

    ''' <summary>
    ''' Matches moRS232_CommEvent's signature so that handler can re-invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub CommEventUpdate(ByVal source As NETlistener.Rs232, ByVal mask As NETlistener.Rs232.EventMasks)
    Private WithEvents moRS232 As Rs232
    ''' <summary>
    ''' One parsed record held as text slices. Each parse method assigns all eleven text fields in
    ''' order, but one that throws part-way leaves the later fields holding the previous record's
    ''' values.
    ''' </summary>
    Public Structure callData
        Public oLine, oIO, oSE, oDur, oCheck, oRing, oDate, oTime, oAP, oName, oPhone As String
        ''' <summary>
        ''' Unwrapped line number set by displayCallData; popForm uses it to place popups one above
        ''' another.
        ''' </summary>
        Public iLine As Integer
    End Structure
#End Region
    ''' <summary>
    ''' Collects serial characters across CommEvent calls until a line feed arrives, so a record
    ''' split over two reads is rebuilt whole.
    ''' </summary>
    Dim BufStr As String
    ''' <summary>
    ''' Open only while checkLog is checked; checkLog_CheckedChanged opens it in append mode and
    ''' closes it, and Form1_Closing closes it too.
    ''' </summary>
    Public oLogFile As TextWriter
    ''' <summary>
    ''' Current record: written by the parse methods and read by displayCallData, updateLineFields,
    ''' setToggles and popForm.
    ''' </summary>
    Public cd As callData
    ''' <summary>
    ''' True in Net Client mode: network records are then parsed and rebroadcasting is skipped.
    ''' False means records come from the serial port.
    ''' </summary>
    Public netclient As Boolean

    Private Sub getHosts()
        'Gets host name and IP address lists;
        Dim strHostName As String
        Dim i As Integer
        Dim ipEntry As System.Net.IPHostEntry
        Dim ipAddr() As System.Net.IPAddress
        Dim sBroadcastIP As String

        strHostName = System.Net.Dns.GetHostName()
        Console.WriteLine("Host Name: " & strHostName)

        ipEntry = System.Net.Dns.GetHostByName(strHostName)

        ipAddr = ipEntry.AddressList
        For i = 0 To ipAddr.GetUpperBound(0)
            sBroadcastIP = ipAddr(i).ToString.Substring(0, ipAddr(i).ToString.LastIndexOf("."))
            sBroadcastIP &= ".255"
            Me.ComboBox2.Items.Add(ipAddr(i).ToString)
            Me.ComboBox2.Items.Add(sBroadcastIP)
        Next

    End Sub

    ''' <summary>
    ''' Returns the application's base directory, used as the default folder of the log file.
    ''' </summary>
    Function App_Path() As String
        'Save file in same dir as app
        App_Path = AppDomain.CurrentDomain.BaseDirectory()

    End Function

#Region " Generic Control Finding "
    ''' <summary>
    ''' Walks every descendant of container in the order GetAllControls lists them and returns the
    ''' first whose Name matches, or Nothing when none does. Callers use it to reach numbered row
    ''' and toggle controls by names built from strings.
    ''' </summary>
    Function FindControl(ByVal ctlName As String, _
        ByVal container As Control) As Control

        Dim ctlArray As Control() = _
            GetAllControls(container)
        Dim ctl As Control
        Dim foundCtl As Control

        For Each ctl In ctlArray

            If ctl.Name = ctlName Then
                foundCtl = ctl
                Exit For
            End If
        Next ctl

        Return foundCtl
    End Function


    ''' <summary>
    ''' Flattens the control tree below container into an array; container itself is not included,
    ''' only its children and their descendants.
    ''' </summary>
    Function GetAllControls(ByVal container As Control) _
        As Control()

        ' Use Array List because we do not know ahead of time
        ' how much memory to allocate for the array.
        Dim alControls As New ArrayList
        Dim ctl As Control
        For Each ctl In container.Controls
            GetAllControlsHelper(ctl, alControls)
        Next

        ' Cast each element in alControls to a control and 
        ' return as array of control.
        Return CType(alControls.ToArray(GetType(Control)), _
            Control())
    End Function


    ' Recursive helper function for GetAllControls
    Sub GetAllControlsHelper(ByVal container As Control, _
        ByVal al As ArrayList)
        ' Adding before recursing puts each parent ahead of its own children in the list.
        al.Add(container)
        Dim ctl As Control
        For Each ctl In container.Controls
            GetAllControlsHelper(ctl, al)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Strips any leading run of ?, $ and # characters in any mix by recursing on the rest, e.g.
    ''' "#$?01 I S" becomes "01 I S". An empty string comes back unchanged.
    ''' </summary>
    Private Function trimChars(ByVal str As String) As String
        If str.StartsWith("?") Then
            trimChars = trimChars(str.Substring(1))
        ElseIf str.StartsWith("$") Then
            trimChars = trimChars(str.Substring(1))
        ElseIf str.StartsWith("#") Then
            trimChars = trimChars(str.Substring(1))
        Else
            trimChars = str
        End If
    End Function

    ''' <summary>
    ''' Sends e when checked and E when cleared; e is also the letter setToggles looks for at
    ''' position 0 of a version record. It then sends V so that a version record parsed afterwards
    ''' sets every box through setToggles.
    ''' </summary>
    Private Sub toggleBox0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox0.Click
        If toggleBox0.Checked = True Then
            SendString("e")
        Else
            SendString("E")
        End If
        ' SendString clears the transmit buffer before each write, so the 50 ms pause, which
        ' blocks the UI thread, gives the letter above time to leave before the V write would
        ' purge it.
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' Same pattern with c for on and C for off, matching position 1 of setToggles' letter string.
    ''' </summary>
    Private Sub toggleBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox1.Click
        If toggleBox1.Checked = True Then
            SendString("c")
        Else
            SendString("C")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' Here the uppercase X means on, matching position 2 of setToggles' letter string.
    ''' </summary>
    Private Sub toggleBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox2.Click
        If toggleBox2.Checked = True Then
            SendString("X")
        Else
            SendString("x")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' u for on and U for off; setToggles enables toggleBox9 only while this box is checked.
    ''' </summary>
    Private Sub toggleBox3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox3.Click
        If toggleBox3.Checked = True Then
            SendString("u")
        Else
            SendString("U")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' d for on and D for off, matching position 4 of the letter string.
    ''' </summary>
    Private Sub toggleBox4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox4.Click
        If toggleBox4.Checked = True Then
            SendString("d")
        Else
            SendString("D")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")


    End Sub

    ''' <summary>
    ''' A for on and a for off; setToggles disables toggleBox6 while this box is checked.
    ''' </summary>
    Private Sub toggleBox5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox5.Click
        If toggleBox5.Checked = True Then
            SendString("A")
        Else
            SendString("a")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")

    End Sub

    ''' <summary>
    ''' S for on and s for off; this box is usable only while toggleBox5 is cleared.
    ''' </summary>
    Private Sub toggleBox6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox6.Click
        If toggleBox6.Checked = True Then
            SendString("S")
        Else
            SendString("s")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")

    End Sub

    ''' <summary>
    ''' O for on and o for off, matching position 7 of the letter string.
    ''' </summary>
    Private Sub toggleBox7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox7.Click
        If toggleBox7.Checked = True Then
            SendString("O")
        Else
            SendString("o")
        End If


        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' B for on and b for off, matching position 8 of the letter string.
    ''' </summary>
    Private Sub toggleBox8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox8.Click
        If toggleBox8.Checked = True Then
            SendString("B")
        Else
            SendString("b")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")

    End Sub

    ''' <summary>
    ''' K for on and k for off; setToggles enables this box only while toggleBox3 is checked.
    ''' </summary>
    Private Sub toggleBox9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox9.Click
        If toggleBox9.Checked = True Then
            SendString("K")
        Else
            SendString("k")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    ''' <summary>
    ''' t for on and T for off, matching the last letter, position 10, of the string.
    ''' </summary>
    Private Sub toggleBox10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleBox10.Click
        If toggleBox10.Checked = True Then
            SendString("t")
        Else
            SendString("T")
        End If
        Threading.Thread.Sleep(50)
        SendString("V")
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' moRS232 must exist before SelectedIndex is assigned below, because that assignment runs
        ' ComboBox1_SelectedIndexChanged, which reads moRS232.IsOpen.
        moRS232 = New Rs232
        getHosts()

        ' With nothing saved yet, port 6699 and the all-ones broadcast address are used.
        textPort.Text = GetSetting("WCListenerNET", "settings", "netBrodcastPort", "6699")
        ComboBox2.Text = GetSetting("WCListenerNET", "settings", "nethost", "255.255.255.255")

        'Get and set com and network settings
        Try
            ' Assigning SelectedIndex raises ComboBox1_SelectedIndexChanged synchronously while
            ' BroadCaster is still Nothing. A NullReferenceException coming out of that handler is
            ' swallowed here, and the setup below runs regardless.
            ComboBox1.SelectedIndex = Integer.Parse(GetSetting("WCListenerNET", "settings", "comPort", "1"))
        Catch ex As NullReferenceException
        End Try

        ' In Net Client mode no serial port is opened: the toggles are disabled and BroadCaster is
        ' bound to the saved port, falling back to 6699 when textPort holds no integer.
        If ComboBox1.Text = "Net Client" Then
            checkBroadcast.Visible = False
            Dim portnum As Integer
            Try
                portnum = CInt(textPort.Text)
            Catch ex As Exception
                portnum = 6699
            End Try
            netclient = True
            allToggles(False) 'Disable controls
            If Not BroadCaster Is Nothing Then     'Close and re-open port
                BroadCaster.close()
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            Else               'open port
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            End If
        Else         'Else hide reciever broadcast checkbox
            checkSender.Visible = False
        End If

        'Get and set previous log settings
        textLog.Text = GetSetting("WCListenerNET", "settings", "logFile", App_Path() & "whozzcalling.log")
        If GetSetting("WCListenerNET", "settings", "netBrodcast", "1").Equals("1") Then
            checkBroadcast.Checked = True
        End If

        ' textLog was filled just above on purpose: checking checkLog fires
        ' checkLog_CheckedChanged, which opens the file named in textLog.
        If GetSetting("WCListenerNET", "settings", "logIsChecked", "1").Equals("1") Then

            checkLog.Checked = True
        End If
        ' Checking checkPop also fires checkPop_CheckedChanged, which sets the same four controls
        ' visible.
        If GetSetting("WCListenerNET", "settings", "popsIsChecked", "1").Equals("1") Then
            checkPop.Checked = True
            linkColor.Visible = True
            linkBcolor.Visible = True
            TrackBar1.Visible = True
            Label10.Visible = True
        End If


        Dim color_code As Integer
        ' Colours are stored as the signed ARGB integers that Color.ToArgb gives in Form1_Closing,
        ' so Integer.Parse and FromArgb restore the same colour.
        color_code = Integer.Parse(GetSetting("WCListenerNET", "settings", "popFColor", "-16776961"))
        linkColor.LinkColor = Color.FromArgb(color_code)

        color_code = Integer.Parse(GetSetting("WCListenerNET", "settings", "popBColor", "-1"))
        linkBcolor.LinkColor = Color.FromArgb(color_code)

        ' The popup time is held in whole seconds; popForm multiplies it by 1000 for the timer
        ' interval.
        TrackBar1.Value = Integer.Parse(GetSetting("WCListenerNET", "settings", "popTime", "5"))
        Label10.Text = CStr(TrackBar1.Value) & " sec"
        'End log settings


        If ComboBox1.Text = "Net Client" Then
            netclient = True
        Else
            netclient = False
            Try
                ' ComboBox1's item index doubles as the Rs232 port number, opened at 9600 baud, 8
                ' data bits, no parity and one stop bit.
                With moRS232
                    .Port = ComboBox1.SelectedIndex
                    .BaudRate = 9600

                    .DataBit = 8
                    .StopBit = Rs232.DataStopBit.StopBit_1
                    .Parity = Rs232.DataParity.Parity_None
                    .Timeout = 1000
                End With
                ' Close comes first so Open starts from a closed port, even if
                ' ComboBox1_SelectedIndexChanged already opened it during the SelectedIndex
                ' assignment.
                moRS232.Close()
                moRS232.Open()
                moRS232.Dtr = True
                moRS232.Rts = True
                moRS232.EnableEvents()

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Connection Error")
            End Try

            ' The version request goes out only when the port actually opened, so its reply can
            ' set the toggles at start-up.
            If moRS232.IsOpen Then
                SendVersionRequest()
            End If
        End If

        ' In serial mode this leaves an unbound Nsock, so Form1_Closing and ParseData always have
        ' an object to call.
        If BroadCaster Is Nothing Then
            BroadCaster = New Nsock
        End If

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim clog As String
        Dim cbroad As String
        Dim cpop As String
        trayIcon.Dispose()

        ' The socket and tray icon go first, then the serial port, whose events are disabled
        ' before Close so no CommEvent handler runs during shutdown.
        BroadCaster.close()
        'Close com port
        If Not moRS232 Is Nothing Then
            moRS232.DisableEvents()
            If moRS232.IsOpen Then
                moRS232.Close()
            End If
        End If

        ' oLogFile is Nothing when logging never started, hence the Try.
        Try
            oLogFile.Close()
        Catch ex As Exception

        End Try
        'begin log settings
        If checkLog.Checked = True Then
            clog = "1"
        Else
            clog = "0"
        End If
        If checkPop.Checked = True Then
            cpop = "1"
        Else
            cpop = "0"
        End If
        If checkBroadcast.Checked = True Then
            cbroad = "1"
        Else
            cbroad = "0"
        End If

        ' Check boxes are saved as "1" or "0", matching the Equals("1") tests in Form1_Load.
        SaveSetting("WCListenerNET", "settings", "logIsChecked", clog)
        SaveSetting("WCListenerNET", "settings", "logFile", textLog.Text)
        SaveSetting("WCListenerNET", "settings", "popsIsChecked", cpop)
        SaveSetting("WCListenerNET", "settings", "netBrodcast", cbroad)
        SaveSetting("WCListenerNET", "settings", "netBrodcastPort", textPort.Text)
        ' The index, not the text, is saved, so Form1_Load restores whichever entry sits at that
        ' position.
        SaveSetting("WCListenerNET", "settings", "comPort", CStr(ComboBox1.SelectedIndex))
        SaveSetting("WCListenerNET", "settings", "nethost", ComboBox2.Text)
        SaveSetting("WCListenerNET", "settings", "popFColor", CStr(linkColor.LinkColor.ToArgb))
        SaveSetting("WCListenerNET", "settings", "popBColor", CStr(linkBcolor.LinkColor.ToArgb))
        SaveSetting("WCListenerNET", "settings", "popTime", CStr(TrackBar1.Value))
        'end log settings

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Any open serial port is closed in both branches, so switching to Net Client leaves the
        ' serial side idle.
        If moRS232 IsNot Nothing And moRS232.IsOpen Then
            moRS232.Close()
        End If

        If ComboBox1.Text = "Net Client" Then
            checkBroadcast.Visible = False
            checkSender.Visible = True
            Dim portnum As Integer
            Try
                portnum = CInt(textPort.Text)
            Catch ex As Exception
                portnum = 6699
            End Try

            netclient = True
            allToggles(False) 'Disable controls
            If Not BroadCaster Is Nothing Then     'Close and re-open port
                BroadCaster.close()
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            Else               'open port
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            End If
        Else
            ' Serial mode: the socket is closed and replaced with an unbound Nsock, so nothing
            ' more is received from the network.
            BroadCaster.close()
            BroadCaster = New Nsock
            checkBroadcast.Visible = True
            checkSender.Visible = False
            netclient = False
            allToggles(True)
            Try

                With moRS232
                    .Port = ComboBox1.SelectedIndex
                    .BaudRate = 9600
                    .DataBit = 8
                    .StopBit = Rs232.DataStopBit.StopBit_1
                    .Parity = Rs232.DataParity.Parity_None
                    .Timeout = 3000
                End With
                moRS232.Open()
                moRS232.Dtr = True
                moRS232.Rts = True

                moRS232.EnableEvents()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Connection Error")
            End Try

            ' If Open failed above, the request still goes out and its write fails inside
            ' SendString, where the error is swallowed.
            If Not moRS232 Is Nothing Then
                SendVersionRequest()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enables or disables labelVT, checkBroadcast and toggleBox0 to toggleBox10 by name. A box
    ''' FindControl cannot find gives Nothing, and the resulting exception is caught so the loop
    ''' goes on.
    ''' </summary>
    Private Sub allToggles(ByVal active As Boolean)
        labelVT.Enabled = active
        checkBroadcast.Enabled = active

        Dim i As Integer
        For i = 0 To 10
            Dim tBox As CheckBox
            Try
                tBox = CType(FindControl("toggleBox" & CStr(i), Me), CheckBox)
                tBox.Enabled = active
            Catch ex As Exception

            End Try
        Next
    End Sub
    'Callback function fires during Com Event
    Private Sub moRS232_CommEvent(ByVal source As Rs232, ByVal Mask As Rs232.EventMasks) Handles moRS232.CommEvent
        ' Raised on Rs232's reading thread; the bytes are handled on the UI thread, which owns the controls.
        If Me.InvokeRequired Then
            ' Invoke blocks the reading thread until the UI thread has run this same handler with
            ' the same arguments. InvokeRequired is false there, and the Return keeps this call
            ' from handling the bytes a second time.
            Me.Invoke(New CommEventUpdate(AddressOf moRS232_CommEvent), source, Mask)
            Return
        End If
        ' Only received-character events carry data; other event masks are ignored.
        If (Mask And Rs232.EventMasks.RXChar) > 0 Then
            Dim buf() As Byte = source.InputStream
            Dim i As Integer
            For i = 0 To buf.Length - 1

                ' The byte's hex text marks line ends. "A" is a line feed (10), which hands the
                ' collected line to ParseData and starts a new one; "D" is a carriage return (13),
                ' which is dropped. So "01 I S" followed by CR LF reaches ParseData as "01 I S".
                If buf(i).ToString("X").Equals("A") Then
                    ParseData(BufStr)
                    BufStr = ""
                ElseIf buf(i).ToString("X").Equals("D") Then
                Else
                    ' Each remaining byte becomes exactly one character through Chr.
                    BufStr = BufStr & Chr(buf(i))
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Writes only while checkLog is checked, which is also when checkLog_CheckedChanged keeps
    ''' oLogFile open.
    ''' </summary>
    Private Sub logData(ByVal data As String)

        If checkLog.Checked = True Then
            oLogFile.WriteLine(data)
        End If
    End Sub

    Private Sub SendVersionRequest()
        Dim sTx As String

        ' Unlike the bare V sent by the toggle handlers, this request ends with CR LF.
        sTx = "V" & vbCrLf

        SendString(sTx)

    End Sub

    ''' <summary>
    ''' Clears both the receive and transmit buffers before writing, so unread input and unsent
    ''' output are discarded. Any failure, including a port that never opened, is dropped silently.
    ''' </summary>
    Private Sub SendString(ByVal sTx As String)
        Try
            moRS232.PurgeBuffer(Rs232.PurgeBuffers.RXClear Or Rs232.PurgeBuffers.TxClear)

            moRS232.Write(sTx)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub popForm()

        Dim popFrm As Form3 = New Form3
        popFrm.Location = New Point(0, (40 * (cd.iLine - 1)) + 10)
        popFrm.labelPhone.ForeColor = linkColor.LinkColor
        popFrm.labelPhone.BackColor = linkBcolor.LinkColor
        popFrm.labelPhone.Text = CStr(cd.iLine) & ": " & cd.oName.Trim() & " " & cd.oPhone.Trim()
        ' TrackBar1's seconds become milliseconds, so 5 gives 5000.
        popFrm.Timer1.Interval = TrackBar1.Value * 1000
        popFrm.Show()
        popFrm.Timer1.Start()

    End Sub

    Private Sub ParseData(ByVal data As String)

        Dim popup As Boolean = False
        Dim fColor As System.Drawing.Color

        'This catches out of area and private numbers
        If data.EndsWith("OUT-OF-AREA") Then
            data += "    "
        ElseIf data.EndsWith("PRIVATE") Then
            data += "        "
        End If

        ' Trimming happens after padding. The layout tests below measure from the end, so removing
        ' a prefix does not change which layout matches.
        data = trimChars(data)

        Dim len As Integer = data.Length

        'Version
        If len - data.LastIndexOf(":") = 3 Then
            parseVersion(data)
            'Comprehensive
        ElseIf len - data.LastIndexOf("/") = 43 Then
            parseCompRev(data)
        ElseIf len - data.LastIndexOf(":") = 48 Then
            'Limited Data
            parseLimited(data)
        End If

        ' Only a serial listener rebroadcasts, sending the trimmed and padded line to the host and
        ' port chosen on the settings tab; a net client never forwards what it receives. Send
        ' errors, including a port text that is not a number, are ignored.
        If checkBroadcast.Checked = True And netclient = False Then
            Try
                '(sData As String, sHost As String, nPort As Integer)
                BroadCaster.SendText(data, ComboBox2.Text, CInt(textPort.Text))
            Catch ex As Exception

            End Try
        End If

        displayCallData()

        ' Only inbound start records (S with I) raise the popup.
        ' Limited records have an empty oSE and always fall to grey.
        Select Case cd.oSE
            Case "S"

                Select Case cd.oIO
                    Case "I"
                        fColor = Color.Blue
                        popup = True
                    Case "O"
                        fColor = Color.Green
                    Case "V"
                        fColor = Color.DarkGoldenrod
                    Case Else
                        fColor = Color.Black
                End Select

            Case "V"
                fColor = Color.DarkGoldenrod
            Case Else
                fColor = Color.Gray
        End Select
        ' Every line, matched or not, goes to the history and through it to the log.
        historyUpdate(data, fColor)

        If popup And checkPop.Checked Then
            ' popForm runs on the UI thread, which owns the popup and its timer.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.popForm))
        End If
    End Sub

    Private Sub displayCallData()
        Dim iLine As Integer = 0
        Try
            iLine = Integer.Parse(cd.oLine)
        Catch ex As Exception
            iLine = 1
        End Try

        ' cd.iLine keeps the unwrapped number for popForm before the row number is folded.
        cd.iLine = iLine
        If iLine > 4 Then iLine = (iLine - 1) Mod 4 + 1
        Try

            ' E rows turn grey and V rows goldenrod. Other rows are green for O and blue for
            ' anything else, including the empty oSE of limited records.
            If cd.oSE.Equals("E") Then
                Call setLineColor(iLine, System.Drawing.Color.LightGray, System.Drawing.Color.Black)
            ElseIf cd.oSE.Equals("V") Then
                Call setLineColor(iLine, System.Drawing.Color.DarkGoldenrod, System.Drawing.Color.White)
            Else
                If cd.oIO.Equals("O") Then
                    Call setLineColor(iLine, System.Drawing.Color.LightGreen, System.Drawing.Color.Black)
                Else
                    Call setLineColor(iLine, System.Drawing.Color.LightBlue, System.Drawing.Color.Black)
                End If
            End If

        Catch ex As Exception

            ' Red marks a record whose oSE or oIO is Nothing, for example before any layout has
            ' been parsed, since Equals on Nothing throws.
            Call setLineColor(iLine, System.Drawing.Color.Red, System.Drawing.Color.Black)
        End Try

        updateLineFields(iLine)
    End Sub

    ''' <summary>
    ''' Fills the four text boxes of row ln, found by names such as textPhone2. ln must be 1 to 4:
    ''' for other values FindControl returns Nothing and the first assignment throws.
    ''' </summary>
    Private Sub updateLineFields(ByVal ln As Integer)
        Dim controlName As String
        Dim tBox As TextBox
        controlName = "textLine" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.Text = cd.oLine

        controlName = "textTime" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.Text = cd.oTime & " " & cd.oAP

        controlName = "textPhone" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.Text = cd.oPhone

        controlName = "textName" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.Text = cd.oName
    End Sub

    ''' <summary>
    ''' Gives the same four boxes of row ln one back colour and one fore colour; the 1-to-4 rule of
    ''' updateLineFields applies here too.
    ''' </summary>
    Private Sub setLineColor(ByVal ln As Integer, ByRef bcolor As System.Drawing.Color, ByRef fcolor As System.Drawing.Color)
        Dim controlName As String
        Dim tBox As TextBox
        controlName = "textLine" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.BackColor = bcolor
        tBox.ForeColor = fcolor

        controlName = "textTime" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.BackColor = bcolor
        tBox.ForeColor = fcolor

        controlName = "textPhone" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.BackColor = bcolor
        tBox.ForeColor = fcolor

        controlName = "textName" & CStr(ln)
        tBox = CType(FindControl(controlName, Me), TextBox)
        tBox.BackColor = bcolor
        tBox.ForeColor = fcolor

    End Sub

    Private Sub parseVersion(ByVal data As String)
        Dim len As Integer
        len = data.Length
        Try
            ' Fields are sliced at fixed distances from the end. oPhone gets the 11 characters at
            ' len - 31, one per toggle letter setToggles compares, and oName keeps the whole line.
            cd.oLine = data.Substring(len - 17, 2)
            ' oIO and oSE set to V make both displayCallData and ParseData colour this record
            ' goldenrod.
            cd.oIO = "V"
            cd.oSE = "V"
            cd.oDur = ""
            cd.oCheck = data.Substring(len - 35, 3)
            cd.oRing = ""
            cd.oDate = data.Substring(len - 14, 5)
            cd.oTime = data.Substring(len - 8, 8)
            cd.oAP = data.Substring(len - 3, 2)
            cd.oPhone = data.Substring(len - 31, 11)
            cd.oName = data
        Catch ex As Exception

        End Try

        ' setToggles runs even if a slice above threw.
        setToggles()
    End Sub

    ''' <summary>
    ''' Compares character i of cd.oPhone with character i of "ecXudASOBKt" for i from 0 to 10 and
    ''' checks toggleBox i on a match. For example, a value starting "eC" checks toggleBox0 and
    ''' clears toggleBox1. Each letter is the one the matching click handler sends when its box is
    ''' checked.
    ''' </summary>
    Private Sub setToggles()
        Dim toggleBoxLables As String = "ecXudASOBKt"
        Dim index As Integer
        Dim maxToggle As Integer = 10
        Dim idx As Integer = InStr(cd.oName, "=")
        labelVT.Text = "Ver " & cd.oCheck & " " & cd.oPhone
        For index = 0 To maxToggle
            Try
                If cd.oPhone.Substring(index, 1).Equals(toggleBoxLables.Substring(index, 1)) Then
                    Dim toggleBox As CheckBox
                    toggleBox = CType(FindControl("toggleBox" & CStr(index), Me), CheckBox)
                    toggleBox.Checked = True
                Else
                    Dim toggleBox As CheckBox
                    toggleBox = CType(FindControl("toggleBox" & CStr(index), Me), CheckBox)
                    toggleBox.Checked = False
                End If
            Catch ex As Exception
                ' An oPhone shorter than 11 characters makes Substring throw. The box shows the
                ' position of = in oName (0 when absent) and the failing index.
                MessageBox.Show(CStr(idx) & " ERROR: " & CStr(index), CStr(0))
            End Try
        Next
        ' toggleBox9 is usable only while toggleBox3 is on, and toggleBox6 only while toggleBox5
        ' is off.
        If toggleBox3.Checked = False Then
            toggleBox9.Enabled = False
        Else
            toggleBox9.Enabled = True
        End If

        If toggleBox5.Checked = True Then
            toggleBox6.Enabled = False
        Else
            toggleBox6.Enabled = True
        End If

    End Sub

    'Deprecated
    Private Sub parseComp(ByVal data As String)
        Try
            ' These offsets count from the start of the line and equal parseCompRev's for a line
            ' of exactly 62 characters.
            cd.oLine = data.Substring(0, 2)
            cd.oIO = data.Substring(3, 1)
            cd.oSE = data.Substring(5, 1)
            cd.oDur = data.Substring(7, 4)
            cd.oCheck = data.Substring(12, 1)
            cd.oRing = data.Substring(14, 2)
            cd.oDate = data.Substring(17, 5)
            cd.oTime = data.Substring(23, 5)
            cd.oAP = data.Substring(29, 2)
            cd.oPhone = data.Substring(32, 15)
            cd.oName = data.Substring(47, 15)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads a comprehensive record counted back from the end, so extra characters in front are
    ''' ignored. For a 62-character line the slices start at 0, 3, 5, 7, 12, 14, 17, 23, 29, 32 and
    ''' 47. The name is the last 15 characters and the phone the 15 before them.
    ''' </summary>
    Private Sub parseCompRev(ByVal data As String)
        Dim len As Integer
        len = data.Length
        Try
            cd.oLine = data.Substring(len - 62, 2)
            cd.oIO = data.Substring(len - 59, 1)
            cd.oSE = data.Substring(len - 57, 1)
            cd.oDur = data.Substring(len - 55, 4)
            cd.oCheck = data.Substring(len - 50, 1)
            cd.oRing = data.Substring(len - 48, 2)
            cd.oDate = data.Substring(len - 45, 5)
            cd.oTime = data.Substring(len - 39, 5)
            cd.oAP = data.Substring(len - 33, 2)
            cd.oPhone = data.Substring(len - 30, 15)
            cd.oName = data.Substring(len - 15, 15)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub parseLimited(ByVal data As String)
        Dim len As Integer
        len = data.Length
        Try
            ' The line number sits 70 characters from the end and the direction flag at len - 21.
            ' This layout has no start/end, duration, check or ring values, so those become empty
            ' strings.
            cd.oLine = data.Substring(len - 70, 2)
            cd.oIO = data.Substring(len - 21, 1)
            cd.oSE = ""
            cd.oDur = ""
            cd.oCheck = ""
            cd.oRing = ""
            cd.oDate = data.Substring(len - 63, 5)
            cd.oTime = data.Substring(len - 53, 5)
            cd.oAP = data.Substring(len - 47, 2)
            cd.oPhone = data.Substring(len - 38, 15)
            ' The name is the 15 characters just before the final character.
            cd.oName = data.Substring(len - 16, 15)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clicking the version label sends a fresh version request.
    ''' </summary>
    Private Sub labelVT_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles labelVT.LinkClicked
        SendVersionRequest()
    End Sub

    ''' <summary>
    ''' Blanks exactly the cd fields that updateLineFields shows, then redraws all four rows empty
    ''' and grey. The history gets a red marker line with the current time, which is logged as well.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        cd.oLine = ""
        cd.oTime = ""
        cd.oName = ""
        cd.oPhone = ""
        cd.oAP = ""
        RichTextBox1.Clear()
        historyUpdate("Window Cleared: " & System.DateTime.Now, Color.Red)
        updateLineFields(1)
        Call setLineColor(1, System.Drawing.Color.LightGray, System.Drawing.Color.Black)
        updateLineFields(2)
        Call setLineColor(2, System.Drawing.Color.LightGray, System.Drawing.Color.Black)
        updateLineFields(3)
        Call setLineColor(3, System.Drawing.Color.LightGray, System.Drawing.Color.Black)
        updateLineFields(4)
        Call setLineColor(4, System.Drawing.Color.LightGray, System.Drawing.Color.Black)
    End Sub

    Private Sub checkLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkLog.CheckedChanged
        If checkLog.Checked = True Then


            ' The path box stays locked while the file is open, so its text always names the open
            ' file.
            textLog.Enabled = False
            Try
                ' Any earlier writer is closed before reopening; the Try covers oLogFile still
                ' being Nothing.
                oLogFile.Close()
            Catch ex As Exception

            End Try
            Try
                oLogFile = File.AppendText(textLog.Text)
            Catch ex As Exception
                MessageBox.Show("ERROR TRYING TO OPEN LOG FILE: " & ex.ToString())
                ' Unchecking re-enters this handler through its Else branch, which re-enables
                ' textLog. logData below then writes nothing because checkLog is false.
                checkLog.Checked = False
            End Try

            logData("LOGFILE STARTED: " & System.DateTime.Now)
        Else
            Try
                oLogFile.Close()
            Catch ex As Exception

            End Try
            textLog.Enabled = True
        End If

    End Sub

    Private Sub BroadCaster_DataArrival(ByVal sData As String, ByVal bData() As Byte, ByVal sRemoteHost As String, ByVal nRemotePort As Integer) Handles BroadCaster.DataArrival
        If Me.InvokeRequired Then
            ' Like moRS232_CommEvent, this handler re-runs itself on the UI thread and then
            ' returns.
            Me.Invoke(New Nsock.DataArrivalEventHandler(AddressOf BroadCaster_DataArrival), sData, bData, sRemoteHost, nRemotePort)
            Return
        End If

        ' Received text is used only in Net Client mode. With checkSender on, the sender's host
        ' goes first in red without a line break, so it shares a line with the record
        ' historyUpdate appends.
        If netclient Then
            If checkSender.Checked = True Then
                historyTag("[" & sRemoteHost & "] ", Color.Red)
            End If
            ParseData(sData)
        End If

    End Sub


    Private Sub Tab_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        ' Opening Settings while the window is shorter than 440 grows it to full height.
        If Me.Height < 440 And TabControl1.SelectedTab.Text = "Settings" Then
            Me.Height = 440
            linkSize.Text = "Compact Mode"
        End If
        If TabControl1.SelectedTab.Text = "Activity" Then
            Me.RichTextBox1.Focus()
        End If

    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Minimizing hides the window entirely; MenuItem1_Click brings it back.
        If Me.WindowState = FormWindowState.Minimized Then Me.Hide()

        ' Any height other than the two fixed sizes resets the link to offer Compact Mode.
        If Me.Height <> 176 And Me.Height <> 440 Then
            linkSize.Text = "Compact Mode"
        End If

    End Sub

    Private Sub linkSize_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkSize.LinkClicked
        ' Switches between the compact height 176 and the full height 440, and the link text names
        ' the mode the next click selects.
        If linkSize.Text = "Compact Mode" Then
            Me.Height = 176
            linkSize.Text = "Full Mode"
        ElseIf linkSize.Text = "Full Mode" Then
            Me.Height = 440
            linkSize.Text = "Compact Mode"
        End If
        RichTextBox1.Focus()
    End Sub

    Private Sub historyUpdate(ByVal text As String, ByVal col As Color)
        Me.RichTextBox1.Focus()
        ' The caret goes to the end and the selection colour is set before AppendText, so the new
        ' line takes that colour. The text is then scrolled into view and logged.
        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.SelectionColor = col
        RichTextBox1.AppendText(text & vbCrLf)
        RichTextBox1.ScrollToCaret()
        logData(text)
    End Sub

    Private Sub historyTag(ByVal text As String, ByVal col As System.Drawing.Color)
        ' The trailing space and the missing line break let the next historyUpdate continue the
        ' same line.
        text += " "

        RichTextBox1.SelectionStart = RichTextBox1.Text.Length
        RichTextBox1.SelectionColor = col
        RichTextBox1.AppendText(text)
        logData(text)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Until the window manager has taken the window out of its iconic state, WindowState still
        ' reads Minimized, and Show would iconify it again and Form1_Resize hide it.
        Me.WindowState = FormWindowState.Normal
        Do While Me.WindowState = FormWindowState.Minimized
            Application.DoEvents()
        Loop
        Me.Show()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Closing runs Form1_Closing, which releases the ports and saves the settings.
        Me.Close()
    End Sub

    Private Sub textPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textPort.TextChanged

        ' In Net Client mode every change to the port text rebinds at once, so each keystroke
        ' replaces the socket. Text that is not an integer binds 6699.
        If ComboBox1.Text.Equals("Net Client") Then
            Dim portnum As Integer
            Try
                portnum = CInt(textPort.Text)
            Catch ex As Exception
                portnum = 6699
            End Try

            If Not BroadCaster Is Nothing Then     'Close and re-open port
                BroadCaster.close()
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            Else               'open port
                BroadCaster = New Nsock
                BroadCaster.Bind(portnum)
            End If
        End If
    End Sub

    Private Sub linkColor_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkColor.LinkClicked

        Dim oColorDialog As New System.Windows.Forms.ColorDialog
        oColorDialog.AllowFullOpen = True
        oColorDialog.ShowHelp = True
        oColorDialog.Color = linkColor.LinkColor
        oColorDialog.ShowDialog()
        ' The dialog's colour is taken without checking the result; after Cancel it is still the
        ' colour preset above.
        linkColor.LinkColor = oColorDialog.Color

    End Sub

    Private Sub checkPop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkPop.CheckedChanged
        ' The popup colour links and the time slider are shown only while popups are on.
        If checkPop.Checked = True Then
            linkColor.Visible = True
            linkBcolor.Visible = True
            TrackBar1.Visible = True
            Label10.Visible = True
        Else
            linkColor.Visible = False
            linkBcolor.Visible = False
            TrackBar1.Visible = False
            Label10.Visible = False
        End If
    End Sub


    Private Sub linkBcolor_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkBcolor.LinkClicked
        Dim oColorDialog As New System.Windows.Forms.ColorDialog
        oColorDialog.AllowFullOpen = True
        oColorDialog.ShowHelp = True
        oColorDialog.Color = linkBcolor.LinkColor
        oColorDialog.ShowDialog()
        linkBcolor.LinkColor = oColorDialog.Color
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' Keeps the seconds label in step with the slider; Form1_Load sets the same text at
        ' start-up.
        Label10.Text = CStr(TrackBar1.Value) & " sec"
    End Sub

End Class
