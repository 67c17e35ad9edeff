Option Compare Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "View zoom and pan"

    ''' <summary>
    ''' Zooms by zFactor (above 1 in, below 1 out) about the drawing point X, Y; 0, 0 zooms about the
    ''' centre of the view.
    ''' </summary>
    Public Sub ZoomIn(ByVal zFactor As Single, ByVal X As Single, ByVal Y As Single)
        CalcZoom(VP, Pic1, zFactor, X, Y)
        DrawViewport(VP, Pic1, Nothing)
        If CMDActive Then UpdatePreview()
    End Sub

    ''' <summary>
    ''' Fits the view to the window between two drawing points.
    ''' </summary>
    Public Sub ZoomWindow(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        SetScale(VP, Pic1, Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X2 - X1), Math.Abs(Y2 - Y1))
        DrawViewport(VP, Pic1, Nothing)
        If CMDActive Then UpdatePreview()
    End Sub

    ''' <summary>
    ''' Arms a left-button drag on the drawing that zooms to the window dragged.
    ''' </summary>
    Public Sub MnuZoomWindow()
        PanActive = False
        ZoomActive = True
        Pic1.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' Arms a left-button drag on the drawing that pans the view.
    ''' </summary>
    Public Sub MnuPan()
        ZoomActive = False
        PanActive = True
        Pic1.Cursor = Cursors.SizeAll
    End Sub

#End Region

#Region "Drawing area mouse and keys"

    ''' <summary>
    ''' Left button: gives the active command its point (the command snaps it), or starts an armed
    ''' zoom window or pan, or with no command a selection window. Middle button pans, right button
    ''' ends the command. The second press of a double-click is left to Pic1_DoubleClick.
    ''' </summary>
    Private Sub Pic1_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic1.MouseDown
        Dim LClick, MClick, RClick, KeyShift, KeyCtrl, KeyAlt As Boolean
        Dim mX, mY As Single
        ButtonStates(e, LClick, MClick, RClick)
        GetDrawingPos(e.X, e.Y, mX, mY)
        Pic1.Focus()
        If e.Clicks > 1 Then Exit Sub
        If MClick Or (LClick And PanActive) Then
            PanActive = True
            PanStart = New dPoint(e.X, e.Y, 0)
            savedVP = VP
        ElseIf LClick And ZoomActive Then
            StartZoom = True
            ZoomCorner = New sPoint(e.X, e.Y)
        ElseIf RClick And CMDActive Then
            TerminateCommand(False)
            DrawViewport(VP, Pic1, Nothing)
        ElseIf LClick And CMDActive Then
            If ActiveCommand = cmdType.CMD_SKETCH Then SketchLastPt = New dPoint(mX, mY, 0)
            CMDClick(mX, mY, KeyStates(KeyShift, KeyCtrl, KeyAlt), False)
        ElseIf LClick Then
            selStart = True
            selCorner = New sPoint(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Tracks the cursor (MouseCurrentX/Y in drawing units, MouseCurrentPixelX/Y, the status bar)
    ''' and draws the command preview, zoom or selection window, or pans.
    ''' </summary>
    Private Sub Pic1_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic1.MouseMove
        Dim LClick, MClick, RClick, KeyShift, KeyCtrl, KeyAlt As Boolean
        MouseCurrentPixelX = e.X
        MouseCurrentPixelY = e.Y
        GetDrawingPos(e.X, e.Y, MouseCurrentX, MouseCurrentY)
        ShowPosition(MouseCurrentX, MouseCurrentY)
        DrawCommandPreview(e.X, e.Y, ButtonStates(e, LClick, MClick, RClick), KeyStates(KeyShift, KeyCtrl, KeyAlt))
    End Sub

    ''' <summary>
    ''' Ends a pan or zoom window, or a selection: a click toggles the entity under the cursor (Shift
    ''' its chain, a group as a whole), a drag selects by window (right to left: crossing).
    ''' </summary>
    Private Sub Pic1_MouseUp(sender As Object, e As MouseEventArgs) Handles Pic1.MouseUp
        Dim KeyShift, KeyCtrl, KeyAlt As Boolean
        Dim mX, mY, cX, cY As Single
        Dim CountBefore As Integer = GetSelectionCount(gFile)
        Dim selIndex As Integer
        GetDrawingPos(e.X, e.Y, mX, mY)
        If PanActive Then
            PanActive = False
            Pic1.Cursor = Cursors.Default
        ElseIf StartZoom Then
            StartZoom = False
            ZoomActive = False
            Pic1.Cursor = Cursors.Default
            GetDrawingPos(ZoomCorner.X, ZoomCorner.Y, cX, cY)
            ZoomWindow(cX, cY, mX, mY)
        ElseIf selStart Then
            selStart = False
            If Math.Abs(e.X - selCorner.X) + Math.Abs(e.Y - selCorner.Y) > 2 Then
                GetDrawingPos(selCorner.X, selCorner.Y, cX, cY)
                selIndex = WindowSelect(cX, cY, mX, mY, -1, True)
            Else
                selIndex = FindPickEntity(New dPoint(mX, mY, 0))
                If selIndex > 0 Then
                    KeyStates(KeyShift, KeyCtrl, KeyAlt)
                    If KeyShift Then
                        ChainSelect(selIndex, Not gFile(selIndex).Selected)
                    Else
                        gFile(selIndex).Selected = Not gFile(selIndex).Selected
                        If gFile(selIndex).Group > 0 Then SelectGroup(gFile, gFile(selIndex).Group, gFile(selIndex).Selected)
                    End If
                End If
            End If
            DrawViewport(VP, Pic1, Nothing)
            If selIndex > 0 Then
                LastSelection = selIndex
                ShowSelectionCount(CountBefore, GetSelectionCount(gFile), selIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zooms about the cursor; PREFS.MouseWheelScale 5 gives 1.1 a notch, MouseWheelDir reverses.
    ''' The wheel goes to the focused control, so it comes from the command line too while the
    ''' cursor is over the drawing.
    ''' </summary>
    Private Sub Pic1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Pic1.MouseWheel, txtCMD.MouseWheel
        Dim mX, mY As Single
        Dim zFactor As Single = 1 + PREFS.MouseWheelScale / 50
        Dim p As Point = Pic1.PointToClient(sender.PointToScreen(e.Location))
        If Not Pic1.ClientRectangle.Contains(p) Then Exit Sub
        GetDrawingPos(p.X, p.Y, mX, mY)
        If (e.Delta > 0) = PREFS.MouseWheelDir Then zFactor = 1 / zFactor
        ZoomIn(zFactor, mX, mY)
    End Sub

    ''' <summary>
    ''' A double-click ends the active command (its first click has given the last point).
    ''' </summary>
    Private Sub Pic1_DoubleClick(sender As Object, e As EventArgs) Handles Pic1.DoubleClick
        If Not CMDActive Then Exit Sub
        TerminateCommand(False)
        DrawViewport(VP, Pic1, Nothing)
    End Sub

    ''' <summary>
    ''' Keys over the drawing or in the command line, after FrmMain_KeyDown (KeyPreview): Esc ends a
    ''' zoom, pan or selection window, or with no command the selection.
    ''' </summary>
    Private Sub Pic1_KeyDown(sender As Object, e As KeyEventArgs) Handles Pic1.KeyDown, txtCMD.KeyDown
        If e.KeyCode = Keys.Escape And (ZoomActive Or StartZoom Or PanActive Or selStart) Then
            ZoomActive = False
            StartZoom = False
            PanActive = False
            selStart = False
            Pic1.Cursor = Cursors.Default
            DrawViewport(VP, Pic1, Nothing)
        ElseIf e.KeyCode = Keys.Escape And Not CMDActive Then
            UnselectAll(gFile)
            DrawViewport(VP, Pic1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Keys typed over the drawing go to the command line.
    ''' </summary>
    Private Sub Pic1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Pic1.KeyPress
        If txtCMD.ReadOnly Then Exit Sub
        txtCMD.Focus()
        txtCMD.Select(txtCMD.TextLength, 0)
        TxtCMD_KeyPress(txtCMD, e)
        If e.Handled Then Exit Sub
        If e.KeyChar = ChrW(Keys.Back) Then
            txtCMD.Text = txtCMD.Text.Remove(txtCMD.TextLength - 1)
        ElseIf Not Char.IsControl(e.KeyChar) Then
            txtCMD.AppendText(e.KeyChar)
        End If
    End Sub

#End Region

End Class
