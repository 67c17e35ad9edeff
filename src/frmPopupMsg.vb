''' <summary>
''' Shows PopupMessage, which commands set before ShowForm(frmPopupMsg). An open popup is only
''' brought to the front by ShowForm, so the text is read again each time it is shown or
''' activated.
''' </summary>
Public Class frmPopupMsg

    Private Sub FrmPopupMsg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyThemeColors()
    End Sub

    Private Sub FrmPopupMsg_Activated(sender As Object, e As EventArgs) Handles Me.Activated, Me.VisibleChanged
        lblMessage.Text = PopupMessage
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

End Class
