' Shows the elapsed time of the 50 script timers and lets the user select one and start, stop,
' pause or resume it, or act on all of them at once. A 100 ms timer calls RefreshTimerList, which
' rebuilds the text through DisplayTimers and restores the scroll position. A mouse click picks
' the selected timer from the clicked line. MouseDown sets TmrRefreshInhibit so a redraw cannot
' move the text under the cursor before the click is read.
Option Compare Text

Public Class frmScriptTimers

    ''' <summary>
    ''' Set on MouseDown and cleared by MouseUp, or by the first refresh it blocks, so one tick is
    ''' skipped at most until the button is released.
    ''' </summary>
    Dim TmrRefreshInhibit As Boolean
    Dim MouseXY As Point
    ''' <summary>
    ''' One-based timer number; it stays 0 until a line is clicked.
    ''' </summary>
    Dim SelectedTimer As Integer
    ''' <summary>
    ''' Running count at the last status update, so the message is rewritten only when that count
    ''' changes.
    ''' </summary>
    Dim RunCount As Integer

    Private Sub FrmScriptTimers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The stay-on-top choice is read from a setting shared with the rest of the program and
        ' written back on each change.
        chkTopMost.Checked = TimerDisplayStayOnTop
        TopMost = chkTopMost.Checked

        With CurCFG.ScriptEditorStyle
            rtTimers.Font = GetFont(.FontName, .FontSize, .FontBold, .FontItalic)
        End With

        RestoreFormPosition(Me)
        DisplaySettings()
        stMsg.Text = ""

        TimerEnable(tmrUpdate, 100)

    End Sub

    Private Sub FrmScriptTimers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        With rtTimers
            .Left = 5
            ' The 25 pixels keep the box inside the form's border.
            .Width = Me.Width - 25
            .Height = ToolStrip2.Top - .Top
        End With
    End Sub

    Private Sub FrmScriptTimers_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub ChkTopMost_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTopMost.CheckedChanged
        TopMost = chkTopMost.Checked
        TimerDisplayStayOnTop = TopMost
    End Sub

    Private Sub TmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        RefreshTimerList()
    End Sub

    Public Sub DisplaySettings()
        DisplayTimers()
    End Sub

    Public Sub DisplayTimers()
        ' Any error jumps to the end, leaving the list as drawn so far.
        On Error GoTo L0

        Dim cnt As Integer, TimerID As String, TimerValue As String, SelLine As Integer, ActiveTimers As Integer, PausedTimers As Integer, ListLines() As String

        SelLine = 0
        cnt = -1
        ActiveTimers = 0
        PausedTimers = 0

        ReDim ListLines(0)

        For tid As Integer = 1 To 50
            With scriptTimer(tid)
                If .IsRunning Then
                    ActiveTimers += 1
                Else
                    ' A stopped timer with elapsed time is counted as paused; one at zero is
                    ' counted as idle.
                    If .ElapsedMilliseconds > 0 Then PausedTimers += 1
                End If
            End With
            TimerID = "Timer " & Format(tid, "00")
            If SelectedTimer = tid Then SelLine = tid
            ' Seconds with three decimals, right-aligned to 9 characters; for example 12345 ms
            ' gives "12.345", padded to "   12.345".
            TimerValue = PadStringBefore(Format(scriptTimer(tid).ElapsedMilliseconds / 1000, "####0.000"), 9, " ")
            cnt += 1
            ReDim Preserve ListLines(cnt)
            ListLines(cnt) = TimerID & " = " & TimerValue
        Next

        ' Adds one empty line after the 50 timer lines.
        ReDim Preserve ListLines(UBound(ListLines) + 1)
        ListLines(UBound(ListLines)) = ""

        rtTimers.Lines = ListLines

        With rtTimers
            ' Clears the previous yellow highlight before a new one is applied.
            .SelectAll()
            .SelectionBackColor = SystemColors.Window
            .Select(0, 0)
        End With

        'Put script running count on status bar
        If Not ActiveTimers = RunCount Then
            If ActiveTimers = 0 Then
                stMsg.Text = "There are no running timers"
            ElseIf ActiveTimers = 1 Then
                stMsg.Text = "There is 1 running timer"
            Else
                stMsg.Text = "There are " & ActiveTimers & " running timers"
            End If
            RunCount = ActiveTimers

            If PausedTimers > 0 Then
                If PausedTimers = 1 Then
                    stMsg.Text &= ", and 1 paused timer"
                Else
                    stMsg.Text &= ", and " & PausedTimers & " paused timers"
                End If
            End If

        End If

        'Hilite current timer
        If SelLine > 0 Then

            SelLine -= 1
            If SelLine > 0 Then
                rtTimers.SelectionStart = rtTimers.GetFirstCharIndexFromLine(SelLine)
                rtTimers.SelectionLength = rtTimers.Lines(SelLine).Length
            Else
                rtTimers.SelectionStart = 0
                rtTimers.SelectionLength = 20
            End If

            rtTimers.SelectionBackColor = Color.Yellow
        End If

L0:

    End Sub

    Public Sub RefreshTimerList()

        If TmrRefreshInhibit Then TmrRefreshInhibit = False : Exit Sub

        'Save scroll pos
        Dim start_char As Integer = rtTimers.GetCharIndexFromPosition(New Point(0, 1))
        Dim sel_start As Integer = rtTimers.SelectionStart
        DisplayTimers()

        ' Moving the caret to the end first and then back to start_char restores the view the user
        ' was scrolled to.
        rtTimers.Select(rtTimers.Text.Length, 0)
        rtTimers.SelectionStart = start_char
    End Sub

    Private Sub RtTimers_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtTimers.MouseClick
        On Error GoTo L0

        Dim cp As Integer, LineNumber As Integer, entry As String

        ' Uses the point saved in MouseDown.
        cp = rtTimers.GetCharIndexFromPosition(MouseXY)
        LineNumber = rtTimers.GetLineFromCharIndex(cp)
        entry = rtTimers.Lines(LineNumber)
        ' The number read from the clicked line becomes the target of the toolbar buttons.
        SelectedTimer = GetDblValue(entry, 6)
        stMsg.Text = "Selected timer number """ & SelectedTimer & """"

L0:
    End Sub

    Private Sub RtTimers_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtTimers.MouseDown
        TmrRefreshInhibit = True
        MouseXY = New Point(e.X, e.Y)
    End Sub

    Private Sub RtTimers_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtTimers.MouseUp
        TmrRefreshInhibit = False
    End Sub

    Private Sub TbStart_Click(sender As Object, e As EventArgs) Handles tbStart.Click
        MyTimerStart(SelectedTimer)
    End Sub

    Private Sub TbStop_Click(sender As Object, e As EventArgs) Handles tbStop.Click
        MyTimerStop(SelectedTimer)
    End Sub

    Private Sub TbPause_Click(sender As Object, e As EventArgs) Handles tbPause.Click
        MyTimerPause(SelectedTimer)
    End Sub

    Private Sub TbResume_Click(sender As Object, e As EventArgs) Handles tbResume.Click
        MyTimerResume(SelectedTimer)
    End Sub

    ''' <summary>
    ''' One handler serves all three "all" buttons and picks the action from the clicked button's
    ''' name.
    ''' </summary>
    Private Sub TbStopAll_Click(sender As Object, e As EventArgs) Handles tbStopAll.Click, tbPauseAll.Click, tbResumeAll.Click
        For i As Integer = 1 To 50
            Select Case sender.Name.ToUpper
                Case "TBSTOPALL"
                    MyTimerStop(i)
                Case "TBPAUSEALL"
                    MyTimerPause(i)
                Case "TBRESUMEALL"
                    MyTimerResume(i)
            End Select
        Next
    End Sub

End Class
