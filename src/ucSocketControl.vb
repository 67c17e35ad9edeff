' A user control that wraps a TCP client, a single-connection TCP server and UDP broadcast
' messaging, and hands received text to the host through one shared buffer plus events. The
' constructor starts a background worker that wakes every 25 ms. For TCP it makes the outbound
' connection that Connect asks for, reads waiting stream bytes into the buffer, and raises
' ConnectionRequest while a listener has a pending client, which the host answers with Accept. For
' UDP, Listen starts a second thread that blocks on Receive and appends each datagram. Protocol
' must be set before Listen or Connect, and GetData drains the buffer; text maps one character to
' one byte in both directions.
Option Compare Text

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class ucSocketControl

    'Set a double NUL string, that in theory could not exists in the string. Depending on the application, this
    'can be set to any custom string.
    Private Const _DNUL As String = vbNullChar & vbNullChar

    'Socket protocol enumeration
    Enum ProtocolEnum
        NONE = 0
        TCP = 1
        UDP = 2
    End Enum
    ''' <summary>
    ''' Read by the worker on every pass; while it is NONE the worker only sleeps, and Listen and
    ''' GetData return at once.
    ''' </summary>
    Private myProtocol As ProtocolEnum = ProtocolEnum.NONE

    'Used on data arrival
    Private strRcvData As String
    ''' <summary>
    ''' Guards strRcvData between the two receiving threads, which append, and GetData, which reads
    ''' and clears it in one step.
    ''' </summary>
    Private ReadOnly myRcvLock As New Object

    'Connection request flag
    Private blnConnectRequest As Boolean = False

    'Worker and UDP listener Threads
    Private myThreadTask As Thread
    Private myUDPListenerTask As Thread
    ''' <summary>
    ''' Set to True when RXDataThread starts and cleared on Disposed; both receive loops test it
    ''' after each 25 ms sleep, so they stop within one pass.
    ''' </summary>
    Private blnThreadRunning As Boolean

    'Listeners and connectors
    Private myTCPListener As TcpListener
    Private mySocket As Socket
    Private myTCPClient As TcpClient
    ''' <summary>
    ''' Comes either from the outbound client made by the worker or from the client taken in Accept;
    ''' SendData and ConnectionTest write through it.
    ''' </summary>
    Private myStream As NetworkStream
    Private myUDPRcv As UdpClient
    ''' <summary>
    ''' Created for the limited broadcast address, so every Send reaches all hosts on BroadcastPort.
    ''' </summary>
    Private myUDPTx As UdpClient

    'Inbound and outbound addresses and ports
    Private myRemoteIP As String
    Private myRemotePort As Integer
    Private myListenerIP As String
    Private myListenerPort As Integer
    Private myBroadcastPort As Integer

    ''' <summary>
    ''' Every event except SendComplete can be raised from RXDataThread or UDPDataListener, so
    ''' handlers may run off the UI thread.
    ''' </summary>
    Public Event ConnectionRequest(ByVal sender As Object)
    Public Event Connected(ByVal sender As Object)
    Public Event DataArrival(sender As Object)
    Public Event Disconnected(sender As Object)
    Public Event SendComplete(sender As Object)
    Public Event SocketError(sender As Object, ByVal ErrorNumber As Integer, ByVal ErrorDescription As String)
    ''' <summary>
    ''' Set by the worker after an outbound connect or by Accept; Connect polls it to learn the
    ''' outcome.
    ''' </summary>
    Public Property IsConnected As Boolean
    Public Property IsListening As Boolean

    Public Property Protocol As ProtocolEnum
        Get
            Return myProtocol
        End Get
        Set(value As ProtocolEnum)
            myProtocol = value
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores input that fails IsValidIP and keeps the old value; a host name such as
    ''' "server1" is rejected because it lacks four dotted fields.
    ''' </summary>
    Public Property RemoteHost As String
        Get
            If IsNothing(myRemoteIP) Then
                myRemoteIP = ""
            End If

            Return myRemoteIP
        End Get
        Set(value As String)
            If IsNothing(value) Then value = ""

            If IsValidIP(value) = True Then myRemoteIP = value
        End Set
    End Property

    Public Property RemotePort As Integer
        Get
            Return myRemotePort
        End Get
        Set(value As Integer)
            ' An out-of-range port is ignored and the previous value stays.
            If IsValidPortNumber(value) = True Then myRemotePort = value
        End Set
    End Property

    ''' <summary>
    ''' Gives the machine name, not an address; the listener address comes from GetMyIPAddress.
    ''' </summary>
    Public ReadOnly Property LocalHost As String
        Get
            Return My.Computer.Name
        End Get
    End Property

    Public Property ListenerIP As String
        Get
            If IsNothing(myListenerIP) Then
                myListenerIP = ""
            End If

            Return myListenerIP
        End Get
        Set(value As String)
            If IsNothing(value) Then value = ""

            If IsValidIP(value) = True Then myListenerIP = value
        End Set
    End Property

    Public Property ListenerPort As Integer
        Get
            Return myListenerPort
        End Get
        Set(value As Integer)
            If IsValidPortNumber(value) = True Then myListenerPort = value
        End Set
    End Property

    Public Property BroadcastPort As Integer
        Get
            Return myBroadcastPort
        End Get
        Set(value As Integer)
            If IsValidPortNumber(value) = True Then myBroadcastPort = value
        End Set
    End Property

    ''' <summary>
    ''' The worker starts here, before any protocol is chosen, and idles until Protocol changes. If
    ''' GetMyIPAddress finds no address, ListenerIP stays empty and a TCP Listen fails in
    ''' IPAddress.Parse, raising error 3.
    ''' </summary>
    Public Sub New()

        'Initializations
        InitializeComponent()
        strRcvData = ""
        IsListening = False
        myListenerIP = GetMyIPAddress()

        'Start worker Thread
        myThreadTask = New Thread(AddressOf RXDataThread)
        myThreadTask.IsBackground = True
        myThreadTask.Start()

    End Sub

    ''' <summary>
    ''' The flag is cleared before Disconnect so both loops end after their current sleep.
    ''' </summary>
    Private Sub UCSocketControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        'Abort all Threads
        blnThreadRunning = False

        'Close all connections
        Disconnect()

    End Sub

    ''' <summary>
    ''' The port string is converted before the Try block, so a non-numeric port throws to the
    ''' caller instead of raising SocketError.
    ''' </summary>
    Public Function Connect(Optional ByVal strRemoteHost As String = "",
                            Optional ByVal strRemotePort As String = "") As Boolean

        Dim myWatch As Stopwatch

        If strRemoteHost <> "" Then RemoteHost = strRemoteHost
        If strRemotePort <> "" Then RemotePort = CInt(strRemotePort)

        Try

            'Clean-up current connection, if any
            Disconnect()

            'Initializations
            IsConnected = False
            ' Only the worker acts on this flag, and only when Protocol is TCP; with NONE or UDP
            ' nothing answers it and Connect always waits out the full timeout.
            blnConnectRequest = True

            'Set the watch counter
            myWatch = New Stopwatch
            myWatch.Start()

            'Set the timeout watchdog timer to 10 seconds (just a random number)
            Do While True

                'Allow events to run during timer
                Application.DoEvents()

                'Check if a connection was obtained
                If IsConnected Then

                    ' IsConnected is set by the worker once TcpClient.Connect succeeds; DoEvents
                    ' keeps the UI responsive while this loop spins.
                    Return True

                End If

                'Check if watchdog timer is expired
                If myWatch.ElapsedMilliseconds >= (1000 * 10) Then

                    ' 1000 * 10 = 10000 ms. A failed attempt clears the request flag but the loop
                    ' still waits out the rest of this period.
                    Exit Do 'check if timer has expired

                End If

            Loop

        Catch ex As Exception

            RaiseEvent SocketError(Me, 1, "Connection error!")

            Return False

        End Try

        'Connection timeout
        RaiseEvent SocketError(Me, 2, "Connection timeout!")
        ' After a timeout this is normally False; it is True only if the worker connected between
        ' the last check and the timeout test.
        Return IsConnected

    End Function

    ''' <summary>
    ''' For TCP the old listener is stopped and a new one bound to ListenerIP:ListenerPort, and
    ''' clients are taken later through Accept. For UDP the receiver binds ListenerPort on all
    ''' interfaces and a listener thread starts.
    ''' </summary>
    Public Sub Listen(ByVal strListenerIP As String,
                      ByVal strRxPort As String,
                      ByVal strTxPort As String)

        If strListenerIP <> "" Then ListenerIP = strListenerIP
        If strRxPort <> "" Then ListenerPort = CInt(strRxPort)
        If strTxPort <> "" Then BroadcastPort = CInt(strTxPort)

        Try

            Select Case myProtocol

                Case ProtocolEnum.NONE

                    Exit Sub

                Case ProtocolEnum.TCP

                    myTCPClient = Nothing
                    mySocket = Nothing

                    myStream = Nothing
                    If Not IsNothing(myTCPListener) Then myTCPListener.Stop()
                    myTCPListener = New TcpListener(IPAddress.Parse(ListenerIP), ListenerPort)
                    myTCPListener.Start()

                    IsListening = True

                Case ProtocolEnum.UDP

                    myUDPRcv = New UdpClient(ListenerPort)
                    ' Fixing the default remote here lets SendData call Send without an endpoint.
                    myUDPTx = New UdpClient("255.255.255.255", BroadcastPort)
                    myUDPTx.EnableBroadcast = True
                    myUDPTx.DontFragment = True

                    myUDPListenerTask = New Thread(AddressOf UDPDataListener)
                    myUDPListenerTask.IsBackground = True
                    myUDPListenerTask.Start()

                    IsListening = True

            End Select

        Catch ex As Exception

            RaiseEvent SocketError(Me, 3, "Error opening listener!")

        End Try

    End Sub

    ''' <summary>
    ''' Does nothing unless listening and not yet connected. Pending is checked first so
    ''' AcceptTcpClient cannot block; the listener is then stopped, so one client at most is served
    ''' per Listen.
    ''' </summary>
    Public Sub Accept()

        If IsListening = True And IsConnected = False Then

            Try

                If myTCPListener.Pending() Then

                    'New connection is requested
                    myTCPClient = myTCPListener.AcceptTcpClient
                    mySocket = myTCPClient.Client
                    myStream = myTCPClient.GetStream

                    'Stop the listener
                    myTCPListener.Stop()
                    myTCPListener = Nothing

                    'New connection established
                    IsConnected = True
                    IsListening = False
                    RaiseEvent Connected(Me)

                End If

            Catch ex As Exception

                IsConnected = False
                RaiseEvent SocketError(Me, 6, "Connection error!")

            End Try

            ' Cleared on every call made while listening, whether or not a client was waiting.
            blnConnectRequest = False

        End If
    End Sub

    ''' <summary>
    ''' Releases resources in a fixed order: UDP thread, listener, socket, stream, client, then both
    ''' UDP clients. Disconnected is raised only when a TCP client existed, so a UDP-only session
    ''' never raises it. Flags are reset and unread data is discarded even if a close throws.
    ''' </summary>
    Public Sub Disconnect()

        Try

            If Not IsNothing(myUDPListenerTask) Then
                If myUDPListenerTask.IsAlive Then myUDPListenerTask.Abort()
            End If

            If Not IsNothing(myTCPListener) Then
                myTCPListener.Stop()
                myTCPListener = Nothing
            End If

            If Not IsNothing(mySocket) Then
                mySocket.Close()
                mySocket = Nothing
            End If

            If Not IsNothing(myStream) Then
                myStream.Close()
                myStream = Nothing
            End If

            If Not IsNothing(myTCPClient) Then
                myTCPClient.Close()
                myTCPClient = Nothing
                RaiseEvent Disconnected(Me)
            End If

            If Not IsNothing(myUDPRcv) Then
                myUDPRcv.Close()
                myUDPRcv = Nothing
            End If

            If Not IsNothing(myUDPTx) Then
                myUDPTx.Close()
                myUDPTx = Nothing
            End If

        Catch ex As Exception

            RaiseEvent SocketError(Me, 4, "TCP disconnect error!")

        End Try

        blnConnectRequest = False
        IsConnected = False
        IsListening = False

        strRcvData = ""

    End Sub

    ''' <summary>
    ''' Returns all text gathered since the last call and empties the buffer; with NONE it returns
    ''' "" and leaves the buffer intact.
    ''' </summary>
    Public Function GetData() As String

        GetData = ""

        Select Case myProtocol

            Case ProtocolEnum.NONE

                Exit Function

            Case ProtocolEnum.TCP, ProtocolEnum.UDP

                SyncLock myRcvLock
                    GetData = strRcvData
                    strRcvData = ""
                End SyncLock

        End Select

    End Function

    ''' <summary>
    ''' TCP text is sent in chunks of SendBufferSize characters: with a buffer of 8192 a
    ''' 20000-character string goes out as 8192, 8192 and 3616 bytes. UDP sends the whole string as
    ''' one datagram. A null or empty string, or a missing client, exits without SendComplete; with
    ''' Protocol NONE nothing is sent but SendComplete is still raised.
    ''' </summary>
    Public Sub SendData(ByVal strData As String)

        Dim bytesToSend() As Byte
        Dim bytesMaxSize As Integer
        Dim bytesLengths As Integer

        If IsNothing(strData) Then Exit Sub
        If strData = "" Then Exit Sub

        Try

            'SEND DATA
            Select Case myProtocol

                Case ProtocolEnum.TCP

                    If IsNothing(myTCPClient) Then Exit Sub
                    If Not myTCPClient.Connected Then Exit Sub

                    'Fragment data respect to output max size
                    bytesMaxSize = myTCPClient.SendBufferSize

                    Do

                        'Size the data block
                        If strData.Length > bytesMaxSize Then

                            bytesToSend = StringToByteArray(Strings.Left(strData, bytesMaxSize))
                            strData = Mid(strData, bytesMaxSize + 1)

                        Else

                            bytesToSend = StringToByteArray(strData)
                            strData = ""

                        End If

                        'Send the data
                        myStream.Write(bytesToSend, 0, bytesToSend.Length)

                    Loop Until strData = ""

                Case ProtocolEnum.UDP

                    ' myUDPRcv exists only after a UDP Listen, so this test stands for that call
                    ' having run.
                    If IsNothing(myUDPRcv) Then Exit Sub

                    'Convert the string into byte() and send it
                    bytesToSend = StringToByteArray(strData)
                    bytesLengths = bytesToSend.Length
                    myUDPTx.Send(bytesToSend, bytesLengths)

            End Select

            'Notify completion
            RaiseEvent SendComplete(Me)

        Catch ex As Exception
            RaiseEvent SocketError(Me, 6, "Data send error!")
        End Try

    End Sub

    Private Sub RXDataThread()

        'Local variables
        Dim iRead As Integer
        Dim bRcvBuffer() As Byte
        Dim sData As String
        Dim blnDataProcessed As Boolean

        blnThreadRunning = True

        Do While True

            blnDataProcessed = False

            'RECEIVE DATA
            Select Case myProtocol

                Case ProtocolEnum.NONE

                    ' Skips the DataArrival check and goes straight to the sleep.
                    GoTo DELAY

                Case ProtocolEnum.TCP

                    'Handles connection requests
                    If blnConnectRequest = True Then

                        Try

                            myTCPClient = New TcpClient
                            myTCPClient.Connect(RemoteHost, RemotePort)
                            mySocket = myTCPClient.Client
                            myStream = myTCPClient.GetStream

                            IsConnected = True

                            RaiseEvent Connected(Me)

                        Catch ex As Exception

                            IsConnected = False
                            RaiseEvent SocketError(Me, 7, "Connection error!")

                        End Try

                        'Connection requests serviced
                        blnConnectRequest = False

                    End If

                    'Read data if connected
                    If IsConnected Then

                        Try

                            If myStream.DataAvailable Then

                                ' Sized from the client's receive buffer, but only the iRead bytes
                                ' Read returned are converted.
                                ReDim bRcvBuffer(0 To myTCPClient.ReceiveBufferSize)
                                iRead = myStream.Read(bRcvBuffer, 0, bRcvBuffer.Length)
                                sData = ByteArrayToString(bRcvBuffer, iRead)
                                ' A read of just one or two NUL bytes is dropped from the buffer,
                                ' but DataArrival is still raised. The single zero byte that
                                ' ConnectionTest writes arrives as such a read on a peer using
                                ' this control.
                                If sData <> vbNullChar And sData <> _DNUL Then
                                    SyncLock myRcvLock
                                        strRcvData += sData
                                    End SyncLock
                                End If
                                blnDataProcessed = True

                            End If

                        Catch ex As Exception

                            RaiseEvent SocketError(Me, 8, "TCP data read error!")

                        End Try

                    Else

                        'Check if there is a connection request
                        If IsListening Then
                            ' Raised on every 25 ms pass while a client waits, until Accept clears
                            ' IsListening.
                            If myTCPListener.Pending Then
                                RaiseEvent ConnectionRequest(Me)
                            End If
                        End If

                    End If

                ' UDP receiving is left to UDPDataListener.
                Case ProtocolEnum.UDP

            End Select

            'Handle event
            If blnDataProcessed Then
                RaiseEvent DataArrival(Me)
                blnDataProcessed = False
            End If

DELAY:      System.Threading.Thread.Sleep(25)
            If Not blnThreadRunning Then Exit Do

        Loop

    End Sub

    ''' <summary>
    ''' Receive blocks until a datagram arrives and overwrites remoteEP with the sender. Any
    ''' exception is swallowed and the loop goes on after the sleep, and DataArrival fires once per
    ''' datagram.
    ''' </summary>
    Private Sub UDPDataListener()

        Dim sData As String
        Dim remoteEP As New IPEndPoint(IPAddress.Any, ListenerPort)

        Do While True

            Try

                'Reset variable
                sData = ""

                'Get the message
                Dim data() As Byte = myUDPRcv.Receive(remoteEP)

                'Decode what is needed
                sData = ByteArrayToString(data, data.Length)

                'Assemble general string to be processed byan upper level application
                SyncLock myRcvLock
                    strRcvData += sData
                End SyncLock
                RaiseEvent DataArrival(Me)

            Catch ex As Exception

            End Try

            System.Threading.Thread.Sleep(25)
            If Not blnThreadRunning Then Exit Do

        Loop

    End Sub

    ''' <summary>
    ''' Returns False when no stream exists or the one-byte write throws, and True otherwise.
    ''' </summary>
    Public Function ConnectionTest() As Boolean

        'Check if socket is active
        If IsNothing(myStream) Then Return False

        'Try a zero byte transfer
        Try

            Dim bzByte(0 To 1) As Byte
            myStream.Write(bzByte, 0, 1)

        Catch ex As Exception

            'Error on write: connection has been lost
            Return False

        End Try

        'Return the result
        Return True

    End Function

    ''' <summary>
    ''' Converts one byte to one character via Chr and caps the length at the array size; bytes 72
    ''' and 105 with length 2 give "Hi".
    ''' </summary>
    Private Function ByteArrayToString(iBytes() As Byte, sLength As Integer) As String

        'Declaration
        Dim i As Integer
        Dim S As String

        'Initializations
        S = ""

        'Check if valid
        If iBytes.Length = 0 Then Return ""
        If sLength = 0 Then Return ""
        If sLength > iBytes.Length Then sLength = iBytes.Length

        For i = 0 To sLength - 1
            S += Chr(iBytes(i))
        Next

        'Return the string
        Return S

    End Function

    ''' <summary>
    ''' The reverse of ByteArrayToString, one byte per character via Asc; SendData never passes an
    ''' empty string, the only case that returns Nothing.
    ''' </summary>
    Private Function StringToByteArray(ByVal iString As String) As Byte()

        'Declarations
        Dim i As Integer
        Dim oBytes() As Byte

        'Check if valid
        If iString.Length = 0 Then Return Nothing

        'Initialize the byte array and copy each byte
        ReDim oBytes(0 To iString.Length - 1)

        For i = 0 To iString.Length - 1
            oBytes(i) = CByte(Asc(iString.Substring(i, 1)))
        Next

        'Return the even (if any) byte array
        Return oBytes

    End Function

    Private Function IsValidIP(ByVal strIP As String) As Boolean

        Dim strField() As String

        'Check if string valid
        strField = Split(strIP, ".")
        If UBound(strField) <> 3 Then Return False
        If Not IsNumeric(strField(0)) Then Return False
        If Not IsNumeric(strField(1)) Then Return False
        If Not IsNumeric(strField(2)) Then Return False
        If Not IsNumeric(strField(3)) Then Return False

        If Val(strField(0)) < 0 Or Val(strField(0)) > 255 Then Return False
        If Val(strField(1)) < 0 Or Val(strField(1)) > 255 Then Return False
        If Val(strField(2)) < 0 Or Val(strField(2)) > 255 Then Return False
        If Val(strField(3)) < 0 Or Val(strField(3)) > 255 Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Accepts 0 through 65535, so 0 passes this check.
    ''' </summary>
    Private Function IsValidPortNumber(ByVal iPort As Integer) As Boolean

        IsValidPortNumber = False

        If iPort >= 0 And iPort <= 65535 Then Return True
        Return False

    End Function

    Public Function GetMyIPAddress() As String

        'Retrieve the DNS hostname
        Dim myHostName As String = Dns.GetHostName

        'Get the resolved DNS record assigned to that hostname
        Dim myIPEntry As IPHostEntry = Dns.GetHostEntry(myHostName)
        Dim myIPAddress As IPAddress
        Dim IPAddress As String
        Dim Field As String

        For Each myIPAddress In myIPEntry.AddressList

            'Extract the IP address text
            IPAddress = myIPAddress.ToString()

            'Extract the first field only
            Dim arrFields() As String = Split(IPAddress, ".")
            Field = arrFields(0)

            'Check for IPV6 (or other) address first
            If myIPAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then

                'Handle the IPV4 address; ignore APIPA, Loopback and CLASS C
                If Field <> "169" And
                   Field <> "127" And
                   Field <> "192" Then

                    'Found a valid IPV4 address
                    Return IPAddress

                End If

            Else

                'Find next IP address
                If Field = "169" Or
                   Field = "127" Or
                   Field = "192" Then

                    Return ""

                End If

            End If

        Next

        'No valid IP address found
        Return ""

    End Function

End Class
