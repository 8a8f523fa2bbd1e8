''' <summary>
''' Extends UdpClient to send ASCII text prefixed with a running send count, so a first
''' SendStr("hi") sends "1hi"; Connect must set the remote host first.
''' </summary>
Public Class UDPconn
    Inherits System.Net.Sockets.UdpClient

    Public counter As Integer = 0

    Public Sub SendStr(ByVal str As String)
        Dim sendbytes As [Byte]()
        counter += 1
        str = counter.ToString + str

        sendbytes = System.Text.Encoding.ASCII.GetBytes(str)

        Me.Send(sendbytes, sendbytes.Length)
    End Sub

    Public Function isActive()
        If Me.Active Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
