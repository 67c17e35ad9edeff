' Shows the program's shared preference settings (viewport, drawing defaults, colors and geometry
' cleanup options) on a tabbed form and writes each edit straight back into the global PREFS
' structure as the user changes a control. Most handlers refresh the main viewport or the theme
' right away. DisplaySettings copies PREFS into the controls and raises UpdateInhibit while it
' does so, so the change events it triggers do not write back. The File menu exports all of these
' settings to a sectioned key = value text file and imports them again, then redisplays them. Only
' the form position and the selected tab are persisted when the form closes.
Option Compare Text
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports SketchNC.modMain
Imports SketchNC.modEvalExpression
Imports SketchNC.modDisplays
Imports SketchNC.modConfiguration
Imports SketchNC.modColors
Imports SketchNC.modPlot

Public Class FrmPreferences

    ''' <summary>
    ''' Set while code, not the user, is filling controls from PREFS. Change handlers that test it
    ''' exit early, so loading values never re-enters the handlers or triggers redraws.
    ''' </summary>
    Private UpdateInhibit As Boolean

    ''' <summary>
    ''' Restores the saved window placement and theme, fills every control from PREFS, and reselects
    ''' the tab the user last had open. Handlers stay quiet throughout, because the form is not yet
    ''' visible and UpdateInhibit is set.
    ''' </summary>
    Private Sub FrmPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        UpdateInhibit = True

        RestoreFormPosition(Me)

        ApplyThemeColors()

        'Display current configuration settings
        DisplaySettings()

        ' The tab index comes from the per-user settings store and falls back to "0" on first run.
        ' Val turns any non-numeric stored text into 0, so such text selects the first tab.
        SSTab1.SelectedIndex = CInt(Val(GetSetting("SketchNC.v1", "General", "Preferences Tab", "0")))

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Only the window placement and the current tab index are saved here. Preference values
    ''' already live in PREFS from the moment each control changed, so closing keeps them as edited
    ''' and does not roll anything back.
    ''' </summary>
    Private Sub FrmPreferences_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        SaveFormPosition(Me)

        SaveSetting("SketchNC.v1", "General", "Preferences Tab", CStr(SSTab1.SelectedIndex))

    End Sub

    'Exit the form
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies every preference into its control and rebuilds the slider captions. It is called on
    ''' load and after an import. Slider values must lie within each TrackBar's Minimum..Maximum, or
    ''' the Value assignment throws.
    ''' </summary>
    Private Sub DisplaySettings()

        UpdateInhibit = True

        'Display configuration settings
        txtGridX.Text = RegionalFormat(PREFS.GridX, vF)
        txtGridY.Text = RegionalFormat(PREFS.GridY, vF)
        txtOrtho.Text = RegionalFormat(PREFS.OrthoAngle, vF)
        chkMouseWheelReverse.Checked = PREFS.MouseWheelDir
        chkGraphicsSmoothing.Checked = PREFS.EnableViewSmoothing
        sldPointMarkerSize.Value = PREFS.PointMarkerSize
        ' The caption repeats the raw slider value on a second line. The ValueChanged handlers
        ' rebuild the same text, so the two formats must stay identical.
        lblPointMarkerSize.Text = "Size of point marker" & vbCrLf & "= " & CStr(PREFS.PointMarkerSize)
        sldPickDistance.Value = PREFS.PickDistance
        lblPickDistance.Text = "Picking distance" & vbCrLf & "= " & CStr(PREFS.PickDistance)

        sldZoomSpeed.Value = PREFS.MouseWheelScale
        lblZoomSpeed.Text = "Mouse wheel zoom speed" & vbCrLf & "= " & CStr(PREFS.MouseWheelScale)

        txtAutoSaveInterval.Text = CStr(PREFS.AutoSaveInterval)

        ' DefaultColorType is stored as 0, 1 or 2, one per radio button. Any other value leaves
        ' all three unchecked.
        optColorSelect.Checked = PREFS.DefaultColorType = 0
        optColorByLayer.Checked = PREFS.DefaultColorType = 1
        optColorByType.Checked = PREFS.DefaultColorType = 2

        lblObjectColor.BackColor = LongToColor(PREFS.clDefaultColor)

        chkPocketingMethod.Checked = PREFS.PocketingMethod
        chkGroupNewGeometry.Checked = PREFS.CreateAsGroup
        txtSketchMinLength.Text = RegionalFormat(PREFS.SketchMinLength, vF)

        'Arc resolution
        sldArcResolution.Value = CInt(PREFS.ArcResolution)
        ' The arc resolution slider runs inverted: the caption shows (100 - value) / 1000. For
        ' example, a stored 60 displays as (100 - 60) / 1000 = 0.0400, so a higher slider position
        ' shows a smaller number.
        lblArcResolution.Text = "Arc resolution" & vbCrLf & "= " & RegionalFormat((100 - PREFS.ArcResolution) / 1000, "0.0000")

        'Fit tolerance
        sldArcFitTolerance.Value = CInt(PREFS.ArcFitTolerance)
        ' The arc fit tolerance is stored in thousandths. A stored 25 displays as 25 / 1000 =
        ' 0.0250.
        lblArcFitTolerance.Text = "Arc fit tolerance" & vbCrLf & "= " & RegionalFormat(PREFS.ArcFitTolerance / 1000, "0.0000")

        'Dimension precision
        PopulateComboBox(cmboDimensionLinear, New String() {"1.0", "0.1", "0.01", "0.001", "0.0001", "0.00001"})
        ' The format reproduces the combo item text so the current precision can be selected. For
        ' example, 0.01 formats as "0.01" and 1 formats as "1.0", matching the items exactly.
        SelectComboItem(cmboDimensionLinear, Format(PREFS.DimensionPrecisionLinear, "0.0####"))

        PopulateComboBox(cmboDimensionAngle, New String() {"1.0", "0.1", "0.01", "0.001", "0.0001"})
        SelectComboItem(cmboDimensionAngle, Format(PREFS.DimensionPrecisionAngle, "0.0###"))

        'Colors tab
        btnColor00.BackColor = LongToColor(PREFS.clBackColor)
        ' Each color button is tied to one PREFS color field. BtnColor_Click and
        ' BtnRestoreDefaultColors_Click rely on this same button-to-field mapping.
        btnColor01.BackColor = LongToColor(PREFS.clZeroColor)
        btnColor02.BackColor = LongToColor(PREFS.clLineColor)
        btnColor03.BackColor = LongToColor(PREFS.clSelected)
        btnColor04.BackColor = LongToColor(PREFS.clStartPoints)
        btnColor05.BackColor = LongToColor(PREFS.clGrid)
        btnColor06.BackColor = LongToColor(PREFS.clCrossHair)
        btnColor07.BackColor = LongToColor(PREFS.clEndPoints)
        btnColor08.BackColor = LongToColor(PREFS.clObjectSnap)
        btnColor09.BackColor = LongToColor(PREFS.clArcCWColor)
        btnColor10.BackColor = LongToColor(PREFS.clArcCCWColor)
        btnColor11.BackColor = LongToColor(PREFS.clPointColor)
        ' btnColor15 holds the command preview color and sits before 12 to 14, which are theme
        ' colors. The numbering does not follow the tab order.
        btnColor15.BackColor = LongToColor(PREFS.clPreview)
        btnColor12.BackColor = LongToColor(PREFS.clThemeColor1)
        btnColor13.BackColor = LongToColor(PREFS.clThemeColor2)
        btnColor14.BackColor = LongToColor(PREFS.clThemeColor3)
        btnColor16.BackColor = LongToColor(PREFS.clThemeTextColor)

        'Cleanup defaults
        chkHealGaps.Checked = PREFS.bHealGaps
        chkRemoveZeroLength.Checked = PREFS.bRemoveZeroLength
        chkReChain.Checked = PREFS.bReChainGeometry
        chkRemoveDuplicate.Checked = PREFS.bRemoveDuplicate
        chkRemoveColinear.Checked = PREFS.bRemoveColinear

        ' The colinear tolerance uses the same thousandths scale as the arc fit tolerance. A
        ' stored 5 shows as 0.0050.
        sldColinearTolerance.Value = CInt(PREFS.ColinearTolerance)
        lblColinear.Text = "Colinear and cocircular entity joining tolerance" & vbCrLf & _
                           "= " & RegionalFormat(PREFS.ColinearTolerance / 1000, "0.0000")
        txtMaxGapDistance.Text = RegionalFormat(PREFS.MaxGapDistance, vF)

        ' Clears the guard so later user edits are written back to PREFS again.
        UpdateInhibit = False

    End Sub

    'Grid x
    Private Sub TxtGridX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles txtGridX.Validating

        ' Runs when the box loses focus and has no UpdateInhibit or Visible check. Val keeps only
        ' a leading number, so "2.5mm" stores 2.5 and empty text stores 0. The viewport is redrawn
        ' so the grid spacing shows at once.
        PREFS.GridX = Val(txtGridX.Text)

        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    'Grid y
    Private Sub TxtGridY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles txtGridY.Validating

        ' Same as the X spacing: parsed with Val on focus loss, then the viewport is redrawn.
        PREFS.GridY = Val(txtGridY.Text)

        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    Private Sub TxtOrtho_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtOrtho.TextChanged

        ' TextChanged fires on every keystroke, so PREFS.OrthoAngle follows partial input. Typing
        ' "45" stores 4 and then 45.
        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.OrthoAngle = Val(txtOrtho.Text)

    End Sub

    Private Sub ChkGraphicsSmoothing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkGraphicsSmoothing.CheckedChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' Smoothing changes how the viewport is rendered, so the view is redrawn immediately.
        PREFS.EnableViewSmoothing = chkGraphicsSmoothing.Checked

        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    Private Sub ChkMouseWheelReverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkMouseWheelReverse.CheckedChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.MouseWheelDir = chkMouseWheelReverse.Checked

    End Sub

    Private Sub SldPointMarkerSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles sldPointMarkerSize.ValueChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' The marker size is drawn in the viewport, so the caption is refreshed and the view
        ' redrawn. The pick distance and zoom speed below only update their captions.
        PREFS.PointMarkerSize = sldPointMarkerSize.Value

        lblPointMarkerSize.Text = "Size of point marker" & vbCrLf & "= " & CStr(PREFS.PointMarkerSize)

        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    Private Sub SldPickDistance_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles sldPickDistance.ValueChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.PickDistance = sldPickDistance.Value

        lblPickDistance.Text = "Picking distance" & vbCrLf & "= " & CStr(PREFS.PickDistance)

    End Sub

    Private Sub SldZoomSpeed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles sldZoomSpeed.ValueChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.MouseWheelScale = sldZoomSpeed.Value

        lblZoomSpeed.Text = "Mouse wheel zoom speed" & vbCrLf & "= " & CStr(PREFS.MouseWheelScale)

    End Sub

    ''' <summary>
    ''' The three radio handlers differ only in the DefaultColorType code they store, 0, 1 or 2.
    ''' Each repaints the swatch from PREFS.clDefaultColor, which none of them changes.
    ''' </summary>
    Private Sub OptColorSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles optColorSelect.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.DefaultColorType = 0

        lblObjectColor.BackColor = LongToColor(PREFS.clDefaultColor)

    End Sub

    Private Sub OptColorByLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles optColorByLayer.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.DefaultColorType = 1

        lblObjectColor.BackColor = LongToColor(PREFS.clDefaultColor)

    End Sub

    Private Sub OptColorByType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles optColorByType.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.DefaultColorType = 2

        lblObjectColor.BackColor = LongToColor(PREFS.clDefaultColor)

    End Sub

    Private Sub TxtAutoSaveInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles txtAutoSaveInterval.Validating

        ' The same guard as the change handlers, even though Validating runs only when focus
        ' leaves the box.
        If Not Visible Or UpdateInhibit Then Exit Sub

        Dim i As Integer

        ' Val, then clamping to 1..9999, then CInt rounding. For example, "0" or "abc" gives 1,
        ' "25000" gives 9999, and "12.5" rounds to 12 because of banker's rounding.
        i = CInt(Math.Max(1, Math.Min(9999, Val(txtAutoSaveInterval.Text))))
        If i < 1 Then i = 1
        If i > 9999 Then i = 9999

        ' Writes the normalised number back so the box shows what was actually stored.
        txtAutoSaveInterval.Text = CStr(i)

        PREFS.AutoSaveInterval = i

    End Sub

    Private Sub LblObjectColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles lblObjectColor.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        On Error GoTo ErrHand

        ' Seeds the shared picker variable with the current swatch color before the modal picker
        ' opens.
        PickedColor = ColorToLong(lblObjectColor.BackColor)

        FrmColorPicker.ShowDialog()

        ' A PickedColor of -1000 after the dialog closes means no color was chosen, so the swatch
        ' and PREFS stay unchanged. Otherwise the chosen color is read from PickedColorValue.
        If PickedColor = -1000 Then Exit Sub

        lblObjectColor.BackColor = LongToColor(PickedColorValue)

        PREFS.clDefaultColor = PickedColorValue

        Exit Sub

ErrHand:

        ' Any runtime error in this handler is logged rather than raised, so the preferences form
        ' stays open.
        AddToErrorLog("Error in frmPreferences::LblObjectColor_Click!  " & CStr(Err().Number) & ", " & Err().Description)

    End Sub

    Private Sub ChkPocketingMethod_CheckedChanged(sender As Object, e As EventArgs) Handles chkPocketingMethod.CheckedChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.PocketingMethod = chkPocketingMethod.Checked

    End Sub

    Private Sub ChkGroupNewGeometry_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroupNewGeometry.CheckedChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.CreateAsGroup = chkGroupNewGeometry.Checked

    End Sub

    Private Sub TxtSketchMinLength_TextChanged(sender As Object, e As EventArgs) Handles txtSketchMinLength.TextChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' Updated on every keystroke like the ortho angle. Val stores 0 for empty or non-numeric
        ' text.
        PREFS.SketchMinLength = Val(txtSketchMinLength.Text)

    End Sub

    Private Sub SldArcResolution_ValueChanged(sender As Object, e As EventArgs) _
    Handles sldArcResolution.ValueChanged

        Dim i As Double

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.ArcResolution = sldArcResolution.Value

        ' The same inverted scale used in DisplaySettings. A slider at 100 shows 0.0000, and a
        ' slider at 0 shows 0.1000.
        i = (100 - PREFS.ArcResolution) / 1000
        lblArcResolution.Text = "Arc resolution" & vbCrLf & "= " & RegionalFormat(i, "0.0000")

    End Sub

    Private Sub SldArcFitTolerance_ValueChanged(sender As Object, e As EventArgs) _
    Handles sldArcFitTolerance.ValueChanged

        Dim i As Double

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.ArcFitTolerance = sldArcFitTolerance.Value

        ' Stored as the raw slider integer. Only the caption divides by 1000.
        i = PREFS.ArcFitTolerance / 1000
        lblArcFitTolerance.Text = "Arc fit tolerance" & vbCrLf & "= " & RegionalFormat(i, "0.0000")

    End Sub

    Private Sub CmboDimensionLinear_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles cmboDimensionLinear.SelectedIndexChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' The precision is kept as the number parsed from the selected item text. For example,
        ' selecting "0.001" stores 0.001.
        PREFS.DimensionPrecisionLinear = Val(cmboDimensionLinear.GetItemText(cmboDimensionLinear.SelectedItem))

    End Sub

    Private Sub CmboDimensionAngle_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles cmboDimensionAngle.SelectedIndexChanged

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.DimensionPrecisionAngle = Val(cmboDimensionAngle.GetItemText(cmboDimensionAngle.SelectedItem))

    End Sub

    ''' <summary>
    ''' One handler serves all seventeen color buttons. The clicked button is identified by its
    ''' Name, and its BackColor both seeds the picker and shows the result.
    ''' </summary>
    Private Sub BtnColor_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles btnColor00.Click, btnColor01.Click, btnColor02.Click, btnColor03.Click, btnColor04.Click, _
            btnColor05.Click, btnColor06.Click, btnColor07.Click, btnColor08.Click, btnColor09.Click, _
            btnColor10.Click, btnColor11.Click, btnColor12.Click, btnColor13.Click, btnColor14.Click, _
            btnColor15.Click, btnColor16.Click
        Dim clColor As Long

        ' sender is typed Object, so BackColor and Name are resolved late-bound at run time.
        PickedColor = ColorToLong(sender.BackColor)

        FrmColorPicker.ShowDialog()

        If PickedColor = -1000 Then Exit Sub

        'Get new color
        clColor = PickedColorValue

        sender.backcolor = LongToColor(clColor)

        ' Under Option Compare Text these name comparisons ignore case. Viewport colors fall
        ' through to the redraw at the end.
        Select Case sender.Name
            Case "btnColor00"
                PREFS.clBackColor = clColor
            Case "btnColor01"
                PREFS.clZeroColor = clColor
            Case "btnColor02"
                PREFS.clLineColor = clColor
            Case "btnColor03"
                PREFS.clSelected = clColor
            Case "btnColor04"
                PREFS.clStartPoints = clColor
            Case "btnColor05"
                PREFS.clGrid = clColor
            Case "btnColor06"
                PREFS.clCrossHair = clColor
            Case "btnColor07"
                PREFS.clEndPoints = clColor
            Case "btnColor08"
                PREFS.clObjectSnap = clColor
            Case "btnColor09"
                PREFS.clArcCWColor = clColor
            Case "btnColor10"
                PREFS.clArcCCWColor = clColor
            Case "btnColor11"
                PREFS.clPointColor = clColor
            Case "btnColor15"
                PREFS.clPreview = clColor
            ' Theme colors affect the form chrome rather than the drawing. They are reapplied with
            ' ApplyThemeColors and the handler returns without redrawing the viewport.
            Case "btnColor12", "btnColor13", "btnColor14", "btnColor16"
                Select Case sender.Name
                    Case "btnColor12"
                        PREFS.clThemeColor1 = clColor
                    Case "btnColor13"
                        PREFS.clThemeColor2 = clColor
                    Case "btnColor14"
                        PREFS.clThemeColor3 = clColor
                    Case "btnColor16"
                        PREFS.clThemeTextColor = clColor
                End Select

                ApplyThemeColors()

                Exit Sub

        End Select

        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    ''' <summary>
    ''' GetDefaultColorSettings resets the PREFS color fields. The buttons are then repainted from
    ''' PREFS, so this handler never holds its own copy of the defaults. Theme and viewport are both
    ''' refreshed because both sets of colors may have changed.
    ''' </summary>
    Private Sub BtnRestoreDefaultColors_Click(sender As Object, e As EventArgs) _
    Handles btnRestoreDefaultColors.Click

        'Get defaults
        GetDefaultColorSettings()

        'Display colors
        btnColor00.BackColor = LongToColor(PREFS.clBackColor)
        btnColor01.BackColor = LongToColor(PREFS.clZeroColor)
        btnColor02.BackColor = LongToColor(PREFS.clLineColor)
        btnColor03.BackColor = LongToColor(PREFS.clSelected)
        btnColor04.BackColor = LongToColor(PREFS.clStartPoints)
        btnColor05.BackColor = LongToColor(PREFS.clGrid)
        btnColor06.BackColor = LongToColor(PREFS.clCrossHair)
        btnColor07.BackColor = LongToColor(PREFS.clEndPoints)
        btnColor08.BackColor = LongToColor(PREFS.clObjectSnap)
        btnColor09.BackColor = LongToColor(PREFS.clArcCWColor)
        btnColor10.BackColor = LongToColor(PREFS.clArcCCWColor)
        btnColor11.BackColor = LongToColor(PREFS.clPointColor)
        btnColor15.BackColor = LongToColor(PREFS.clPreview)
        btnColor12.BackColor = LongToColor(PREFS.clThemeColor1)
        btnColor13.BackColor = LongToColor(PREFS.clThemeColor2)
        btnColor14.BackColor = LongToColor(PREFS.clThemeColor3)
        btnColor16.BackColor = LongToColor(PREFS.clThemeTextColor)

        'Apply theme colors
        ApplyThemeColors()

        ' Redrawn last so the viewport picks up the restored drawing colors.
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    Private Sub SldColinearTolerance_ValueChanged(ByVal sender As System.Object, ByVal e As EventArgs) _
    Handles sldColinearTolerance.ValueChanged

        Dim i As Double

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' Stored in thousandths like the arc fit tolerance. Only the caption shows the scaled
        ' value.
        PREFS.ColinearTolerance = sldColinearTolerance.Value

        i = PREFS.ColinearTolerance / 1000

        lblColinear.Text = "Colinear and cocircular entity joining tolerance" & vbCrLf & _
                           "= " & RegionalFormat(i, "0.0000")

    End Sub

    ''' <summary>
    ''' The cleanup checkboxes use Click, which fires only for user clicks. By the time Click is
    ''' raised, Checked already holds the new state, so these handlers never see DisplaySettings'
    ''' programmatic changes.
    ''' </summary>
    Private Sub ChkHealGaps_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkHealGaps.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.bHealGaps = chkHealGaps.Checked

    End Sub

    Private Sub ChkRemoveZeroLength_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkRemoveZeroLength.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.bRemoveZeroLength = chkRemoveZeroLength.Checked

    End Sub

    Private Sub ChkRemoveDuplicate_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkRemoveDuplicate.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.bRemoveDuplicate = chkRemoveDuplicate.Checked

    End Sub

    Private Sub ChkRemoveColinear_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkRemoveColinear.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.bRemoveColinear = chkRemoveColinear.Checked

    End Sub

    Private Sub ChkReChain_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkReChain.Click

        If Not Visible Or UpdateInhibit Then Exit Sub

        PREFS.bReChainGeometry = chkReChain.Checked

    End Sub

    Private Sub TxtMaxGapDistance_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles txtMaxGapDistance.Validating

        If Not Visible Or UpdateInhibit Then Exit Sub

        ' Parsed with Val on focus loss. Non-numeric text stores 0.
        PREFS.MaxGapDistance = Val(txtMaxGapDistance.Text)

    End Sub

    ''' <summary>
    ''' Reads a settings file line by line. A [SECTION] header selects which key table applies to
    ''' the lines after it, and each KEY = VALUE line overwrites one PREFS field. Unknown sections,
    ''' unknown keys and lines without '=' are ignored. A cancelled dialog still refreshes the
    ''' controls, theme and viewport.
    ''' </summary>
    Private Sub MnuFileImportSettings_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles mnuFileImportSettings.Click

        Dim sStringIn As String
        Dim iEqual As Integer
        Dim sStringLeft As String
        Dim sStringRight As String = ""
        Dim sStringUpper As String
        Dim sEventName As String = ""
        Dim sVariable As String
        Dim iVariable As Integer = 0
        Dim sFilter As String
        Dim sFilename As String
        Dim dlg As OpenFileDialog

        On Error GoTo ErrHand

        dlg = New OpenFileDialog
        sFilter = "SketchNC Settings Files (*.ini;*.snc)|*.ini;*.snc|"
        sFilter = sFilter & "All Files (*.*)|*.*"
        dlg.Filter = sFilter
        dlg.Title = "Open Preferences Settings"
        If dlg.ShowDialog() = DialogResult.OK Then

            sFilename = dlg.FileName

            ' The whole file is read into memory at once. An unreadable file jumps straight to
            ' ErrHand before any setting is changed.
            For Each sStringIn In File.ReadAllLines(sFilename)
                ' Each line is trimmed and upper-cased, so keys and section names match regardless
                ' of how they were written.
                sStringUpper = sStringIn.Trim.ToUpper
                If sStringUpper <> "" Then
                    'Check for an event
                    If sStringUpper.Substring(0, 1) = "[" Then
                        ' Strips the leading '[' and, if present, the trailing ']'. For example,
                        ' "[PREFERENCES COLORS]" becomes "PREFERENCES COLORS". Lines before the
                        ' first header leave sEventName empty, so they match no section.
                        sEventName = Mid(sStringUpper, 2)
                        If Strings.Right(sEventName, 1) = "]" Then
                            sEventName = sEventName.Substring(0, Len(sEventName) - 1)
                        End If
                    End If

                    ' The section name persists until the next header line. The header line itself
                    ' normally has no '=', so it sets no value.
                    Select Case sEventName

                        ' The viewport and drawing sections share one key table, so any of these
                        ' keys is accepted under either header.
                        Case "PREFERENCES DRAWING", "PREFERENCES VIEWPORT"
                            ' Splits at the first '='. For "GRID X = 2.5", iEqual is 8, the left
                            ' part trims to "GRID X" and the right part trims to "2.5".
                            iEqual = InStr(1, sStringUpper, "=")
                            If iEqual > 0 Then
                                'Split the string
                                sStringLeft = Trim(sStringUpper.Substring(0, iEqual - 1))
                                If iEqual < Len(sStringUpper) Then
                                    sStringRight = Trim(Mid(sStringUpper, (iEqual + 1)))
                                Else
                                    ' A line ending in '=' has no value. The key is blanked so no
                                    ' case matches and the setting is left unchanged.
                                    sStringLeft = ""
                                End If
                                sVariable = sStringLeft
                                Select Case sVariable
                                    Case "AUTO-SAVE INTERVAL"
                                        ' The same 1..9999 clamp as the auto-save text box,
                                        ' applied after Val.
                                        iVariable = CInt(Val(sStringRight))
                                        If iVariable < 1 Then iVariable = 1
                                        If iVariable > 9999 Then iVariable = 9999
                                        PREFS.AutoSaveInterval = iVariable
                                    Case "GRID X"
                                        PREFS.GridX = Val(sStringRight)
                                    Case "GRID Y"
                                        PREFS.GridY = Val(sStringRight)
                                    Case "ORTHO ANGLE"
                                        PREFS.OrthoAngle = Val(sStringRight)
                                    Case "SKETCH MINIMUM LENGTH"
                                        PREFS.SketchMinLength = Val(sStringRight)
                                    Case "GRAPHICS SMOOTHING"
                                        ' The exporter writes booleans as -1 or 0, and CBool turns
                                        ' any non-zero number into True. Text that cannot convert
                                        ' raises an error and sends the import to ErrHand, so
                                        ' settings from later lines are not applied.
                                        PREFS.EnableViewSmoothing = CBool(sStringRight)
                                    Case "OLD POCKETING METHOD"
                                        PREFS.PocketingMethod = CBool(sStringRight)
                                    Case "CREATE GEOMETRY AS GROUP"
                                        PREFS.CreateAsGroup = CBool(sStringRight)
                                    Case "ARC RESOLUTION"
                                        PREFS.ArcResolution = Val(sStringRight)
                                    Case "ARC FIT TOLERANCE"
                                        PREFS.ArcFitTolerance = Val(sStringRight)
                                    Case "POINT MARKER SIZE"
                                        PREFS.PointMarkerSize = CInt(Val(sStringRight))
                                    Case "PICKING DISTANCE"
                                        PREFS.PickDistance = CInt(Val(sStringRight))
                                    Case "DEFAULT COLOR STYLE"
                                        PREFS.DefaultColorType = CInt(Val(sStringRight))
                                    Case "DEFAULT COLOR"
                                        ' The exporter writes this color as "&H" followed by hex
                                        ' digits. Val understands the &H prefix, so "&H000000FF"
                                        ' reads back as 255.
                                        PREFS.clDefaultColor = CLng(Val(sStringRight))
                                    Case "MOUSE WHEEL REVERSE"
                                        PREFS.MouseWheelDir = CBool(sStringRight)
                                    Case "LINEAR DIMENSION PRECISION"
                                        PREFS.DimensionPrecisionLinear = Val(sStringRight)
                                    Case "ANGLE DIMENSION PRECISION"
                                        PREFS.DimensionPrecisionAngle = Val(sStringRight)
                                End Select
                            End If

                        Case "PREFERENCES COLORS"
                            iEqual = InStr(1, sStringUpper, "=")
                            If iEqual > 0 Then
                                'Split the string
                                sStringLeft = Trim(sStringUpper.Substring(0, iEqual - 1))
                                If iEqual < Len(sStringUpper) Then
                                    sStringRight = Trim(Mid(sStringUpper, (iEqual + 1)))
                                Else
                                    sStringLeft = ""
                                End If
                                sVariable = sStringLeft
                                Select Case sVariable
                                    Case "BACKGROUND COLOR"
                                        ' Color values, including whatever prefix the exporter
                                        ' wrote, are passed to Base16To10 as text after the '='
                                        ' and then converted to Long.
                                        PREFS.clBackColor = CLng(Base16To10(sStringRight))
                                    Case "ZERO LINES COLOR"
                                        PREFS.clZeroColor = CLng(Base16To10(sStringRight))
                                    Case "LINE COLOR"
                                        PREFS.clLineColor = CLng(Base16To10(sStringRight))
                                    Case "ARC CW COLOR"
                                        PREFS.clArcCWColor = CLng(Base16To10(sStringRight))
                                    Case "ARC CCW COLOR"
                                        PREFS.clArcCCWColor = CLng(Base16To10(sStringRight))
                                    Case "POINT COLOR"
                                        PREFS.clPointColor = CLng(Base16To10(sStringRight))
                                    Case "SELECTION COLOR"
                                        PREFS.clSelected = CLng(Base16To10(sStringRight))
                                    Case "START POINTS COLOR"
                                        PREFS.clStartPoints = CLng(Base16To10(sStringRight))
                                    Case "GRID COLOR"
                                        PREFS.clGrid = CLng(Base16To10(sStringRight))
                                    Case "CROSSHAIR COLOR"
                                        PREFS.clCrossHair = CLng(Base16To10(sStringRight))
                                    Case "END POINTS COLOR"
                                        PREFS.clEndPoints = CLng(Base16To10(sStringRight))
                                    Case "OBJECT SNAPS COLOR"
                                        PREFS.clObjectSnap = CLng(Base16To10(sStringRight))
                                    Case "COMMAND PREVIEW COLOR"
                                        PREFS.clPreview = CLng(Base16To10(sStringRight))
                                    Case "THEME COLOR 1"
                                        PREFS.clThemeColor1 = CLng(Base16To10(sStringRight))
                                    Case "THEME COLOR 2"
                                        PREFS.clThemeColor2 = CLng(Base16To10(sStringRight))
                                    Case "THEME COLOR 3"
                                        PREFS.clThemeColor3 = CLng(Base16To10(sStringRight))
                                    Case "THEME TEXT COLOR"
                                        PREFS.clThemeTextColor = CLng(Base16To10(sStringRight))
                                End Select
                            End If

                        ' Cleanup keys have their own table. A cleanup key placed under another
                        ' section header is ignored.
                        Case "PREFERENCES CLEANUP"
                            iEqual = InStr(1, sStringUpper, "=")
                            If iEqual > 0 Then
                                'Split the string
                                sStringLeft = Trim(sStringUpper.Substring(0, iEqual - 1))
                                If iEqual < Len(sStringUpper) Then
                                    sStringRight = Trim(Mid(sStringUpper, (iEqual + 1)))
                                Else
                                    sStringLeft = ""
                                End If
                                sVariable = sStringLeft
                                Select Case sVariable
                                    Case "HEAL GAPS"
                                        PREFS.bHealGaps = CBool(sStringRight)
                                    Case "REMOVE ZERO LENGTH OBJECTS"
                                        PREFS.bRemoveZeroLength = CBool(sStringRight)
                                    Case "REMOVE DUPLICATE OBJECTS"
                                        PREFS.bRemoveDuplicate = CBool(sStringRight)
                                    Case "REMOVE COLINEAR OBJECTS"
                                        PREFS.bRemoveColinear = CBool(sStringRight)
                                    Case "RECHAIN GEOMETRY"
                                        PREFS.bReChainGeometry = CBool(sStringRight)
                                    Case "MAX GAP DISTANCE"
                                        PREFS.MaxGapDistance = Val(sStringRight)
                                    Case "COLINEAR TOLERANCE"
                                        PREFS.ColinearTolerance = Val(sStringRight)
                                End Select
                            End If

                    End Select

                End If
            Next

        End If

        ' Only the settings file changes PREFS during the loop. The controls, theme and viewport
        ' are refreshed once at the end.
        DisplaySettings()
        ApplyThemeColors()

        DrawViewport(VP, frmMain.Pic1, Nothing)

        Exit Sub

ErrHand:

        ' An error raised inside DisplaySettings, such as a slider value outside its range, also
        ' lands here and leaves the guard set. Clearing it lets later user edits be saved again.
        UpdateInhibit = False

        AddToErrorLog("Error in frmGCodeSettings::mnuFileImport_Click!  " & CStr(Err().Number) & ", " & Err().Description)

    End Sub

    ''' <summary>
    ''' Writes every exported preference to a new file under four section headers, using the key
    ''' names the importer recognises. This lets an exported file be imported back unchanged.
    ''' </summary>
    Private Sub mnuFileExportSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuFileExportSettings.Click

        Dim iFileNumber As Integer
        Dim sFilter As String
        Dim sFilename As String
        Dim dlg As SaveFileDialog

        On Error GoTo ErrHand

        dlg = New SaveFileDialog
        sFilter = "SketchNC Settings Files (*.ini)|*.ini|"
        sFilter = sFilter & "All Files (*.*)|*.*"
        dlg.Filter = sFilter
        dlg.Title = "Save Preferences Settings"
        dlg.FileName = ""
        If dlg.ShowDialog() = DialogResult.OK Then

            ' FreeFile returns an unused file number for the VB runtime file functions below.
            iFileNumber = FreeFile()

            sFilename = dlg.FileName

            ' OpenMode.Output creates the file or truncates an existing one.
            FileOpen(iFileNumber, sFilename, OpenMode.Output)

            With PREFS

                PrintLine(iFileNumber, "[PREFERENCES VIEWPORT]")
                PrintLine(iFileNumber, "Grid X = " & RegionalFormat(.GridX, "####0.0####"))
                PrintLine(iFileNumber, "Grid Y = " & RegionalFormat(.GridY, "####0.0####"))
                PrintLine(iFileNumber, "Ortho angle = " & RegionalFormat(.OrthoAngle, "####0.0####"))
                ' CLng(True) is -1 and CLng(False) is 0, which the importer's CBool maps back to
                ' the same Boolean.
                PrintLine(iFileNumber, "Graphics smoothing = " & CStr(CLng(.EnableViewSmoothing)))
                PrintLine(iFileNumber, "Mouse wheel reverse = " & CStr(CLng(.MouseWheelDir)))
                PrintLine(iFileNumber, "Point marker size = " & CStr(.PointMarkerSize))
                PrintLine(iFileNumber, "Picking distance = " & CStr(.PickDistance))

                PrintLine(iFileNumber, "")
                PrintLine(iFileNumber, "[PREFERENCES DRAWING]")
                PrintLine(iFileNumber, "Auto-save interval = " & CStr(.AutoSaveInterval))
                PrintLine(iFileNumber, "Default color style = " & CStr(.DefaultColorType))
                ' Written as "&H" with eight hex digits. The importer reads this line with Val,
                ' which accepts the &H prefix.
                PrintLine(iFileNumber, "Default color = &H" & Base10To16(.clDefaultColor, 8))

                ' Fix drops any fraction, so these slider-scale values are written as whole
                ' numbers.
                PrintLine(iFileNumber, "Arc resolution = " & CStr(Fix(.ArcResolution)))
                PrintLine(iFileNumber, "Arc fit tolerance = " & CStr(Fix(.ArcFitTolerance)))
                PrintLine(iFileNumber, "Create geometry as group = " & CStr(CLng(.CreateAsGroup)))
                PrintLine(iFileNumber, "Old pocketing method = " & CStr(CLng(.PocketingMethod)))
                PrintLine(iFileNumber, "Sketch minimum length = " & RegionalFormat(.SketchMinLength, "####0.0####"))
                PrintLine(iFileNumber, "Linear dimension precision = " & RegionalFormat(.DimensionPrecisionLinear, "####0.0####"))
                PrintLine(iFileNumber, "Angle dimension precision = " & RegionalFormat(.DimensionPrecisionAngle, "####0.0####"))

                PrintLine(iFileNumber, "")
                PrintLine(iFileNumber, "[PREFERENCES COLORS]")
                PrintLine(iFileNumber, "Background color = &H" & Base10To16(.clBackColor, 8))
                PrintLine(iFileNumber, "Zero lines color = &H" & Base10To16(.clZeroColor, 8))
                PrintLine(iFileNumber, "Line color = &H" & Base10To16(.clLineColor, 8))
                PrintLine(iFileNumber, "Arc CW color = &H" & Base10To16(.clArcCWColor, 8))
                PrintLine(iFileNumber, "Arc CCW color = &H" & Base10To16(.clArcCCWColor, 8))
                PrintLine(iFileNumber, "Point color = &H" & Base10To16(.clPointColor, 8))
                PrintLine(iFileNumber, "Selection color = &H" & Base10To16(.clSelected, 8))
                PrintLine(iFileNumber, "Start points color = &H" & Base10To16(.clStartPoints, 8))
                PrintLine(iFileNumber, "Grid color = &H" & Base10To16(.clGrid, 8))
                PrintLine(iFileNumber, "Crosshair color = &H" & Base10To16(.clCrossHair, 8))
                PrintLine(iFileNumber, "End points color = &H" & Base10To16(.clEndPoints, 8))
                PrintLine(iFileNumber, "Object snaps color = &H" & Base10To16(.clObjectSnap, 8))
                PrintLine(iFileNumber, "Command preview color = &H" & Base10To16(.clPreview, 8))
                PrintLine(iFileNumber, "Theme color 1 = &H" & Base10To16(.clThemeColor1, 8))
                PrintLine(iFileNumber, "Theme color 2 = &H" & Base10To16(.clThemeColor2, 8))
                PrintLine(iFileNumber, "Theme color 3 = &H" & Base10To16(.clThemeColor3, 8))
                PrintLine(iFileNumber, "Theme text color = &H" & Base10To16(.clThemeTextColor, 8))

                PrintLine(iFileNumber, "")
                PrintLine(iFileNumber, "[PREFERENCES CLEANUP]")
                PrintLine(iFileNumber, "Heal gaps = " & CStr(CLng(PREFS.bHealGaps)))
                PrintLine(iFileNumber, "Remove zero length objects = " & CStr(CLng(.bRemoveZeroLength)))
                PrintLine(iFileNumber, "Remove duplicate objects = " & CStr(CLng(.bRemoveDuplicate)))
                PrintLine(iFileNumber, "Remove colinear objects = " & CStr(CLng(.bRemoveColinear)))
                PrintLine(iFileNumber, "Rechain geometry = " & CStr(CLng(.bReChainGeometry)))
                PrintLine(iFileNumber, "Max gap distance = " & RegionalFormat(.MaxGapDistance, "####0.0####"))
                ' The tolerance is written in stored thousandths, not as the scaled value the
                ' caption shows.
                PrintLine(iFileNumber, "Colinear tolerance = " & CStr(Fix(.ColinearTolerance)))

                PrintLine(iFileNumber, "")

            End With

        End If

        ' Closing here and again under ErrHand releases the file number whether writing succeeded
        ' or failed partway.
        FileClose(iFileNumber)

        Exit Sub

ErrHand:

        ' A failed write still leaves a partly written file on disk. Only the error log records
        ' the failure.
        FileClose(iFileNumber)

        AddToErrorLog("Error in frmGCodeSettings::mnuFileExport_Click!  " & CStr(Err().Number) & ", " & Err().Description)

    End Sub

    ''' <summary>
    ''' Same effect as the OK button: the form closes, and the FormClosing handler saves its
    ''' position and tab.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click

        Me.Close()

    End Sub

End Class
