Imports System.Reflection

''' <summary>
''' Drives the drawing area (Pic1) and the command line (txtCMD) as a user does: mouse events on Pic1
''' at drawing coordinates, and text typed into the command line ended with Enter.
''' </summary>
Module DrawingArea

    ''' <summary>An empty drawing, no command, centre marks off and a view of -1..11.</summary>
    Public Sub Fresh()
        App.NewDrawing()
        CurCFG.MarkCenter = False
        App.Main.ZoomWindow(-1, -1, 11, 11)
    End Sub

    Public Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>Types each entry into the command line and presses Enter.</summary>
    Public Sub Typed(ParamArray entries() As String)
        For Each s In entries
            App.Main.txtCMD.AppendText(s)
            Raise(App.Main.txtCMD, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Next
    End Sub

    Public Function Px(x As Double, y As Double) As Drawing.Point
        Return New Drawing.Point(CInt((x - VP.Left) * VP.Scale), CInt((VP.Top + VP.Height - y) * VP.Scale))
    End Function

    Public Sub Mouse(name As String, p As Drawing.Point, Optional b As MouseButtons = MouseButtons.Left, Optional delta As Integer = 0)
        Raise(App.Main.Pic1, name, New MouseEventArgs(b, 1, p.X, p.Y, delta))
    End Sub

    ''' <summary>Moves to and clicks each x, y pair in turn.</summary>
    Public Sub Clicks(ParamArray xy() As Double)
        For i = 0 To UBound(xy) Step 2
            Dim p = Px(xy(i), xy(i + 1))
            Mouse("OnMouseMove", p, MouseButtons.None)
            Mouse("OnMouseDown", p)
            Mouse("OnMouseUp", p)
        Next
    End Sub

    Public Sub Drag(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional b As MouseButtons = MouseButtons.Left)
        Dim p1 = Px(x1, y1), p2 = Px(x2, y2)
        Mouse("OnMouseDown", p1, b)
        Mouse("OnMouseMove", New Drawing.Point((p1.X + p2.X) \ 2, (p1.Y + p2.Y) \ 2), b)
        Mouse("OnMouseMove", p2, b)
        Mouse("OnMouseUp", p2, b)
    End Sub

    ''' <summary>A key pressed in c: the form sees it first (KeyPreview), then c unless the form handled it.</summary>
    Public Sub Key(c As Control, k As Keys)
        GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {Message.Create(c.Handle, &H100, New IntPtr(k), IntPtr.Zero)})
    End Sub

    Public Function Count(t As entType) As Integer
        Return gFile.Skip(1).Count(Function(g) g.Type = t)
    End Function

    ''' <summary>Equal within a pixel of the -1..11 view.</summary>
    Public Sub Near(expected As Double, actual As Double)
        Assert.InRange(actual, expected - 0.06, expected + 0.06)
    End Sub

    Public Sub AddLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        AddEntity(New GeometryEntity(entType.Feed, New dPoint(x1, y1, 0), New dPoint(x2, y2, 0)))
    End Sub

End Module

Public Class DrawingAreaTests

    <Fact>
    Public Sub MouseMoveTracksTheCursorAndDrawsTheCommandPreview()
        Fresh()
        ' with no command, the copy of the view made for a preview is disposed unused
        Mouse("OnMouseMove", Px(1, 1), MouseButtons.None)
        Assert.Throws(Of ArgumentException)(Function() tmpBMP.Width)
        App.Main.MnuDrawLine.PerformClick()
        Typed("0,0")
        Mouse("OnMouseMove", Px(4, 3), MouseButtons.None)
        Near(4, MouseCurrentX)
        Near(3, MouseCurrentY)
        Assert.Equal(Px(4, 3).X, MouseCurrentPixelX)
        Assert.StartsWith(RegionalFormat(MouseCurrentX, "###0.0000") & ",", App.Main.sbarPos.Text)
        Assert.NotSame(savedBMP, App.Main.Pic1.Image)
        Dim frame As Image = App.Main.Pic1.Image
        ' both values fit in the status bar field
        Mouse("OnMouseMove", Px(-15, -7), MouseButtons.None)
        ' the frame the next move replaces is disposed: its size can't be read any more
        Assert.Throws(Of ArgumentException)(Function() frame.Width)
        Assert.EndsWith(RegionalFormat(MouseCurrentY, "###0.0000"), App.Main.sbarPos.Text)
        Assert.InRange(TextRenderer.MeasureText(App.Main.sbarPos.Text, App.Main.sbarPos.Font).Width, 1, App.Main.sbarPos.Width)
    End Sub

    <Fact>
    Public Sub ClickTogglesTheEntityAndItsGroupShowingTheCount()
        Fresh()
        AddLine(0, 5, 10, 5)
        App.Main.MnuDrawRectangle.PerformClick()
        Typed("0,0", "W4", "H2")
        Clicks(5, 5)
        Assert.True(gFile(1).Selected)
        Assert.Equal(1, LastSelection)
        Clicks(4, 1)
        Assert.Equal(5, GetSelectionCount(gFile))
        Assert.Contains("Group", App.Main.stMessage.Text)
        Clicks(4, 1)
        Assert.Equal(1, GetSelectionCount(gFile))
        Key(App.Main.Pic1, Keys.Escape)
        Assert.Equal(0, GetSelectionCount(gFile))
    End Sub

    <Fact>
    Public Sub WindowDragSelectsWhatItEnclosesAndRightToLeftWhatItCrosses()
        Fresh()
        AddLine(1, 1, 3, 3)
        AddLine(2, 2, 9, 2)
        Drag(0, 4, 5, 0)
        Assert.True(gFile(1).Selected)
        Assert.False(gFile(2).Selected)
        Assert.Equal(1, LastSelection)
        Drag(5, 0, 0, 4)
        Assert.True(gFile(2).Selected)
        Assert.Equal(2, LastSelection)
    End Sub

    <Fact>
    Public Sub WheelZoomsAboutTheCursorAndViewItemsZoomAndPan()
        Fresh()
        Dim w As Single = VP.Width
        Dim p = Px(2, 3)
        ' a command puts the focus, and so the wheel, in the command line
        App.Main.MnuDrawLine.PerformClick()
        Dim q = App.Main.txtCMD.PointToClient(App.Main.Pic1.PointToScreen(p))
        Raise(App.Main.txtCMD, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, q.X, q.Y, 120))
        Assert.True(VP.Width < w)
        TerminateCommand()
        Dim cx, cy As Single
        GetDrawingPos(p.X, p.Y, cx, cy)
        Near(2, cx)
        Near(3, cy)
        w = VP.Width
        App.Main.MnuViewZoomOut.PerformClick()
        Assert.True(VP.Width > w)
        App.Main.tbViewZoomIn.PerformClick()
        Near(w, VP.Width)
        Dim left As Single = VP.Left
        App.Main.MnuViewPan.PerformClick()
        Drag(5, 5, 3, 5)
        Near(left + 2, VP.Left)
        Drag(3, 5, 5, 5, MouseButtons.Middle)
        Near(left, VP.Left)
        App.Main.MnuViewZoomWindow.PerformClick()
        Drag(2, 2, 4, 3)
        Near(3, VP.CP.X)
        Near(2.5, VP.CP.Y)
        Assert.True(Math.Abs(VP.Width - 2) < 0.1 Or Math.Abs(VP.Height - 1) < 0.1)
        Assert.False(ZoomActive Or PanActive)
        ' a redraw that fails again after its reset leaves the view free to redraw
        AddLine(0, 0, 10, 0)
        gFile(1).Layer = 7
        Assert.ThrowsAny(Of Exception)(Sub() DrawViewport(VP, App.Main.Pic1, Nothing))
        Assert.False(Plotting)
    End Sub

    <Fact>
    Public Sub RightClickDoubleClickAndEscEndTheCommand()
        Fresh()
        App.Main.MnuDrawLine.PerformClick()
        Clicks(0, 0, 5, 0)
        Mouse("OnMouseDown", Px(5, 5), MouseButtons.Right)
        Assert.False(CMDActive)
        Assert.Equal(1, Count(entType.Feed))
        App.Main.MnuDrawLine.PerformClick()
        Clicks(0, 5)
        Key(App.Main.txtCMD, Keys.Escape)
        Assert.False(CMDActive)
        App.Main.MnuDrawPoint.PerformClick()
        Clicks(1, 1)
        Raise(App.Main.Pic1, "OnDoubleClick", EventArgs.Empty)
        Assert.False(CMDActive)
        Assert.Equal(1, Count(entType.Point))
    End Sub

    <Fact>
    Public Sub EscEndsSelectChainAndKeepsTheChainForDeleteSelected()
        Fresh()
        AddLine(0, 0, 4, 0)
        AddLine(4, 0, 4, 3)
        AddLine(0, 8, 6, 8)
        App.Main.MnuEditSelectChain.PerformClick()
        Clicks(2, 0)
        Key(App.Main.Pic1, Keys.Escape)
        Assert.False(CMDActive)
        Assert.Equal(2, GetSelectionCount(gFile))
        App.Main.MnuEditDelete.PerformClick()
        Assert.Equal(1, UBound(gFile))
        Near(8, gFile(1).StartPt.Y)
    End Sub

    <Fact>
    Public Sub KeysTypedOverTheDrawingReachTheCommandLine()
        Fresh()
        App.Main.MnuDrawPoint.PerformClick()
        For Each ch In "2,3" & vbCr
            Raise(App.Main.Pic1, "OnKeyPress", New KeyPressEventArgs(ch))
        Next
        Assert.Equal(1, Count(entType.Point))
        Near(2, gFile(1).StartPt.X)
        Near(3, gFile(1).StartPt.Y)
        Typed("1/0,2")
        Assert.Equal(1, Count(entType.Point))
    End Sub

End Class
