' A stand-in for the caller ID unit, a serial device that cannot be had here. It starts socat
' with a pseudo-terminal linked as COM1 (or the name given) in the working folder, for the
' listener to open, and plays the unit at the far end: an option letter sets that option, "V"
' answers with a settings reply, and each line typed or piped into it goes to the listener as one
' record. Every reply and record ends in CR LF.
Imports System.Globalization
Imports System.IO
Imports System.Text

Module CallerIdUnit

    ' The option letters in the order of the listener's toggle boxes, each in the case that turns
    ' its option on; the other case turns it off.
    Private Const OptionLetters As String = "ecXudASOBKt"
    Private Const UnitVersion As String = "1.2"
    Private options As Char() = "EcxUdasobkT".ToCharArray()
    Private toListener As Stream

    Sub Main(ByVal args() As String)
        Dim link As String = If(args.Length > 0, args(0), "COM1")
        Dim start As New ProcessStartInfo("socat", "PTY,link=" & link & ",raw,echo=0 STDIO")
        start.UseShellExecute = False
        start.RedirectStandardInput = True
        start.RedirectStandardOutput = True
        Dim line As Process = Process.Start(start)
        toListener = line.StandardInput.BaseStream
        Dim answering As New Threading.Thread(Sub() Answer(line.StandardOutput.BaseStream))
        answering.IsBackground = True
        answering.Start()

        Console.WriteLine("Caller ID unit stand-in on " & link & ": type a record and press Enter to send it.")
        Dim record As String = Console.ReadLine()
        While record IsNot Nothing
            Send(record)
            record = Console.ReadLine()
        End While
        ' Its input at an end, it goes on answering the listener until the line closes.
        line.WaitForExit()
    End Sub

    Private Sub Answer(ByVal fromListener As Stream)
        Dim c As Integer = fromListener.ReadByte()
        While c >= 0
            Dim letter As Char = ChrW(c)
            Dim index As Integer = OptionLetters.IndexOf(letter.ToString(), StringComparison.OrdinalIgnoreCase)
            If letter = "V"c Then
                Send(UnitVersion & " " & New String(options) & "   01 " & DateTime.Now.ToString("MM/dd HH:mm:ss", CultureInfo.InvariantCulture))
            ElseIf index >= 0 Then
                options(index) = letter
            End If
            c = fromListener.ReadByte()
        End While
    End Sub

    Private Sub Send(ByVal record As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(record & vbCrLf)
        SyncLock toListener
            toListener.Write(bytes, 0, bytes.Length)
            toListener.Flush()
        End SyncLock
    End Sub

End Module
