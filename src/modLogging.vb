Option Compare Text

Module modLogging

    ' Logging functions for SketchNC
    ' 

    Public strLogFilePath As String = AppPath & "\SketchNC Activity Log"

    ''' <summary>
    ''' Size limit in bytes, as FileLen reports it: 10240000 = 10000 x 1024.
    ''' </summary>
    Public MaxLogFileSize As Integer = 10240000

    ''' <summary>
    ''' Slots 1..MessageQSize form the ring. Both pointers start at 1 and wrap back to 1, so slot 0
    ''' is never used. The queue is empty when the pointers are equal.
    ''' </summary>
    Public MessageQ(MessageQSize) As String
    Public Const MessageQSize As Integer = 250
    Public MessageIPtr As Integer = 1  'circular buffer input pointer
    Public MessageOPtr As Integer = 1  'circular pointer output pointer

    Public Sub AddToLog(ByVal iString As String)
        Dim strTemp() As String
        Dim strLine As String

        ' Each line of a multi-line message becomes its own time-stamped entry.
        strTemp = Split(iString, vbCrLf)

        For Each strLine In strTemp
            MessageQ(MessageIPtr) = Now & " -- " & strLine
            MessageIPtr = MessageIPtr + 1
            If MessageIPtr > MessageQSize Then MessageIPtr = 1
            If MessageIPtr = MessageOPtr Then
                ' Queue full: the oldest entry goes straight to the log file to make room.
                WriteLogMessage(strLogFilePath, MessageQ(MessageOPtr))
                MessageOPtr = MessageOPtr + 1
                If MessageOPtr > MessageQSize Then MessageOPtr = 1
            End If
        Next
    End Sub
    Public Sub FlushLogMessageQueue(ByRef lbMsg As ListBox)
        Dim strOut As String
        'display all messages in the message queue
        If MessageIPtr = MessageOPtr Then Exit Sub
        lbMsg.BeginUpdate()
        Do Until MessageIPtr = MessageOPtr
            strOut = MessageQ(MessageOPtr)
            If IsNothing(strOut) Then strOut = ""
            lbMsg.Items.Add(strOut)
            ' The list keeps only the newest 500 lines.
            If lbMsg.Items.Count > 500 Then lbMsg.Items.RemoveAt(0)
            WriteLogMessage(strLogFilePath, strOut)
            MessageOPtr = MessageOPtr + 1
            If MessageOPtr > MessageQSize Then MessageOPtr = 1
        Loop
        lbMsg.TopIndex = lbMsg.Items.Count - 1
        lbMsg.EndUpdate()
        lbMsg.Refresh()
    End Sub
    Public Sub FlushLogMessageQueue(ByRef txtMsg As TextBox)
        Dim strOut As String
        'display all messages in the message queue
        If MessageIPtr = MessageOPtr Then Exit Sub

        Do Until MessageIPtr = MessageOPtr
            strOut = MessageQ(MessageOPtr)
            If IsNothing(strOut) Then strOut = ""
            txtMsg.AppendText(strOut & vbCrLf)
            WriteLogMessage(strLogFilePath, strOut)
            MessageOPtr = MessageOPtr + 1
            If MessageOPtr > MessageQSize Then MessageOPtr = 1
        Loop

        ' scroll to end
        txtMsg.SelectionStart = txtMsg.TextLength
        txtMsg.ScrollToCaret()

        txtMsg.Refresh()
    End Sub

    ''' <summary>
    ''' Appends one line, first moving an oversized log to a numbered copy. Any failure is retried
    ''' after Dwell(50), for 11 tries at most; after that the line is dropped.
    ''' </summary>
    Public Sub WriteLogMessage(ByVal fPath As String, ByVal iString As String)

        Dim iError As Integer = 0

        Do
            Try
                If System.IO.File.Exists(fPath) Then
                    If FileLen(fPath) > MaxLogFileSize Then
                        System.IO.File.Copy(fPath, GetUniqueFileName(fPath))
                        System.IO.File.Delete(fPath)
                    End If
                End If
                System.IO.File.AppendAllText(fPath, iString & vbCrLf)
            Catch ex As System.Exception
                Dwell(50)
                iError = iError + 1
                Continue Do
            End Try
            Exit Do

        Loop Until iError > 10
    End Sub
End Module
