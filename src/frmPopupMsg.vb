''' <summary>
''' Shows PopupMessage, which commands set before ShowForm(frmPopupMsg). ShowForm only brings an
''' open popup to the front, and that raises no event here on every platform, so the text is
''' taken from PopupMessage whenever the program goes idle while the popup is open.
''' </summary>
Public Class frmPopupMsg

    Private Sub FrmPopupMsg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyThemeColors()
        ShowMessage(Me, EventArgs.Empty)
        AddHandler Application.Idle, AddressOf ShowMessage
    End Sub

    Private Sub FrmPopupMsg_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler Application.Idle, AddressOf ShowMessage
    End Sub

    Private Sub ShowMessage(sender As Object, e As EventArgs)
        If lblMessage.Text <> PopupMessage Then lblMessage.Text = PopupMessage
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

End Class
