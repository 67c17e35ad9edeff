' Lets the user build an RGB colour with three track bars, matching decimal and hex text boxes, a
' system-colour list, saved-colour swatches and palette files, and hands the result back through
' PickedColor. Each edit handler copies its value into the sibling controls and then calls
' UpdateLabelColor, which rebuilds CurrentColor from the decimal boxes and repaints the preview.
' UpdateInhibit stops those programmatic copies from re-entering the other handlers. Shown without
' ShowDialog, the form is hidden rather than closed, so VisibleChanged reloads the bars from
' PickedColor each time it appears. Saved colours are read with GetSetting and redrawn as
' clickable labels by ShowSavedColors.
Option Compare Text

Public Class FrmColorPicker
  ''' <summary>
  ''' The colour shown in the preview and converted by OK; only UpdateLabelColor, the system-colour
  ''' handler and the combo path assign it.
  ''' </summary>
  Dim CurrentColor As System.Drawing.Color
  ''' <summary>
  ''' Set only by OK; FormClosing reads it to tell a pick from a cancel.
  ''' </summary>
  Dim blnPickOk As Boolean
  ''' <summary>
  ''' While True, the value-changed handlers return at once, so filling one control from another
  ''' does not bounce back.
  ''' </summary>
  Dim UpdateInhibit As Boolean

  Private Sub FrmMyColorPicker_Load(sender As Object, e As EventArgs) _
      Handles MyBase.Load
    RestoreFormPosition(Me)

    ' Create setting at startup
    RedValue = RedValue
    GreenValue = GreenValue
    BlueValue = BlueValue
    ' UpdateInhibit is still False here, so any value change lets TrackBar_ValueChanged fill the
    ' text boxes and preview.
    trkR.Value = RedValue
    trkG.Value = GreenValue
    trkB.Value = BlueValue
    ' Raised before the combo is filled, so selecting index 0 below does not replace the restored
    ' colour with the first system colour.
    UpdateInhibit = True
    GetSystemColors()

    ' The list starts at index 1, which lets UpdateLabelColor treat an IsSystemColor result of 0
    ' as no match.
    For i As Integer = 1 To UBound(MySystemColors)
      cmboSysColors.Items.Add(MySystemColors(i).Name)
    Next
    If (cmboSysColors.Items.Count > 0) Then cmboSysColors.SelectedIndex = 0

    UpdateLabelColor()
    ShowSavedColors()

    UpdateInhibit = False
  End Sub

  Private Sub FrmMyColorPicker_Shown(sender As Object, e As EventArgs) _
      Handles MyBase.VisibleChanged
    ' The form is hidden rather than disposed, so each showing (Shown is raised only the first
    ' time) starts as not picked, from the colour the caller passed in PickedColor.
    If Not Visible Then Exit Sub
    blnPickOk = False
    ' Each assignment raises ValueChanged, which refreshes the text boxes and preview.
    trkR.Value = Red(PickedColor)
    trkG.Value = Green(PickedColor)
    trkB.Value = Blue(PickedColor)
  End Sub

  Private Sub FrmMyColorPicker_FormClosing(sender As Object, e As FormClosingEventArgs) _
      Handles MyBase.FormClosing
    SaveFormPosition(Me)
    RedValue = trkR.Value
    GreenValue = trkG.Value
    BlueValue = trkB.Value
    ' -1000 tells the caller that no colour was picked.
    If blnPickOk = False Then PickedColor = -1000
    ' Shown without ShowDialog, the form is hidden instead of closed (unless the application is
    ' closing), so the same instance can be shown again. ShowDialog only hides it on close, and a
    ' dialog that hides itself leaves the other windows disabled under Mono.
    If Not AppClosing And Not Modal Then
      Me.Hide()
      e.Cancel = True
    End If
  End Sub

  Private Sub FrmMyColorPicker_Resize(sender As Object, e As EventArgs) _
      Handles Me.Resize
    With gbSavedColors
      .Left = 10
      ' The saved-colours box fills the width and the space below its top, less fixed margins.
      .Width = (Me.Width - 35)
      .Height = (Me.Height - .Top - 50)
    End With
  End Sub

  Private Sub FrmMyColorPicker_ResizeEnd(sender As Object, e As EventArgs) _
      Handles Me.ResizeEnd
    ' Swatches are re-laid out only when resizing ends, because where they wrap depends on the box
    ' width.
    ShowSavedColors()
  End Sub

  Private Sub BtnOk_Click(sender As Object, e As EventArgs) _
      Handles btnOk.Click
    PickedColor = ColorToLong(CurrentColor)
    ' A negative value is used as a one-based index into DXFColors, so -1 gives DXFColors(0) and
    ' -5 gives DXFColors(4).
    If PickedColor < 0 Then
      PickedColorValue = DXFColors(Math.Abs(PickedColor) - 1)
    Else
      PickedColorValue = PickedColor
    End If
    blnPickOk = True
    ' FormClosing then sees blnPickOk True and leaves PickedColor as set.
    Me.Close()
  End Sub

  Private Sub BtnCancel_Click(sender As Object, e As EventArgs) _
      Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub BtnCustomColor_Click(sender As Object, e As EventArgs) _
      Handles btnCustomColor.Click
    Dim bCancel As Boolean
    Dim tColor As Long = SelectColor("Color Picker", ColorToLong(CurrentColor), bCancel)
    ' When SelectColor reports a cancel through bCancel, the current colour stays.
    If bCancel Then Exit Sub
    trkR.Value = Red(tColor)
    trkG.Value = Green(tColor)
    trkB.Value = Blue(tColor)
  End Sub

  Private Sub TrackBar_ValueChanged(sender As Object, e As EventArgs) _
      Handles trkR.ValueChanged, trkG.ValueChanged, trkB.ValueChanged
    If UpdateInhibit Then Exit Sub
    UpdateInhibit = True
    txtR.Text = trkR.Value
    txtRHex.Text = AsHex(trkR.Value)
    txtG.Text = trkG.Value
    txtGHex.Text = AsHex(trkG.Value)
    txtB.Text = trkB.Value
    txtBHex.Text = AsHex(trkB.Value)
    UpdateInhibit = False
    ' Called after the flag is cleared; it reads the decimal text boxes set just above.
    UpdateLabelColor()
  End Sub

  Private Sub TextRGB_TextChanged(sender As Object, e As EventArgs) _
      Handles txtR.TextChanged, txtG.TextChanged, txtB.TextChanged
    If UpdateInhibit Then Exit Sub
    UpdateInhibit = True
    ' Val reads the leading number, then it is clamped to 0..255, so "300" gives 255 and "abc"
    ' gives 0; the typed box itself is not rewritten.
    trkR.Value = CInt(Math.Max(0, Math.Min(255, Val(txtR.Text))))
    txtRHex.Text = AsHex(trkR.Value)
    trkG.Value = CInt(Math.Max(0, Math.Min(255, Val(txtG.Text))))
    txtGHex.Text = AsHex(trkG.Value)
    trkB.Value = CInt(Math.Max(0, Math.Min(255, Val(txtB.Text))))
    txtBHex.Text = AsHex(trkB.Value)
    UpdateInhibit = False
    UpdateLabelColor()
  End Sub

  Private Sub TxtRGBHex_TextChanged(sender As Object, e As EventArgs) _
      Handles txtRHex.TextChanged, txtGHex.TextChanged, txtBHex.TextChanged
    If UpdateInhibit Then Exit Sub
    UpdateInhibit = True
    ' The "&H" prefix makes Val read hex, so "FF" gives 255, "1FF" gives 511 and is clamped to
    ' 255, and an empty box gives 0.
    trkR.Value = CInt(Math.Max(0, Math.Min(255, Val("&H" + txtRHex.Text))))
    txtR.Text = trkR.Value
    trkG.Value = CInt(Math.Max(0, Math.Min(255, Val("&H" + txtGHex.Text))))
    txtG.Text = trkG.Value
    trkB.Value = CInt(Math.Max(0, Math.Min(255, Val("&H" + txtBHex.Text))))
    txtB.Text = trkB.Value
    UpdateLabelColor()
    UpdateInhibit = False
  End Sub

  Private Sub UpdateLabelColor()
    ' The colour comes from the decimal boxes, not the bars, so those boxes must be current before
    ' this is called.
    Dim r As Integer = CInt(Math.Max(0, Math.Min(255, Val(txtR.Text))))
    Dim g As Integer = CInt(Math.Max(0, Math.Min(255, Val(txtG.Text))))
    Dim b As Integer = CInt(Math.Max(0, Math.Min(255, Val(txtB.Text))))
    CurrentColor = Color.FromArgb(r, g, b)
    gbColorSettings.BackColor = CurrentColor
    ' Below a brightness of 128 the text turns white, otherwise black, to stay readable on the
    ' preview.
    If ColorBrightness(ColorToLong(CurrentColor)) < 128 Then
      gbColorSettings.ForeColor = Color.White
      lblR.ForeColor = Color.White
      lblG.ForeColor = Color.White
      lblB.ForeColor = Color.White
    Else
      gbColorSettings.ForeColor = Color.Black
      lblR.ForeColor = Color.Black
      lblG.ForeColor = Color.Black
      lblB.ForeColor = Color.Black
    End If

    ' Update names in system colors
    If IsNothing(MySystemColors) Then Exit Sub
    Dim idx As Integer = IsSystemColor(CurrentColor)
    If idx = 0 Then
      cmboSysColors.Text = ""
    Else
      cmboSysColors.Text = MySystemColors(idx).Name
    End If
  End Sub

  Private Sub CmboSysColors_SelectedIndexChanged(sender As Object, e As EventArgs) _
      Handles cmboSysColors.SelectedIndexChanged
    If UpdateInhibit Then Exit Sub
    UpdateInhibit = True
    Dim SysColorName As String = cmboSysColors.Text
    ' Matches names ignoring case and applies only the first match; an unknown name changes
    ' nothing.
    For i As Integer = 1 To UBound(MySystemColors)
      If MySystemColors(i).Name.ToUpper = SysColorName.ToUpper Then
        With MySystemColors(i).Color
          ' The chosen components are also written to RedValue, GreenValue and BlueValue.
          RedValue = .R
          GreenValue = .G
          BlueValue = .B
          trkR.Value = RedValue
          trkG.Value = GreenValue
          trkB.Value = BlueValue
          txtR.Text = trkR.Value
          txtRHex.Text = AsHex(trkR.Value)
          txtG.Text = trkG.Value
          txtGHex.Text = AsHex(trkG.Value)
          txtB.Text = trkB.Value
          txtBHex.Text = AsHex(trkB.Value)
          CurrentColor = MySystemColors(i).Color
          gbColorSettings.BackColor = CurrentColor
          If ColorBrightness(ColorToLong(CurrentColor)) < 128 Then
            gbColorSettings.ForeColor = Color.White
            lblR.ForeColor = Color.White
            lblG.ForeColor = Color.White
            lblB.ForeColor = Color.White
          Else
            gbColorSettings.ForeColor = Color.Black
            lblR.ForeColor = Color.Black
            lblG.ForeColor = Color.Black
            lblB.ForeColor = Color.Black
          End If
          Exit For
        End With
      End If
    Next
    UpdateInhibit = False
  End Sub

  Private Sub BtnSave_Click(sender As Object, e As EventArgs) _
      Handles btnSave.Click
    ' The entry is keyed by the colour's name and stored as "RR,GG,BB"; ShowSavedColors reads two
    ' characters at positions 1, 4 and 7, which fits this layout when each part is two hex digits.
    Dim name As String = ColorName(CurrentColor)
    Dim value As String = AsHex(CurrentColor.R) + ","
    value += AsHex(CurrentColor.G) + ","
    value += AsHex(CurrentColor.B)
    CreateSavedColor(name, value)
    ShowSavedColors()
  End Sub

  Private Sub BtnRemove_Click(sender As Object, e As EventArgs) _
      Handles btnRemove.Click
    ' Removes the saved entry whose key is the current colour's name.
    DeleteSavedColor(ColorName(CurrentColor))
    ShowSavedColors()
  End Sub

  Private Sub BtnRemoveAll_Click(sender As Object, e As EventArgs) _
      Handles btnRemoveAll.Click
    Dim resp As MsgBoxResult = MsgBox("Do you want to remove all saved colors?",
                                      MsgBoxStyle.YesNo,
                                      "My Color Picker")
    If resp <> MsgBoxResult.Yes Then Exit Sub
    DeleteAllSavedColors()
    ShowSavedColors()
  End Sub

  Private Sub ShowSavedColors()
    Dim i As Integer, x As Integer = 10, y As Integer = 30
    Dim r As Integer, g As Integer, b As Integer
    Dim col As Color
    ' Disposing a child removes it from the group box, so the loop ends when no swatches remain.
    Do While gbSavedColors.Controls.Count > 0
      gbSavedColors.Controls(0).Dispose()
    Loop
    Dim str As String
    ' Keys are used from index 1, the same as the system-colour list.
    Dim colors() As String = GetSavedColors(False)
    For i = 1 To UBound(colors)
      str = GetSetting("SketchNC.v1", "Saved Colors", colors(i))
      ' An entry with no stored value is drawn black.
      If str = "" Then
        col = Color.Black
      Else
        r = Val("&H" + Mid(str, 1, 2))
        g = Val("&H" + Mid(str, 4, 2))
        b = Val("&H" + Mid(str, 7, 2))
        col = Color.FromArgb(r, g, b)
      End If
      Dim lbl As New Label With {
                                   .Name = "SCLabel" & i,
                                   .AutoSize = False,
                                   .Left = x,
                                   .Top = y,
                                   .Width = 25,
                                   .Height = 25,
                                   .BorderStyle = BorderStyle.FixedSingle,
                                   .Text = "",
                                   .BackColor = col
                                 }
      AddHandler lbl.Click, AddressOf SavedColorLabel_Click
      gbSavedColors.Controls.Add(lbl)
      x += 30
      ' Wraps to a new row when the next swatch would pass the box edge; with width 200, swatches
      ' sit at x 10, 40 … 160, then 190 + 30 > 200 starts a row at y + 30.
      If x + 30 > gbSavedColors.Width Then
        x = 10
        y += 30
      End If
    Next
  End Sub

  Private Sub SavedColorLabel_Click(sender As Object, e As EventArgs)
    UpdateInhibit = True
    ' sender is read late-bound; it is the swatch label that was clicked, and its BackColor is the
    ' saved colour.
    Dim col As Color = sender.BackColor
    RedValue = col.R
    GreenValue = col.G
    BlueValue = col.B
    trkR.Value = RedValue
    trkG.Value = GreenValue
    trkB.Value = BlueValue
    txtR.Text = trkR.Value
    txtRHex.Text = AsHex(trkR.Value)
    txtG.Text = trkG.Value
    txtGHex.Text = AsHex(trkG.Value)
    txtB.Text = trkB.Value
    txtBHex.Text = AsHex(trkB.Value)
    ' The text boxes are already filled, so this rebuilds CurrentColor and the combo name from
    ' them.
    UpdateLabelColor()
    UpdateInhibit = False
  End Sub

  Private Sub BtnLoadPal_Click(sender As Object, e As EventArgs) _
      Handles btnLoadPal.Click
    Dim dlgOpen As New System.Windows.Forms.OpenFileDialog
    Dim strFilters As String = "Color palette file (*.pal)|*.pal|"
    strFilters += "All files (*.*)|*.*"
    With dlgOpen
      .Filter = strFilters
      .Multiselect = False
      .Title = "Select a Palette File To Open"
      .InitialDirectory = strPaletteFolder
      .FileName = ""
    End With
    If dlgOpen.ShowDialog = DialogResult.OK Then
      LoadColorPalette(dlgOpen.FileName, True)
      ' Redraws the swatches so that colours from the loaded palette appear.
      ShowSavedColors()
    End If
    dlgOpen.Dispose()
  End Sub

  Private Sub BtnSavePal_Click(sender As Object, e As EventArgs) _
      Handles btnSavePal.Click
    Dim dlgSave As New System.Windows.Forms.SaveFileDialog()
    Dim strFilters As String = "Color palette file (*.pal)|*.pal|"
    strFilters += "All files (*.*)|*.*"
    With dlgSave
      .Filter = strFilters
      .Title = "Specify a Filename To Save As"
      .InitialDirectory = strPaletteFolder
      .FileName = ""
    End With
    ' Only a confirmed file name is written; the dialog is disposed either way.
    If (dlgSave.ShowDialog() = DialogResult.OK) Then SaveColorPalette(dlgSave.FileName)
    dlgSave.Dispose()
  End Sub

End Class
