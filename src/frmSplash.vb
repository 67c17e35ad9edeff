''' <summary>
''' Help > About: the program logo, name and version (AppVer, set with the main window caption).
''' </summary>
Public Class frmSplash

    Private Sub FrmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyThemeColors()
        picLogo.Image = ICOLogo
        lblProgram.Text = AppVer
    End Sub

End Class
