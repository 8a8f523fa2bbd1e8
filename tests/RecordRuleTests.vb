''' <summary>
''' The rules the record jobs rest on, through a Net Client listener that is handed each record on
''' its UDP port.
''' </summary>
Public Class RecordRuleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test listens on a port of its own.
    ''' </summary>
    Private ReadOnly port As Integer = NewPort()
    Private form As Form1

    Private Sub Start(ByVal ParamArray settingPairs() As String)
        form = StartNetClient(port, settingPairs)
    End Sub

    ''' <summary>
    ''' This waits for the history to grow rather than for the record's text, because the listener
    ''' may show a record changed, with its leading marks stripped.
    ''' </summary>
    Private Sub Shows(ByVal record As String)
        Dim before As Integer = Read(Function() form.RichTextBox1.Text.Length)
        SendRecord(port, record)
        Assert.True(WaitFor(Function() form.RichTextBox1.Text.Length > before), "not shown: " & record)
    End Sub

    Private Function Row(ByVal line As Integer) As String()
        ' Controls are found by name, such as textLine3 or textName3, in the order Line, Time,
        ' Phone, Name.
        Return Read(Function() {"Line", "Time", "Phone", "Name"}.Select(Function(field) form.FindControl("text" & field & line, form).Text).ToArray())
    End Function

    Private Function RowColour(ByVal line As Integer) As Color
        Return Read(Function() form.FindControl("textName" & line, form).BackColor)
    End Function

    Private Function HistoryColour(ByVal record As String) As Color
        Return Read(Function()
                        ' The last occurrence is selected so that an earlier copy of the same text
                        ' does not answer for it.
                        form.RichTextBox1.Select(form.RichTextBox1.Text.LastIndexOf(record), record.Length)
                        Return form.RichTextBox1.SelectionColor
                    End Function)
    End Function

    ''' <summary>A limited record laid out as parseLimited reads it, with its last ":" 48 from the end.</summary>
    Private Shared Function Limited(ByVal line As String, ByVal io As String, ByVal number As String, ByVal name As String) As String
        Dim record As Char() = New String(" "c, 72).ToCharArray()
        ' Each key counts back from the end of the 72-character line. The line goes at index 2,
        ' ":PM" at 24 and the name at 56, so the last colon, in ":PM", sits 48 from the end.
        For Each field As KeyValuePair(Of Integer, String) In {New KeyValuePair(Of Integer, String)(70, line), New KeyValuePair(Of Integer, String)(63, "12/14"),
                New KeyValuePair(Of Integer, String)(53, "10:30"), New KeyValuePair(Of Integer, String)(48, ":PM"), New KeyValuePair(Of Integer, String)(38, number),
                New KeyValuePair(Of Integer, String)(21, io), New KeyValuePair(Of Integer, String)(16, name)}
            field.Value.CopyTo(0, record, record.Length - field.Key, field.Value.Length)
        Next
        Return New String(record)
    End Function

    <Fact>
    Public Sub VersionAndLimitedRecordsAreToldApartAndReadAtTheirOffsets()
        Start("popsIsChecked", "1")
        Dim version As String = "1.2 ecXudASOBKt   04 12/14 10:30:45"
        Shows(version)
        Assert.Equal("Ver 1.2 ecXudASOBKt", Read(Function() form.labelVT.Text))
        ' The options "ecXudASOBKt" are exactly the letters in their on case, so all eleven boxes
        ' are checked.
        Assert.Equal(Enumerable.Repeat(True, 11), Toggles(form))
        Assert.Equal({True, False}, Read(Function() {form.toggleBox9.Enabled, form.toggleBox6.Enabled}))
        ' Only Line and Name are compared: row 4 takes the line "04" and holds the whole version
        ' line as its name.
        Assert.Equal({"04", version}, Row(4).Where(Function(value, i) i = 0 OrElse i = 3))
        Assert.Equal({Color.DarkGoldenrod, Color.DarkGoldenrod}, {RowColour(4), HistoryColour(version)})

        Dim record As String = Limited("03", "I", "770-555-1212", "JOHN SMITH")
        Shows(record)
        ' The time is rebuilt from "10:30" and ":PM", and the number and name are padded to 15
        ' characters.
        Assert.Equal({"03", "10:30 PM", "770-555-1212   ", "JOHN SMITH     "}, Row(3))
        Assert.Equal({Color.LightBlue, Color.Gray}, {RowColour(3), HistoryColour(record)})
        ' The sleep gives a popup time to appear; a limited inbound record makes none, even with
        ' popups on.
        Threading.Thread.Sleep(300)
        Assert.Null(Read(Function() OpenForm(Of Form3)()))
    End Sub

    <Fact>
    Public Sub OutOfAreaAndPrivateArePaddedAndLeadingMarksStripped()
        Start()
        ' The leading "$?#" is dropped, and TrimEnd removes the padding so the listener must pad
        ' again: "PRIVATE" gets eight spaces to reach 15.
        Shows("$?#" & Comprehensive("02", "I", "E", "OUT-OF-AREA", "PRIVATE").TrimEnd())
        Assert.Equal({"02", "10:30 AM", "OUT-OF-AREA    ", "PRIVATE        "}, Row(2))
        Shows(Comprehensive("01", "O", "E", "OUT-OF-AREA", "OUT-OF-AREA").TrimEnd())
        Assert.Equal("OUT-OF-AREA    ", Row(1)(3))
    End Sub

    <Fact>
    Public Sub RowAndHistoryColoursFollowStartEndAndDirection()
        Start()
        Dim expected As New Dictionary(Of String, Color()) From {
            {Comprehensive("01", "I", "S", "770-555-1212", "INBOUND"), {Color.LightBlue, Color.Blue}},
            {Comprehensive("02", "O", "S", "770-555-1212", "OUTBOUND"), {Color.LightGreen, Color.Green}},
            {Comprehensive("03", "I", "E", "770-555-1212", "ENDED"), {Color.LightGray, Color.Gray}}}
        For Each record As String In expected.Keys
            Shows(record)
        Next
        For Each pair As KeyValuePair(Of String, Color()) In expected
            ' The row number comes from the record's first two characters, 01 to 03.
            Assert.Equal(pair.Value, {RowColour(CInt(pair.Key.Substring(0, 2))), HistoryColour(pair.Key)})
        Next
    End Sub

    <Fact>
    Public Sub OnlyAnInboundStartRecordPopsUpAndOnlyWithPopupsOn()
        Start("popsIsChecked", "1")
        For Each record As String In {Comprehensive("01", "I", "E", "770-555-1212", "ENDED"), Comprehensive("02", "O", "S", "770-555-1212", "OUTBOUND")}
            Shows(record)
            ' This gives time for a popup that should not come.
            Threading.Thread.Sleep(300)
            Assert.Null(Read(Function() OpenForm(Of Form3)()))
        Next
        Run(Sub() form.checkPop.Checked = False)
        Shows(Comprehensive("03", "I", "S", "770-555-1212", "INBOUND"))
        Threading.Thread.Sleep(300)
        Assert.Null(Read(Function() OpenForm(Of Form3)()))
    End Sub

    <Fact>
    Public Sub ANetClientDoesNotRebroadcastWhatItReceives()
        ' StartNetClient sets this listener's own port as netBrodcastPort, so a rebroadcast would
        ' come back to it; after the wait, the record must appear on one line only.
        Start("netBrodcast", "1")
        Dim record As String = Comprehensive("01", "O", "S", "770-555-1212", "ONCE")
        Shows(record)
        Threading.Thread.Sleep(500)
        Assert.Single(Read(Function() form.RichTextBox1.Lines).Where(Function(line) line.Contains(record)))
    End Sub

    <Fact>
    Public Sub LinesAboveFourFoldOntoTheFourRows()
        Start()
        Shows(Comprehensive("05", "O", "S", "770-555-1212", "FIVE"))
        Shows(Comprehensive("08", "O", "S", "770-555-1212", "EIGHT"))
        Shows(Comprehensive("02", "O", "S", "770-555-1212", "TWO"))
        ' Lines above 4 land as the asserts show: 05 in row 1 and 08 in row 4, as (line − 1) mod 4
        ' + 1 gives.
        Assert.Equal({"05", "08", "02"}, {Row(1)(0), Row(4)(0), Row(2)(0)})
        ' One that is no number goes to the first row.
        Shows(Comprehensive("XX", "O", "S", "770-555-1212", "NO LINE"))
        Assert.Equal("XX", Row(1)(0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then Close(form)
    End Sub

End Class
