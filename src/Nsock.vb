Imports System.Text

''' <summary>
''' Receives UDP datagrams on a background thread and raises DataArrival for each; sending goes
''' through UDPb.
''' </summary>
Public Class Nsock

#Region "Event Declarations"
    ''' <summary>
    ''' Raised on the receive thread rather than the UI thread, so handlers that touch forms must
    ''' marshal back.
    ''' </summary>
    Public Event DataArrival(ByVal sData As String, ByVal bData As Byte(), ByVal sRemoteHost As String, ByVal nRemotePort As Integer)
#End Region

#Region "Private Variables"
    Private GetSocket As System.Net.Sockets.UdpClient
    Private iLocalPort As Integer = 0
    Private MyState As SocketStates
    Private bcast As UDPb
    Private MyThread As New System.Threading.Thread(AddressOf GetData)
#End Region

#Region "Public Properties"
    Public ReadOnly Property State() As SocketStates
        Get
            Return MyState
        End Get
    End Property


    Public Property LocalPort() As Object
        Get
            LocalPort = iLocalPort
        End Get
        Set(ByVal Value As Object)
            iLocalPort = Value
        End Set
    End Property

#End Region

#Region "Public Functions"

    Public Function SendText(ByVal sValue As String, ByVal sRemoteHost As String, ByVal nRemotePort As Integer) As Object
        bcast = New UDPb(sRemoteHost, nRemotePort, sValue)
        bcast.SendMessage()
    End Function


    ''' <summary>
    ''' Zero keeps the previously set port. The loop starts only from NotBound, so repeated calls
    ''' don't start a second one; after StopSocket a new loop starts on a thread of its own.
    ''' </summary>
    Public Function Bind(Optional ByVal nLocalPort As Integer = 0) As Object
        If nLocalPort <> 0 Then iLocalPort = nLocalPort
        If MyState = SocketStates.NotBound Then
            MyThread = New System.Threading.Thread(AddressOf GetData)
            MyState = SocketStates.Bound
            MyThread.Start
        End If
        'Start retrieving the data

    End Function

    'Tells the socket to stop retrieving data from the network
    Public Function StopSocket() As Object
        ' Clearing the state ends the receive loop once its current Receive returns.
        If MyState = SocketStates.Bound Then MyState = SocketStates.NotBound
        If Not GetSocket Is Nothing Then GetSocket.Close()
    End Function

    Private Sub GetData()
        Dim DataArray() As Byte
        Dim MyDataString As String
        ' Receive overwrites this with the sender's address and port for each datagram.
        Dim GetEndPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
        Try
            ' If the port can't be opened, GetSocket is Nothing, and the first Receive's
            ' NullReferenceException sets NotBound.
            GetSocket = New System.Net.Sockets.UdpClient(iLocalPort)
        Catch ex As System.Net.Sockets.SocketException
            GetSocket = Nothing
            MessageBox.Show("Could not open Network Port! " & ex.ToString)
        End Try

        ' A loop that a later Bind has replaced ends too.
        While MyState = SocketStates.Bound AndAlso MyThread Is System.Threading.Thread.CurrentThread
            Try
                DataArray = GetSocket.Receive(GetEndPoint)
                ' Bytes above 127 decode as "?", so the raw bytes are passed along too.
                MyDataString = Encoding.ASCII.GetString(DataArray)
                RaiseEvent DataArrival(MyDataString, DataArray, GetEndPoint.Address.ToString, GetEndPoint.Port)
            Catch ex As System.NullReferenceException
                MyState = SocketStates.NotBound
            Catch ex As Exception When MyState = SocketStates.NotBound OrElse MyThread IsNot System.Threading.Thread.CurrentThread
                ' StopSocket closed the socket under this Receive, or before it.
            End Try
        End While

    End Sub

    Public Enum SocketStates As Integer
        NotBound = 0
        Bound = 1
    End Enum

    Public Sub close()
        MyThread.Abort()
        StopSocket()
    End Sub

#End Region


End Class
