' Sends one UDP datagram holding a text message to the IP address and port given at construction.
' SendMessage encodes the message as UTF-8, parses the address, and sends through the UdpClient
' created with the object. It raises MessageSent on success or MessageFailed on a socket error,
' then closes that client, so each instance is meant for a single SendMessage call.
Option Strict On
Option Explicit On 

Imports System.Net
Imports System.Net.Sockets
Imports System
Imports System.Text

Public Class UDPb


#Region "Event Declarations"
    Public Delegate Sub MessageFailure()
    Public Delegate Sub MessageSuccess()

    Public Event MessageSent As MessageSuccess
    Public Event MessageFailed As MessageFailure
#End Region

#Region "Private Variables"
    Private _NetIPAddress As String
    Private _Port As Integer
    Private _BroadcastMessage As String
    Private myClient As UdpClient = New UdpClient
  
    Private _Info As [Byte]()
#End Region

#Region "Public Properties"
    Property NetIPAddress() As String
        Get
            Return _NetIPAddress
        End Get
        Set(ByVal Value As String)
            _NetIPAddress = Value
        End Set
    End Property

    Property Port() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal Value As Integer)
            _Port = Value
        End Set
    End Property

    Property BroadcastMessage() As String
        Get
            Return _BroadcastMessage
        End Get
        Set(ByVal Value As String)
            _BroadcastMessage = Value
        End Set
    End Property
#End Region

#Region "Public Functions"

    Sub New(ByVal IP_Address As String, ByVal PortNumber As Integer, ByVal Msg As String)
        NetIPAddress = IP_Address
        Port = PortNumber
        BroadcastMessage = Msg
    End Sub

    ''' <summary>
    ''' This overload leaves BroadcastMessage unset, so set it before SendMessage, whose UTF-8
    ''' encoding step needs a non-null string.
    ''' </summary>
    Sub New(ByVal IP_Address As String, ByVal PortNumber As Integer)
        NetIPAddress = IP_Address
        Port = PortNumber
    End Sub

    Public Sub SendMessage()
        _Info = Encoding.UTF8.GetBytes(BroadcastMessage)
        ' A malformed address throws FormatException here, before the Try, so neither event is
        ' raised.
        Dim ipep As New IPEndPoint(IPAddress.Parse(NetIPAddress), [Port])

        Try
            myClient.Send(_Info, _Info.Length, ipep)
            RaiseEvent MessageSent() 'will be sent when successful
        Catch ex As SocketException
            RaiseEvent MessageFailed() ' send a message that it failed
        End Try
        myClient.Close()
    End Sub
#End Region

End Class
