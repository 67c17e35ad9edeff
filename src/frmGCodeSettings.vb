''' <summary>
''' The G-code post settings in PosT are edited here: ShowSettings copies a POST_SETTINGS value into
''' the controls, and ReadSettings copies the controls back into one. OK is the only path that
''' writes PosT; it then refreshes the layer form, and Cancel or the close box leave PosT as it was.
''' Import and export work on a local POST_SETTINGS filled from the controls, so the file is read
''' from or written to what is on screen rather than PosT. On load, PosT is shown, and
''' UpdateSettings shows it again on request.
''' </summary>
Public Class frmGCodeSettings

    Private Sub FrmGCodeSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        UpdateSettings()
    End Sub

    Private Sub FrmGCodeSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Shows PosT again, for example after a project load has replaced it.
    ''' </summary>
    Public Sub UpdateSettings()
        ShowSettings(PosT)
    End Sub

    Private Sub ShowSettings(iPost As POST_SETTINGS)
        With iPost
            ' Decimals is shown as a whole number, and the fast feed rate is formatted with the
            ' shared number format vF.
            txtDecimals.Text = CStr(.Decimals)
            chkThreeAxisOutput.Checked = .ThreeAxisOutput
            chkIncrementalOutput.Checked = .IncrementalOutput
            chkRapidAsG00.Checked = .RapidAsG00
            txtFastFeedRate.Text = RegionalFormat(.FastFeedRate, vF)
            chkAddSpaces.Checked = .AddSpaces

            ' R wins over I, J in the generators, so it is shown first.
            optArcR.Checked = .CenterAsR
            ' The three arc options cover every case: when CenterAsR is set, R is chosen and
            ' CenterAbsolute is ignored.
            optArcIJAbsolute.Checked = .CenterAbsolute And Not .CenterAsR
            optArcIJRelative.Checked = Not .CenterAbsolute And Not .CenterAsR

            ' A NumStyle other than 0 or 1 leaves both numbering options unticked.
            optNumNone.Checked = .NumStyle = 0
            optNumAuto.Checked = .NumStyle = 1
            txtNumFirstBlock.Text = CStr(.NumFirstBlock)
            txtNumBlockInc.Text = CStr(.NumBlockInc)
            txtNumMaxDigits.Text = CStr(.NumMaxDigits)
            chkNumComments.Checked = .NumComments

            txtCutStartCode.Text = .CutStartCode
            txtCutEndCode.Text = .CutEndCode
            txtHeader.Text = .GHeader
            txtFooter.Text = .GFooter
            txtToolChangeCode.Text = .ToolChangeCode
        End With
    End Sub

    Private Sub ReadSettings(ByRef iPost As POST_SETTINGS)
        With iPost
            ' Val reads the leading number and Fix truncates it, so "3.7" gives 3 and text that
            ' does not start with a number gives 0.
            .Decimals = CInt(Fix(Val(txtDecimals.Text)))
            .ThreeAxisOutput = chkThreeAxisOutput.Checked
            .IncrementalOutput = chkIncrementalOutput.Checked
            .RapidAsG00 = chkRapidAsG00.Checked
            .FastFeedRate = Val(txtFastFeedRate.Text)
            .AddSpaces = chkAddSpaces.Checked

            ' CenterAbsolute comes only from its own option, so it is stored as False whenever R
            ' or relative IJ is chosen.
            .CenterAsR = optArcR.Checked
            .CenterAbsolute = optArcIJAbsolute.Checked

            ' Any state other than Auto is stored as 0.
            If optNumAuto.Checked Then .NumStyle = 1 Else .NumStyle = 0
            .NumFirstBlock = CInt(Fix(Val(txtNumFirstBlock.Text)))
            .NumBlockInc = CInt(Fix(Val(txtNumBlockInc.Text)))
            .NumMaxDigits = CInt(Fix(Val(txtNumMaxDigits.Text)))
            .NumComments = chkNumComments.Checked

            .CutStartCode = txtCutStartCode.Text
            .CutEndCode = txtCutEndCode.Text
            .GHeader = txtHeader.Text
            .GFooter = txtFooter.Text
            .ToolChangeCode = txtToolChangeCode.Text
        End With
    End Sub

    ''' <summary>
    ''' The layer settings enable their Z boxes and pick their decimals from PosT, so they are
    ''' shown again.
    ''' </summary>
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ReadSettings(PosT)
        If IsFormLoaded(FrmLayers) Then FrmLayers.DisplayLayerSettings()
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The file's values replace those shown; they reach PosT only through OK.
    ''' </summary>
    Private Sub MnuFileImportSettings_Click(sender As Object, e As EventArgs) Handles mnuFileImportSettings.Click
        Dim tPost As POST_SETTINGS
        Dim dlg As New OpenFileDialog With {
            .Filter = "SketchNC Settings Files (*.ini)|*.ini|All Files (*.*)|*.*",
            .Title = "Import G-Code Settings"
        }
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' tPost is filled from the controls before the import, so it starts from the values on
        ' screen rather than from an empty structure.
        ReadSettings(tPost)
        ImportGCodeSettings(dlg.FileName, tPost)
        ShowSettings(tPost)
    End Sub

    Private Sub MnuFileExportSettings_Click(sender As Object, e As EventArgs) Handles mnuFileExportSettings.Click
        Dim tPost As POST_SETTINGS
        Dim dlg As New SaveFileDialog With {
            .Filter = "SketchNC Settings Files (*.ini)|*.ini|All Files (*.*)|*.*",
            .Title = "Export G-Code Settings"
        }
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The export writes what is on screen, including edits not yet confirmed with OK, not the
        ' values held in PosT.
        ReadSettings(tPost)
        ExportGCodeSettings(dlg.FileName, tPost)
    End Sub

End Class
