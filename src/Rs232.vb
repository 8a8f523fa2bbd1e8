Imports System.IO.Ports

''' <summary>
''' The serial port to the caller ID unit, over System.IO.Ports.SerialPort. Mono raises no
''' DataReceived, so EnableEvents starts a thread of its own that reads the port and raises
''' CommEvent with the bytes read in InputStream.
''' </summary>
Public Class Rs232

    Public Enum DataStopBit
        StopBit_1 = 1
    End Enum

    Public Enum DataParity
        Parity_None = 0
    End Enum

    <Flags()> Public Enum EventMasks
        RXChar = 1
    End Enum

    <Flags()> Public Enum PurgeBuffers
        RXClear = 1
        TxClear = 2
    End Enum

    Public Event CommEvent(ByVal source As Rs232, ByVal Mask As EventMasks)

    Private moPort As New SerialPort
    Private mbEvents As Boolean
    Private mabInput() As Byte = New Byte() {}

    Public Property Port() As Integer
    Public Property BaudRate() As Integer
    Public Property DataBit() As Integer
    Public Property StopBit() As DataStopBit
    Public Property Parity() As DataParity
    Public Property Timeout() As Integer

    Public Property Dtr() As Boolean
        Get
            Return moPort.DtrEnable
        End Get
        Set(ByVal Value As Boolean)
            moPort.DtrEnable = Value
        End Set
    End Property

    Public Property Rts() As Boolean
        Get
            Return moPort.RtsEnable
        End Get
        Set(ByVal Value As Boolean)
            moPort.RtsEnable = Value
        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return moPort.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' The bytes of the last read, while CommEvent is raised.
    ''' </summary>
    Public ReadOnly Property InputStream() As Byte()
        Get
            Return mabInput
        End Get
    End Property

    Public Sub Open()
        moPort = New SerialPort("COM" & CStr(Port), BaudRate, CType(Parity, IO.Ports.Parity), DataBit, CType(StopBit, StopBits))
        moPort.ReadTimeout = Timeout
        moPort.WriteTimeout = Timeout
        moPort.Open()
    End Sub

    Public Sub Close()
        DisableEvents()
        If moPort.IsOpen Then moPort.Close()
    End Sub

    Public Sub EnableEvents()
        If mbEvents Then Return
        mbEvents = True
        Dim reader As New Threading.Thread(AddressOf ReadPort)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Public Sub DisableEvents()
        mbEvents = False
    End Sub

    Public Sub PurgeBuffer(ByVal Mode As PurgeBuffers)
        If (Mode And PurgeBuffers.RXClear) <> 0 Then moPort.DiscardInBuffer()
        If (Mode And PurgeBuffers.TxClear) <> 0 Then moPort.DiscardOutBuffer()
    End Sub

    Public Sub Write(ByVal Buffer As String)
        moPort.Write(Buffer)
    End Sub

    Private Sub ReadPort()
        Dim buf(1023) As Byte
        Dim port As SerialPort = moPort
        Dim count As Integer
        While mbEvents AndAlso port.IsOpen
            Try
                count = port.Read(buf, 0, buf.Length)
            Catch ex As TimeoutException
                Continue While
            Catch ex As Exception
                ' The port was closed, or the device went away.
                Exit While
            End Try
            ' Mono reads no bytes, without throwing, once the device went away.
            If count = 0 Then Exit While
            Dim input(count - 1) As Byte
            Array.Copy(buf, input, count)
            mabInput = input
            Try
                RaiseEvent CommEvent(Me, EventMasks.RXChar)
            Catch ex As Exception When Not mbEvents
                ' Events were disabled, as the form closed, while this one was on its way.
            End Try
        End While
    End Sub

End Class
