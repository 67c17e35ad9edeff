Option Strict Off
Option Explicit On

''' <summary>
''' Shows licensing progress on a form and talks to a network license server, which it finds by a
''' fixed LicenseManagerIP or a UDP broadcast. Public methods request, check in, check out and
''' release licenses, each by one TCP exchange through WaitForTCPMessage. A timer sends periodic
''' refreshes. Request state is shared through ServerHostName, KeySerial and EncryptedLicense. The
''' socket event handlers fill UDPMessage and TCPMessage, which the wait loops poll while pumping
''' window messages.
''' </summary>
Public Class FrmNLM
    Private WithEvents WinsockTCP As New ucSocketControl
    Private WithEvents WinsockUDP As New ucSocketControl

    Public ServerHostName As String 'hostname of server
    Public LicenseRefresh As Integer
    Public KeySerial As String
    Public strProductString As String
    Public EncryptedLicense As String
    ''' <summary>
    ''' Filled by the DataArrival handlers and cleared by the sender before each exchange; a
    ''' nonempty value ends the matching wait loop.
    ''' </summary>
    Private UDPMessage As String
    Private TCPMessage As String

    Private picBMP As Bitmap
    Private picG As Graphics
    Private picPen As Pen
    Private picFont As Font
    ''' <summary>
    ''' Vertical pixel offset of the next TPrint line, starting at 5 and moving down picFHeight
    ''' pixels per line.
    ''' </summary>
    Private picPos As Integer = 5
    Private picFHeight As Integer = 17

    Private Sub FrmNLM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        picBMP = New Bitmap(picLogo.Width, picLogo.Height)
        picBMP = picLogo.Image
        ' Drawing goes straight onto the logo's image, so TPrint output appears over the logo.
        picG = Graphics.FromImage(picBMP)
        picFont = New Font("Tahoma", 14, FontStyle.Bold)
        picPen = New Pen(Color.White, 1)
    End Sub

    Private Sub FrmNLM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is stopped before the sockets close so a tick cannot open a new connection
        ' during shutdown.
        tmrServerPing.Enabled = False
        WinsockTCP.Disconnect()
        WinsockUDP.Disconnect()
    End Sub

    Private Sub FrmNLM_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If picBMP IsNot Nothing Then picBMP.Dispose()
        If picFont IsNot Nothing Then picFont.Dispose()
        If picPen IsNot Nothing Then picPen.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one status line on the logo and moves the offset down, giving lines at y = 5, 22, 39
    ''' and so on; it does nothing while the form is hidden.
    ''' </summary>
    Private Sub TPrint(ByVal iString As String)
        If Not Me.Visible Then Exit Sub
        picG.DrawString(iString, picFont, Brushes.White, New Point(5, picPos))
        picPos += picFHeight

        picLogo.Image = picBMP
    End Sub

    ''' <summary>
    ''' Sends a refresh for KeySerial on each tick. LicenseRefresh counts failures since the last
    ''' success: a reply of REFRESH_SUCCESS resets it to 0, and the sixth failure in a row makes it
    ''' 6, which stops the timer and resets the count.
    ''' </summary>
    Private Sub TmrServerPing_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrServerPing.Tick

        Dim strMessage As String

        LicenseRefresh += 1 'number of refresh attempts

        If ServerHostName = "" Then
            ServerHostName = MySearchForLicenseServer()
        End If

        If ServerHostName <> "" Then
            strMessage = WaitForTCPMessage("NCP_LICENSE_REFRESH:" & KeySerial, 5000)
            WinsockTCP.Disconnect()
            If strMessage = "REFRESH_SUCCESS" Then LicenseRefresh = 0
        End If

        If LicenseRefresh < 6 Then
            tmrServerPing.Enabled = True
        Else
            tmrServerPing.Enabled = False
            LicenseRefresh = 0
        End If

    End Sub

    Public Sub LicenseValidated(ByVal blnValidated As Boolean)

        If blnValidated Then

            TPrint("Validation successful")
            ' Repaints so the message is visible during the following one-second busy wait, which
            ' does not process window messages.
            Refresh()

            Dim strW As New Stopwatch
            strW.Start()
            Do Until strW.ElapsedMilliseconds > 1000
            Loop

            TimerEnable(tmrServerPing, 10000)

        Else

            ' On failure the serial is cleared and refreshing stops; in both branches the form is
            ' then hidden.
            KeySerial = ""
            tmrServerPing.Enabled = False
        End If
        Hide()

    End Sub

    Public ReadOnly Property License() As String
        Get
            License = EncryptedLicense
        End Get
    End Property

    Public Property SerialNumber() As String
        Get
            SerialNumber = KeySerial
        End Get
        Set(ByVal value As String)
            KeySerial = value
        End Set
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            ' Reports whether the refresh timer is running, not whether a socket is open.
            Connected = tmrServerPing.Enabled
        End Get
    End Property

    Public Property HostName() As String
        Get
            HostName = ServerHostName
        End Get
        Set(ByVal value As String)
            ServerHostName = value
        End Set
    End Property

    Public Sub RequestLicense(ByVal strProductCode As String)
        Dim strResults As String
        strResults = ""

        strProductString = strProductCode 'product code

        ' Only a product code of exactly six characters causes a request; otherwise nothing is
        ' shown or sent.
        If Len(strProductString) = 6 Then
            Show()
            strResults = MyRequestLicense(strProductString)
        End If

        ' An empty result leaves any earlier license in place.
        If strResults <> "" Then EncryptedLicense = strResults 'if returned license does not = "" then save it as license

    End Sub

    Private Function MyRequestLicense(ByVal strProductString As String) As String

        Dim strMessage As String
        Dim strVSN As String
        Dim strHost As String
        Dim strW As New Stopwatch

        ' A license already held is returned without contacting the server.
        If EncryptedLicense <> "" Then 'now validating all keys.
            TPrint("Requesting license...")
            TPrint("Validating license...")
            MyRequestLicense = EncryptedLicense
            Exit Function
        End If

        If ServerHostName = "" Then
            ' The search also stores the host in ServerHostName, which WaitForTCPMessage reads.
            strMessage = MySearchForLicenseServer()
            If strMessage = "" Then
                MyRequestLicense = ""
                Exit Function
            End If
        End If

        TPrint("Requesting license...")

        strVSN = GetVolumeSN()
        strHost = WinsockTCP.LocalHost & " : " & WinsockTCP.GetMyIPAddress() 'hostname of client
        ' The request carries the product code, the volume serial and the client's host and
        ' address, separated by ": ".
        strMessage = WaitForTCPMessage("NCP_LICENSE_REQUEST: " & strProductString & ": " & strVSN & ": " & strHost, 5000)

        WinsockTCP.Disconnect()

        If strMessage = "" Then
            TPrint("No response from license manager...")
            strW.Restart()
            While strW.ElapsedMilliseconds < 1000
                System.Windows.Forms.Application.DoEvents()
            End While
        ElseIf strMessage = "NO_LICENSE" Then
            TPrint("No licenses available...")
            strW.Restart()
            While strW.ElapsedMilliseconds < 2000
                System.Windows.Forms.Application.DoEvents()
            End While
            ' NO_LICENSE is turned into an empty result, so callers treat it like no response.
            strMessage = ""
        Else
            TPrint("Validating license...")
        End If

        ' A short pause, still pumping messages, leaves the last status line readable before
        ' returning.
        strW.Restart()
        While strW.ElapsedMilliseconds < 500
            System.Windows.Forms.Application.DoEvents()
        End While

        MyRequestLicense = strMessage

    End Function

    Public Sub ReleaseLicense()

        Dim strMessage As String

        If ServerHostName = "" Then
            ServerHostName = MySearchForLicenseServer()
        End If

        If ServerHostName <> "" Then
            ' Uses a shorter one-second wait and ignores the reply; the license is cleared
            ' whatever the server answers.
            strMessage = WaitForTCPMessage("NCP_LICENSE_RELEASE:" & KeySerial, 1000)
            WinsockTCP.Disconnect()
        End If

        tmrServerPing.Enabled = False

        EncryptedLicense = ""

    End Sub

    Public Function CheckOutLicense(ByVal strSerial As String) As String

        ' Any runtime error jumps to the return, giving whatever sReturn held at that point.
        On Error GoTo ErrHandler

        Dim sReturn As String = ""

        If ServerHostName = "" Then
            ServerHostName = MySearchForLicenseServer()
        End If

        If ServerHostName <> "" Then
            sReturn = WaitForTCPMessage("NCP_LICENSE_CHECKOUT: " & strSerial, 5000)
            WinsockTCP.Disconnect()
            ' A successful checkout ends refreshing.
            If sReturn = "CHECKOUT_SUCCESS" Then tmrServerPing.Enabled = False
        End If

ErrHandler:
        Return sReturn

    End Function

    Public Function CheckInLicense(ByVal strKeyFile As String, ByVal strSeed As String) As Boolean

        Dim strHost As String
        Dim strMessage As String

        strMessage = ""

        If ServerHostName = "" Then
            ServerHostName = MySearchForLicenseServer()
        End If

        If ServerHostName <> "" Then
            strHost = WinsockTCP.LocalHost & " : " & WinsockTCP.GetMyIPAddress()
            strMessage = WaitForTCPMessage("NCP_LICENSE_CHECKIN: " & strKeyFile & ": " & strSeed & ": " & strHost, 5000)
            WinsockTCP.Disconnect()
        End If

        If strMessage = "CHECKIN_SUCCESS" Then
            tmrServerPing.Enabled = True
            ' On success the key file itself becomes the held license and refreshing starts.
            EncryptedLicense = strKeyFile 'if checkin successful then save key file as license
            Return True
        Else
            Return False
        End If

    End Function

    Private Function MySearchForLicenseServer() As String

        Dim intI As Integer
        Dim intJ As Integer
        Dim strW As New Stopwatch

        ' Any nonempty LicenseManagerIP is used as the host, whether or not it is a valid address,
        ' and skips the broadcast.
        If IsValidIP(LicenseManagerIP) Then
            ServerHostName = LicenseManagerIP
            Return ServerHostName
        ElseIf LicenseManagerIP <> "" Then
            ServerHostName = LicenseManagerIP
            Return ServerHostName
        End If

        Try
            If WinsockUDP.IsConnected Then 'in case the UDP connection cannot be established.
                WinsockUDP.RemoteHost = "255.255.255.255"
                WinsockUDP.RemotePort = 50002
            End If
        Catch ex As Exception
            WinsockUDP.Disconnect()
            Return ""
        End Try

        UDPMessage = ""

        ' Up to ten broadcasts, each waiting up to one second for a reply while pumping messages
        ' so the UDP handler can run.
        For intI = 0 To 9 'ten attempts to contact license management server
            WinsockUDP.SendData("NCP_GET_SERVER_HOSTNAME")
            TPrint("Contacting license server...")
            strW.Restart()
            While strW.ElapsedMilliseconds < 1000
                System.Windows.Forms.Application.DoEvents()
                If UDPMessage <> "" Then Exit While
            End While
            If UDPMessage <> "" Then Exit For
        Next

        If UDPMessage <> "" Then 'we got a response from UDP broadcast
            TPrint("Checking server hostname...")
            ' UDPMessage accumulates, so several replies may be joined together. The text after
            ' the first "HOSTNAME:" is trimmed and cut at the next "HOSTNAME:". For example,
            ' "HOSTNAME:srvAHOSTNAME:srvA" gives "srvAHOSTNAME:srvA", InStr finds position 5, and
            ' Substring(0, 4) leaves "srvA".
            If Len(UDPMessage) > 9 Then
                If UDPMessage.Substring(0, 9) = "HOSTNAME:" Then  'the server is sending its hostname back
                    ServerHostName = Trim(Mid(UDPMessage, 10))
                    intJ = InStr(1, ServerHostName, "HOSTNAME:", vbTextCompare)
                    If intJ > 0 Then ServerHostName = ServerHostName.Substring(0, intJ - 1)
                Else
                    'Something went wrong, and we received garbage back from the server.
                End If
            End If
        Else
            TPrint("No response from server...")
            strW.Restart()
            While strW.ElapsedMilliseconds < 1000
                System.Windows.Forms.Application.DoEvents()
            End While
        End If

        WinsockUDP.Disconnect()

        ' If there was no usable reply, this returns ServerHostName unchanged.
        Return ServerHostName

    End Function

    ''' <summary>
    ''' Opens a fresh connection to port 50000 on ServerHostName and waits up to three seconds for
    ''' it to connect. It then sends the message and waits up to intTimeout milliseconds for any
    ''' data. It returns an empty string if there is no host, no connection or no reply. Callers
    ''' disconnect after each call.
    ''' </summary>
    Private Function WaitForTCPMessage(ByVal strMessage As String, ByVal intTimeout As Single) As String

        Dim strW As New Stopwatch

        If ServerHostName = "" Then Return ""

        If WinsockTCP.IsConnected Then WinsockTCP.Disconnect()

        WinsockTCP.Connect(ServerHostName, 50000)

        strW.Start()
        While strW.ElapsedMilliseconds < 3000
            System.Windows.Forms.Application.DoEvents()
            If WinsockTCP.IsConnected Then Exit While
        End While

        ' Cleared before sending so leftover data from an earlier exchange is not taken as this
        ' reply.
        TCPMessage = ""
        If WinsockTCP.IsConnected Then WinsockTCP.SendData(strMessage)

        strW.Restart()
        ' Ends as soon as any data has arrived, so the result is whatever the handler appended up
        ' to that moment.
        While strW.ElapsedMilliseconds < intTimeout
            System.Windows.Forms.Application.DoEvents()
            If TCPMessage <> "" Then Exit While
        End While

        Return TCPMessage

    End Function

    Private Sub WinsockUDP_DataArrival() Handles WinsockUDP.DataArrival
        UDPMessage &= WinsockUDP.GetData
    End Sub

    Private Sub WinsockTCP_DataArrival() Handles WinsockTCP.DataArrival
        TCPMessage &= WinsockTCP.GetData
    End Sub

End Class
