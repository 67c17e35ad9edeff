' Renders the drawing held in gFile onto bitmaps through the world-to-pixel mapping stored in a
' dViewport, and keeps that mapping in step with zooms, resizes and resets. DrawViewport and
' PrintViewport first clear a bitmap and lay down grid dots, dashed zero axes and dotted work-zero
' lines. They then walk the entities and draw each one through the shared helpers for points,
' chain-start arrows, arcs and colors, and every helper places pixels with the GrTranslate
' overloads. SetScale and CalcZoom only rewrite the dViewport fields, so a redraw has to follow
' them, while ZoomWindowExtents fits the view and redraws by itself. The module flag Plotting
' keeps a second render or reset from starting while one is running, and savedBMP holds the last
' finished frame so DrawEntity can overlay single entities without a full redraw.
Option Explicit On
Imports System.Diagnostics
Imports System.Drawing.Drawing2D
Imports SketchNC.modGeometry
Imports SketchNC.modGeometryDefinitions
Imports SketchNC.modSpline

Module modPlot
''' <summary>
''' Every routine here takes its viewport as a parameter, so changing this field alone does not move
''' what is drawn until it is passed in.
''' </summary>
Public VP As dViewport
''' <summary>
''' World window plus its pixel mapping. Left, Top, Right and Bottom, with Width and Height, are in
''' drawing units, and every routine here keeps Right = Left + Width and Bottom = Top + Height.
''' Scale is pixels per unit and PixelScale is its inverse, units per pixel. CP is the window center
''' in units, VP is the picture center in pixels, and pxWidth and pxHeight hold the picture size the
''' fields were last fitted to.
''' </summary>
Public Structure dViewport
    Public Left As Single
    Public Right As Single
    Public Top As Single
    Public Bottom As Single
    Public Width As Single
    Public Height As Single
    Public pxWidth As Single
    Public pxHeight As Single
    Public Scale As Single
    Public PixelScale As Single
    Public CP As sPoint
    Public VP As sPoint
End Structure

''' <summary>
''' Set when a render starts; cleared at its end and at each 200 ms progress checkpoint.
''' </summary>
Public PlotTriggered As Boolean
''' <summary>
''' Set by GrDrawArc while panning, when it uses a coarser step; GrPrintArc always clears it.
''' </summary>
Public RoughDraw As Boolean = False
''' <summary>
''' Re-entrancy guard. DrawViewport, PrintViewport and ResetViewport return at once while it is set,
''' and each of them holds it for the span of its own work.
''' </summary>
Public Plotting As Boolean
''' <summary>
''' When set, DrawViewport shows its partial image at the next 200 ms checkpoint, turns smoothing
''' off and starts the frame over.
''' </summary>
Public MouseDragging As Boolean
''' <summary>
''' Scratch color shared by DrawViewport, PrintViewport and GetObjectColor; each call overwrites it.
''' </summary>
Public pColor As Long
''' <summary>
''' Number of entities that DrawViewport judged visible and drew in its latest pass.
''' </summary>
Public rCount As Integer
Public SelActive As Boolean
Public selStart As Boolean
Public selCorner As sPoint
''' <summary>
''' Target of on-screen renders. After a finished render, savedBMP refers to this same object.
''' </summary>
Public ViewBMP As Bitmap
''' <summary>
''' Target of PrintViewport when no Graphics is passed in.
''' </summary>
Public PrintBMP As Bitmap
''' <summary>
''' Last finished frame. DrawEntity draws on a clone of it and then replaces it with that clone.
''' </summary>
Public savedBMP As Bitmap
Public tmpBMP As Bitmap
Public savedGFX As Graphics
Public savedVP As dViewport
Public MousePos As dPoint
Public LastMX As Single
Public LastMY As Single
Public PanActive As Boolean
Public PanStart As dPoint
Public PanCorner As dPoint
Public StartZoom As Boolean
Public ZoomActive As Boolean
Public ZoomCorner As sPoint
Public ZoomWidth As Single
Public ZoomHeight As Single

''' <summary>
''' Renders the scene into ViewBMP, or into g when one is given, and shows ViewBMP in Pic1. The
''' grid, zero axes and work-zero lines come first, then each visible entity with its color, width
''' and chain marker. Every 200 ms it checks for shutdown or a mouse drag; a drag shows the partial
''' frame and restarts from the clear.
''' </summary>
Public Sub DrawViewport(ByVal VP As dViewport, ByRef Pic1 As PictureBox, Optional ByVal g As Graphics = Nothing)
Dim i As Integer
Dim gObj2 As GeometryEntity
Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single
Dim DrawPt As Boolean, ArcRad As Double

Dim Pen1 As Pen
' ptStart carries the end point of the previously drawn entity, so a start point that differs from
' it marks a new chain. The first entity is compared with (-99, -99, 0), so it gets a marker
' unless it starts exactly there.
Dim ptStart As dPoint = New dPoint(-99, -99, 0)
Dim prevPt As dPoint = New dPoint(-99, -99, 0)
Dim GridDist As Single, Grad As Single
Dim gSX As Single, gSY As Single
Dim StartGX As Single, EndGX As Single
Dim StartGY As Single, EndGY As Single
Dim sw As Stopwatch = New Stopwatch()
' Progress interval in milliseconds for the abort and restart checks in the entity loop.
Dim elapsedMs As Single = 200

' Returns at once if a render is already running, if startup has not finished, or if the
' application is closing.
If Plotting = True Or StartupCompl = False Or AppClosing = True Then Exit Sub

Plotting = True

' Only a Graphics created here is disposed at the end; one passed in stays with the caller.
Dim ownG As Boolean = IsNothing(g)
If IsNothing(g) Then g = Graphics.FromImage(ViewBMP)
Pen1 = New Pen(Color.Black, 1)

If PREFS.EnableViewSmoothing Then
    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
Else
    g.SmoothingMode = Drawing2D.SmoothingMode.None
End If

PlotTriggered = True

' Errors from here on go to L5. L0 is also where a drag in progress restarts the frame.
On Error GoTo L5
L0:
' The stopwatch and the clear run again on each restart from L0, which wipes any partial frame.
sw.Restart()
g.Clear(LongToColor(PREFS.clBackColor))
If CurCFG.GridON Then ' Draw the grid using these settings
    'Draw GridLines--------------------------------------------------------------------

    Pen1.Color = LongToColor(PREFS.clGrid)
    Pen1.Width = 2

    ' The grid preferences are normalized in place: negatives become positive and zero becomes 1,
    ' so the doubling loops below can grow the spacing.
    PREFS.GridX = Math.Abs(PREFS.GridX)
    If PREFS.GridX = 0 Then PREFS.GridX = 1
    GridDist = PREFS.GridX

    PREFS.GridY = Math.Abs(PREFS.GridY)
    If PREFS.GridY = 0 Then PREFS.GridY = 1
    Grad = PREFS.GridY

    ' Spacing doubles until the dots fall at least 20 pixels apart, and the loop ends only with a
    ' positive VP.Scale. Example: GridX 1 at Scale 5 gives 5, then 10, then 20 pixels, so GridDist
    ' becomes 4.
    Do Until GridDist * VP.Scale >= 20
        GridDist = GridDist * 2
    Loop
    Do Until Grad * VP.Scale >= 20
        Grad = Grad * 2
    Loop

    If GridDist > 0 And Grad > 0 Then
          ' Columns start at the grid multiple one step before the left edge, after Fix truncates
          ' toward zero, and run one unit past the right edge. Rows do the same from the top.
          StartGX = (Fix(VP.Left / GridDist) * GridDist) - GridDist
          EndGX = Fix(VP.Left + VP.Width) + 1
          StartGY = (Fix(VP.Top / Grad) * Grad) - Grad
          EndGY = Fix(VP.Top + VP.Height) + 1

          For gSX = StartGX To EndGX Step GridDist
               For gSY = StartGY To EndGY Step Grad
                    GrTranslate(VP, gSX, gSY, V1, V2)
                    ' Each grid point is drawn as a one-pixel diagonal stroke, not as a line
                    ' across the view.
                    g.DrawLine(Pen1, V1, V2, V1 + 1, V2 + 1)
               Next
          Next

    End If
End If

'Draw zero lines----------------------------------------------------------------
Pen1.Width = 1
Pen1.DashStyle = DashStyle.Custom
Pen1.DashPattern = New Single() {4, 4, 4, 4}

Pen1.Color = LongToColor(PREFS.clZeroColor)

' The X axis is drawn only when Y = 0 lies inside the view. It reaches 2% of the width past each
' side, but never more than 100 units beyond the drawing extents.
If VP.Bottom > 0 And VP.Top < 0 Then
    gObj2.StartPt = New dPoint(VP.Left - VP.Width * 0.02, 0, 0)
    gObj2.EndPt = New dPoint(VP.Right + VP.Width * 0.02, 0, 0)
    If gObj2.StartPt.X < gExtents.mP.X - 100 Then gObj2.StartPt.X = gExtents.mP.X - 100
    If gObj2.EndPt.X > gExtents.pP.X + 100 Then gObj2.EndPt.X = gExtents.pP.X + 100


     GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
    g.DrawLine(Pen1, V1, V2, V3, V4)
End If

' The Y axis follows the same rule when X = 0 is inside the view. Its overshoot is also 2% of the
' width, and it stays within 100 units of the Y extents.
If VP.Left < 0 And VP.Right > 0 Then
    gObj2.StartPt = New dPoint(0, VP.Bottom + VP.Width * 0.02, 0)
    gObj2.EndPt = New dPoint(0, VP.Top - VP.Width * 0.02, 0)
    If gObj2.StartPt.Y > gExtents.pP.Y + 100 Then gObj2.StartPt.Y = gExtents.pP.Y + 100
    If gObj2.EndPt.Y < gExtents.mP.Y - 100 Then gObj2.EndPt.Y = gExtents.mP.Y - 100
    GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
    g.DrawLine(Pen1, V1, V2, V3, V4)
End If

'Draw work zero marks
Pen1.DashStyle = DashStyle.Dot

'draw horizontal work zero
If WorkZeroPt.Y <> 0 Then
    ' Reached only for a nonzero work-zero Y, since a zero Y would put this line on the X axis.
    ' The dotted line spans the view plus 2%, but stays within 100 units of WorkZeroPt.X on each
    ' side.
    If VP.Bottom > WorkZeroPt.Y And VP.Top < WorkZeroPt.Y Then
        gObj2.StartPt = New dPoint(VP.Left - VP.Width * 0.02, WorkZeroPt.Y, 0)
        gObj2.EndPt = New dPoint(VP.Right + VP.Width * 0.02, WorkZeroPt.Y, 0)
        If gObj2.StartPt.X < WorkZeroPt.X - 100 Then gObj2.StartPt.X = WorkZeroPt.X - 100
        If gObj2.EndPt.X > WorkZeroPt.X + 100 Then gObj2.EndPt.X = WorkZeroPt.X + 100
        GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
        g.DrawLine(Pen1, V1, V2, V3, V4)
    End If
End If

'draw vertical work zero
If WorkZeroPt.X <> 0 Then
    ' The vertical work-zero line follows the same rule and stays within 100 units above and below
    ' WorkZeroPt.Y.
    If VP.Left < WorkZeroPt.X And VP.Right > WorkZeroPt.X Then
        gObj2.StartPt = New dPoint(WorkZeroPt.X, VP.Bottom + VP.Width * 0.02, 0)
        gObj2.EndPt = New dPoint(WorkZeroPt.X, VP.Top - VP.Width * 0.02, 0)
        If gObj2.StartPt.Y > WorkZeroPt.Y + 100 Then gObj2.StartPt.Y = WorkZeroPt.Y + 100
        If gObj2.EndPt.Y < WorkZeroPt.Y - 100 Then gObj2.EndPt.Y = WorkZeroPt.Y - 100
        GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
        g.DrawLine(Pen1, V1, V2, V3, V4)
    End If
End If
Pen1.DashStyle = DashStyle.Solid

' Counts the entities drawn in this pass; it starts again from zero when a drag sends the frame
' back to L0.
rCount = 0

' gFile is walked from 1, so slot 0 is never drawn. Entities on disabled layers and types other
' than point, rapid, feed and the two arcs are skipped, and skipped entities leave ptStart
' unchanged.
For i = 1 To UBound(gFile)
    gObj2 = gFile(i)
    If DXFLayers(gObj2.Layer).Enable = False Then GoTo nxtL

    Select Case gObj2.Type
       Case entType.Point, entType.Rapid, entType.Feed, entType.CCWArc,
        entType.CWArc
    Case Else
        GoTo nxtL
    End Select

    If gObj2.Type = entType.Point Then
        DrawPt = False
        ' A point must lie strictly inside the view. The Top..Bottom test can use world Y directly
        ' because GrTranslate mirrors Y about CP.Y, which is the middle of that range.
        If gObj2.StartPt.X > VP.Left And gObj2.StartPt.X < VP.Right And gObj2.StartPt.Y > VP.Top And gObj2.StartPt.Y < VP.Bottom Then DrawPt = True
    ElseIf gObj2.Type = entType.Rapid Or gObj2.Type = entType.Feed Then
        ' A segment is dropped only when both of its ends lie beyond the same edge, so a segment
        ' passing outside a corner of the view can still be drawn.
        If gObj2.StartPt.X < VP.Left And gObj2.EndPt.X < VP.Left Then GoTo nxtL
        If gObj2.StartPt.X > VP.Right And gObj2.EndPt.X > VP.Right Then GoTo nxtL
        If gObj2.StartPt.Y > VP.Bottom And gObj2.EndPt.Y > VP.Bottom Then GoTo nxtL
        If gObj2.StartPt.Y < VP.Top And gObj2.EndPt.Y < VP.Top Then GoTo nxtL
        DrawPt = True
    ElseIf gObj2.Type = entType.CWArc Or gObj2.Type = entType.CCWArc Then
        ' An arc is tested by the square around its center with side twice its start radius, which
        ' contains the whole circle.
        ArcRad = gObj2.StartRadius()
        If gObj2.Center.X + ArcRad < VP.Left Then GoTo nxtL
        If gObj2.Center.X - ArcRad > VP.Right Then GoTo nxtL
        If gObj2.Center.Y - ArcRad > VP.Bottom Then GoTo nxtL
        If gObj2.Center.Y + ArcRad < VP.Top Then GoTo nxtL
        DrawPt = True
    Else
        DrawPt = True
    End If

    If DrawPt = True Then
        rCount += 1
        ' For a selected entity, the marker goes at a new chain start when any of the three
        ' selection view options asks for it. With ViewAllPointsWhenSelected or ShowWhichPoints =
        ' 2, joins inside a chain are marked too, in the selected color.
        If gObj2.Selected Then
            If (CurCFG.ViewStartPointsWhenSelected Or CurCFG.ViewAllPointsWhenSelected Or CurCFG.ShowWhichPoints = 1) And
                       ptStart <> gObj2.StartPt Then
                Pen1.Color = LongToColor(PREFS.clStartPoints)
                DrawChainStart(VP, g, gObj2, Pen1)
            Else
                If CurCFG.ViewAllPointsWhenSelected Or CurCFG.ShowWhichPoints = 2 Then
                    If gObj2.Selected Then
                        Pen1.Color = LongToColor(PREFS.clSelected)
                    Else
                        Pen1.Color = LongToColor(PREFS.clEndPoints)
                    End If
                    DrawChainStart(VP, g, gObj2, Pen1)
                End If
            End If
        Else
            ' For an unselected entity, ShowWhichPoints decides. When it is set and the entity
            ' starts a new chain, the start color is used; a value of 2 also marks joins in the
            ' end-point color.
            If (CurCFG.ShowWhichPoints And ptStart <> gObj2.StartPt) Then
                Pen1.Color = LongToColor(PREFS.clStartPoints)
                DrawChainStart(VP, g, gObj2, Pen1)
            ElseIf CurCFG.ShowWhichPoints = 2 Then
                Pen1.Color = LongToColor(PREFS.clEndPoints)
                DrawChainStart(VP, g, gObj2, Pen1)
            End If
        End If

        ' Selected entities draw 2 pixels wide in the selected color; all others draw 1 pixel wide
        ' in their resolved color.
        If gObj2.Selected Then
            pColor = PREFS.clSelected
            Pen1.Width = 2
        Else
            ' A negative Color holds an index in the form -(n + 1). With n = 256 the layer color
            ' is used, decoded the same way when it is itself negative; with n = 257 the
            ' preference color for the entity type is used; any other n is looked up in DXFColors.
            ' Example: -3 gives DXFColors(2). A zero or positive Color is used as it stands.
            If gObj2.Color < 0 Then
                pColor = Math.Abs(gObj2.Color) - 1
                If pColor = 256 Then
                    pColor = DXFLayers(gObj2.Layer).Color
                    If pColor < 0 Then
                        pColor = Math.Abs(pColor) - 1
                        pColor = DXFColors(pColor)
                    End If
                ElseIf pColor = 257 Then
                    Select Case gObj2.Type
                        Case entType.Rapid, entType.Feed
                            pColor = PREFS.clLineColor
                        Case entType.CWArc
                            pColor = PREFS.clArcCWColor
                        Case entType.CCWArc
                            pColor = PREFS.clArcCCWColor
                        Case entType.Point
                            pColor = PREFS.clPointColor
                    End Select
                Else
                    pColor = DXFColors(pColor)
                End If
            Else
                pColor = gObj2.Color
            End If
            Pen1.Width = 1
        End If

        Pen1.Color = LongToColor(pColor)

        Select Case gObj2.Type
            Case entType.Point
                GrDrawPoint(VP, g, gObj2, Pen1)
            Case entType.Rapid, entType.Feed
                GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
                g.DrawLine(Pen1, V1, V2, V3, V4)
            Case entType.CWArc, entType.CCWArc
                GrDrawArc(VP, g, gObj2, Pen1)

                ' Arc centers are marked only for selected arcs, and only when ViewArcCenters is
                ' on.
                If gObj2.Selected And CurCFG.ViewArcCenters Then
                    DrawArcCenter(VP, g, gObj2, Pen1)
                End If
        End Select
    End If
    ' A point outside the view still updates ptStart here, while culled segments and arcs jump
    ' past this step.
    ptStart = gObj2.EndPt

    ' Checkpoint every 200 ms. If the application is closing, the loop ends and the frame is still
    ' finished below. During a drag, the partial image is shown, view smoothing is switched off in
    ' the preferences for later renders, and the whole frame restarts from L0.
    If (sw.ElapsedMilliseconds > elapsedMs) Then
        If AppClosing Then
            Exit For
        End If
        sw.Restart()

        PlotTriggered = False

        If MouseDragging Then
            PREFS.EnableViewSmoothing = False
            Pic1.Image = ViewBMP
            Pic1.Refresh()
            MouseDragging = False

            GoTo L0
        End If
    End If

nxtL:
Next i

Pic1.Image = ViewBMP
Pic1.Refresh()

' The previous frame is disposed unless it is ViewBMP itself. savedBMP then refers to ViewBMP, the
' same object and not a copy.
If savedBMP IsNot Nothing AndAlso savedBMP IsNot ViewBMP Then savedBMP.Dispose()
savedBMP = ViewBMP
MouseDragging = False
PlotTriggered = False
Plotting = False
Pen1.Dispose()
If ownG Then g.Dispose()
Exit Sub
' Any error resets the extents to a 20 x 20 square at the origin and redraws. SetScale changes
' only this routine's copy of VP. A second error during the redraw clears the plotting flags and
' is raised to the caller.
L5:
' Clears the active error so that the handler at L6 can take effect inside this one.
On Error GoTo -1
On Error GoTo L6
gExtents.mP.X = -10
gExtents.pP.X = 10
gExtents.mP.Y = -10
gExtents.pP.Y = 10

SetScale(VP, Pic1, -10, -10, 20, 20)
GoTo L0
L6:
Plotting = False
PlotTriggered = False
Err.Raise(Err.Number, Err.Source, Err.Description)
End Sub

''' <summary>
''' Print counterpart of DrawViewport, drawn into PrintBMP or g and shown in Pic1. When
''' AppPrintSettings.Color is off, everything is black on a white background. There is no view
''' culling, no selection styling and no 200 ms check, and arcs use the fixed step of GrPrintArc.
''' </summary>
Public Sub PrintViewport(ByVal VP As dViewport, ByRef Pic1 As PictureBox, Optional ByVal g As Graphics = Nothing)
   Dim i As Integer
   Dim gObj2 As GeometryEntity
    Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single

    Dim Pen1 As Pen
    Dim ptStart As dPoint = New dPoint(-99, -99, 0)

    Dim GridDist As Single, Grad As Single
    Dim gSX As Single, gSY As Single
    Dim StartGX As Single, EndGX As Single
    Dim StartGY As Single, EndGY As Single

    If Plotting = True Or StartupCompl = False Or AppClosing = True Then Exit Sub
   Plotting = True

   Dim ownG As Boolean = IsNothing(g)
   If IsNothing(g) Then g = Graphics.FromImage(PrintBMP)
   Pen1 = New Pen(Color.Black, 1)

    If PREFS.EnableViewSmoothing Then
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    Else
        g.SmoothingMode = Drawing2D.SmoothingMode.None
    End If

    PlotTriggered = True

    On Error GoTo L4
    If AppPrintSettings.Color Then
        g.Clear(LongToColor(PREFS.clBackColor))
    Else
        g.Clear(Color.White)
    End If

    If CurCFG.GridON Then ' Draw the grid using these settings
        'Draw GridLines--------------------------------------------------------------------
        If AppPrintSettings.Color Then
            Pen1.Color = LongToColor(PREFS.clGrid)
        Else
            Pen1.Color = Color.Black
        End If
        Pen1.Width = 2

        PREFS.GridX = Math.Abs(PREFS.GridX)
        If PREFS.GridX = 0 Then PREFS.GridX = 1
        GridDist = PREFS.GridX

        PREFS.GridY = Math.Abs(PREFS.GridY)
        If PREFS.GridY = 0 Then PREFS.GridY = 1
        Grad = PREFS.GridY

        Do Until GridDist * VP.Scale >= 20
            GridDist = GridDist * 2
        Loop
        Do Until Grad * VP.Scale >= 20
            Grad = Grad * 2
        Loop

        If GridDist > 0 And Grad > 0 Then
              StartGX = (Fix(VP.Left / GridDist) * GridDist) - GridDist
              EndGX = Fix(VP.Left + VP.Width) + 1
              StartGY = (Fix(VP.Top / Grad) * Grad) - Grad
              EndGY = Fix(VP.Top + VP.Height) + 1

              For gSX = StartGX To EndGX Step GridDist
                   For gSY = StartGY To EndGY Step Grad
                        GrTranslate(VP, gSX, gSY, V1, V2)
                        g.DrawLine(Pen1, V1, V2, V1 + 1, V2 + 1)
                   Next
              Next

        End If
    End If

    'Draw zero lines----------------------------------------------------------------
    Pen1.Width = 1
    Pen1.DashStyle = DashStyle.Custom
    Pen1.DashPattern = New Single() {4, 4, 4, 4}

    If AppPrintSettings.Color Then
        Pen1.Color = LongToColor(PREFS.clZeroColor)
    Else
        Pen1.Color = Color.Black
    End If

    If VP.Bottom > 0 And VP.Top < 0 Then
        gObj2.StartPt = New dPoint(VP.Left - VP.Width * 0.02, 0, 0)
        gObj2.EndPt = New dPoint(VP.Right + VP.Width * 0.02, 0, 0)
        If gObj2.StartPt.X < gExtents.mP.X - 100 Then gObj2.StartPt.X = gExtents.mP.X - 100
        If gObj2.EndPt.X > gExtents.pP.X + 100 Then gObj2.EndPt.X = gExtents.pP.X + 100
        GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
        g.DrawLine(Pen1, V1, V2, V3, V4)
    End If

    If VP.Left < 0 And VP.Right > 0 Then
        gObj2.StartPt = New dPoint(0, VP.Bottom + VP.Width * 0.02, 0)
        gObj2.EndPt = New dPoint(0, VP.Top - VP.Width * 0.02, 0)
        If gObj2.StartPt.Y > gExtents.pP.Y + 100 Then gObj2.StartPt.Y = gExtents.pP.Y + 100
        If gObj2.EndPt.Y < gExtents.mP.Y - 100 Then gObj2.EndPt.Y = gExtents.mP.Y - 100
        GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
        g.DrawLine(Pen1, V1, V2, V3, V4)
    End If

    'Draw work zero marks
    Pen1.DashStyle = DashStyle.Dot

    'draw horizontal work zero
    If WorkZeroPt.Y <> 0 Then
        If VP.Bottom > WorkZeroPt.Y And VP.Top < WorkZeroPt.Y Then
            gObj2.StartPt = New dPoint(VP.Left - VP.Width * 0.02, WorkZeroPt.Y, 0)
            gObj2.EndPt = New dPoint(VP.Right + VP.Width * 0.02, WorkZeroPt.Y, 0)
            If gObj2.StartPt.X < WorkZeroPt.X - 100 Then gObj2.StartPt.X = WorkZeroPt.X - 100
            If gObj2.EndPt.X > WorkZeroPt.X + 100 Then gObj2.EndPt.X = WorkZeroPt.X + 100
            GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
            g.DrawLine(Pen1, V1, V2, V3, V4)
        End If
    End If

    'draw vertical work zero
    If WorkZeroPt.X <> 0 Then
        If VP.Left < WorkZeroPt.X And VP.Right > WorkZeroPt.X Then
            gObj2.StartPt = New dPoint(WorkZeroPt.X, VP.Bottom + VP.Width * 0.02, 0)
            gObj2.EndPt = New dPoint(WorkZeroPt.X, VP.Top - VP.Width * 0.02, 0)
            If gObj2.StartPt.Y > WorkZeroPt.Y + 100 Then gObj2.StartPt.Y = WorkZeroPt.Y + 100
            If gObj2.EndPt.Y < WorkZeroPt.Y - 100 Then gObj2.EndPt.Y = WorkZeroPt.Y - 100
            GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
            g.DrawLine(Pen1, V1, V2, V3, V4)
        End If
    End If
    Pen1.DashStyle = DashStyle.Solid


    For i = 1 To UBound(gFile)
        gObj2 = gFile(i)

        If DXFLayers(gObj2.Layer).Enable = False Then GoTo nxtL
        ' Chain markers use the same new-chain test as unselected entities on screen.
        If (CurCFG.ShowWhichPoints And ptStart <> gObj2.StartPt) Then
            If AppPrintSettings.Color Then
                Pen1.Color = LongToColor(PREFS.clStartPoints)
            Else
                Pen1.Color = Color.Black
            End If
            DrawChainStart(VP, g, gObj2, Pen1)
        ElseIf CurCFG.ShowWhichPoints = 2 Then
            If AppPrintSettings.Color Then
                Pen1.Color = LongToColor(PREFS.clEndPoints)
            Else
                Pen1.Color = Color.Black
            End If
            DrawChainStart(VP, g, gObj2, Pen1)
        End If
        If AppPrintSettings.Color Then
            If gObj2.Color < 0 Then
                pColor = Math.Abs(gObj2.Color) - 1
                If pColor = 256 Then
                    pColor = DXFLayers(gObj2.Layer).Color
                    If pColor < 0 Then
                        pColor = Math.Abs(pColor) - 1
                        pColor = DXFColors(pColor)
                    End If
                ElseIf pColor = 257 Then
                    Select Case gObj2.Type
                        Case entType.Rapid, entType.Feed
                            pColor = PREFS.clLineColor
                        Case entType.CWArc
                            pColor = PREFS.clArcCWColor
                        Case entType.CCWArc
                            pColor = PREFS.clArcCCWColor
                        Case entType.Point
                            pColor = PREFS.clPointColor
                    End Select
                Else
                    pColor = DXFColors(pColor)
                End If
            Else
                pColor = gObj2.Color
            End If
        Else
            ' Monochrome print: every entity gets color value 0.
            pColor = 0
        End If
        ' Width is always 1 here, since selection is not shown in print.
        Pen1.Width = 1
        Pen1.Color = LongToColor(pColor)
        Select Case gObj2.Type
            Case entType.Point
                GrDrawPoint(VP, g, gObj2, Pen1)
            Case entType.Rapid, entType.Feed
                    GrTranslate(VP, gObj2.StartPt, V1, V2, gObj2.EndPt, V3, V4)
                    g.DrawLine(Pen1, V1, V2, V3, V4)
            Case entType.CWArc, entType.CCWArc
                    GrPrintArc(VP, g, gObj2, Pen1)

        End Select
        ' Every entity on an enabled layer updates ptStart, since nothing is culled in this loop.
        ptStart = gObj2.EndPt
nxtL:
    Next i

    Pic1.Image = PrintBMP
    Pic1.Refresh()

    Plotting = False
    Pen1.Dispose()
    If ownG Then g.Dispose()

    Exit Sub
' On error the extents become a 20 x 20 square at the origin, this call's copy of the view is
' rescaled and Plotting is cleared. Nothing more is drawn and the error is not raised.
L4:
   gExtents.mP.X = -10
   gExtents.pP.X = 10
   gExtents.mP.Y = -10
   gExtents.pP.Y = 10

   SetScale(VP, Pic1, -10, -10, 20, 20)
   Plotting = False
End Sub

''' <summary>
''' Overlays one entity in pColor on a copy of the last finished frame and shows it in frmMain.Pic1,
''' without redrawing the rest. It needs savedBMP to be set by an earlier DrawViewport. The copy
''' becomes the new savedBMP, so overlays build up until the next full render, and the old copy is
''' disposed unless it is ViewBMP.
''' </summary>
Sub DrawEntity(VP As dViewport, gObj As GeometryEntity, pColor As Long)
    Dim useBMP As Bitmap = savedBMP.Clone
    Dim g As Graphics = Graphics.FromImage(useBMP)
    Dim pPen = New Pen(LongToColor(pColor), 1)
    Dim GrX As Single
    Dim GrY As Single
    Dim V3 As Single, V4 As Single

    If gObj.Type = entType.Point Then
        GrDrawPoint(VP, g, gObj, pPen)
    ElseIf gObj.Type < 2 Then
        GrTranslate(VP, gObj.StartPt, GrX, GrY, gObj.EndPt, V3, V4)
        g.DrawLine(pPen, GrX, GrY, V3, V4)

    Else
        GrDrawArc(VP, g, gObj, pPen)
        If gObj.Selected And CurCFG.ViewArcCenters Then
            DrawArcCenter(VP, g, gObj, pPen)
        End If
    End If
    frmMain.Pic1.Image = useBMP
    frmMain.Pic1.Refresh()
    If savedBMP IsNot ViewBMP Then savedBMP.Dispose()
    savedBMP = useBMP
    g.Dispose()
    pPen.Dispose()

End Sub

''' <summary>
''' Marks an arc center with a 4-pixel square centered on it. It sets the pen width to 1, and the
''' caller's pen keeps that width. Errors are written to the log, with commas turned into " -", and
''' are not raised.
''' </summary>
Public Sub DrawArcCenter(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)
Dim V1 As Single, V2 As Single
Dim CX As Single, CY As Single

   On Error GoTo L0
   GrTranslate(VP, gObj.Center, V1, V2)

   CX = V1 - 2
   CY = V2 - 2
   pPen.Width = 1
   g.DrawRectangle(pPen, CX, CY, 4, 4)
   Exit Sub
L0:
   Dim MsgM As String = Replace("Error in modPlot::DrawArcCenter!  " & Err.Number & ", " & Err.Description, ",", " -")
   AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Draws the same 4-pixel square marker, centered on any given point.
''' </summary>
Public Sub DrawPointMarker(VP As dViewport, g As Graphics, iPt As dPoint, pPen As Pen)
Dim V1 As Single, V2 As Single
Dim CX As Single, CY As Single

   On Error GoTo L0
   GrTranslate(VP, iPt, V1, V2)

    CX = V1 - 2
    CY = V2 - 2
    pPen.Width = 1
    g.DrawRectangle(pPen, CX, CY, 4, 4)

    Exit Sub
L0:
    Dim MsgM As String = Replace("Error in modPlot::DrawPointMarker!  " & Err.Number & ", " & Err.Description, ",", " -")
    AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Marks where an entity starts: a square of 2 x PointMarkerSize pixels with a cross at the start
''' point, plus an arrowhead at the entity's middle pointing the way it runs. Points get nothing.
''' The pen is left 2 pixels wide, so callers set its width again before drawing the entity itself.
''' </summary>
Public Sub DrawChainStart(VP As dViewport, g As Graphics, gObj As GeometryEntity, pPen As Pen)
    Dim zX As Single, zY As Single
    Dim oX As Single, oY As Single
    Dim pX As Single, pY As Single
    Dim pSize As Integer, pSize2 As Integer
    Dim aSize As Integer
    Dim Ang As Single
    Dim sPt As dPoint, pPt As dPoint, ptX As dPoint
    Dim MsgM As String

    On Error GoTo L0

    ' Sizes are in pixels. Example: PointMarkerSize 5 gives a 10-pixel square and an arrow offset
    ' of 7.5, which the Integer stores as 8.
    pSize = PREFS.PointMarkerSize
    pSize2 = pSize * 2
    aSize = pSize * 1.5
    If gObj.Selected Then
        pPen.Width = 2
    Else
        pPen.Width = 1
    End If

    Select Case gObj.Type
        Case entType.Rapid, entType.Feed
            GrTranslate(VP, gObj.StartPt, pX, pY)
            zX = pX - pSize
            zY = pY - pSize
            oX = pX + pSize
            oY = pY + pSize
            g.DrawRectangle(pPen, zX, zY, pSize2, pSize2)
            g.DrawLine(pPen, zX, pY, oX, pY)
            g.DrawLine(pPen, pX, zY, pX, oY)


            ' For a line, the arrow tip sits at the midpoint in drawing units. PointToXY is given
            ' the start point along with zX and zY, which then serve as the tail, so the arrow
            ' points from the start toward the end.
            PointToXY(gObj.StartPt, zX, zY)
            pX = (gObj.StartPt.X + gObj.EndPt.X) / 2
            pY = (gObj.StartPt.Y + gObj.EndPt.Y) / 2
        Case entType.CWArc, entType.CCWArc
            GrTranslate(VP, gObj.StartPt, pX, pY)
            zX = pX - pSize
            zY = pY - pSize
            oX = pX + pSize
            oY = pY + pSize
            g.DrawRectangle(pPen, zX, zY, pSize2, pSize2)
            g.DrawLine(pPen, zX, pY, oX, pY)
            g.DrawLine(pPen, pX, zY, pX, oY)


            ' For an arc, the tip is the arc midpoint. The direction from tail to tip equals the
            ' radius vector (pX - CX, pY - CY) turned a quarter turn, clockwise for CW arcs and
            ' counterclockwise for CCW arcs, which is the direction of travel at that point.
            pX = gObj.MidPoint.X
            pY = gObj.MidPoint.Y

            If gObj.Type = entType.CWArc Then
                zX = pX + (gObj.Center.Y - pY)
                zY = pY + (pX - gObj.Center.X)
            Else
                zX = pX + (pY - gObj.Center.Y)
                zY = pY + (gObj.Center.X - pX)
            End If

        Case entType.Point
            Exit Sub
    End Select

    ' Angle of travel; it is divided by RadCnvt before RotatePoint uses it.
    Ang = GetAngle(pX - zX, pY - zY) / RadCnvt

    sPt.X = pX
    sPt.Y = pY
    ' Each arm ends aSize pixels behind the tip and aSize to one side, converted to drawing units
    ' by dividing by Scale. Unrotated, the arrow points along +X; rotating both ends by Ang about
    ' the tip aims it along the direction of travel.
    pPt.X = pX - aSize / VP.Scale
    pPt.Y = pY + aSize / VP.Scale

    ptX.X = pX - aSize / VP.Scale
    ptX.Y = pY - aSize / VP.Scale

    pPt = RotatePoint(sPt, pPt, Ang)
    ptX = RotatePoint(sPt, ptX, Ang)
    pPen.Width = 2

    ' Both arms start from the tip's pixel position zX, zY.
    GrTranslate(VP, sPt, zX, zY, pPt, oX, oY)
    g.DrawLine(pPen, zX, zY, oX, oY)
    GrTranslate(VP, ptX, oX, oY)
    g.DrawLine(pPen, zX, zY, oX, oY)

    Exit Sub
L0:
    MsgM = Replace("Error in modPlot::DrawChainStart!  " & Err.Number & ", " & Err.Description, ",", " -")
    AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Draws a point as a 6-pixel square with a 10-pixel cross through its center. These pixel sizes do
''' not change with zoom, and the pen width is set to 1.
''' </summary>
Public Sub GrDrawPoint(ByVal VP As dViewport, ByVal g As Graphics, ByVal gObj2 As GeometryEntity, ByVal pPen As Pen)
Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single
Dim VT1 As Single, VT2 As Single

   On Error GoTo L0
   pPen.Width = 1
   GrTranslate(VP, gObj2.StartPt, V3, V4)
   VT1 = V3 - 3
   VT2 = V4 - 3
   g.DrawRectangle(pPen, VT1, VT2, 6, 6)
   VT1 = V3 - 5
   VT2 = V4 - 5
   V1 = V3 + 5
   V2 = V4 + 5
   g.DrawLine(pPen, VT1, V4, V1, V4)
   g.DrawLine(pPen, V3, VT2, V3, V2)
   Exit Sub
L0:
   Dim MsgM As String = Replace("Error in modPlot::GrDrawPoint!  " & Err.Number & ", " & Err.Description, ",", " -")
   AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Draws an arc as a chain of short segments from StartPt to EndPt. The radius changes linearly
''' from StartRadius to EndRadius across the sweep, so unequal radii give a spiral. The step is the
''' angle whose chord strays half a pixel from the circle. Example: with radius 10 and PixelScale
''' 0.1, acos(0.995) is about 0.1, so the step is about 0.2 rad, or 32 segments for a full turn.
''' </summary>
Public Sub GrDrawArc(ByVal VP As dViewport, ByVal g As Graphics, ByVal gObj As GeometryEntity, ByVal pPen As Pen)
    Dim AS1 As Single = gObj.StartAngle
    Dim AE1 As Double = gObj.SweepAngle
    Dim RS1 As Double = gObj.StartRadius
    Dim RS2 As Single = gObj.EndRadius - RS1
    Dim AL As Double, PT As dPoint
    Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single
    Dim DAng As Single = Math.Abs(2 * ArcCosine((RS1 - VP.PixelScale * 0.5) / RS1))
    Dim RS3 As Double

    ' Single precision gives 0 when the radius is very large next to a pixel, and a zero step
    ' would never advance AL, so the step falls back to 1 degree. A zero radius gives NaN (0 / 0),
    ' which falls back the same way.
    If DAng = 0 Or Single.IsNaN(DAng) Then DAng = Math.PI / 180
    ' While panning, the step is 1.5 times longer to speed up drawing, and RoughDraw records this.
    If PanActive Then
        RoughDraw = True
        DAng = DAng * 1.5
    Else
        RoughDraw = False
    End If

    ' CW arcs walk the angle downward. AL holds the unsigned distance covered, and it is compared
    ' with the sweep.
    If gObj.Type = entType.CWArc Then DAng = -DAng

    GrTranslate(VP, gObj.StartPt, V1, V2)

    If Double.IsNaN(AL) = True Then Exit Sub
    ' A NaN sweep returns without drawing anything, not even the closing segment.
    If Double.IsNaN(AE1) = True Then Exit Sub

    ' Each pass computes the point at the current angle before advancing it, so the first segment
    ' runs from StartPt to the point at StartAngle. A sweep of zero or less skips the loop and
    ' leaves only the closing chord.
    Do Until AL >= AE1
        ' The radius is blended linearly: halfway through the sweep, RS3 is the mean of the start
        ' and end radii.
        RS3 = RS1 + RS2 * (AL / AE1)

        PT.X = gObj.Center.X + Math.Cos(AS1) * RS3
        PT.Y = gObj.Center.Y + Math.Sin(AS1) * RS3

        AL += Math.Abs(DAng)

        AS1 = AS1 + DAng

        GrTranslate(VP, PT, V3, V4)
        g.DrawLine(pPen, V1, V2, V3, V4)
        V1 = V3
        V2 = V4
    Loop

    ' The last segment always ends exactly at EndPt, which covers whatever remains of the final
    ' step.
    GrTranslate(VP, gObj.EndPt, V3, V4)
   g.DrawLine(pPen, V1, V2, V3, V4)
End Sub

''' <summary>
''' Print version of the arc walk with a fixed 5-degree step, so a full circle has 72 segments at
''' any zoom. The radii and angles come from the end points and the center, and the sweep is rebuilt
''' from the two angles and the direction of travel.
''' </summary>
Sub GrPrintArc(ByVal VP As dViewport, ByVal g As Graphics, ByVal gObj As GeometryEntity, ByVal pPen As Pen)
    Dim cX As Single
    Dim AS1 As Single, AE1 As Single
    Dim AL As Double = 0
    Dim AE As Double = 0
    Dim PT As dPoint
    Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single
    Dim RS1 As Double
    Dim RS2 As Single
    Dim RS3 As Double
    Dim DAng As Single

    RS1 = Math.Sqrt((gObj.StartPt.X - gObj.Center.X) ^ 2 + (gObj.StartPt.Y - gObj.Center.Y) ^ 2)
    RS2 = Math.Sqrt((gObj.EndPt.X - gObj.Center.X) ^ 2 + (gObj.EndPt.Y - gObj.Center.Y) ^ 2) - RS1

    AS1 = GetAngle(gObj.Center, gObj.StartPt)
    AE1 = GetAngle(gObj.Center, gObj.EndPt)

    ' Equal start and end angles mean a full circle; otherwise the sweep wraps through the angle
    ' origin when it has to. Example: a CW arc from pi/6 to 5pi/3 has AS1 < AE1, so AE = 2pi -
    ' (5pi/3 - pi/6) = pi/2.
    If AS1 = AE1 Then
        AE = 2 * Math.PI
    ElseIf gObj.Type = entType.CWArc Then
        If AS1 > AE1 Then
            AE = AS1 - AE1
        Else
            AE = 2 * Math.PI - (AE1 - AS1)
        End If
    ElseIf gObj.Type = entType.CCWArc Then
        If AS1 < AE1 Then
            AE = AE1 - AS1
        Else
            AE = 2 * Math.PI - (AS1 - AE1)
        End If
    End If

    DAng = 5 * Math.PI / 180    'step vector
    ' This routine never draws rough, whether or not a pan is active.
    RoughDraw = False
    If gObj.Type = entType.CWArc Then DAng = -DAng
    GrTranslate(VP, gObj.StartPt, V1, V2)
    cX = AS1

    If Double.IsNaN(AL) = True Then Exit Sub
    If Double.IsNaN(AE) = True Then Exit Sub

    Do Until AL >= AE
        RS3 = RS1 + RS2 * (AL / AE)

        PT.X = gObj.Center.X + Math.Cos(cX) * RS3
        PT.Y = gObj.Center.Y + Math.Sin(cX) * RS3
        AL += Math.Abs(DAng)
        cX += DAng

        GrTranslate(VP, PT, V3, V4)

        g.DrawLine(pPen, V1, V2, V3, V4)
        V1 = V3
        V2 = V4
    Loop

    GrTranslate(VP, gObj.EndPt, V3, V4)
   g.DrawLine(pPen, V1, V2, V3, V4)
End Sub

''' <summary>
''' Draws an elliptical arc around gObj.Center in 3-degree steps, with an X half-axis of StartRadius
''' x rRatio and a Y half-axis of StartRadius. The parameter angle runs from the start point's angle
''' to the end point's angle, downward for CW arcs and upward otherwise, and a final segment goes to
''' EndPt.
''' </summary>
Public Sub GrDrawEllipse(ByVal VP As dViewport, ByVal g As Graphics, ByVal gObj As GeometryEntity, ByVal pPen As Pen, ByVal rRatio As Single)
Dim cX As Single, cY As Single
Dim sAng As Single
Dim dAng As Single
Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single
Dim Rad1 As Double
Dim aRad As Single, rad2 As Single
Dim eX As Single, eY As Single

   cX = GetAngle(gObj.Center, gObj.StartPt)
   cY = GetAngle(gObj.Center, gObj.EndPt)
   sAng = cX

   Rad1 = gObj.StartRadius

   ' A zero radius becomes a tiny one, and a radius above 5000 returns without drawing.
   If Rad1 = 0 Then Rad1 = 0.00001
   If Rad1 > 5000 Then Exit Sub

   rad2 = Rad1
   aRad = Rad1 * rRatio
   dAng = 3 * Math.PI / 180      'step vector
   GrTranslate(VP, gObj.StartPt, V1, V2)

   If gObj.Type = entType.CWArc Then
      ' A CW walk whose start angle is at or below the end angle has to pass through zero. It runs
      ' down past 0, starts again at 2pi and continues down to the end angle; for example, from
      ' 0.5 it goes below 0, then from 2pi down to 5.0.
      If cX <= cY Then
         Do Until sAng < 0
            eX = gObj.Center.X + (Math.Cos(sAng) * aRad)
            eY = gObj.Center.Y + (Math.Sin(sAng) * rad2)
            GrTranslate(VP, eX, eY, V3, V4)
            g.DrawLine(pPen, V1, V2, V3, V4)
            sAng = sAng - dAng
            V1 = V3
            V2 = V4
         Loop
            sAng = 2 * Math.PI
      End If
      Do Until sAng < cY
            eX = gObj.Center.X + (Math.Cos(sAng) * aRad)
            eY = gObj.Center.Y + (Math.Sin(sAng) * rad2)
            GrTranslate(VP, eX, eY, V3, V4)
            g.DrawLine(pPen, V1, V2, V3, V4)
            sAng = sAng - dAng
            V1 = V3
            V2 = V4
      Loop
   Else
      ' The CCW case mirrors this. When the start angle is at or above the end angle, it runs up
      ' past 2pi, starts again at 0 and climbs to the end angle.
      If cX >= cY Then
            Do Until sAng > 2 * Math.PI
                eX = gObj.Center.X + (Math.Cos(sAng) * aRad)
                eY = gObj.Center.Y + (Math.Sin(sAng) * rad2)
                GrTranslate(VP, eX, eY, V3, V4)
                g.DrawLine(pPen, V1, V2, V3, V4)
                sAng = sAng + dAng
                V1 = V3
                V2 = V4
            Loop
            sAng = 0
        End If

        Do Until sAng > cY
            eX = gObj.Center.X + (Math.Cos(sAng) * aRad)
            eY = gObj.Center.Y + (Math.Sin(sAng) * rad2)
            GrTranslate(VP, eX, eY, V3, V4)
            g.DrawLine(pPen, V1, V2, V3, V4)
            sAng = sAng + dAng
            V1 = V3
            V2 = V4
        Loop

    End If

    GrTranslate(VP, gObj.EndPt, V3, V4)
   g.DrawLine(pPen, V1, V2, V3, V4)
End Sub

''' <summary>
''' Draws the curve defined by the module-level PPoints as 10 x nKnots straight pieces, in black,
''' which also changes the caller's pen color. Order 1 gives a knot vector of nKnots + 2 entries,
''' filled by SplineKnots before SplineCurve writes the samples to Outp. Samples are drawn with X as
''' it stands and Y mirrored about CP.Y only, with no Left, Top or Scale applied. When NPoints is 0
''' nothing is drawn.
''' </summary>
Public Sub GrDrawSpline(ByVal VP As dViewport, ByVal g As Graphics, ByVal pPen As Pen)
    Dim vOutp As dPoint, i As Integer, Ord As Integer
    Dim Ctrlp As dPoint, nKnots As Integer, nEval As Integer, Knot As Double()

    If NPoints = 0 Then Exit Sub
    pPen.Color = Color.Black
    Ord = 1

    nKnots = UBound(PPoints)
    nEval = 10 * nKnots
    ReDim Knot(nKnots + Ord)
    ReDim Outp(nEval)

    SplineKnots(Knot, nKnots - 1, Ord)
    SplineCurve(PPoints, nKnots - 1, Knot, Ord, Outp, nEval)

    For i = 1 To nEval
        vOutp = Outp(i - 1)
        Ctrlp = Outp(i)
        g.DrawLine(pPen, CSng(vOutp.X), CSng(VP.CP.Y * 2 - vOutp.Y), CSng(Ctrlp.X), CSng(VP.CP.Y * 2 - Ctrlp.Y))
    Next i
End Sub

''' <summary>
''' Returns the color DrawViewport would use for gObj: the selected color when it is selected,
''' otherwise a non-negative Color as it stands, or the -(n + 1) index form (256 for the layer
''' color, 257 for the type's preference color, any other n from DXFColors). The result is also left
''' in the module field pColor.
''' </summary>
Public Function GetObjectColor(ByVal gObj As GeometryEntity) As Long

    If gObj.Selected Then
        pColor = PREFS.clSelected
    Else
        If gObj.Color < 0 Then
            pColor = Math.Abs(gObj.Color) - 1
            If pColor = 256 Then
                pColor = DXFLayers(gObj.Layer).Color
                If pColor < 0 Then
                    pColor = Math.Abs(pColor) - 1
                    pColor = DXFColors(pColor)
                End If
            ElseIf pColor = 257 Then
                Select Case gObj.Type
                    Case entType.Rapid, entType.Feed
                        pColor = PREFS.clLineColor
                    Case entType.CWArc
                        pColor = PREFS.clArcCWColor
                    Case entType.CCWArc
                        pColor = PREFS.clArcCCWColor
                    Case entType.Point
                        pColor = PREFS.clPointColor
                End Select
            Else
                pColor = DXFColors(pColor)
            End If
        Else
            pColor = gObj.Color
        End If
    End If

    GetObjectColor = pColor
End Function

''' <summary>
''' Maps a drawing point to pixels: x = (X - Left) x Scale and y = (2 x CP.Y - Y - Top) x Scale, so
''' Y is mirrored about the view center and larger Y appears higher. Example: with CP.Y 0, Top -10
''' and Scale 20, Y = 5 gives 100 and Y = -5 gives 300. Each result also widens vExtents, the pixel
''' box around everything translated; whenever its four values sum to zero, the box counts as empty
''' and is seeded from this point.
''' </summary>
Public Sub GrTranslate(ByVal VP As dViewport, ByVal tP As dPoint, ByRef grx As Single, ByRef gry As Single)
    Dim TP2 As dPoint

   TP2.X = (tP.X - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - tP.Y) - VP.Top)
   grx = CSng(TP2.X * VP.Scale)
   gry = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grx
         .pP.X = grx
         .mP.Y = gry
         .pP.Y = gry
      Else
         If grx < .mP.X Then .mP.X = grx
         If grx > .pP.X Then .pP.X = grx
         If gry < .mP.Y Then .mP.Y = gry
         If gry > .pP.Y Then .pP.Y = gry
      End If
   End With
End Sub

''' <summary>
''' Same mapping and vExtents update, for a point given as separate X and Y values.
''' </summary>
Public Sub GrTranslate(ByVal VP As dViewport, ByVal iX As Double, ByVal iY As Double, ByRef grx As Single, ByRef gry As Single)
    Dim TP2 As dPoint

   TP2.X = (iX - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - iY) - VP.Top)
   grx = CSng(TP2.X * VP.Scale)
   gry = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grx
         .pP.X = grx
         .mP.Y = gry
         .pP.Y = gry
      Else
         If grx < .mP.X Then .mP.X = grx
         If grx > .pP.X Then .pP.X = grx
         If gry < .mP.Y Then .mP.Y = gry
         If gry > .pP.Y Then .pP.Y = gry
      End If
   End With
End Sub

''' <summary>
''' Two-point form: maps Pt1 and then Pt2, each exactly as the single-point form does, updating
''' vExtents after each one.
''' </summary>
Public Sub GrTranslate(ByVal VP As dViewport, ByVal Pt1 As dPoint, ByRef grX1 As Single, ByRef grY1 As Single, ByVal Pt2 As dPoint, ByRef grX2 As Single, ByRef grY2 As Single)
    Dim TP2 As dPoint

   TP2.X = (Pt1.X - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - Pt1.Y) - VP.Top)
   grX1 = CSng(TP2.X * VP.Scale)
   grY1 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX1
         .pP.X = grX1
         .mP.Y = grY1
         .pP.Y = grY1
      Else
         If grX1 < .mP.X Then .mP.X = grX1
         If grX1 > .pP.X Then .pP.X = grX1
         If grY1 < .mP.Y Then .mP.Y = grY1
         If grY1 > .pP.Y Then .pP.Y = grY1
      End If
   End With
   TP2.X = (Pt2.X - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - Pt2.Y) - VP.Top)
   grX2 = CSng(TP2.X * VP.Scale)
   grY2 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX2
         .pP.X = grX2
         .mP.Y = grY2
         .pP.Y = grY2
      Else
         If grX2 < .mP.X Then .mP.X = grX2
         If grX2 > .pP.X Then .pP.X = grX2
         If grY2 < .mP.Y Then .mP.Y = grY2
         If grY2 > .pP.Y Then .pP.Y = grY2
      End If
   End With
End Sub

''' <summary>
''' Mixed form: the first position is a point and the second is given as separate coordinates.
''' </summary>
Public Sub GrTranslate(ByVal VP As dViewport, ByVal Pt1 As dPoint, ByRef grX1 As Single, ByRef grY1 As Single, ByVal iX2 As Double, ByVal iY2 As Double, ByRef grX2 As Single, ByRef grY2 As Single)
    Dim TP2 As dPoint

   TP2.X = (Pt1.X - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - Pt1.Y) - VP.Top)
   grX1 = CSng(TP2.X * VP.Scale)
   grY1 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX1
         .pP.X = grX1
         .mP.Y = grY1
         .pP.Y = grY1
      Else
         If grX1 < .mP.X Then .mP.X = grX1
         If grX1 > .pP.X Then .pP.X = grX1
         If grY1 < .mP.Y Then .mP.Y = grY1
         If grY1 > .pP.Y Then .pP.Y = grY1
      End If
   End With
   TP2.X = (iX2 - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - iY2) - VP.Top)
   grX2 = CSng(TP2.X * VP.Scale)
   grY2 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX2
         .pP.X = grX2
         .mP.Y = grY2
         .pP.Y = grY2
      Else
         If grX2 < .mP.X Then .mP.X = grX2
         If grX2 > .pP.X Then .pP.X = grX2
         If grY2 < .mP.Y Then .mP.Y = grY2
         If grY2 > .pP.Y Then .pP.Y = grY2
      End If
   End With
End Sub

''' <summary>
''' Both positions are given as separate coordinates.
''' </summary>
Public Sub GrTranslate(ByVal VP As dViewport, ByVal iX1 As Double, ByVal iY1 As Double, ByRef grX1 As Single, ByRef grY1 As Single, ByVal iX2 As Double, ByVal iY2 As Double, ByRef grX2 As Single, ByRef grY2 As Single)
    Dim TP2 As dPoint

   TP2.X = (iX1 - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - iY1) - VP.Top)
   grX1 = CSng(TP2.X * VP.Scale)
   grY1 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX1
         .pP.X = grX1
         .mP.Y = grY1
         .pP.Y = grY1
      Else
         If grX1 < .mP.X Then .mP.X = grX1
         If grX1 > .pP.X Then .pP.X = grX1
         If grY1 < .mP.Y Then .mP.Y = grY1
         If grY1 > .pP.Y Then .pP.Y = grY1
      End If
   End With
   TP2.X = (iX2 - VP.Left)
   TP2.Y = ((VP.CP.Y * 2 - iY2) - VP.Top)
   grX2 = CSng(TP2.X * VP.Scale)
   grY2 = CSng(TP2.Y * VP.Scale)
   With vExtents
      If .mP.X + .mP.Y + .pP.X + .pP.Y = 0 Then
         .mP.X = grX2
         .pP.X = grX2
         .mP.Y = grY2
         .pP.Y = grY2
      Else
         If grX2 < .mP.X Then .mP.X = grX2
         If grX2 > .pP.X Then .pP.X = grX2
         If grY2 < .mP.Y Then .mP.Y = grY2
         If grY2 > .pP.Y Then .pP.Y = grY2
      End If
   End With
End Sub

''' <summary>
''' Empties the drawing. The entity, object, layer and block arrays shrink to slot 0, which becomes
''' the enabled Default layer with defLayer settings and the active layer. The work zero returns to
''' ZeroPt, an open layer window is refreshed, and ZoomWindowExtents then finds an empty gFile,
''' resets the view and redraws it.
''' </summary>
Public Sub ClearDrawing(ByRef VP As dViewport, ByRef Pic1 As PictureBox)
   ReDim gFile(0)
   ReDim TObjects(0)
   ReDim DXFLayers(0)
   DXFLayers(0).Enable = True
   DXFLayers(0).Name = "Default"
   DXFLayers(0).GSettings = defLayer
   ActiveLayer = 0
   If IsFormLoaded(FrmLayers) Then FrmLayers.DisplayLayers()
   ReDim DXFBlocks(0)
   ReDim DXFBlocks(0).BFile(0)
   WorkZeroPt = ZeroPt
   ZoomWindowExtents(VP, Pic1)
End Sub

''' <summary>
''' Starts a fresh view: a new ViewBMP the size of Pic1, cleared to the background color, and a
''' window whose shorter picture side spans 20 units from -10 to 10, centered on the origin.
''' Example: an 800 x 400 picture gives Left -20, Width 40, Top -10, Height 20, Scale 20 and
''' PixelScale 0.05. Both corners of gExtents are set to ZeroPt.
''' </summary>
Public Sub ResetViewport(ByRef VP As dViewport, ByRef Pic1 As PictureBox)
Dim g As Graphics
Dim xRatio As Double

   If Plotting = True Then Exit Sub
   ViewBMP = New Bitmap(Pic1.Width, Pic1.Height)
   g = Graphics.FromImage(ViewBMP)
   ' Plotting is held for the whole reset, so DrawViewport and PrintViewport return at once if
   ' they are called in the meantime.
   Plotting = True
   If PREFS.EnableViewSmoothing Then
           g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
   Else
           g.SmoothingMode = Drawing2D.SmoothingMode.None
   End If
   g.Clear(LongToColor(PREFS.clBackColor))

   If Pic1.Width >= Pic1.Height Then
      xRatio = Pic1.Width / Pic1.Height
      VP.Top = -10
      VP.Height = 20
      VP.Left = -10 * xRatio
      VP.Width = 20 * xRatio
      VP.Right = VP.Left + VP.Width
      VP.Bottom = VP.Top + VP.Height
      VP.Scale = Pic1.Height / 20
      VP.PixelScale = 20 / Pic1.Height
   Else
      xRatio = Pic1.Height / Pic1.Width
      VP.Left = -10
      VP.Width = 20
      VP.Top = -10 * xRatio
      VP.Height = 20 * xRatio
      VP.Right = VP.Left + VP.Width
      VP.Bottom = VP.Top + VP.Height
      VP.Scale = Pic1.Width / 20
      VP.PixelScale = 20 / Pic1.Width
   End If

   gExtents.mP = ZeroPt
   gExtents.pP = ZeroPt

   VP.CP.X = 0
   VP.CP.Y = 0
   VP.pxWidth = Pic1.Width
   VP.pxHeight = Pic1.Height

   VP.VP.X = Pic1.Width / 2
   VP.VP.Y = Pic1.Height / 2
   Pic1.Image = ViewBMP
   Pic1.Refresh()
   g.Dispose()
   Plotting = False
End Sub

''' <summary>
''' Returns a new bitmap with img drawn on it at its own size, or a blank 100 x 100 bitmap when img
''' is Nothing. The result is a separate bitmap from img.
''' </summary>
Public Function CloneImage(ByVal img As Image) As Image
    Dim dest As New Bitmap(100, 100)

    If Not IsNothing(img) Then
        dest.Dispose()
        dest = New Bitmap(img.Width, img.Height)

        Dim gr As Graphics = Graphics.FromImage(dest)
        gr.DrawImageUnscaled(img, 0, 0)
        gr.Dispose()
    End If

    Return dest
End Function

''' <summary>
''' Fits the view to the extents of the whole drawing, or of the selection when SelectedOnly is set
''' and something is selected, with a 2% margin. It then posts a summary to the status bar and
''' redraws. A missing or empty gFile, or extents of zero size, reset the view instead.
''' </summary>
Public Sub ZoomWindowExtents(ByRef VP As dViewport, ByRef Pic1 As PictureBox, Optional ByVal SelectedOnly As Boolean = False)
Dim dWidth As Double
Dim dHeight As Double
Dim nZoom As Double

   If IsNothing(gFile) Then
      ResetViewport(VP, Pic1)
      DrawViewport(VP, Pic1)
   Else
      If UBound(gFile) = 0 Then
         ResetViewport(VP, Pic1)
         DrawViewport(VP, Pic1)
      Else
         If Not SelectedOnly Or GetSelectionCount(gFile) = 0 Then
            GetExtents(False)
         Else
            GetExtents(True)
         End If
            If gExtents.mP.DistanceTo(gExtents.pP) = 0 Then
                ResetViewport(VP, Pic1)
                DrawViewport(VP, Pic1)
            Else
                VP.pxWidth = Pic1.Width
                VP.pxHeight = Pic1.Height
                VP.VP.X = Pic1.Width / 2
                VP.VP.Y = Pic1.Height / 2
                dWidth = Math.Abs(gExtents.pP.X - gExtents.mP.X) * 1.02
                dHeight = Math.Abs(gExtents.pP.Y - gExtents.mP.Y) * 1.02

                ' Fits the height first and switches to the width if the width would overflow the
                ' picture. Example: extents of 100 x 50 in an 800 x 400 picture become 102 x 51;
                ' nZoom = 400 / 51, about 7.84, and 102 x 7.84 = 800 fits, so the window is
                ' exactly 102 x 51 units.
                nZoom = Pic1.Height / dHeight
                If dWidth * nZoom > Pic1.Width Then nZoom = Pic1.Width / dWidth

                VP.Height = Pic1.Height / nZoom
                VP.Width = Pic1.Width / nZoom
                ' The window is centered on the extents, with Scale set to nZoom and PixelScale to
                ' its inverse.
                VP.CP.X = (gExtents.mP.X + gExtents.pP.X) / 2
                VP.CP.Y = (gExtents.mP.Y + gExtents.pP.Y) / 2
                VP.Left = VP.CP.X - (VP.Width / 2)
                VP.Right = VP.Left + VP.Width
                VP.Top = VP.CP.Y - (VP.Height / 2)
                VP.Bottom = VP.Top + VP.Height
                VP.Scale = nZoom
                VP.PixelScale = VP.Width / VP.pxWidth
                MsgM = ""
                If SelectedOnly Then
                    MsgM &= "Selection contains " & RegionalFormat(GetSelectionCount(gFile), "##,###,##0") & " entities "
                Else
                    MsgM &= "Drawing contains " & RegionalFormat(UBound(gFile), "##,###,##0") & " entities "
                End If
                MsgM &= "(-X = " & RegionalFormat(gExtents.mP.X, vF)
                MsgM &= ", +X = " & RegionalFormat(gExtents.pP.X, vF)
                MsgM &= ", -Y = " & RegionalFormat(gExtents.mP.Y, vF)
                MsgM &= ", +Y = " & RegionalFormat(gExtents.pP.Y, vF)
                MsgM &= ") Width, Height = " & RegionalFormat(Math.Abs(gExtents.pP.X - gExtents.mP.X), vF)
                MsgM &= ", " & RegionalFormat(Math.Abs(gExtents.pP.Y - gExtents.mP.Y), vF)
                frmMain.SetStatusBarMessage(MsgM)
                DrawViewport(VP, Pic1)
            End If
      End If
   End If
End Sub

''' <summary>
''' Sets the view to the rectangle with corner (ZoomCX, ZoomCY) and size ZoomW x ZoomH, grown along
''' one axis to match the picture's shape and centered on the rectangle. If both sizes are zero
''' nothing changes, and a single zero becomes 0.001 so the division stays defined. Errors reset the
''' view and are logged.
''' </summary>
Public Sub SetScale(ByRef VP As dViewport, ByVal Pic1 As PictureBox, ByVal ZoomCX As Single, ByVal ZoomCY As Single, ByVal ZoomW As Single, ByVal ZoomH As Single)
   Dim xRatio As Double

   On Error GoTo L0
   If ZoomW = 0 And ZoomH = 0 Then Exit Sub
   If ZoomW = 0 Then ZoomW = 0.001
   If ZoomH = 0 Then ZoomH = 0.001

   ' The rectangle's shape is compared with the previous pxWidth/pxHeight, while the widening uses
   ' the picture's current size. Example: a 20 x 20 box at (-10, -10) on 800 x 400 has ratio 1 <
   ' 2, so Height is 20, Width 40, Left -20, Top -10 and Scale 20.
   If ZoomW / ZoomH < VP.pxWidth / VP.pxHeight Then
        xRatio = Pic1.Width / Pic1.Height
        VP.Height = ZoomH
        VP.Width = ZoomH * xRatio
    Else
        xRatio = Pic1.Height / Pic1.Width
        VP.Width = ZoomW
        VP.Height = ZoomW * xRatio
    End If

    VP.CP.X = ZoomCX + (ZoomW * 0.5)
    VP.CP.Y = ZoomCY + (ZoomH * 0.5)
    VP.Left = VP.CP.X - (VP.Width * 0.5)
    VP.Top = VP.CP.Y - (VP.Height * 0.5)
    VP.Right = VP.Left + VP.Width
    VP.Bottom = VP.Top + VP.Height
    VP.pxWidth = Pic1.Width
    VP.pxHeight = Pic1.Height

    VP.Scale = Pic1.Width / VP.Width
    VP.PixelScale = VP.Width / VP.pxWidth

    VP.VP.X = Pic1.Width * 0.5
    VP.VP.Y = Pic1.Height * 0.5

    Exit Sub
L0:
   ResetViewport(VP, Pic1)
   Dim MsgM As String = Replace("Error in modPlot::SetScale1!  " & Err.Number & ", " & Err.Description, ",", " -")
   AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Refits the current window to the picture's current size around the unchanged center CP. It keeps
''' the width or the height by the same shape test as the other overload. Example: a 40 x 20 window
''' last fitted to 800 x 400 and now shown in 400 x 400 has 40/20 not below 800/400, so Width stays
''' 40, Height becomes 40 and Scale is 10.
''' </summary>
Public Sub SetScale(ByRef VP As dViewport, ByVal Pic1 As PictureBox)
    Dim xRatio As Double, ZW As Single, ZH As Single
    On Error GoTo L0

    ZW = VP.Width
    ZH = VP.Height

    If ZW / ZH < VP.pxWidth / VP.pxHeight Then
        xRatio = Pic1.Width / Pic1.Height
        VP.Height = ZH
        VP.Width = ZH * xRatio
    Else
        xRatio = Pic1.Height / Pic1.Width
        VP.Width = ZW
        VP.Height = ZW * xRatio
    End If

    VP.Left = VP.CP.X - (VP.Width * 0.5)
    VP.Top = VP.CP.Y - (VP.Height * 0.5)
    VP.Right = VP.Left + VP.Width
    VP.Bottom = VP.Top + VP.Height
    VP.pxWidth = Pic1.Width
    VP.pxHeight = Pic1.Height

    VP.Scale = Pic1.Width / VP.Width
    VP.PixelScale = VP.Width / VP.pxWidth
    VP.VP.X = Pic1.Width * 0.5
    VP.VP.Y = Pic1.Height * 0.5

    Exit Sub
L0:
    ResetViewport(VP, Pic1)
    Dim MsgM As String = Replace("Error in modPlot::SetScale2!  " & Err.Number & ", " & Err.Description, ",", " -")
    AddToErrorLog(MsgM)
End Sub

''' <summary>
''' Zooms by zFactor, where a value above 1 zooms in. The drawing point (X, Y) stays at the same
''' fraction of the window; when either coordinate is zero, the zoom is about CP instead. Window
''' sizes are held between 1/200 and 20 times the diagonal of the extents, with a floor of 0.02 and
''' a ceiling of 16383, and each clamp keeps the width-to-height ratio.
''' </summary>
Public Sub CalcZoom(ByRef VP As dViewport, ByVal Pic1 As PictureBox, ByVal zFactor As Single, Optional ByVal X As Single = 0, Optional ByVal Y As Single = 0)
Dim MP As dPoint
Dim zW As Double
Dim zH As Double
Dim MaxDist As Double
Dim MsgM As String
Dim MinDist As Double

   On Error GoTo L0
   ' MP is the fractional position of (X, Y) in the window: 0 at Left or Top, 1 at Right or
   ' Bottom.
   MP.X = (X - VP.Left) / VP.Width
   MP.Y = (Y - VP.Top) / VP.Height

   zW = VP.Width / zFactor
   zH = VP.Height / zFactor

   ' An empty drawing gives a zero diagonal, so the ceiling falls back to 16383 and the floor to
   ' 0.02.
   MaxDist = gExtents.mP.DistanceTo(gExtents.pP) * 20
   MinDist = gExtents.mP.DistanceTo(gExtents.pP) / 200

   If MaxDist > 16383 Then MaxDist = 16383
   If MaxDist = 0 Then MaxDist = 16383
   If MinDist < 0.02 Then MinDist = 0.02

   If zW < MinDist Then
      zW = MinDist
        zH = VP.Height / VP.Width * zW
    End If

    If zW > MaxDist Then
        zW = MaxDist
        zH = VP.Height / VP.Width * zW
    End If

    If zH < MinDist Then
        zH = MinDist
        zW = VP.Width / VP.Height * zH
    End If

    If zH > MaxDist Then
        zH = MaxDist
        zW = VP.Width / VP.Height * zH
    End If

    VP.Width = zW
    VP.Height = zH

    ' Example: a 40 x 20 window at Left -20, Top -10, zoomed by 2 at (10, 5), gives MP = (0.75,
    ' 0.75) and a new size of 20 x 10, so Left = 10 - 15 = -5 and Top = 5 - 7.5 = -2.5, and X = 10
    ' still lies three quarters of the way across.
    If Not X = 0 And Not Y = 0 Then
        VP.Left = X - (zW * MP.X)
        VP.Top = Y - (zH * MP.Y)
    Else
        VP.Left = VP.CP.X - (zW * 0.5)
        VP.Top = VP.CP.Y - (zH * 0.5)
    End If

    VP.Right = VP.Left + VP.Width
    VP.Bottom = VP.Top + VP.Height
    VP.pxWidth = Pic1.Width
    VP.pxHeight = Pic1.Height
    VP.Scale = Pic1.Width / VP.Width
    VP.PixelScale = VP.Width / VP.pxWidth

    ' CP is recomputed from the new window, so later center zooms and SetScale work from it.
    VP.CP.X = VP.Left + VP.Width / 2
    VP.CP.Y = VP.Top + VP.Height / 2
    ' Picture center in pixels, using integer division.
    VP.VP.X = Pic1.Width \ 2
    VP.VP.Y = Pic1.Height \ 2

    Exit Sub
L0:
    ResetViewport(VP, Pic1)
    MsgM = Replace("Error in modPlot::CalcZoom!  " & Err.Number & ", " & Err.Description, ",", " -")
    AddToErrorLog(MsgM)
End Sub

End Module
