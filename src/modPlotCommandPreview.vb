' Draws the live preview for the mouse position on a copy of the saved drawing bitmap, then shows
' that copy in the main picture box. DrawCommandPreview first handles sketch dragging, zoom and
' selection rectangles, and panning, and each of these returns early. Otherwise it snaps the mouse
' to geometry or to the grid and branches on ActiveCommand. The branches read the shared pick
' state (NPoints, PPoints, NObjs, PObj) and gFile to build a temporary shape. DrawPreviewShape
' draws entity lists that geometry helpers return, and DrawCrossHair finishes most frames with a
' snap-coloured cursor. GetDrawingPos turns pixels into drawing coordinates, and MoveViewport
' turns a pan drag into a new viewport.
Option Compare Text
Option Strict Off
Option Explicit On
Imports SketchNC.modSnaps
Imports SketchNC.modGeometryDefinitions
Imports SketchNC.modPlot

Module modPlotCommandPreview

    ''' <summary>
    ''' X and Y are pixel positions. Button and Shift are masks: the 1 bit of Shift turns on ortho
    ''' snapping in most cases below, and Button decides the sketch and pan paths. Each early exit
    ''' either shows tmpBMP or disposes it with its Graphics, so a call replaces at most one screen
    ''' frame.
    ''' </summary>
    Public Sub DrawCommandPreview(ByVal X As Single, ByVal Y As Single, ByVal Button As Integer, ByVal Shift As Integer)

        ' These hold the mouse position in drawing coordinates. The snap routines rewrite them in
        ' place, so everything after snapping is drawn at the snapped spot rather than under the
        ' raw pointer.
        Dim MouseX As Single, MouseY As Single
        Dim tempX1 As Single, tempY1 As Single, tempX2 As Single, tempY2 As Single
        Dim tArc As GeometryEntity
        Dim tM As dRExtents
        Dim tPt1 As dPoint, tPt2 As dPoint, tPt3 As dPoint, tPt4 As dPoint, tPt5 As dPoint
        Dim tL As GeometryEntity, tL2 As GeometryEntity, tL3 As GeometryEntity
        Dim tV As GeometryEntity, tV2 As GeometryEntity
        Dim tA As GeometryEntity, tA2 As GeometryEntity
        Dim tC As GeometryEntity
        Dim s As Double, n As Integer, l As Double
        Dim lll As Double, lss As Double, lDist As Double
        Dim MPt As dPoint, PPt As dPoint
        Dim tR As dExtents
        Dim s1 As Double, s2 As Double
        Dim mX As Single
        Dim mYpos As Single
        Dim sMsg As String

        'Initialise temp bmp for drawing
        tmpBMP = modPlot.CloneImage(modPlot.savedBMP)
        ' All preview drawing goes onto this copy. The saved bitmap stays untouched, so the next
        ' mouse move starts again from a clean image.
        Dim gr As Graphics = Graphics.FromImage(tmpBMP)
        ' Cases change this pen's colour, width and dash style as they go. Those changes last for
        ' the rest of the frame, so markers drawn later with the same pen inherit them.
        Dim MyPen As New Pen(LongToColor(PREFS.clPreview), 1)
        Dim oldImage As Image
        ' Only SnapToEntity sets this. It picks the crosshair colour, and while it is True the
        ' Shift ortho snap is skipped, so an object snap is not pulled off its point.
        Dim snapped As Boolean = False
        Dim lEntity As New GeometryEntity
        ' Entity lists here are read from index 1 up to UBound, as the drawing loops show, so this
        ' one-slot array holds nothing to draw. tFile2 and tP1 start with no elements and are
        ' filled by the routines they are passed to.
        Dim tFile1(0) As GeometryEntity
        Dim tFile2(-1) As GeometryEntity
        Dim tP1(-1) As GeometryEntity

        'Get drawing position of mouse
        GetDrawingPos(CInt(X), CInt(Y), MouseX, MouseY)

        'Check for command active
        If Button And 1 And CMDActive = True And modCommands.ActiveCommand = modCommands.cmdType.CMD_SKETCH Then
            ' Comparisons bind tighter than And, so this reads Button And 1 And (CMDActive = True)
            ' And (command is sketch). True is -1, so the result is non-zero only when the left
            ' button is down. The call runs before any entity or grid snap, so a sketch drag adds
            ' raw, unsnapped drawing positions. The copy of savedBMP is not shown on this path.
            gr.Dispose() : tmpBMP.Dispose()
            modCommands.CMDClick(MouseX, MouseY, 0, False)
            tmpBMP = Nothing
            gr = Nothing
            Exit Sub
        End If

        'Zooming and Selecting
        If StartZoom = True Then
            ' The zoom rectangle works in raw pixel X and Y, not drawing coordinates. Its left and
            ' top edges are the smaller of the anchor and the pointer. Example: anchor (100,50)
            ' and pointer (40,80) give a rectangle at (40,50), 60 wide and 30 high.
            If X > ZoomCorner.X Then
                mX = ZoomCorner.X
            Else
                mX = X
            End If
            If Y > ZoomCorner.Y Then
                mYpos = ZoomCorner.Y
            Else
                mYpos = Y
            End If
            gr.DrawRectangle(MyPen, mX, mYpos, Math.Abs(X - ZoomCorner.X), Math.Abs(Y - ZoomCorner.Y))
            ' The new frame is swapped in and the old image is disposed. Two images are kept:
            ' savedBMP, which every frame copies, and ViewBMP.
            oldImage = frmMain.Pic1.Image
            frmMain.Pic1.Image = tmpBMP
            frmMain.Pic1.Refresh()
            If oldImage IsNot Nothing AndAlso oldImage IsNot modPlot.savedBMP AndAlso oldImage IsNot modPlot.ViewBMP Then oldImage.Dispose()
            ' The picture box now holds the bitmap, so the module reference is cleared rather than
            ' disposed.
            tmpBMP = Nothing
            gr = Nothing
            Exit Sub
        End If

        'Selecting
        If selStart = True Then
            ' The outline is solid only when the pointer is to the right of and below the anchor
            ' in pixels. Any other drag direction draws it dotted.
            If X > selCorner.X And Y > selCorner.Y Then
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyPen.DashStyle = Drawing2D.DashStyle.Dot
            End If
            If X > selCorner.X Then
                mX = selCorner.X
            Else
                mX = X
            End If
            If Y > selCorner.Y Then
                mYpos = selCorner.Y
            Else
                mYpos = Y
            End If
            ' The corners are normalised the same way as the zoom rectangle, so the width and
            ' height given to DrawRectangle are never negative.
            gr.DrawRectangle(MyPen, mX, mYpos, Math.Abs(X - selCorner.X), Math.Abs(Y - selCorner.Y))
            oldImage = frmMain.Pic1.Image
            frmMain.Pic1.Image = tmpBMP
            frmMain.Pic1.Refresh()
            If oldImage IsNot Nothing AndAlso oldImage IsNot modPlot.savedBMP AndAlso oldImage IsNot modPlot.ViewBMP Then oldImage.Dispose()
            tmpBMP = Nothing
            gr = Nothing
            Exit Sub
        End If

        'Panning
        If PanActive And Button > 0 Then
            ' Panning needs a positive Button value as well as PanActive. A plain hover with
            ' PanActive set falls through to the command preview below.
            MouseDragging = True
            ' The copy of savedBMP is not shown on this path; the view is drawn afresh.
            gr.Dispose() : tmpBMP.Dispose()
            ' The offset is the whole pixel distance from PanStart, and MoveViewport applies it to
            ' savedVP rather than the current VP. Repeated moves during one drag therefore do not
            ' add up.
            VP = MoveViewport(VP, X - PanStart.X, Y - PanStart.Y)
            ' The view is drawn for the moved viewport. UpdatePreview is then called only when a
            ' command is active.
            DrawViewport(VP, frmMain.Pic1, Nothing)
            If CMDActive Then
                UpdatePreview()
            End If
            tmpBMP = Nothing
            gr = Nothing
            Exit Sub
        End If

        'If we got to here, we have an active command
        If CMDActive = False Then gr.Dispose() : tmpBMP.Dispose() : Exit Sub

        'Get snapped to point on geometry
        snapped = SnapToEntity(MouseX, MouseY)

        'Get position snapped to grid
        If snapped = False Then SnapToGrid(MouseX, MouseY)


        'Draw command preview
        Select Case ActiveCommand
            Case cmdType.CMD_LINE 'Draw line with two points
                ' Once one point is clicked, the preview runs from that point to the mouse. Before
                ' that, only the crosshair is drawn.
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ' Ortho snapping measures from the first point and rewrites MouseX and MouseY.
                    ' The line end, the info text and the crosshair all follow the ortho position.
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    If LineConstrainLength = True Then
                        PPt = New dPoint(MouseX, MouseY, 0)
                        tArc.Center = PPoints(1)
                        ' With a length constraint, the direction comes from the mouse offset and
                        ' LineConstrainedLength is given as the distance, so moving the mouse only
                        ' turns the line.
                        PPt = GetPointOnCircle(tArc, GetAngle(MouseX - PPoints(1).X, MouseY - PPoints(1).Y), LineConstrainedLength)
                        GrTranslate(VP, PPoints(1), tempX1, tempY1, PPt, tempX2, tempY2)
                        gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    Else
                        If LineConstrainAngle = True Then
                            PPt = New dPoint(MouseX, MouseY, 0)
                            tArc.Center = PPoints(1)
                            ' RadCnvt is pi/180, turning degrees into radians.
                            ' Example: 90 becomes 1.5708. The length still follows the mouse
                            ' distance.
                            PPt = GetPointOnCircle(tArc, LineConstrainedAngle * RadCnvt, tArc.Center.DistanceTo(PPt))
                            GrTranslate(VP, PPoints(1), tempX1, tempY1, PPt, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        Else
                            GrTranslate(VP, PPoints(1), tempX1, tempY1, MouseX, MouseY, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        End If
                    End If
                    ' ShowPointInfo gets the fixed start first and the moving end second, as most
                    ' cases below do.
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_LINE_PERP 'Draw line perp to other
                ' A perpendicular line needs exactly one selected object. The first stage drops
                ' the mouse onto that line, and the second stage sets the length.
                If NObjs = 1 Then 'select second point for line
                    If NPoints = 0 Then
                        tL.StartPt = gFile(PObj(1)).StartPt
                        tL.EndPt = gFile(PObj(1)).EndPt
                        PPt = New dPoint(MouseX, MouseY, 0)
                        ' tPt1 is the foot of the perpendicular from the mouse on the selected
                        ' line, so the preview runs from the mouse to the line.
                        tPt1 = PointPerp(tL, PPt)
                        GrTranslate(VP, tPt1, tempX2, tempY2, MouseX, MouseY, tempX1, tempY1)
                        gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        ShowPointInfo(tPt1, MouseX, MouseY)
                    ElseIf NPoints = 1 Then 'select third point to define length of line to be drawn
                        DrawPointMarker(VP, gr, PPoints(1), MyPen)
                        tL.StartPt = gFile(PObj(1)).StartPt
                        tL.EndPt = gFile(PObj(1)).EndPt
                        tPt2 = PointPerp(tL, PPoints(1))
                        tL2.StartPt = tPt2
                        ' tL2 starts at the foot point and runs in the direction (dy, -dx) of the
                        ' selected line, which is that line turned by a right angle. Example: a
                        ' selected line from (0,0) to (10,0) gives the direction (0,-10).
                        tL2.EndPt.X = tPt2.X + (tL.EndPt.Y - tL.StartPt.Y)
                        tL2.EndPt.Y = tPt2.Y + (tL.StartPt.X - tL.EndPt.X)
                        PPt = New dPoint(MouseX, MouseY, 0)
                        ' The mouse is projected onto tL2, which keeps the preview on the
                        ' perpendicular. Only the mouse's distance along it changes the length.
                        tPt2 = PointPerp(tL2, PPt)
                        GrTranslate(VP, tL2.StartPt, tempX1, tempY1, tPt2, tempX2, tempY2)
                        gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        ShowPointInfo(tL2.StartPt, CSng(tPt2.X), CSng(tPt2.Y))
                    End If
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_LINE_TAN 'Draw line tangent other object
                If NObjs = 1 Then 'select point tangent to for line
                    ' The tangent line is built from the one selected entity. When GetLATangent
                    ' returns False, only the crosshair is drawn.
                    tC = gFile(PObj(1))
                    PPt = New dPoint(MouseX, MouseY, 0)
                    If GetLATangent(tC, PPt, tPt1, tPt2) = True Then
                        ' Of the two tangent points, the one nearer PPoints(1) is used, so the
                        ' preview stays on the side where the entity was picked.
                        If PPoints(1).DistanceTo(tPt1) < PPoints(1).DistanceTo(tPt2) Then
                            GrTranslate(VP, tPt1, tempX1, tempY1, PPt, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            ShowPointInfo(tPt1, CSng(PPt.X), CSng(PPt.Y))
                        Else
                            GrTranslate(VP, tPt2, tempX1, tempY1, PPt, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            ShowPointInfo(tPt2, CSng(PPt.X), CSng(PPt.Y))
                        End If
                    End If

                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_LINE_BISECTOR 'Draw bisector line of angle between two lines
                If NObjs = 2 Then
                    ' tL is created as a Feed entity so that GetBisectorLine has a line to fill.
                    ' The mouse is then projected onto the bisector to set how far the preview
                    ' reaches.
                    tL = New GeometryEntity(entType.Feed, ZeroPt, New dPoint, New dPoint, 0, 0, -1)
                    GetBisectorLine(gFile(PObj(1)), gFile(PObj(2)), tL)
                    tPt2 = PointPerp(tL, New dPoint(MouseX, MouseY, 0))
                    GrTranslate(VP, tL.StartPt, tempX1, tempY1, tPt2, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(tL.StartPt, CSng(tPt2.X), CSng(tPt2.Y))
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If


            Case cmdType.CMD_POINT
                PPt = New dPoint(MouseX, MouseY, 0)
                ' A point entity has the same start and end, so the preview is only the point
                ' marker at the snapped mouse position.
                lEntity.Type = entType.Point
                lEntity.StartPt = PPt
                lEntity.EndPt = PPt
                MyPen.Color = LongToColor(PREFS.clPreview)
                GrDrawPoint(VP, gr, lEntity, MyPen)
                ShowEntityInfo(lEntity, False)
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_RECTANGLE 'Select second point for rectangle
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    ' X takes the smaller value and Y the larger value of the two corners, giving
                    ' the top-left corner in drawing units, where Y grows upward. GetDrawingPos
                    ' shows that pixel Y runs the other way, so after translation the width and
                    ' height come out non-negative. Example: corners (0,0) and (10,5) become (0,5)
                    ' and (10,0).
                    If PPoints(1).X < MouseX Then
                        tempX1 = CSng(PPoints(1).X)
                    Else
                        tempX1 = MouseX
                    End If
                    If PPoints(1).Y > MouseY Then
                        tempY1 = CSng(PPoints(1).Y)
                    Else
                        tempY1 = MouseY
                    End If
                    If PPoints(1).X > MouseX Then
                        tempX2 = CSng(PPoints(1).X)
                    Else
                        tempX2 = MouseX
                    End If
                    If PPoints(1).Y < MouseY Then
                        tempY2 = CSng(PPoints(1).Y)
                    Else
                        tempY2 = MouseY
                    End If
                    GrTranslate(VP, tempX1, tempY1, tempX1, tempY1, tempX2, tempY2, tempX2, tempY2)
                    gr.DrawRectangle(MyPen, tempX1, tempY1, tempX2 - tempX1, tempY2 - tempY1)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                ElseIf NPoints = 2 Then 'Draw rectangle (either orientation)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, MouseX, MouseY)
                    End If
                    If PPoints(1).X < PPoints(2).X Then
                        tempX1 = CSng(PPoints(1).X)
                    Else
                        tempX1 = CSng(PPoints(2).X)
                    End If
                    If PPoints(1).X > PPoints(2).X Then
                        tempX2 = CSng(PPoints(1).X)
                    Else
                        tempX2 = CSng(PPoints(2).X)
                    End If
                    If PPoints(1).Y > MouseY Then
                        tempY1 = CSng(PPoints(1).Y)
                    Else
                        tempY1 = MouseY
                    End If
                    If PPoints(1).Y < MouseY Then
                        tempY2 = CSng(PPoints(1).Y)
                    Else
                        tempY2 = MouseY
                    End If
                    GrTranslate(VP, tempX1, tempY1, tempX1, tempY1, tempX2, tempY2, tempX2, tempY2)
                    gr.DrawRectangle(MyPen, tempX1, tempY1, tempX2 - tempX1, tempY2 - tempY1)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_RECTANGLE_3PT 'Select first point for rectangle grow
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, MouseX, MouseY, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                ElseIf NPoints = 2 Then 'Draw rectangle parallel to defined line
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, MouseX, MouseY)
                    End If
                    ' MPt is the foot of the perpendicular from the mouse on the base edge. So l
                    ' is the rectangle's height, and GetAngle(MPt, PPt) is the direction away from
                    ' the base.
                    PPt.X = MouseX : PPt.Y = MouseY
                    tL.StartPt = PPoints(1) : tL.EndPt = PPoints(2)
                    MPt = PointPerp(tL, PPt)
                    l = MPt.DistanceTo(PPt)
                    ' Both far corners use the same angle and length from the two base ends, so
                    ' the shape stays a rectangle whatever the slope of the base.
                    tV = CreateLineAtAngle(PPoints(2), GetAngle(MPt, PPt), l)
                    tV2 = CreateLineAtAngle(PPoints(1), GetAngle(MPt, PPt), l)
                    ' The four sides are drawn as a chain. Each later GrTranslate overwrites one
                    ' pair of temp values while the other pair still holds the previous corner, so
                    ' these calls only work in this order.
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, PPoints(2), tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tV.EndPt, tempX1, tempY1)
                    gr.DrawLine(MyPen, tempX2, tempY2, tempX1, tempY1)
                    GrTranslate(VP, tV2.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, PPoints(1), tempX1, tempY1)
                    gr.DrawLine(MyPen, tempX2, tempY2, tempX1, tempY1)
                    ShowPointInfo(PPoints(2), CSng(tV.EndPt.X), CSng(tV.EndPt.Y))
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_RECTANGLE_FROM_CENTER 'Select edge point for rectangle
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The mouse offset is taken as absolute values and applied in both directions
                    ' from the centre, so the rectangle is symmetric. Example: centre (5,5) and
                    ' mouse (8,3) give corners (8,7) and (2,3), a 6 by 4 box.
                    tPt1.X = PPoints(1).X + Math.Abs(PPt.X - PPoints(1).X)
                    tPt1.Y = PPoints(1).Y + Math.Abs(PPt.Y - PPoints(1).Y)
                    tPt2.X = PPoints(1).X - Math.Abs(PPt.X - PPoints(1).X)
                    tPt2.Y = PPoints(1).Y - Math.Abs(PPt.Y - PPoints(1).Y)
                    GrTranslate(VP, tPt1, tempX1, tempY1, tPt2, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX1, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY2, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX2, tempY2, tempX2, tempY1)
                    gr.DrawLine(MyPen, tempX2, tempY1, tempX1, tempY1)
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                ElseIf NPoints = 2 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' In the second stage the half width comes from the second clicked point and
                    ' only the half height follows the mouse.
                    tPt1.X = PPoints(1).X + Math.Abs(PPoints(2).X - PPoints(1).X)
                    tPt1.Y = PPoints(1).Y + Math.Abs(PPt.Y - PPoints(1).Y)
                    tPt2.X = PPoints(1).X - Math.Abs(PPoints(2).X - PPoints(1).X)
                    tPt2.Y = PPoints(1).Y - Math.Abs(PPt.Y - PPoints(1).Y)
                    GrTranslate(VP, tPt1, tempX1, tempY1, tPt2, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX1, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY2, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX2, tempY2, tempX2, tempY1)
                    gr.DrawLine(MyPen, tempX2, tempY1, tempX1, tempY1)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_RECTANGLE_FROM_END 'Select edge point for square
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The line from the clicked point to the mouse is the rectangle's centre line.
                    ' OffsetEntity moves a copy of it to each side by half of
                    ' CurCFG.RectangleWidth. Example: a width of 10 puts the long sides 5 units
                    ' either side.
                    tL = New GeometryEntity(entType.Feed, PPoints(1), PPt, New dPoint, 0, 0, -1)
                    tL2 = OffsetEntity(tL, CurCFG.RectangleWidth / 2)
                    tL = OffsetEntity(tL, -CurCFG.RectangleWidth / 2)
                    GrTranslate(VP, tL.StartPt, tempX1, tempY1, tL.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tL2.StartPt, tempX1, tempY1, tL2.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ' The two end caps join the matching ends of the offset lines and close the
                    ' rectangle.
                    GrTranslate(VP, tL.StartPt, tempX1, tempY1, tL2.StartPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tL.EndPt, tempX1, tempY1, tL2.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_BOUNDING_RECTANGLE 'Show boundaries of selection
                PPt = New dPoint(MouseX, MouseY, 0)
                ' With nothing selected, only the crosshair is drawn and the status text is left
                ' as it was.
                If GetSelectionCount(gFile) > 0 Then  'Draw bounding box rotated to fit length
                    tR = GetExtents(gFile, True)
                    tPt1 = GetLineMidPoint(tR.mP, tR.pP)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(tPt1.X, tPt1.Y, PPt.X, PPt.Y)
                    End If
                    ' s1 is the angle from the midpoint of the selection's extents to the mouse.
                    ' Dividing by RadCnvt turns it from radians into degrees for GetRotatedExtents
                    ' and the message.
                    s1 = GetAngle(tPt1, PPt) / RadCnvt
                    CopySelected(gFile, tFile1)
                    ' Rotating by -s1 lines the box up with the mouse direction. tM then holds
                    ' that box's four corners, which the lines below join in order.
                    tM = GetRotatedExtents(tFile1, -s1)
                    ' l is the rotated box's width times its height, which is its area. Example:
                    ' sides of 4 and 6 give 24.
                    l = tM.lL.DistanceTo(tM.uL) * tM.lL.DistanceTo(tM.lR)
                    DrawPointMarker(VP, gr, tPt1, MyPen)
                    GrTranslate(VP, tPt1, tempX1, tempY1, PPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tM.lL, tempX1, tempY1, tM.uL, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tM.uL, tempX1, tempY1, tM.uR, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tM.uR, tempX1, tempY1, tM.lR, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, tM.lR, tempX1, tempY1, tM.lL, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(tPt1, CSng(PPt.X), CSng(PPt.Y))
                    ' The message reports s1 in degrees and then the area l, both formatted with
                    ' vF.
                    frmMain.stMessage.Text = "Angle and area of bounding rectangle = " & RegionalFormat(s1, vF) & ", " & RegionalFormat(l, vF)
                    frmMain.sBar.Refresh()
                End If
                DrawCrossHair(VP, gr, CSng(PPt.X), CSng(PPt.Y), snapped)

            Case cmdType.CMD_POLYGON 'Select edge point for polygon
                ' lss gets the length of the first edge drawn and is passed to
                ' CMD_Polygon_SetCMDMessage. It stays 0 when no centre has been clicked or when l
                ' is not positive.
                lss = 0
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    lll = PPoints(1).DistanceTo(PPt)
                    tL = New GeometryEntity(entType.Feed, PPoints(1), PPt, New dPoint, 0, 0, -1)
                    ' The guide line runs from the centre through the mouse to the point
                    ' GetPointOnLine gives for 1.5 times the mouse distance, and a marker is drawn
                    ' at that end.
                    tPt5 = GetPointOnLine(tL, lll * 1.5)
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, tPt5.X, tPt5.Y, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    DrawPointMarker(VP, gr, tPt5, MyPen)
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' With PolygonFromRadius and no fixed side length, a vertex sits under the
                    ' mouse: l is the distance from the centre to the mouse and s1 is its angle.
                    If CurCFG.PolygonFromRadius Then
                        If CurCFG.PolygonSidesLength = 0 Then
                            s1 = GetAngle(PPoints(1), PPt)
                            l = PPoints(1).DistanceTo(PPt)
                        Else
                            s1 = GetAngle(PPoints(1), PPt)
                            s2 = Math.PI / CurCFG.NumPolygonSides
                            lll = CurCFG.PolygonSidesLength / 2
                            ' With a fixed side length, the vertex radius is half the side divided
                            ' by sin(pi/n). Example: n = 6 and side 10 give 5 / 0.5 = 10.
                            l = lll / Math.Sin(s2)
                        End If
                    Else
                        If CurCFG.PolygonSidesLength = 0 Then
                            ' When not drawing from the radius, the mouse marks the middle of a
                            ' side. The mouse distance is then the inner radius, the vertex radius
                            ' is that distance divided by cos(pi/n), and the first vertex is
                            ' turned by pi/n. Example: a square with the mouse 10 away puts the
                            ' vertices 14.14 out, at 45 degrees from the mouse direction.
                            s1 = GetAngle(PPoints(1), PPt) + Math.PI / CurCFG.NumPolygonSides
                            l = PPoints(1).DistanceTo(PPt) / Math.Cos(Math.PI / CurCFG.NumPolygonSides)
                        Else
                            s2 = Math.PI / CurCFG.NumPolygonSides
                            s1 = GetAngle(PPoints(1), PPt) + s2
                            lll = CurCFG.PolygonSidesLength / 2
                            l = lll / Math.Sin(s2)
                        End If
                    End If
                    ' Nothing is drawn unless l is positive. The loop steps s1 by 2*pi/n and joins
                    ' each vertex to the next, so n steps bring the outline back to the first
                    ' vertex.
                    If l > 0 Then
                        tPt1.X = PPoints(1).X + Math.Cos(s1) * l
                        tPt1.Y = PPoints(1).Y + Math.Sin(s1) * l
                        For n = 1 To CurCFG.NumPolygonSides
                            s1 = s1 + 2 * Math.PI / CurCFG.NumPolygonSides
                            tPt2.X = PPoints(1).X + Math.Cos(s1) * l
                            tPt2.Y = PPoints(1).Y + Math.Sin(s1) * l
                            GrTranslate(VP, tPt1, tempX1, tempY1, tPt2, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            If lss = 0 Then lss = tPt1.DistanceTo(tPt2)
                            tPt1 = tPt2
                        Next
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                CMD_Polygon_SetCMDMessage(lss)

            Case cmdType.CMD_LINEAR_SLOT 'Select edge point for slot
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' CreateStraightSlotGeometry builds the slot outline with the clicked point
                    ' and the mouse as its ends. It is drawn through DrawPreviewShape, so layer
                    ' and selection colours apply.
                    tFile1 = CreateStraightSlotGeometry(PPoints(1), PPt)
                    DrawPreviewShape(gr, tFile1)
                    If CurCFG.MarkCenter Then DrawPointMarker(VP, gr, GetLineMidPoint(PPoints(1), PPt), MyPen)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_CIRCULAR_SLOT 'Select edge point for 2 point circle
                If NPoints = 1 Then         'Draw circle radius to mouse position
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' In the first stage a full circle is drawn, centred on the first point, with
                    ' its start and end at the mouse. This shows the slot radius.
                    tArc = New GeometryEntity(entType.CWArc, PPt, PPt, PPoints(1), 0, 0, -1)
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                ElseIf NPoints = 2 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' In the second stage an arc about the first point, from the second point to
                    ' the mouse, feeds CreateCircularSlotGeometry. The radius line reaches the
                    ' mouse when the mouse is beyond the arc's EndRadius, and otherwise stops at
                    ' the arc end.
                    tArc = New GeometryEntity(entType.CWArc, PPoints(2), PPt, PPoints(1), 0, 0, -1)
                    tFile1 = CreateCircularSlotGeometry(tArc)
                    DrawPreviewShape(gr, tFile1)
                    DrawPointMarker(VP, gr, tArc.EndPt, MyPen)
                    If tArc.Center.DistanceTo(PPt) > tArc.EndRadius Then
                        GrTranslate(VP, tArc.Center, tempX1, tempY1, PPt, tempX2, tempY2)
                    Else
                        GrTranslate(VP, tArc.Center, tempX1, tempY1, tArc.EndPt, tempX2, tempY2)
                    End If
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_LEADER_ARROW 'leader with text
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The entity runs from the mouse to the clicked point.
                    ' CreateLeaderArrowGeometry builds the arrow from it, with LeaderArrowAutoSize
                    ' as its second argument.
                    tL = New GeometryEntity(entType.Feed, PPt, PPoints(1), New dPoint, 0, 0, -1)
                    tFile1 = CreateLeaderArrowGeometry(tL, LeaderArrowAutoSize)
                    DrawPreviewShape(gr, tFile1)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_DIMENSION_HORIZONTAL, _
                 cmdType.CMD_DIMENSION_VERTICAL, _
                 cmdType.CMD_DIMENSION_PARALLEL
                ' These dimensions show only markers until two points exist. After that the mouse
                ' places the dimension.
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                ElseIf NPoints = 2 Then
                    PPt = New dPoint(MouseX, MouseY, 0)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    ' PPt starts from the mouse position already snapped above and goes through
                    ' entity and grid snapping again. Only PPt and the dimension type are passed
                    ' to CreateDimensionGeometry.
                    If SnapToEntity(PPt.X, PPt.Y) = False Then 'Get snapped to point on geometry
                        SnapToGrid(PPt.X, PPt.Y) 'Get position snapped to grid
                        If snapped = False And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    Select Case ActiveCommand
                        Case cmdType.CMD_DIMENSION_HORIZONTAL
                            tFile1 = CreateDimensionGeometry(PPt, dimType.Horizontal)
                            DrawPreviewShape(gr, tFile1)
                        Case cmdType.CMD_DIMENSION_VERTICAL
                            tFile1 = CreateDimensionGeometry(PPt, dimType.Vertical)
                            DrawPreviewShape(gr, tFile1)
                        Case cmdType.CMD_DIMENSION_PARALLEL
                            tFile1 = CreateDimensionGeometry(PPt, dimType.Parallel)
                            DrawPreviewShape(gr, tFile1)
                    End Select
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_DIMENSION_RADIUS, _
                 cmdType.CMD_DIMENSION_DIAMETER
                PPt = New dPoint(MouseX, MouseY, 0)
                ' Radius and diameter dimensions need one selected entity. Its details are shown
                ' while the mouse places the dimension.
                If NObjs = 1 Then
                    Select Case ActiveCommand
                        Case cmdType.CMD_DIMENSION_RADIUS
                            tFile1 = CreateDimensionGeometry(PPt, dimType.Radius)
                            DrawPreviewShape(gr, tFile1)
                        Case cmdType.CMD_DIMENSION_DIAMETER
                            tFile1 = CreateDimensionGeometry(PPt, dimType.Diameter)
                            DrawPreviewShape(gr, tFile1)
                    End Select
                    ShowEntityInfo(gFile(PObj(1)), False)
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_DIMENSION_ANGLE
                PPt = New dPoint(MouseX, MouseY, 0)
                ' The angle dimension is previewed once at least one point exists, and a second
                ' marker is added when there are two.
                If NPoints > 0 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If NPoints > 1 Then DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If SnapToEntity(PPt.X, PPt.Y) = False Then 'Get snapped to point on geometry
                        SnapToGrid(PPt.X, PPt.Y) 'Get position snapped to grid
                        If snapped = False And (Shift And 1) <> 0 Then
                            SnapToOrtho(PPoints(1).X, PPoints(1).Y, PPt.X, PPt.Y)
                        End If
                    End If
                    tFile1 = CreateDimensionGeometry(PPt, dimType.Angle)
                    DrawPreviewShape(gr, tFile1)
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                End If
                DrawCrossHair(VP, gr, CSng(PPt.X), CSng(PPt.Y), snapped)

            Case cmdType.CMD_CIRCLE 'Select centre point for circle
                If NPoints = 1 Then
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    ' Putting start and end at the mouse with the first point as centre makes a
                    ' full circle whose radius is the distance to the mouse.
                    tArc.Center = PPoints(1)
                    tArc.StartPt.X = MouseX
                    tArc.StartPt.Y = MouseY
                    tArc.EndPt = tArc.StartPt
                    tArc.Type = entType.CWArc
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_CIRCLE_DIAMETER
                If NPoints > 0 Then
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                End If
                PPt = New dPoint(MouseX, MouseY, 0)
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ' The centre is the midpoint of the first point and the mouse, and the start
                    ' point lies half their distance away in the +X direction. Example: (0,0) and
                    ' (6,8) give centre (3,4), start (8,4) and radius 5.
                    tArc.Center.X = (PPoints(1).X + MouseX) / 2
                    tArc.Center.Y = (PPoints(1).Y + MouseY) / 2
                    tArc.StartPt.X = tArc.Center.X + PPoints(1).DistanceTo(PPt) / 2
                    tArc.StartPt.Y = tArc.Center.Y
                    tArc.EndPt = tArc.StartPt
                    tArc.Type = entType.CWArc
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_CIRCLE_3PT 'Select first point for radius
                If NPoints > 0 Then
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                End If
                PPt = New dPoint(MouseX, MouseY, 0)
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    tArc.Center.X = (PPoints(1).X + MouseX) / 2
                    tArc.Center.Y = (PPoints(1).Y + MouseY) / 2
                    tArc.StartPt.X = tArc.Center.X + PPoints(1).DistanceTo(PPt) / 2
                    tArc.StartPt.Y = tArc.Center.Y
                    tArc.EndPt = tArc.StartPt
                    tArc.Type = entType.CWArc
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                ElseIf NPoints = 2 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    ' When the mouse sits exactly on the second point there are only two distinct
                    ' points, so the two-point diameter circle is shown instead.
                    If PPoints(2).DistanceTo(PPt) = 0 Then
                        tArc.Center.X = (PPoints(1).X + MouseX) / 2
                        tArc.Center.Y = (PPoints(1).Y + MouseY) / 2
                        tArc.StartPt.X = tArc.Center.X + PPoints(1).DistanceTo(PPt) / 2
                        tArc.StartPt.Y = tArc.Center.Y
                        tArc.EndPt = tArc.StartPt
                        tArc.Type = entType.CWArc
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawArc(VP, gr, tArc, MyPen)
                        DrawArcCenter(VP, gr, tArc, MyPen)
                        ShowEntityInfo(tArc, False)
                    Else
                        ' GetArc3Point supplies the centre and radius. The circle is rebuilt with
                        ' start and end both at the centre plus the radius along +X, so the full
                        ' circle is drawn and not only the arc between the picks.
                        tArc = GetArc3Point(PPoints(1), PPoints(2), PPt)
                        l = tArc.StartRadius
                        tArc = New GeometryEntity(entType.CWArc, New dPoint(tArc.Center.X + l, tArc.Center.Y, 0), New dPoint(tArc.Center.X + l, tArc.Center.Y, 0), tArc.Center, 0, 0, -1)
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawArc(VP, gr, tArc, MyPen)
                        DrawArcCenter(VP, gr, tArc, MyPen)
                        ShowEntityInfo(tArc, False)
                    End If
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_CIRCLE_TANTAN_RADIUS 'Select first object to tangent to
                If NObjs = 2 Then
                    PPt = New dPoint(MouseX, MouseY, 0)

                    ' l is passed to FindNearestEntity, and its value then serves as the radius
                    ' for GetCircleTanTanRadius. n is the number of candidate circles placed in
                    ' tP1.
                    FindNearestEntity(gFile, PPt, l, True) 'get point on nearest line
                    n = GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), l, tP1)
                    If n > 0 Then
                        ' Of the candidates, the one nearest the mouse is previewed, so moving the
                        ' mouse picks between the possible tangent circles.
                        tC = GetNearestCircle(PPt, tP1)
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawArc(VP, gr, tC, MyPen)
                        DrawArcCenter(VP, gr, tC, MyPen)
                        ShowEntityInfo(tC, False)
                    End If
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_CIRCLE_TAN3
                If NObjs = 3 Then
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' Circles tangent to all three selected entities go into tP1. When there are
                    ' none, only the crosshair is drawn.
                    n = GetCircleTangent3(gFile(PObj(1)), gFile(PObj(2)), gFile(PObj(3)), tP1)
                    If n > 0 Then
                        tC = GetNearestCircle(PPt, tP1)
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawArc(VP, gr, tC, MyPen)
                        DrawArcCenter(VP, gr, tC, MyPen)
                        ShowEntityInfo(tC, False)
                    End If
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_CIRCLE_FIT
                MyPen.Color = LongToColor(PREFS.clPreview)
                PPt = New dPoint(MouseX, MouseY, 0)
                If NObjs > 0 Then       'Draw largest circle fitting inside the selected profile
                    ' prFile1 is rebuilt from the selection on every frame. SelectAll marks every
                    ' copy, and BreakArcs splits the arcs with a tolerance of 0.0002 before
                    ' FitCircleInsideProfile receives the profile and the mouse point.
                    ReDim prFile1(0)
                    CopySelected(gFile, prFile1)
                    SelectAll(prFile1)
                    BreakArcs(prFile1, 0.0002)
                    lEntity = FitCircleInsideProfile(prFile1, PPt)
                    ' The result is drawn as a circle only when it is an arc. The centre marker
                    ' and the entity info are shown whatever type comes back.
                    Select Case lEntity.Type
                        Case entType.CCWArc, entType.CWArc
                            GrDrawArc(VP, gr, lEntity, MyPen)
                    End Select
                    DrawArcCenter(VP, gr, lEntity, MyPen)
                    ShowEntityInfo(lEntity, False)
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_ELLIPSE
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    tArc.Center = PPoints(1)
                    ' The circle radius is the vertical mouse offset. s1, the horizontal offset
                    ' divided by the vertical offset, is passed with it to GrDrawEllipse, and the
                    ' StartRadius check skips drawing when that radius is zero. Example: centre
                    ' (0,0) and mouse (6,3) give radius 3 and s1 = 2.
                    tArc.StartPt.X = tArc.Center.X
                    tArc.StartPt.Y = tArc.Center.Y + Math.Abs(MouseY - tArc.Center.Y)
                    tArc.EndPt = tArc.StartPt
                    tArc.Type = entType.CWArc
                    If tArc.StartRadius > 0 Then
                        s1 = (MouseX - PPoints(1).X) / (MouseY - PPoints(1).Y)
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawEllipse(VP, gr, tArc, MyPen, s1)
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_ELLIPSE_FROM_CORNER
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    ' When drawn from a corner, the centre is the midpoint of the two corners and
                    ' the radius is half the vertical span. Example: corners (0,0) and (8,4) give
                    ' centre (4,2), radius 2 and s1 = 2.
                    tArc.Center.X = (PPoints(1).X + MouseX) / 2
                    tArc.Center.Y = (PPoints(1).Y + MouseY) / 2
                    tArc.StartPt.X = tArc.Center.X
                    tArc.StartPt.Y = tArc.Center.Y + Math.Abs(MouseY - PPoints(1).Y) / 2
                    tArc.EndPt = tArc.StartPt
                    tArc.Type = entType.CWArc
                    If tArc.StartRadius > 0 Then
                        s1 = (MouseX - PPoints(1).X) / (MouseY - PPoints(1).Y)
                        MyPen.Color = LongToColor(PREFS.clPreview)
                        GrDrawEllipse(VP, gr, tArc, MyPen, s1)
                    End If
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_ARCCW,
                cmdType.CMD_ARCCCW
                ' The first stage shows the full circle the arc will lie on: centred on the first
                ' point, with its radius reaching the mouse.
                If NPoints = 1 Then 'P1=Ctr,P2=1stP,P3=Sweep angle
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    tArc = New GeometryEntity(entType.CWArc, PPt, PPt, PPoints(1), 0, 0, -1)
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)

                ElseIf NPoints = 2 Then 'GetAngle, End=P3
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    tArc.Center = PPoints(1)
                    tArc.StartPt = PPoints(2)
                    tArc.EndPt.X = MouseX
                    tArc.EndPt.Y = MouseY
                    ' The end is moved onto the circle at the mouse's angle, so the radius set by
                    ' the second point stays fixed however far away the mouse is. The command type
                    ' then chooses CW or CCW.
                    tArc.EndPt = GetPointOnCircle(tArc, GetAngle(tArc.Center, tArc.EndPt))
                    If ActiveCommand = cmdType.CMD_ARCCW Then
                        tArc.Type = entType.CWArc
                    Else
                        tArc.Type = entType.CCWArc
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                    ' After the arc is drawn, tArc only carries the two ends of a radius line from
                    ' the centre. That line runs to the mouse when the check below holds, and
                    ' otherwise to the arc's end point.
                    tArc.StartPt = tArc.Center
                    PPt = New dPoint(MouseX, MouseY, 0)
                    If tArc.StartPt.DistanceTo(PPt) > tArc.StartRadius Then
                        tArc.EndPt.X = MouseX
                        tArc.EndPt.Y = MouseY
                    End If
                    GrTranslate(VP, tArc.StartPt, tempX1, tempY1, tArc.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_ARCCW_3PT, _
                cmdType.CMD_ARCCCW_3PT
                If NPoints = 1 Then 'P1=Start Pt,P2=Mid Pt,P3=End Pt
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                ElseIf NPoints = 2 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The mouse is first tried as the middle point between the two picks. If its
                    ' angle falls outside that arc's sweep, the arc is rebuilt with the mouse as
                    ' the end point instead.
                    tArc = GetArc3Point(PPoints(1), PPt, PPoints(2))
                    ' The type is set before the sweep test because the direction decides which
                    ' angles lie within the sweep. It is set again afterwards because GetArc3Point
                    ' returns a new entity.
                    If ActiveCommand = cmdType.CMD_ARCCW_3PT Then
                        tArc.Type = entType.CWArc
                    Else
                        tArc.Type = entType.CCWArc
                    End If
                    If tArc.WithinSweep(GetAngle(tArc.Center, PPt)) = False Then
                        tArc = GetArc3Point(PPoints(1), PPoints(2), PPt)
                    End If
                    If ActiveCommand = cmdType.CMD_ARCCW_3PT Then
                        tArc.Type = entType.CWArc
                    Else
                        tArc.Type = entType.CCWArc
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    DrawArcCenter(VP, gr, tArc, MyPen)
                    ShowEntityInfo(tArc, False)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_SPLINE
                MyPen.Color = LongToColor(PREFS.clPreview)
                ' No mouse position is passed to GrDrawSpline. The spline comes from whatever it
                ' reads itself.
                GrDrawSpline(VP, gr, MyPen)
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_VCARVE
                ' V-carve previews only with one selected object, and this case draws no
                ' crosshair.
                If NObjs = 1 Then
                    tFile1 = CreateVCarvePreview()
                    DrawPreviewShape(gr, tFile1)
                End If

            Case cmdType.CMD_TEXT 'Draw text
                If strDrawText <> "" Then
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The text geometry is built only while ActiveText.gFile holds nothing but
                    ' slot 0. Later mouse moves reuse that geometry and only shift it instead of
                    ' rebuilding it.
                    If UBound(ActiveText.gFile) = 0 Then
                        With ActiveText
                            .Text = strDrawText
                            .Height = CurCFG.DrawTextHeight
                            .Mirror = CurCFG.DrawTextMirror
                            .Spacing = CurCFG.DrawTextSpacing
                            .Location = ZeroPt
                            'Draw text content, either free or profile drawn
                            If GetSelectionCount(gFile) = 0 Then
                                ' With nothing selected, the text is laid out freely from ZeroPt.
                                ' Otherwise it follows the selected entities copied into tFile2.
                                ' Both results are passed to VC_RemoveCoLinear with 0.001.
                                ActiveText.gFile = StringToGeometry(ActiveText)
                                VC_RemoveCoLinear(ActiveText.gFile, 0.001)
                            Else
                                CopySelected(gFile, tFile2)
                                ActiveText.gFile = StringAlongProfile(ActiveText, tFile2)
                                VC_RemoveCoLinear(ActiveText.gFile, 0.001)
                            End If
                        End With
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    ' Along a profile, the text is drawn where it was laid out. Otherwise each
                    ' entity is shifted by the mouse point, because the free layout starts at
                    ' ZeroPt. Types below 2 are drawn as straight segments and all others as arcs.
                    If bDrawTextAlongProfile Then
                        For n = 1 To UBound(ActiveText.gFile)
                            If ActiveText.gFile(n).Type < 2 Then
                                GrTranslate(VP, ActiveText.gFile(n).StartPt, tempX1, tempY1, ActiveText.gFile(n).EndPt, tempX2, tempY2)
                                gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            Else
                                GrDrawArc(VP, gr, ActiveText.gFile(n), MyPen)
                            End If
                        Next
                    Else
                        For n = 1 To UBound(ActiveText.gFile)
                            lEntity = ShiftEntity(ActiveText.gFile(n), PPt)
                            If lEntity.Type < 2 Then
                                GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                                gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            Else
                                GrDrawArc(VP, gr, lEntity, MyPen)
                            End If
                        Next
                    End If
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            ' Trim and split draw no preview and no crosshair. The plain copy of the saved bitmap
            ' is still shown at the end.
            Case cmdType.CMD_TRIM

            Case cmdType.CMD_SPLIT

            Case cmdType.CMD_SHOW_SEQUENCE 'Highlight the entity nearest the mouse and the next visible one
                MyPen.Color = LongToColor(PREFS.clPreview)
                MyPen.Width = 3
                ' The start point of the entity that GetNextVisibleEntity returns for 1 gets an
                ' 8-pixel square with a cross, drawn with the width-3 pen.
                n = GetNextVisibleEntity(1)
                If n > 0 Then
                    GrTranslate(VP, gFile(n).StartPt, mX, mYpos)
                    gr.DrawRectangle(MyPen, mX - 4, mYpos - 4, 8, 8)
                    gr.DrawLine(MyPen, mX - 4, mYpos, mX + 4, mYpos)
                    gr.DrawLine(MyPen, mX, mYpos - 4, mX, mYpos + 4)
                End If
                ' MouseCurrentX and MouseCurrentY are used here instead of the snapped MouseX and
                ' MouseY.
                PPt = New dPoint(MouseCurrentX, MouseCurrentY, 0)
                HLIndex = FindNearestEntity(gFile, PPt, 0, False)
                ' Any index below 1 becomes 0, and gFile(0) is then looked up like any other
                ' entity. The "Showing entity index" part of the message is added only for an
                ' index above 0.
                If HLIndex < 1 Then HLIndex = 0
                sMsg = ""
                If HLIndex > 0 Then sMsg = "Showing entity index " & HLIndex
                lEntity = gFile(HLIndex)
                If DXFLayers(lEntity.Layer).Enable Then
                    Select Case lEntity.Type
                        Case entType.Rapid, entType.Feed
                            GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        Case entType.CWArc, entType.CCWArc
                            GrDrawArc(VP, gr, lEntity, MyPen)
                        Case entType.Point
                            GrDrawPoint(VP, gr, lEntity, MyPen)
                    End Select
                End If
                ' The scan moves forward to the first later entity whose layer is enabled, draws
                ' it and adds its index to the message. Example: nearest entity 5, with entity 6
                ' on a disabled layer, gives "Showing entity index 5 and 7".
                HLIndex = HLIndex + 1
                Do While HLIndex <= UBound(gFile)
                    lEntity = gFile(HLIndex)
                    If DXFLayers(lEntity.Layer).Enable Then
                        Select Case lEntity.Type
                            Case entType.Rapid, entType.Feed
                                GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                                gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            Case entType.CWArc, entType.CCWArc
                                GrDrawArc(VP, gr, lEntity, MyPen)
                            Case entType.Point
                                GrDrawPoint(VP, gr, lEntity, MyPen)
                        End Select
                        sMsg = sMsg & " and " & HLIndex
                        Exit Do
                    End If
                    HLIndex = HLIndex + 1
                Loop
                frmMain.stMessage.Text = sMsg
                frmMain.sBar.Refresh()

            Case cmdType.CMD_JOIN 'Show the two selected entities joined
                If NObjs = 2 Then
                    ' The work is done on a clone of gFile so that JoinEntities can change the two
                    ' entities for the preview. The two originals are then drawn over the result
                    ' at width 2.
                    tFile1 = gFile.Clone
                    ' MouseCurrentX and MouseCurrentY are used here rather than the snapped MouseX
                    ' and MouseY.
                    PPt = New dPoint(MouseCurrentX, MouseCurrentY, 0)
                    JoinEntities(tFile1(PObj(1)), PPoints(1), tFile1(PObj(2)), PPoints(2), PPt)
                    DrawPreviewShape(gr, tFile1)
                    MyPen.Width = 2
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    lEntity = gFile(PObj(1))
                    If lEntity.Type < 2 Then
                        GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                        gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    Else
                        GrDrawArc(VP, gr, lEntity, MyPen)
                    End If
                    lEntity = gFile(PObj(2))
                    If lEntity.Type < 2 Then
                        GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                        gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    Else
                        GrDrawArc(VP, gr, lEntity, MyPen)
                    End If
                End If

            Case cmdType.CMD_CREATE_DOGBONE 'Show dog bone relief arc in the corner of two lines
                PPt = New dPoint(MouseX, MouseY, 0)
                ReDim tFile1(0)
                If NObjs = 2 Then
                    tL = gFile(PObj(1))
                    tL2 = gFile(PObj(2))
                    ' A relief is drawn only when the two lines intersect. tPt1 is the
                    ' intersection, and tPt2 and tPt3 are the ends of each line that lie farther
                    ' from it.
                    If LineIntersect(tL, tL2, tPt1) Then
                        If tPt1.DistanceTo(tL.StartPt) > tPt1.DistanceTo(tL.EndPt) Then
                            tPt2 = tL.StartPt
                        Else
                            tPt2 = tL.EndPt
                        End If
                        If tPt1.DistanceTo(tL2.StartPt) > tPt1.DistanceTo(tL2.EndPt) Then
                            tPt3 = tL2.StartPt
                        Else
                            tPt3 = tL2.EndPt
                        End If
                        ' The arc centre is placed lDist along the bisector tL3. lDist comes from
                        ' CurCFG.DogBoneRadius or, when that is 0, from the mouse distance to
                        ' tL3's start. The arc starts and ends at tL3's start, so it is a full
                        ' circle through that point.
                        GetBisectorLine(tL, tL2, tL3)
                        If CurCFG.DogBoneRadius = 0 Then
                            lDist = tL3.StartPt.DistanceTo(PPt)
                        Else
                            lDist = CurCFG.DogBoneRadius
                        End If
                        tL3.EndPt = GetPointOnLine(tL3, lDist)
                        lEntity = New GeometryEntity(entType.CWArc, tL3.StartPt, tL3.StartPt, tL3.EndPt, 0, 0, -1)
                        tA2 = lEntity
                        ' A line is cut only when GetLAIntersect returns 1. The end that equals
                        ' tL3's start is the one moved, to whichever intersection differs from
                        ' tL3's start, and the arc's matching end follows it.
                        If GetLAIntersect(tL, lEntity, tPt4, tPt5) = 1 Then
                            If tL.StartPt = tL3.StartPt Then
                                If tPt4 <> tL3.StartPt Then
                                    tL.StartPt = tPt4
                                ElseIf tPt5 <> tL3.StartPt Then
                                    tL.StartPt = tPt5
                                End If
                                tA2.StartPt = tL.StartPt
                            Else
                                If tPt4 <> tL3.StartPt Then
                                    tL.EndPt = tPt4
                                ElseIf tPt5 <> tL3.StartPt Then
                                    tL.EndPt = tPt5
                                End If
                                tA2.EndPt = tL.EndPt
                            End If
                        End If
                        If GetLAIntersect(tL2, lEntity, tPt4, tPt5) = 1 Then
                            If tL2.StartPt = tL3.StartPt Then
                                If tPt4 <> tL3.StartPt Then
                                    tL2.StartPt = tPt4
                                ElseIf tPt5 <> tL3.StartPt Then
                                    tL2.StartPt = tPt5
                                End If
                                tA2.StartPt = tL2.StartPt
                            Else
                                If tPt4 <> tL3.StartPt Then
                                    tL2.EndPt = tPt4
                                ElseIf tPt5 <> tL3.StartPt Then
                                    tL2.EndPt = tPt5
                                End If
                                tA2.EndPt = tL2.EndPt
                            End If
                        End If
                        ' The relief arc starts out as CW and is switched to CCW when tL3's angle
                        ' lies within that CW sweep.
                        If tA2.WithinSweep(tL3.LineAngle) Then
                            tA2.Type = entType.CCWArc
                        End If
                        ' The three pieces go into slots 1 to 3, with slot 0 unused, which is the
                        ' layout DrawPreviewShape reads.
                        ReDim tFile1(3)
                        tFile1(1) = tL
                        tFile1(2) = tA2
                        tFile1(3) = tL2
                        DrawPreviewShape(gr, tFile1)
                    End If
                    ShowPointInfo(tPt1, CSng(tPt2.X), CSng(tPt2.Y))
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_EXTEND
                If NObjs = 1 Then
                    Select Case gFile(PObj(1)).Type
                        Case entType.CCWArc, entType.CWArc
                            If (snapped = False) And (Shift And 1) <> 0 Then
                                SnapToOrtho(gFile(PObj(1)).Center.X, gFile(PObj(1)).Center.Y, MouseX, MouseY)
                            End If
                            tArc = gFile(PObj(1))
                            PPt = New dPoint(MouseX, MouseY, 0)
                            ' A mouse inside the arc is moved out onto its circle at the same
                            ' angle; a mouse outside it is left where it is. The radius line is
                            ' then drawn from that point to the centre.
                            If tArc.Center.DistanceTo(PPt) < tArc.StartRadius Then
                                PPt = GetPointOnCircle(tArc, GetAngle(tArc.Center, PPt))
                            End If
                            GrTranslate(VP, PPt, tempX1, tempY1, tArc.Center, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            ' ExtendingEnd chooses which end moves to the mouse angle. The other
                            ' end keeps its place.
                            If ExtendingEnd Then
                                tArc.EndPt = GetPointOnCircle(tArc, GetAngle(tArc.Center, PPt))
                                ShowEntityInfo(tArc, False)
                            Else
                                tArc.StartPt = GetPointOnCircle(tArc, GetAngle(tArc.Center, PPt))
                                ShowEntityInfo(tArc, False)
                            End If
                            MyPen.Color = LongToColor(PREFS.clPreview)
                            GrDrawArc(VP, gr, tArc, MyPen)
                        Case entType.Rapid, entType.Feed
                            tL = gFile(PObj(1))
                            PPt = New dPoint(MouseX, MouseY, 0)
                            ' tPt1 is the foot of the perpendicular from the mouse on the line.
                            ' The preview runs from the fixed end to that foot, and ExtendingEnd
                            ' keeps the start fixed.
                            tPt1 = PointPerp(tL, PPt)
                            GrTranslate(VP, tPt1, tempX2, tempY2, MouseX, MouseY, tempX1, tempY1)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                            If ExtendingEnd Then
                                GrTranslate(VP, tL.StartPt, tempX1, tempY1, tPt1, tempX2, tempY2)
                                gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                                ShowPointInfo(tL.StartPt, CSng(tPt1.X), CSng(tPt1.Y))
                            Else
                                GrTranslate(VP, tL.EndPt, tempX1, tempY1, tPt1, tempX2, tempY2)
                                gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                                ShowPointInfo(tL.EndPt, CSng(tPt1.X), CSng(tPt1.Y))
                            End If
                    End Select
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_OFFSET  'Show offset line parallel to nearest line to mouse cursor
                If NObjs = 1 Then
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The entity nearest the mouse decides the side of the offset and, when no
                    ' fixed distance is set, its size.
                    HLIndex = FindNearestEntity(gFile, PPt, 0, True)   'get nearest object to prompt correct radius
                    If HLIndex < 1 Then HLIndex = 0
                    ' Exits before the bitmap is assigned, so the previous frame stays on screen
                    ' while the nearest entity is a point; the unused copy is disposed.
                    If gFile(HLIndex).IsPoint Then gr.Dispose() : tmpBMP.Dispose() : Exit Sub
                    ' A positive CurCFG.OffsetDistance is used as it is. Otherwise the mouse's
                    ' distance to the nearest line or arc becomes the offset.
                    If CurCFG.OffsetDistance > 0 Then
                        s = CurCFG.OffsetDistance
                    ElseIf gFile(HLIndex).IsLine Then
                        s = GetClosestDistL(gFile(HLIndex), PPt)
                    Else
                        s = GetClosestDistA(gFile(HLIndex), PPt)
                    End If
                    ' The sign follows the mouse side. It is negative when the mouse is not to the
                    ' left of a line, inside a CW arc, or outside a CCW arc. Example: line (0,0)
                    ' to (10,0), mouse (5,-3), no fixed distance: the distance 3 becomes -3.
                    If gFile(HLIndex).IsLine Then
                        If IsLeft(gFile(HLIndex).StartPt, gFile(HLIndex).EndPt, PPt) = False Then
                            s = -s
                        End If
                    ElseIf gFile(HLIndex).IsArc Then
                        If gFile(HLIndex).Type = entType.CWArc Then
                            If gFile(HLIndex).StartRadius > gFile(HLIndex).Center.DistanceTo(PPt) Then
                                s = -s
                            End If
                        Else
                            If gFile(HLIndex).StartRadius < gFile(HLIndex).Center.DistanceTo(PPt) Then
                                s = -s
                            End If
                        End If
                    End If
                    ' While OffsetInProgress is set, the existing prFile1 is redrawn as it stands
                    ' and OffsetPath is not run again. If prFile1 is Nothing, it first becomes an
                    ' empty list.
                    If OffsetInProgress Then
                        If IsNothing(prFile1) Then ReDim prFile1(0)
                        DrawPreviewShape(gr, prFile1)
                    Else
                        ReDim prFile1(0)
                        CopySelected(gFile, prFile1)
                        prFile1 = OffsetPath(prFile1, s, True, False)
                        DrawPreviewShape(gr, prFile1)
                    End If
                    ' The status bar shows the signed distance in use, formatted with vF.
                    frmMain.SetStatusBarMessage("Offset distance = " & Format(s, vF))
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_SHEAR
                If NPoints = 1 Then
                    CopySelected(gFile, tFile1)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The shear factor is the X movement divided by the first point's Y. Example:
                    ' first point (0,10) and mouse X 5 give 0.5.
                    s = (PPt.X - PPoints(1).X) / PPoints(1).Y
                    ShearGeometry(tFile1, s, False)
                    DrawPreviewShape(gr, tFile1)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_MOVE_POINT
                If NPoints = 1 Then
                    ' The whole file is cloned, and MovePoint then moves PPoints(1) to the mouse
                    ' in that copy.
                    tFile1 = gFile.Clone
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    PPt = New dPoint(MouseX, MouseY, 0)
                    MovePoint(tFile1, PPoints(1), PPt)
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    For n = 1 To UBound(tFile1)
                        lEntity = tFile1(n)
                        If DXFLayers(lEntity.Layer).Enable Then
                            Select Case lEntity.Type
                                Case entType.Rapid, entType.Feed
                                    GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                                Case entType.CCWArc, entType.CWArc
                                    GrDrawArc(VP, gr, lEntity, MyPen)
                                    ' Arc centres are shown only for arcs whose start or end now
                                    ' lies exactly on the mouse point.
                                    If PPt.DistanceTo(lEntity.StartPt) = 0 Or PPt.DistanceTo(lEntity.EndPt) = 0 Then
                                        DrawArcCenter(VP, gr, lEntity, MyPen)
                                    End If
                                Case entType.Point
                                    GrDrawPoint(VP, gr, lEntity, MyPen)
                            End Select
                        End If
                    Next
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_FILLET
                If NObjs = 2 Then 'show new fillet
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The l from FindNearestEntity becomes the fillet radius. Of the tangent
                    ' circles, the one nearest the mouse is used, and it is drawn only when
                    ' FilletEntities returns True for the copies in tFile1.
                    FindNearestEntity(gFile, PPt, l, True)
                    ReDim tFile1(2)
                    tFile1(1) = gFile(PObj(1))
                    tFile1(2) = gFile(PObj(2))
                    n = GetCircleTanTanRadius(tFile1(1), tFile1(2), l, tP1)
                    If n > 0 Then
                        tA = GetNearestCircle(PPt, tP1)
                        If FilletEntities(tFile1(1), PPoints(1), tFile1(2), PPoints(2), tA) Then
                            ShowEntityInfo(tA, False)
                            MyPen.Color = LongToColor(PREFS.clPreview)
                            GrDrawArc(VP, gr, tA, MyPen)
                            DrawArcCenter(VP, gr, tA, MyPen)
                        End If
                    End If
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_CHAMFER
                If NObjs = 2 Then 'show new chamfer line
                    PPt = New dPoint(MouseX, MouseY, 0)
                    FindNearestEntity(gFile, PPt, l, True)
                    ReDim tFile1(2)
                    tFile1(1) = gFile(PObj(1))
                    tFile1(2) = gFile(PObj(2))
                    n = GetCircleTanTanRadius(tFile1(1), tFile1(2), l, tP1)
                    If n > 0 Then
                        tA = GetNearestCircle(PPt, tP1)
                        If FilletEntities(tFile1(1), PPoints(1), tFile1(2), PPoints(2), tA) Then
                            ' The chamfer is the straight line joining the two ends of the fillet
                            ' arc, so the same radius logic sets its size.
                            lEntity = New GeometryEntity(entType.Feed, tA.StartPt, tA.EndPt, New dPoint, 0, 0, -1)
                            ShowEntityInfo(lEntity, False)
                            MyPen.Color = LongToColor(PREFS.clPreview)
                            GrTranslate(VP, lEntity.StartPt, tempX1, tempY1, lEntity.EndPt, tempX2, tempY2)
                            gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                        End If
                    End If
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_ADJUST_RADIUS
                If NObjs = 1 Then
                    PPt = New dPoint(MouseX, MouseY, 0)
                    tA = gFile(PObj(1))
                    ' A closed circle, whose start equals its end, gets a new radius equal to the
                    ' mouse's distance from its centre. An open arc keeps its ends and takes the
                    ' centre of the circle through start, mouse and end.
                    If gFile(PObj(1)).StartPt.DistanceTo(gFile(PObj(1)).EndPt) = 0 Then
                        tA = CreateCircle(tA.Center, tA.Center.DistanceTo(PPt))
                    Else
                        tA.Center = GetArcCenterFrom3Points(tA.StartPt, PPt, tA.EndPt)
                    End If
                    MyPen.Color = LongToColor(PREFS.clPreview)
                    GrDrawArc(VP, gr, tA, MyPen)
                    DrawArcCenter(VP, gr, tA, MyPen)
                    ShowEntityInfo(tA, False)
                    DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
                End If

            Case cmdType.CMD_SHIFT 'Draw selected geometry moved to the mouse position
                PPt = New dPoint(MouseX, MouseY, 0)
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    CopySelected(gFile, tFile1)
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, PPt.X, PPt.Y)
                    ' The shift is the mouse position minus the first point, applied to the
                    ' selected copy. Example: first point (2,2) and mouse (5,6) move everything by
                    ' (3,4).
                    tPt2 = New dPoint(PPt.X - PPoints(1).X, PPt.Y - PPoints(1).Y, 0)
                    ShiftGeometry(tFile1, tPt2, False, False)
                    DrawPreviewShape(gr, tFile1)
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                End If
                DrawCrossHair(VP, gr, CSng(PPt.X), CSng(PPt.Y), snapped)

            Case cmdType.CMD_ROTATE 'Draw selected geometry rotated about the first point
                If NPoints > 0 Then
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                If NPoints = 2 Then
                    CopySelected(gFile, tFile1)
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The rotation is the mouse's angle minus the second point's angle, both
                    ' measured from the first point, then turned into degrees. Example: first
                    ' (0,0), second (10,0) and mouse (0,10) give 90.
                    s1 = GetAngle(PPoints(1), PPoints(2))
                    s2 = GetAngle(PPoints(1), PPt)
                    SelectAll(tFile1)
                    RotateGeometry(tFile1, PPoints(1), (s2 - s1) / RadCnvt, False, True)
                    DrawPreviewShape(gr, tFile1)
                End If
                If NPoints > 0 Then
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, MouseX, MouseY, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_MIRROR 'Draw mirrored geometry along line selected
                If NPoints = 1 Then
                    CopySelected(gFile, tFile1)
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    tL.StartPt = PPoints(1)
                    tL.EndPt = New dPoint(MouseX, MouseY, 0)
                    ' When the mouse is on the first point the axis has zero length, so nothing is
                    ' mirrored and only the axis line is drawn.
                    If tL.StartPt <> tL.EndPt Then
                        MirrorGeometry(tFile1, tL, False)
                        DrawPreviewShape(gr, tFile1)
                    End If
                    GrTranslate(VP, tL.StartPt, tempX1, tempY1, tL.EndPt, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_SCALE 'Draw scaled geometry with scale set by linear click with centre at first selected point
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                ElseIf NPoints = 2 Then
                    CopySelected(gFile, tFile1)
                    If snapped = False And (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                    End If
                    PPt = New dPoint(MouseX, MouseY, 0)
                    ' The scale is the mouse distance divided by the reference distance from the
                    ' first point to the second. Example: a reference of 10 with the mouse 25 away
                    ' gives 2.5 in both X and Y.
                    s = PPoints(1).DistanceTo(PPt) / PPoints(1).DistanceTo(PPoints(2))
                    ScaleGeometry(tFile1, PPoints(1), s, s, False)
                    DrawPreviewShape(gr, tFile1)
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)

            Case cmdType.CMD_COPY
                PPt = New dPoint(MouseX, MouseY, 0)
                If NPoints = 1 Then
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    CopySelected(gFile, tFile1)
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, PPt.X, PPt.Y)
                    tPt2 = New dPoint(PPt.X - PPoints(1).X, PPt.Y - PPoints(1).Y, 0)
                    ' This preview matches the shift preview except that True is passed as
                    ' ShiftGeometry's third argument instead of False.
                    ShiftGeometry(tFile1, tPt2, True, False)
                    DrawPreviewShape(gr, tFile1)
                    ShowPointInfo(PPoints(1), CSng(PPt.X), CSng(PPt.Y))
                End If
                DrawCrossHair(VP, gr, CSng(PPt.X), CSng(PPt.Y), snapped)

            Case cmdType.CMD_MEASURE_ANGLE
                If NPoints > 0 Then
                    If (snapped = False) And (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, MouseX, MouseY)
                End If
                ' With one point, the angle is measured from the +X direction at that point, and
                ' the dashed reference line is as long as the mouse distance.
                If NPoints = 1 Then        'Draw Arc
                    'get radius
                    lDist = PPoints(1).DistanceTo(New dPoint(MouseX, MouseY, 0))
                    'set line width and dash style
                    MyPen.Width = 2
                    MyPen.DashStyle = Drawing2D.DashStyle.Dash
                    'Draw lines to show radius
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, PPoints(1).X + lDist, PPoints(1).Y, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, MouseX, MouseY, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    'draw arc
                    tArc.Center = PPoints(1)
                    ' The arc sits at 80 percent of the mouse distance and runs CCW from the
                    ' reference direction to the mouse direction, so it stays between the two
                    ' dashed lines.
                    tArc.StartPt = New dPoint(PPoints(1).X + lDist * 0.8, PPoints(1).Y, 0)
                    tArc.EndPt = GetPointAtAngle(PPoints(1), GetAngle(PPoints(1), New dPoint(MouseX, MouseY, 0)), lDist * 0.8)
                    tArc.Type = entType.CCWArc
                    GrDrawArc(VP, gr, tArc, MyPen)
                    'draw center point marker
                    MyPen.Width = 1
                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                ElseIf NPoints = 2 Then     'Draw Arc
                    'get radius
                    lDist = PPoints(1).DistanceTo(New dPoint(MouseX, MouseY, 0))
                    'set line width and dash style
                    MyPen.Width = 2
                    MyPen.DashStyle = Drawing2D.DashStyle.Dash
                    'Draw lines to show radius
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, PPoints(2), tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    GrTranslate(VP, PPoints(1), tempX1, tempY1, MouseX, MouseY, tempX2, tempY2)
                    gr.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    'draw arc
                    tArc = New GeometryEntity(entType.CCWArc, ZeroPt, ZeroPt, PPoints(1), 0, 0, -1)
                    ' With two points, the reference direction runs from the first point to the
                    ' second, and the arc starts on that line at 80 percent of the mouse distance.
                    tArc.StartPt = GetPointOnLine(PPoints(1), PPoints(2), lDist * 0.8)
                    tArc.EndPt = GetPointAtAngle(PPoints(1), GetAngle(PPoints(1), New dPoint(MouseX, MouseY, 0)), lDist * 0.8)
                    GrDrawArc(VP, gr, tArc, MyPen)
                    'draw center and click point markers
                    MyPen.Width = 1
                    ' Width and dash style are reset so the point markers are drawn solid and
                    ' thin.
                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                    DrawPointMarker(VP, gr, PPoints(1), MyPen)
                    DrawPointMarker(VP, gr, PPoints(2), MyPen)
                    ShowPointInfo(PPoints(1), MouseX, MouseY)
                End If
                DrawCrossHair(VP, gr, MouseX, MouseY, snapped)
        End Select

        ' The finished frame replaces the picture box image, and the frame it replaces is disposed
        ' unless it is the saved view.
        oldImage = frmMain.Pic1.Image
        frmMain.Pic1.Image = tmpBMP
        frmMain.Pic1.Refresh()
        If oldImage IsNot Nothing AndAlso oldImage IsNot modPlot.savedBMP AndAlso oldImage IsNot modPlot.ViewBMP Then oldImage.Dispose()
        tmpBMP = Nothing
    End Sub
    ''' <summary>
    ''' Draws an entity list from index 1 upward, using layer and selection colours and marking
    ''' where chains start. PPoint keeps the end of the last entity drawn on an enabled layer, so
    ''' entities on disabled layers neither break nor join a chain.
    ''' </summary>
    Private Sub DrawPreviewShape(ByRef g As Graphics, ByRef tFile() As GeometryEntity)

        Dim tArc As GeometryEntity
        Dim MyPen As New Pen(LongToColor(PREFS.clPreview), 1)
        Dim tempX1 As Single, tempY1 As Single, tempX2 As Single, tempY2 As Single
        Dim PPoint As dPoint


        For n As Integer = 1 To UBound(tFile)
            tArc = tFile(n)
            If DXFLayers(tArc.Layer).Enable Then
                If tArc.Selected = True Then
                    MyPen.Color = LongToColor(PREFS.clSelected)
                Else
                    MyPen.Color = LongToColor(PREFS.clPreview)
                End If
                MyPen.Width = 1
                ' The comparison gives True (-1) or False (0), and under Option Strict Off it is
                ' ANDed bitwise with ShowWhichPoints. Any non-zero setting draws the start marker
                ' whenever an entity does not begin at the previous end. Setting 2 draws the
                ' marker in the end-point colour on entities that do continue the chain.
                If (CurCFG.ShowWhichPoints And (PPoint <> tArc.StartPt)) <> 0 Then
                    MyPen.Color = LongToColor(PREFS.clStartPoints)
                    DrawChainStart(VP, g, tArc, MyPen)
                ElseIf CurCFG.ShowWhichPoints = 2 Then
                    MyPen.Color = LongToColor(PREFS.clEndPoints)
                    DrawChainStart(VP, g, tArc, MyPen)
                End If
                Select Case tArc.Type
                    Case entType.Point
                        GrDrawPoint(VP, g, tArc, MyPen)
                    Case entType.Rapid, entType.Feed
                        GrTranslate(VP, tArc.StartPt, tempX1, tempY1, tArc.EndPt, tempX2, tempY2)
                        g.DrawLine(MyPen, tempX1, tempY1, tempX2, tempY2)
                    Case entType.CWArc, entType.CCWArc
                        GrDrawArc(VP, g, tArc, MyPen)
                End Select
                PPoint = tArc.EndPt
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws a crosshair at a drawing position, in the object-snap colour when Snapped is True,
    ''' with a label for OSnapType, and then resets the picture box cursor.
    ''' </summary>
    Private Sub DrawCrossHair(ByVal VP As dViewport, ByVal g As Graphics, ByVal MouseX As Single, ByVal MouseY As Single, ByVal Snapped As Boolean)

        Dim myPen As New Pen(Color.Black, 1)
        Dim myFont As New Font("Arial", 10, FontStyle.Bold)
        Dim snapColor As Long
        Dim x1 As Single, y1 As Single, sX As Single, sY As Single


        'set line colour to use
        If Snapped = True Then
            snapColor = PREFS.clObjectSnap
        Else
            snapColor = PREFS.clCrossHair
        End If

        'set line color and width
        myPen.Width = 2
        myPen.Color = LongToColor(snapColor)

        'start showing new and remove old cross hair
        modPlot.GrTranslate(VP, MouseX, MouseY, sX, sY)
        ' Each arm runs from 5 to 20 pixels away from the centre, which leaves the pointer
        ' position itself uncovered.
        g.DrawLine(myPen, sX - 20, sY, sX - 5, sY)
        g.DrawLine(myPen, sX + 5, sY, sX + 20, sY)
        g.DrawLine(myPen, sX, sY - 20, sX, sY - 5)
        g.DrawLine(myPen, sX, sY + 5, sX, sY + 20)

        'show OSNap keyword
        If Snapped Then
            Dim mBrush As Brush = New SolidBrush(LongToColor(PREFS.clObjectSnap))
            ' The label box is 40 by 15 pixels, placed 5 pixels right of and 27 pixels above the
            ' centre, with the text starting 4 pixels in. An OSnapType value not listed leaves the
            ' box without text.
            x1 = sX + 5
            y1 = sY - 27
            g.FillRectangle(mBrush, x1, y1, 40, 15)
            x1 = x1 + 4
            Select Case OSnapType
                Case Snaps.sEnd
                    g.DrawString("End", myFont, Brushes.White, x1, y1)
                Case Snaps.sMid
                    g.DrawString("Mid", myFont, Brushes.White, x1, y1)
                Case Snaps.sInt
                    g.DrawString("Int", myFont, Brushes.White, x1, y1)
                Case Snaps.sCtr
                    g.DrawString("Ctr", myFont, Brushes.White, x1, y1)
                Case Snaps.sQuad
                    g.DrawString("Quad", myFont, Brushes.White, x1, y1)
                Case Snaps.sTan
                    g.DrawString("Tan", myFont, Brushes.White, x1, y1)
                Case Snaps.sPoint
                    g.DrawString("Point", myFont, Brushes.White, x1, y1)
            End Select
        End If

        'Make sure icon is defaulted properly
        frmMain.Pic1.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''''''''''''''''''''''''''''''''''''''
    'Draw command support sub/functions
    ''''''''''''''''''''''''''''''''''''''

    Public Sub GetDrawingPos(ByVal X As Integer, ByVal Y As Integer, ByRef dX As Single, ByRef dY As Single)
        'Get drawing coordinates at given pixel position
        dX = VP.Left + X / VP.Scale
        ' Pixel to drawing units: X is offset from VP.Left, and Y is flipped because pixel rows
        ' grow downward. Example: Left 10, Top 0, Height 100 and Scale 2 turn pixel (40,40) into
        ' (30,80).
        dY = VP.Top + VP.Height - Y / VP.Scale
    End Sub

    ''' <summary>
    ''' Returns iView moved by a pixel offset measured from savedVP. If the new Left or Top falls
    ''' outside plus or minus 32767, iView comes back unchanged.
    ''' </summary>
    Public Function MoveViewport(ByVal iView As dViewport, ByVal iX As Single, ByVal iY As Single) As dViewport

        'Move the viewport but stay within zoom extents
        MoveViewport = iView
        ' A drag to the right (positive iX) lowers Left in drawing units. Example: saved Left 100,
        ' iX 50 and Scale 2 give Left 75. A downward drag raises Top.
        MoveViewport.Left = savedVP.Left - iX / iView.Scale
        ' Right, Bottom and the centre point are worked out again from the new corner, so the
        ' width and height stay as they were in iView.
        MoveViewport.Right = MoveViewport.Left + MoveViewport.Width
        MoveViewport.Top = savedVP.Top + iY / iView.Scale
        MoveViewport.Bottom = MoveViewport.Top + MoveViewport.Height
        MoveViewport.CP.X = MoveViewport.Left + MoveViewport.Width / 2
        MoveViewport.CP.Y = MoveViewport.Top + MoveViewport.Height / 2
        If MoveViewport.Left > -32767 And MoveViewport.Left < 32767 And MoveViewport.Top > -32767 And MoveViewport.Top < 32767 Then Exit Function
        MoveViewport = iView
    End Function

End Module
