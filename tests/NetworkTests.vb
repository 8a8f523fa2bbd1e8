Imports System.Net
Imports System.Net.Sockets

''' <summary>The network classes on their own, on ports of 127.0.0.1.</summary>
Public Class NetworkTests

    Private Shared Function ReceiveText(ByVal receiver As UdpClient) As String
        Dim sender As IPEndPoint = Nothing
        Return Text.Encoding.ASCII.GetString(receiver.Receive(sender))
    End Function

    Private Shared Function Listen(ByVal port As Integer) As UdpClient
        Dim receiver As New UdpClient(New IPEndPoint(IPAddress.Loopback, port))
        receiver.Client.ReceiveTimeout = 3000
        Return receiver
    End Function

    ''' <summary>Bind opens its socket on a thread of its own, so this sends until it hears.</summary>
    Private Shared Function SendUntilHeard(ByVal sock As Nsock, ByVal port As Integer, ByVal heard As Concurrent.BlockingCollection(Of String)) As String
        Dim got As String = Nothing
        For attempt As Integer = 1 To 25
            sock.SendText("hello", "127.0.0.1", port)
            If heard.TryTake(got, 200) Then Exit For
        Next
        Return got
    End Function

    <Fact>
    Public Sub NsockRaisesDataArrivalForWhatSendTextSendsAndStopSocketOrCloseFreesThePort()
        Dim port As Integer = NewPort()
        Dim heard As New Concurrent.BlockingCollection(Of String)
        ' Each binds the port that the one before it stopped with, so the port must be free again.
        For Each stopping As Action(Of Nsock) In {Sub(sock) sock.StopSocket(), Sub(sock) sock.close(), Sub(sock) sock.close()}
            Dim listener As New Nsock()
            AddHandler listener.DataArrival, Sub(text, bytes, host, remotePort) heard.Add(text & "|" & bytes.Length & "|" & host)
            listener.Bind(port)
            Assert.Equal("hello|5|127.0.0.1", SendUntilHeard(listener, port, heard))
            stopping(listener)
            ' Once stopped it binds again, on the port it had.
            listener.Bind()
            Assert.Equal("hello|5|127.0.0.1", SendUntilHeard(listener, port, heard))
            stopping(listener)
            Assert.Equal(Nsock.SocketStates.NotBound, listener.State)
        Next
    End Sub

    <Fact>
    Public Sub UDPbSendsAndReportsMessageSentOrMessageFailed()
        Dim port As Integer = NewPort()
        Using receiver As UdpClient = Listen(port)
            Dim openFiles As Func(Of Integer) = Function() IO.Directory.GetFileSystemEntries("/proc/self/fd").Length
            ' What earlier tests left for finalizers to close is closed first.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Dim opened As Integer = openFiles()
            Dim outcomes As New List(Of String)
            For Each message As String In {"hello", New String("x"c, 70000)}
                Dim sender As New UDPb("127.0.0.1", port, message)
                AddHandler sender.MessageSent, Sub() outcomes.Add("sent")
                AddHandler sender.MessageFailed, Sub() outcomes.Add("failed")
                sender.SendMessage()
            Next
            Assert.Equal({"sent", "failed"}, outcomes)
            ' Each sender closed its socket.
            Assert.Equal(opened, openFiles())
            Assert.Equal("hello", ReceiveText(receiver))
        End Using
    End Sub

    <Fact>
    Public Sub UDPconnCountsEachStringItSends()
        Dim port As Integer = NewPort()
        Using receiver As UdpClient = Listen(port), connection As New UDPconn()
            Assert.False(CBool(connection.isActive()))
            connection.Connect("127.0.0.1", port)
            Assert.True(CBool(connection.isActive()))
            connection.SendStr("abc")
            connection.SendStr("abc")
            Assert.Equal({"1abc", "2abc"}, {ReceiveText(receiver), ReceiveText(receiver)})
        End Using
    End Sub

End Class
