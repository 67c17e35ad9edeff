''' <summary>
''' The notice modMain.Main shows at start when BetaVersion is set, until the user ticks "Do not
''' show this message again" (setting Startup\BETA Message, which Main reads).
''' </summary>
Public Class frmBetaMessage

    Private Sub FrmBetaMessage_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting(RegT, "Startup", "BETA Message", CStr(CInt(chkDontShow.Checked)))
    End Sub

End Class
