''' <summary>
''' Edit > 3Dconnexion Device Settings. Row n edits SPNConfig(n): 1 pan left/right, 2 pan up/down,
''' 3 spin, 4 tilt, 5 zoom. The axis list index is the Axis value GetSensorValue reads (0-2
''' rotation, 3-5 translation). Apply and OK write SPNConfig; SaveProgramSettings stores it when
''' the program closes. Defaults only fills the rows with GetDefault3DconnexionSettings' values.
''' </summary>
Public Class frm3DConnexionSetup

    Private Sub Frm3DConnexionSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        DisplaySettings(SPNConfig)
    End Sub

    Private Sub Frm3DConnexionSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub DisplaySettings(iConfig() As SpaceNavigatorType)
        Dim cboAxis() As ComboBox = {Nothing, cboAxis1, cboAxis2, cboAxis3, cboAxis4, cboAxis5}
        Dim sldAxis() As TrackBar = {Nothing, sldAxis1, sldAxis2, sldAxis3, sldAxis4, sldAxis5}
        Dim chkReversed() As CheckBox = {Nothing, chkReversed1, chkReversed2, chkReversed3, chkReversed4, chkReversed5}

        For i As Integer = 1 To 5
            cboAxis(i).SelectedIndex = iConfig(i).Axis
            sldAxis(i).Value = iConfig(i).Speed
            chkReversed(i).Checked = iConfig(i).Reversed
        Next
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        Dim cboAxis() As ComboBox = {Nothing, cboAxis1, cboAxis2, cboAxis3, cboAxis4, cboAxis5}
        Dim sldAxis() As TrackBar = {Nothing, sldAxis1, sldAxis2, sldAxis3, sldAxis4, sldAxis5}
        Dim chkReversed() As CheckBox = {Nothing, chkReversed1, chkReversed2, chkReversed3, chkReversed4, chkReversed5}

        For i As Integer = 1 To 5
            SPNConfig(i).Axis = cboAxis(i).SelectedIndex
            SPNConfig(i).Speed = sldAxis(i).Value
            SPNConfig(i).Reversed = chkReversed(i).Checked
        Next
    End Sub

    Private Sub BtnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
        Dim tConfig() As SpaceNavigatorType = CType(SPNConfig.Clone(), SpaceNavigatorType())

        GetDefault3DconnexionSettings()
        DisplaySettings(SPNConfig)
        SPNConfig = tConfig
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        BtnApply_Click(sender, e)
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
