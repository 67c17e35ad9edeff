''' <summary>
''' The dialog behind MyMsgBox. MyMsgBox sets PromptMessage, TitleMessage, Buttons (a
''' MsgBoxStyle: button set, icon and default button) and Timeout (milliseconds) before
''' ShowDialog, and reads Response afterwards. The buttons fill from the right, so btn3 always
''' holds the last one (Cancel, No, Ignore or a lone OK); Escape, the close box and the timeout
''' all answer with it.
''' </summary>
Public Class frmMsgBox
    Public PromptMessage As String
    Public TitleMessage As String
    Public Buttons As MsgBoxStyle
    Public Timeout As Integer
    Public Response As MsgBoxResult

    Private Sub FrmMsgBox_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Dim btns() As Button = {btn1, btn2, btn3}
        Dim names() As String
        Dim results() As MsgBoxResult
        Dim iFirst As Integer

        If Not Me.Visible Then Exit Sub
        Me.Text = TitleMessage
        lblPrompt.Text = PromptMessage

        Select Case Buttons And 7
            Case MsgBoxStyle.OkCancel
                names = {"OK", "Cancel"} : results = {MsgBoxResult.Ok, MsgBoxResult.Cancel}
            Case MsgBoxStyle.AbortRetryIgnore
                names = {"Abort", "Retry", "Ignore"} : results = {MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore}
            Case MsgBoxStyle.YesNoCancel
                names = {"Yes", "No", "Cancel"} : results = {MsgBoxResult.Yes, MsgBoxResult.No, MsgBoxResult.Cancel}
            Case MsgBoxStyle.YesNo
                names = {"Yes", "No"} : results = {MsgBoxResult.Yes, MsgBoxResult.No}
            Case MsgBoxStyle.RetryCancel
                names = {"Retry", "Cancel"} : results = {MsgBoxResult.Retry, MsgBoxResult.Cancel}
            Case Else
                names = {"OK"} : results = {MsgBoxResult.Ok}
        End Select
        iFirst = 3 - names.Length
        For i As Integer = 0 To 2
            btns(i).Visible = (i >= iFirst)
            If i >= iFirst Then
                btns(i).Text = names(i - iFirst)
                btns(i).Tag = results(i - iFirst)
            End If
        Next
        Response = results(UBound(results))

        Select Case Buttons And &H70
            Case MsgBoxStyle.Critical
                picIcon.Image = ICOStop
            Case MsgBoxStyle.Question
                picIcon.Image = ICOQuestion
            Case MsgBoxStyle.Exclamation
                picIcon.Image = ICOExclamation
            Case MsgBoxStyle.Information
                picIcon.Image = ICOInfo
            Case Else
                picIcon.Image = Nothing
        End Select

        ' DefaultButton2 and DefaultButton3 pick the second and third of the buttons shown.
        Me.AcceptButton = btns(Math.Min(iFirst + (Buttons And &H300) \ &H100, 2))
        Me.ActiveControl = CType(Me.AcceptButton, Button)

        If Timeout > 0 Then TimerEnable(tmrTimeout, Timeout)
    End Sub

    Private Sub Btn_Click(sender As Object, e As EventArgs) Handles btn1.Click, btn2.Click, btn3.Click
        tmrTimeout.Enabled = False
        Response = CType(sender, Button).Tag
        Me.Close()
    End Sub

    Private Sub TmrTimeout_Tick(sender As Object, e As EventArgs) Handles tmrTimeout.Tick
        Btn_Click(btn3, EventArgs.Empty)
    End Sub

    Private Sub FrmMsgBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        tmrTimeout.Enabled = False
        SaveFormPosition(Me)
    End Sub

End Class
