' Shows the drawing's layers as a checked list and edits the machining settings and colour of the
' active layer. All state is shared with the rest of the program through the global DXFLayers
' array and the ActiveLayer index. DisplayLayers rebuilds the list and then calls
' DisplayLayerSettings to fill the setting boxes. TextChanged handlers write each value into the
' layer as it is typed, and Validating handlers record undo and reformat when focus leaves. Layer
' add, delete, rename and move set ActiveCommand before calling TerminateCommand(False), and two
' inhibit flags stop the handlers from reacting while the form fills its own controls.
Option Compare Text

Imports System.ComponentModel

Public Class FrmLayers
    ''' <summary>
    ''' True while DisplayLayers rebuilds the list, so the ItemChecked and MouseClick handlers
    ''' ignore events raised by the rebuild itself.
    ''' </summary>
    Dim UpdateInhibit As Boolean
    ''' <summary>
    ''' True while DisplayLayerSettings fills the boxes, so the TextChanged and Click handlers don't
    ''' write the displayed values back into the layer.
    ''' </summary>
    Dim InhibitRefresh As Boolean
    ''' <summary>
    ''' Holds what the Copy button stored. IsClipLayerEmpty stays True until the first copy, so
    ''' Paste does nothing before then.
    ''' </summary>
    Dim ClipLayer As LayerData
    Dim ClipColor As Long
    Dim IsClipLayerEmpty As Boolean = True

    Private Sub FrmLayers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        DisplayLayers()
    End Sub

    Private Sub FrmLayers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub FrmLayers_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        GridResize()
    End Sub

    ''' <summary>
    ''' Detaches the form from the main window's left split panel and turns it into a floating,
    ''' sizable, top-most window at its saved position, then lets the main form relay its remaining
    ''' controls.
    ''' </summary>
    Private Sub FrmLayers_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick
        frmMain.Split1.Panel1.Controls.Remove(Me)
        Me.TopLevel = True
        Me.TopMost = True
        Me.WindowState = FormWindowState.Normal
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        RestoreFormPosition(Me)
        frmMain.Form_Resize()
    End Sub

    ''' <summary>
    ''' Sizes every control from the tool strip width. For example, a 300 px strip gives W = 290 and
    ''' a list column of 265. The tab control sits 50 px above the form bottom, and the list fills
    ''' the gap between its own top and the tab control.
    ''' </summary>
    Private Sub GridResize()
        Dim W, H As Integer
        W = ToolStrip1.Width - 10
        H = Me.Height
        TabControl1.Width = W
        TabControl1.Top = H - TabControl1.Height - 50
        lblLayerColor.Width = W - lblLayerColor.Left - 20
        txtZRetract.Width = lblLayerColor.Width
        txtZApproach.Width = lblLayerColor.Width
        txtZTop.Width = lblLayerColor.Width
        txtZStep.Width = lblLayerColor.Width
        txtZDepth.Width = lblLayerColor.Width
        txtPlungeRate.Width = lblLayerColor.Width
        txtFeedRate.Width = lblLayerColor.Width
        chkEnableZStep.Left = 7
        chkEnableZStep.Width = W - 27
        chkZLevel.Left = chkEnableZStep.Left
        chkZLevel.Width = chkEnableZStep.Width
        With lvLayers
            .Left = 5
            .Width = W
            .Height = TabControl1.Top - lvLayers.Top - 5
            .Columns(0).Width = W - 25
        End With
    End Sub

    ''' <summary>
    ''' Builds one item per layer (UBound + 1 items), checked from Enable, with the active layer on
    ''' a teal background. It then refreshes the layer list on the properties form and the settings
    ''' boxes.
    ''' </summary>
    Public Sub DisplayLayers()
        Dim lvsi() As ListViewItem
        Dim i As Integer

        UpdateInhibit = True

        ReDim lvsi(UBound(DXFLayers))
        For i = 0 To UBound(DXFLayers)
            lvsi(i) = New ListViewItem
            With lvsi(i)
                .Checked = DXFLayers(i).Enable
                .Text = DXFLayers(i).Name
                If i = ActiveLayer Then
                    .BackColor = Color.FromArgb(0, 128, 128)
                Else
                    .BackColor = Color.White
                End If
            End With
        Next

        ' Replaces all items in one AddRange rather than one Add per item.
        lvLayers.Items.Clear()
        lvLayers.Items.AddRange(lvsi)
        frmObjectProperties.UpdateLayerList()
        DisplayLayerSettings()
        GridResize()
        UpdateInhibit = False
    End Sub

    ''' <summary>
    ''' PickedColor is seeded with the current colour and the picker sets it to -1000 on cancel. The
    ''' layer keeps PickedColor, which DisplayLayerSettings reads as an index into DXFColors when it
    ''' is negative. The label shows PickedColorValue directly. Errors only go to the error log.
    ''' </summary>
    Private Sub LblLayerColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLayerColor.Click
        Dim s As String
        On Error GoTo ErrHandler
        PickedColor = ColorToLong(lblLayerColor.BackColor)
        Call frmColorPicker.ShowDialog()
        If PickedColor = -1000 Then Exit Sub
        lblLayerColor.BackColor = LongToColor(PickedColorValue)
        DXFLayers(ActiveLayer).Color = PickedColor
        ' An undo entry and the edit flag are recorded only when either check reports a change.
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        Call DrawViewport(VP, frmMain.Pic1)
        Exit Sub

ErrHandler:                 'Errors brought here
        s = "Error in frmLayers::LblLayerColor_Click!  " & Format$(Err.Number) & ", " & Err.Description
        AddToErrorLog(s)
    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself first, so the deferred rebuild runs once per request.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        DisplayLayers()
    End Sub

    ''' <summary>
    ''' Finds the layer by name, which works because new and rename reject duplicate names. A layer
    ''' other than the active one flips its Enable, and disabling it also unselects its entities.
    ''' The active layer is forced back to enabled, so it cannot be hidden.
    ''' </summary>
    Private Sub LvLayers_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvLayers.ItemChecked
        Dim i As Integer
        If UpdateInhibit Then Exit Sub
        i = GetLayerNumber(e.Item.Text)
        If i <> ActiveLayer Then
            DXFLayers(i).Enable = Not DXFLayers(i).Enable
            If DXFLayers(i).Enable = False Then UnselectLayer(i)
        Else
            DXFLayers(i).Enable = True
        End If
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        Call DrawViewport(VP, frmMain.Pic1)
        ' The rebuild is deferred through a 1 ms timer so DisplayLayers clears and refills the
        ' items after this event returns, not from inside the list's own event.
        Timer1.Enabled = False
        Timer1.Interval = 1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Makes the clicked layer active and always enables it. The viewport is redrawn only if the
    ''' layer was hidden before. tmpEnabled stays False when nothing is selected, so that case also
    ''' redraws.
    ''' </summary>
    Private Sub LvLayers_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvLayers.MouseClick
        Dim tmpEnabled As Boolean
        If UpdateInhibit Then Exit Sub

        If lvLayers.SelectedItems.Count > 0 Then
            ActiveLayer = GetLayerNumber(lvLayers.SelectedItems(0).Text)
            tmpEnabled = DXFLayers(ActiveLayer).Enable
            DXFLayers(ActiveLayer).Enable = True
        End If
        If tmpEnabled = False Then Call DrawViewport(VP, frmMain.Pic1)
        Timer1.Enabled = False
        Timer1.Interval = 1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The name is trimmed, and a blank name cancels. The search compares names in upper case and
    ''' exits early on a match, leaving i at most UBound. With three layers and no match, i ends at
    ''' 3, which is above 2, so the new layer is appended at index 3 with the defLayer settings.
    ''' </summary>
    Private Sub BtnNewLayer_Click(sender As Object, e As EventArgs) Handles btnNewLayer.Click
        Dim NewLayer As String, i As Integer

        NewLayer = InputBox("Enter the new layer name", "SketchNC")
        NewLayer = Trim(NewLayer)
        If NewLayer = "" Then Exit Sub
        ActiveCommand = cmdType.CMD_LAYER_NEW
        For i = 0 To UBound(DXFLayers)
            If UCase(DXFLayers(i).Name) = UCase(NewLayer) Then Exit For
        Next
        If i > UBound(DXFLayers) Then
            ReDim Preserve DXFLayers(UBound(DXFLayers) + 1)
            DXFLayers(UBound(DXFLayers)).Name = NewLayer
            DXFLayers(UBound(DXFLayers)).Enable = True
            DXFLayers(UBound(DXFLayers)).GSettings = defLayer
            DisplayLayers()
            TerminateCommand(False)
        End If
    End Sub

    ''' <summary>
    ''' MsgBox returns 6 for Yes. Before the array changes, the layer's entities are selected alone
    ''' and deleted, so no entity is left pointing at a removed index.
    ''' </summary>
    Private Sub BtnDeleteLayer_Click(sender As Object, e As EventArgs) Handles btnDeleteLayer.Click
        Dim i As Integer

        MsgM = "Delete layer:" & vbCrLf & """" & DXFLayers(ActiveLayer).Name & """"
        MsgR = MsgBox(MsgM, vbYesNo + vbQuestion, "Delete Layer?")
        If MsgR <> 6 Then Exit Sub 'Operation cancelled
        ActiveCommand = cmdType.CMD_LAYER_DELETE        'Change command to layer delete
        UnselectAll(gFile)
        SelectLayer(ActiveLayer)
        DeleteSelected(gFile)
        ' A sole layer is reset to an enabled "Default" instead of being removed, so the array
        ' never becomes empty.
        If UBound(DXFLayers) = 0 Then
            DXFLayers(0).Name = "Default"
            DXFLayers(0).Enable = True
        Else
            If ActiveLayer = UBound(DXFLayers) Then
                ReDim Preserve DXFLayers(UBound(DXFLayers) - 1)
            Else
                ' Shifts later layers down one slot and retargets their entities. Deleting layer 1
                ' of 0..3 moves 2 to 1 and 3 to 2, then trims the array to 0..2.
                For i = ActiveLayer To UBound(DXFLayers) - 1
                    ChangeLayer(i + 1, i)                   'Change elements pointing to next layer
                    DXFLayers(i) = DXFLayers(i + 1)
                Next
                ReDim Preserve DXFLayers(UBound(DXFLayers) - 1)
            End If
        End If
        TerminateCommand(False)                        'Mark that the operation is completed
        ' Selects the layer before the deleted one, clamped at 0.
        ActiveLayer -= 1
        If ActiveLayer < 0 Then ActiveLayer = 0
        DisplayLayers()
    End Sub

    ''' <summary>
    ''' An empty answer cancels. A name that matches another layer, ignoring case, cancels silently.
    ''' The layer's own index is skipped, so changing only the case of its name is allowed.
    ''' </summary>
    Private Sub BtnRenameLayer_Click(sender As Object, e As EventArgs) Handles btnRenameLayer.Click
        Dim newName As String, i As Integer

        newName = InputBox("Enter the new name for layer """ & DXFLayers(ActiveLayer).Name & """", "SketchNC")
        If newName = "" Then Exit Sub
        For i = 0 To UBound(DXFLayers)
            If i <> ActiveLayer AndAlso UCase(DXFLayers(i).Name) = UCase(newName) Then Exit Sub
        Next
        ActiveCommand = cmdType.CMD_LAYER_RENAME        'Change command to layer rename
        DXFLayers(ActiveLayer).Name = newName
        DisplayLayers()
        TerminateCommand(False)                        'Mark that the operation is completed
    End Sub

    ''' <summary>
    ''' Swaps the two array entries, then swaps their entities' layer numbers through the temporary
    ''' -1 so the two groups never merge. With ActiveLayer 2, entities on 3 go to -1, those on 2 go
    ''' to 3, and those on -1 go to 2. The selection then follows the moved layer.
    ''' </summary>
    Private Sub BtnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        If ActiveLayer = UBound(DXFLayers) Then Exit Sub
        Dim tmpLayer As DXFLayerType
        tmpLayer = DXFLayers(ActiveLayer + 1)
        DXFLayers(ActiveLayer + 1) = DXFLayers(ActiveLayer)
        DXFLayers(ActiveLayer) = tmpLayer
        ChangeLayer(ActiveLayer + 1, -1)
        ChangeLayer(ActiveLayer, ActiveLayer + 1)
        ChangeLayer(-1, ActiveLayer)
        ActiveLayer += 1
        DisplayLayers()
        ActiveCommand = cmdType.CMD_LAYER_MOVE
        TerminateCommand(False)
    End Sub

    ''' <summary>
    ''' Mirror of move down toward index 0, using the same three-step remap through -1.
    ''' </summary>
    Private Sub BtnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        If ActiveLayer = 0 Then Exit Sub
        Dim tmpLayer As DXFLayerType
        tmpLayer = DXFLayers(ActiveLayer - 1)
        DXFLayers(ActiveLayer - 1) = DXFLayers(ActiveLayer)
        DXFLayers(ActiveLayer) = tmpLayer
        ChangeLayer(ActiveLayer - 1, -1)
        ChangeLayer(ActiveLayer, ActiveLayer - 1)
        ChangeLayer(-1, ActiveLayer)
        ActiveLayer -= 1
        DisplayLayers()
        ActiveCommand = cmdType.CMD_LAYER_MOVE
        TerminateCommand(False)
    End Sub

    ''' <summary>
    ''' Stores the active layer's settings and colour. Clearing IsClipLayerEmpty lets Paste act.
    ''' </summary>
    Private Sub BtnCopyLayer_Click(sender As Object, e As EventArgs) Handles btnCopyLayer.Click
        ClipLayer = DXFLayers(ActiveLayer).GSettings
        ClipColor = DXFLayers(ActiveLayer).Color
        IsClipLayerEmpty = False
    End Sub

    ''' <summary>
    ''' Pastes only the stored settings onto the active layer; the layer's colour is left unchanged.
    ''' The change check and redisplay still run when nothing was copied.
    ''' </summary>
    Private Sub BtnPasteLayer_Click(sender As Object, e As EventArgs) Handles btnPasteLayer.Click
        If IsClipLayerEmpty = False Then DXFLayers(ActiveLayer).GSettings = ClipLayer
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayers()
    End Sub

    Private Sub BtnSelectLayer_Click(sender As Object, e As EventArgs) Handles btnSelectLayer.Click
        SelectLayer(ActiveLayer)
        Call DrawViewport(VP, frmMain.Pic1)
    End Sub

    ''' <summary>
    ''' Clamps ActiveLayer to the last index first, so a stale index left after array shrinkage
    ''' cannot go out of range.
    ''' </summary>
    Public Sub DisplayLayerSettings()
        Dim Ls As LayerData
        Dim s As String, s1 As String
        Dim d As Integer
        Dim c As Long

        InhibitRefresh = True
        If ActiveLayer > UBound(DXFLayers) Then ActiveLayer = UBound(DXFLayers)

        Ls = DXFLayers(ActiveLayer).GSettings
        c = DXFLayers(ActiveLayer).Color
        ' A negative colour is a one-based index into DXFColors, so -3 reads DXFColors(2). Other
        ' values are used as the colour itself.
        If c < 0 Then
            lblLayerColor.BackColor = LongToColor(DXFColors(Math.Abs(c) - 1))
        Else
            lblLayerColor.BackColor = LongToColor(c)
        End If
        ' Decimals are clamped to 1..5, and the pattern gets d - 1 extra zeros. For example, d = 3
        ' gives "#####0.000".
        d = PosT.Decimals
        If d < 1 Then d = 1
        If d > 5 Then d = 5
        s = "#####0.0"
        If d > 1 Then s = s & StrDup(d - 1, "0")
        ' The Z-step and Z-level boxes can only be checked when three-axis output is on, and
        ' Z-level also needs Z-step.
        chkEnableZStep.Checked = Ls.EnableZStep And PosT.ThreeAxisOutput
        chkEnableZStep.Enabled = PosT.ThreeAxisOutput
        chkZLevel.Checked = Ls.ZLevelOutput And Ls.EnableZStep And PosT.ThreeAxisOutput
        chkZLevel.Enabled = PosT.ThreeAxisOutput And Ls.EnableZStep
        ' Without three-axis output the Z fields and plunge rate are blanked. Feed rate is always
        ' shown.
        If PosT.ThreeAxisOutput Then
            txtZRetract.Text = RegionalFormat(Ls.ZRetract, s)
            txtZApproach.Text = RegionalFormat(Ls.ZApproach, s)
            txtZDepth.Text = RegionalFormat(Ls.ZDepth, s)
            txtPlungeRate.Text = RegionalFormat(Ls.PlungeR, s)
        Else
            txtZRetract.Text = ""
            txtZApproach.Text = ""
            txtZDepth.Text = ""
            txtPlungeRate.Text = ""
        End If

        lblZTop.Enabled = PosT.ThreeAxisOutput And Ls.EnableZStep
        txtZTop.Enabled = PosT.ThreeAxisOutput And Ls.EnableZStep
        lblZStep.Enabled = PosT.ThreeAxisOutput And Ls.EnableZStep
        txtZStep.Enabled = PosT.ThreeAxisOutput And Ls.EnableZStep
        ' Reuses the enable state just computed: Z top and Z step are shown only when both
        ' three-axis output and Z-step are on.
        If txtZTop.Enabled = False Then
            txtZTop.Text = ""
            txtZStep.Text = ""
        Else
            txtZTop.Text = RegionalFormat(Ls.ZTop, s)
            txtZStep.Text = RegionalFormat(Ls.ZStep, s)
        End If

        lblZRetract.Enabled = PosT.ThreeAxisOutput
        txtZRetract.Enabled = PosT.ThreeAxisOutput
        lblZApproach.Enabled = PosT.ThreeAxisOutput
        txtZApproach.Enabled = PosT.ThreeAxisOutput
        lblZDepth.Enabled = PosT.ThreeAxisOutput
        txtZDepth.Enabled = PosT.ThreeAxisOutput
        lblPlungeRate.Enabled = PosT.ThreeAxisOutput
        txtPlungeRate.Enabled = PosT.ThreeAxisOutput
        txtFeedRate.Text = RegionalFormat(Ls.FeedR, s)

        ' The stored code marks line breaks with "{n}", which is expanded to CR LF for the
        ' multi-line box. A Nothing result is turned into an empty string.
        s1 = Replace(Ls.DrillingCode, "{n}", vbCrLf, , ,vbTextCompare)
        If IsNothing(s1) Then s1 = ""
        txtDrillingCode.Text = s1

        InhibitRefresh = False
    End Sub

    ''' <summary>
    ''' Stores the new check state, records undo if needed, and redisplays, so the Z-level box and Z
    ''' top/step fields pick up their new enable state.
    ''' </summary>
    Private Sub ChkEnableZStep_Click(sender As Object, e As EventArgs) Handles chkEnableZStep.Click
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.EnableZStep = chkEnableZStep.Checked
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    Private Sub chkZLevel_Click(sender As Object, e As EventArgs) Handles chkZLevel.Click
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZLevelOutput = chkZLevel.Checked
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Stores the value on every keystroke. Val reads only the leading number, so empty or
    ''' non-numeric text stores 0.
    ''' </summary>
    Private Sub TxtFeedRate_TextChanged(sender As Object, e As EventArgs) Handles txtFeedRate.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.FeedR = Val(txtFeedRate.Text)
    End Sub

    ''' <summary>
    ''' Marks Enter as handled so the box does not process it further. Unlike the Z fields, feed
    ''' rate does not evaluate expressions.
    ''' </summary>
    Private Sub TxtFeedRate_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFeedRate.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' When focus leaves, records undo if the layers changed and redisplays the value in the
    ''' standard format.
    ''' </summary>
    Private Sub TxtFeedRate_Validating(sender As Object, e As CancelEventArgs) Handles txtFeedRate.Validating
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Same per-keystroke storage as feed rate, into the plunge rate.
    ''' </summary>
    Private Sub TxtPlungeRate_TextChanged(sender As Object, e As EventArgs) Handles txtPlungeRate.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.PlungeR = Val(txtPlungeRate.Text)
    End Sub

    Private Sub TxtPlungeRate_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPlungeRate.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same leave-field undo check and reformat as feed rate.
    ''' </summary>
    Private Sub TxtPlungeRate_Validating(sender As Object, e As CancelEventArgs) Handles txtPlungeRate.Validating
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    Private Sub TxtZStep_TextChanged(sender As Object, e As EventArgs) Handles txtZStep.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZStep = Val(txtZStep.Text)
    End Sub

    ''' <summary>
    ''' On Enter, text that IsExpression accepts is evaluated. DoCalc returns 0 on success with the
    ''' result in s, and setting Text fires TextChanged, which stores the computed number.
    ''' </summary>
    Private Sub TxtZStep_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZStep.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            If IsExpression(sender.Text) Then
                s = ""
                If DoCalc(sender.Text, s) = 0 Then sender.Text = s
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The expression is evaluated before the change check, so the undo entry reflects the computed
    ''' value rather than the typed text.
    ''' </summary>
    Private Sub TxtZStep_Validating(sender As Object, e As CancelEventArgs) Handles txtZStep.Validating
        Dim s As String

        If IsExpression(sender.Text) Then
            s = ""
            If DoCalc(sender.Text, s) = 0 Then sender.Text = s
        End If

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Z top follows the same pattern as Z step: store on each keystroke, evaluate on Enter or
    ''' leave, then check for undo and reformat.
    ''' </summary>
    Private Sub TxtZTop_TextChanged(sender As Object, e As EventArgs) Handles txtZTop.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZTop = Val(txtZTop.Text)
    End Sub

    Private Sub TxtZTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZTop.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            If IsExpression(sender.Text) Then
                s = ""
                If DoCalc(sender.Text, s) = 0 Then sender.Text = s
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub TxtZTop_Validating(sender As Object, e As CancelEventArgs) Handles txtZTop.Validating
        Dim s As String

        If IsExpression(sender.Text) Then
            s = ""
            If DoCalc(sender.Text, s) = 0 Then sender.Text = s
        End If

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Z approach uses the same store, evaluate and validate pattern.
    ''' </summary>
    Private Sub TxtZApproach_TextChanged(sender As Object, e As EventArgs) Handles txtZApproach.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZApproach = Val(txtZApproach.Text)
    End Sub

    Private Sub TxtZApproach_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZApproach.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            If IsExpression(sender.Text) Then
                s = ""
                If DoCalc(sender.Text, s) = 0 Then sender.Text = s
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub TxtZApproach_Validating(sender As Object, e As CancelEventArgs) Handles txtZApproach.Validating
        Dim s As String

        If IsExpression(sender.Text) Then
            s = ""
            If DoCalc(sender.Text, s) = 0 Then sender.Text = s
        End If

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Z depth uses the same store, evaluate and validate pattern.
    ''' </summary>
    Private Sub TxtZDepth_TextChanged(sender As Object, e As EventArgs) Handles txtZDepth.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZDepth = Val(txtZDepth.Text)
    End Sub

    Private Sub TxtZDepth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZDepth.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            If IsExpression(sender.Text) Then
                s = ""
                If DoCalc(sender.Text, s) = 0 Then sender.Text = s
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub TxtZDepth_Validating(sender As Object, e As CancelEventArgs) Handles txtZDepth.Validating
        Dim s As String

        If IsExpression(sender.Text) Then
            s = ""
            If DoCalc(sender.Text, s) = 0 Then sender.Text = s
        End If

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Z retract uses the same store, evaluate and validate pattern.
    ''' </summary>
    Private Sub TxtZRetract_TextChanged(sender As Object, e As EventArgs) Handles txtZRetract.TextChanged
        If InhibitRefresh Then Exit Sub
        DXFLayers(ActiveLayer).GSettings.ZRetract = Val(txtZRetract.Text)
    End Sub

    Private Sub TxtZRetract_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZRetract.KeyPress
        Dim s As String

        If e.KeyChar = Chr(13) Then
            If IsExpression(sender.Text) Then
                s = ""
                If DoCalc(sender.Text, s) = 0 Then sender.Text = s
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub TxtZRetract_Validating(sender As Object, e As CancelEventArgs) Handles txtZRetract.Validating
        Dim s As String

        If IsExpression(sender.Text) Then
            s = ""
            If DoCalc(sender.Text, s) = 0 Then sender.Text = s
        End If

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_LAYER_MODIFY)
            frmMain.SetEditFlag(True)
        End If
        DisplayLayerSettings()
    End Sub

    ''' <summary>
    ''' Stores the reverse of the display form: FixEOL normalises the line endings, then each CR LF
    ''' becomes "{n}", so the stored code is a single line.
    ''' </summary>
    Private Sub TxtDrillingCode_TextChanged(sender As Object, e As EventArgs) Handles txtDrillingCode.TextChanged
        Dim s As String

        s = FixEOL(txtDrillingCode.Text)
        s = Replace(s,vbCrLf, "{n}",,,vbTextCompare)
        DXFLayers(ActiveLayer).GSettings.DrillingCode = s
    End Sub
End Class
