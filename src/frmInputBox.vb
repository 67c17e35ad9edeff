''' <summary>
''' The dialog behind MyInputBox. MyInputBox sets PromptMessage, TitleMessage, DefaultValue and
''' Timeout (milliseconds) before ShowDialog, and reads Response afterwards; callers read
''' blnCancel. Cancel, Escape, the close box and the timeout all set blnCancel and leave Response
''' at DefaultValue, so a caller that does not look at blnCancel keeps the value it had.
''' </summary>
Public Class frmInputBox
    Public PromptMessage As String
    Public TitleMessage As String
    Public DefaultValue As String
    Public Timeout As Integer
    Public Response As String
    Public blnCancel As Boolean

    Private Sub FrmInputBox_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        Me.Text = TitleMessage
        lblPrompt.Text = PromptMessage
        txtInput.Text = DefaultValue
        txtInput.SelectAll()
        Me.ActiveControl = txtInput
        Response = DefaultValue
        blnCancel = True
        If Timeout > 0 Then TimerEnable(tmrTimeout, Timeout)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Response = txtInput.Text
        blnCancel = False
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click, tmrTimeout.Tick
        Me.Close()
    End Sub

    Private Sub FrmInputBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        tmrTimeout.Enabled = False
        SaveFormPosition(Me)
    End Sub

End Class
