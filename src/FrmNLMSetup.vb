''' <summary>
''' Lets the user choose how the license manager is located: automatically (empty LicenseManagerIP),
''' by numeric IP, or by hostname. Load reads the shared LicenseManagerIP to pick the radio option
''' and enables only that option's text box, and the option click handlers keep that pairing. OK
''' writes the choice back to LicenseManagerIP, persists it with SaveSetting and sets MsgR to 1,
''' while Cancel sets MsgR to 2 without saving.
''' </summary>
Public Class FrmNLMSetup

    Private Sub FrmNLMSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        If LicenseManagerIP = "" Then
            optNLMAuto.Checked = True
            txtNLMIP.Text = ""
            txtNLMIP.Enabled = False
            txtHostName.Text = ""
            txtHostName.Enabled = False
        Else
            ' A non-empty value that fails IsValidIP is treated as a hostname, so a stored name
            ' opens with the hostname option selected.
            If IsValidIP(LicenseManagerIP) Then
                optNLMSpecify.Checked = True
                txtNLMIP.Enabled = True
                txtNLMIP.Text = LicenseManagerIP
                txtHostName.Text = ""
                txtHostName.Enabled = False
            Else
                ' Option to enter an IP address or a hostname
                optSpecifyHostname.Checked = True
                txtNLMIP.Text = ""
                txtNLMIP.Enabled = False
                txtHostName.Enabled = True
                txtHostName.Text = LicenseManagerIP
            End If
        End If

    End Sub

    Private Sub FrmNLMSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)

    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim strCheckIP As String

        If optNLMAuto.Checked Then
            LicenseManagerIP = ""
        ElseIf optNLMSpecify.Checked Then
            strCheckIP = txtNLMIP.Text
            ' An invalid IP exits before saving, which leaves the form open and LicenseManagerIP
            ' unchanged, while hostname text below is stored without any check.
            If IsValidIP(strCheckIP) = False Then
                MsgBox("Invalid IP address format!", MsgBoxStyle.Exclamation, "SketchNC")
                Exit Sub
            End If
            LicenseManagerIP = txtNLMIP.Text
        ElseIf optSpecifyHostname.Checked Then
            LicenseManagerIP = txtHostName.Text
        End If

        SaveSetting("SketchNC LM", "Settings", "License Manager IP", LicenseManagerIP)

        MsgR = 1
        Me.Close()

    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        MsgR = 2
        Me.Close()

    End Sub

    Private Sub OptNLMAuto_Click(sender As Object, e As EventArgs) Handles optNLMAuto.Click
        txtNLMIP.Enabled = False
        txtHostName.Enabled = False

    End Sub

    Private Sub OptNLMSpecify_Click(sender As Object, e As EventArgs) Handles optNLMSpecify.Click
        txtNLMIP.Enabled = True
        txtHostName.Enabled = False

    End Sub

    Private Sub OptSpecifyHostname_Click(sender As Object, e As EventArgs) Handles optSpecifyHostname.Click
        txtNLMIP.Enabled = False
        txtHostName.Enabled = True

    End Sub

    Private Sub TxtNLMIP_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNLMIP.KeyPress
        ' InStr returns the character's 1-based position, which is nonzero for digits and dots, so
        ' those keys leave early. Enter is marked handled so the text box does not process it, and
        ' any other key passes through.
        If InStr("0123456789.", e.KeyChar) Then Exit Sub
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If

    End Sub
End Class
