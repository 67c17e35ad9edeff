' Interactive drawing commands for rectangles, regular polygons and straight slots, plus the
' prompt and option handling for circular slots. Each click handler uses NPoints as its stage
' counter. The first click stores a snapped point in PPoints(1). The next click builds the shape,
' adds its entities, calls TerminateCommand and redraws the viewport. Options handlers read
' one-letter keyboard commands, change fields of CurCFG, and then refresh through CMDMessage and
' usually UpdatePreview. The SetCMDMessage routines build the prompt text from the same CurCFG
' fields, so each letter shown in brackets matches a key the Options handler accepts.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Module modCommands_Draw
    ''' <summary>
    ''' The first click fixes one end of the rectangle's centre line and the second click fixes the
    ''' other end. The width CurCFG.RectangleWidth is split evenly across that line, so a width of 4
    ''' puts one long side at offset +2 and the other at offset -2.
    ''' </summary>
    Public Sub CMD_RectangleFromEnd_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim LVEntity As GeometryEntity

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' Entity snapping is tried first, and the grid is used only when no entity is hit. ReDim
        ' PPoints(1) makes index 1 the stored point and leaves index 0 unused.
        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP
            CMDMessage()
            UpdatePreview()
        ElseIf NPoints = 1 Then

            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Bit 1 of Shift limits the second point to horizontal or vertical from the
                    ' first point, but only when no entity snap took place.
                    If (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                End If
            End If
            ' When both points are the same, no shape is built and NPoints stays 1, so the next
            ' click is treated again as the second point.
            If PPoints(1) <> cP Then

                ' This temporary line has group 0 and is only a base for the two offset copies. It
                ' is never added to the drawing.
                Dim line1 As GeometryEntity = New GeometryEntity(entType.Feed, PPoints(1), cP, Nothing, 0, 0, -1)
                Dim line2 As GeometryEntity = OffsetEntity(line1, CurCFG.RectangleWidth / 2)
                line1 = OffsetEntity(line1, -CurCFG.RectangleWidth / 2)

                ' A new group is opened before any edge is added, so all four edges and the
                ' optional centre mark share one CommandGroup.
                NewCommandGroup()
                ' The edges run line1 start to end, then across to line2's end, back along line2
                ' in reverse, and finally back to line1's start. Each edge begins where the
                ' previous one ended, giving a closed loop.
                LVEntity = New GeometryEntity(entType.Feed, line1.StartPt, line1.EndPt, Nothing, 0, CommandGroup, -1)
                AddEntity(LVEntity)
                LVEntity = New GeometryEntity(entType.Feed, line1.EndPt, line2.EndPt, Nothing, 0, CommandGroup, -1)
                AddEntity(LVEntity)
                LVEntity = New GeometryEntity(entType.Feed, line2.EndPt, line2.StartPt, Nothing, 0, CommandGroup, -1)
                AddEntity(LVEntity)
                LVEntity = New GeometryEntity(entType.Feed, line2.StartPt, line1.StartPt, Nothing, 0, CommandGroup, -1)
                AddEntity(LVEntity)
                ' line1.StartPt and line2.EndPt are opposite corners, so the midpoint of that
                ' diagonal is the rectangle's centre.
                If CurCFG.MarkCenter Then MarkPoint(GetLineMidPoint(line1.StartPt, line2.EndPt), CommandGroup)
                TerminateCommand(False)

                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The opening text depends on the stage: the centre point is asked for first, then the radius
    ''' point.
    ''' </summary>
    Public Sub CMD_Polygon_SetCMDMessage(Optional ByVal SidesLength As Double = 0)
        If NPoints = 0 Then
            MsgM = " Polygon center point "
        ElseIf NPoints = 1 Then
            MsgM = " Polygon radius "
        End If

        MsgM = MsgM & "([S]ides=" & CStr(CurCFG.NumPolygonSides)

        MsgM = MsgM & ", [M]ark center="
        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & ", [I]nscribed / [C]ircumscribed="
        If CurCFG.PolygonFromRadius Then
            MsgM = MsgM & "Inscribed"
        Else
            MsgM = MsgM & "Circumscribed"
        End If

        ' A fixed side length of 0 means the length comes from the second click, so the caller's
        ' SidesLength is shown instead of the stored value.
        If CurCFG.PolygonSidesLength = 0 Then
            MsgM = MsgM & ", sides [L]ength=" & Format(SidesLength, modMain.vF)
        Else
            MsgM = MsgM & ", sides [L]ength=" & Format(CurCFG.PolygonSidesLength, modMain.vF)
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_Polygon_Options(ByVal cmdStr As String)
        myDebugString = cmdStr

        ' Option Compare Text makes these letter checks case-insensitive. Val reads the leading
        ' number of the rest, so "S6" gives 6 and "Sx" gives 0.
        If Left$(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.NumPolygonSides = Val(Mid$(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If Left$(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                ' Setting 0 returns to the mode where the second click sets the size.
                CurCFG.PolygonSidesLength = Val(Mid$(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        ' MarkCenter holds 0 or -1, the integer value VB gives True. This branch refreshes the
        ' prompt but does not call UpdatePreview.
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = 0
            Else
                CurCFG.MarkCenter = -1
            End If
            CMDMessage()
        End If

        If cmdStr = "I" Then 'inscribed
            CurCFG.PolygonFromRadius = True
            CMDMessage()
            UpdatePreview()
        End If

        If cmdStr = "C" Then 'circumscribed
            CurCFG.PolygonFromRadius = False
            CMDMessage()
            UpdatePreview()
        End If
    End Sub
    Public Sub CMD_Polygon_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim i As Integer
        Dim polyang As Double
        Dim polyrad As Double
        Dim partang As Double
        Dim normdist As Double
        Dim LVEntity As GeometryEntity

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP

            CMDMessage()

        ElseIf NPoints = 1 Then

            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                End If
            End If
            ' In inscribed mode the click point is a vertex. With a fixed side length L, the
            ' circumradius is (L/2)/sin(π/n), so n=6 and L=10 give 5/0.5 = 10, and the click only
            ' sets the rotation.
            If CurCFG.PolygonFromRadius Then
                If CurCFG.PolygonSidesLength = 0 Then
                    polyang = GetAngle(PPoints(1), cP)
                    polyrad = PPoints(1).DistanceTo(cP)
                Else
                    polyang = GetAngle(PPoints(1), cP)
                    partang = Math.PI / CurCFG.NumPolygonSides
                    normdist = CurCFG.PolygonSidesLength / 2
                    polyrad = normdist / Math.Sin(partang)
                End If
            Else
                ' In circumscribed mode the click point is the midpoint of a side, at the apothem
                ' distance d. The radius becomes d/cos(π/n) and the start angle turns by π/n so
                ' that two vertices flank the click direction. For example, n=4 and d=5 give a
                ' radius of about 7.071 with vertices at ±45°.
                If CurCFG.PolygonSidesLength = 0 Then
                    polyang = GetAngle(PPoints(1), cP) + Math.PI / CurCFG.NumPolygonSides
                    polyrad = (PPoints(1).DistanceTo(cP) / Math.Cos(Math.PI / CurCFG.NumPolygonSides))
                Else
                    ' With a fixed side length, the radius formula is the same as in inscribed
                    ' mode. Only the π/n rotation differs.
                    partang = Math.PI / CurCFG.NumPolygonSides
                    polyang = GetAngle(PPoints(1), cP) + partang
                    normdist = CurCFG.PolygonSidesLength / 2
                    polyrad = normdist / Math.Sin(partang)
                End If
            End If

            ' A radius of zero or less adds nothing to the drawing, but the command still ends
            ' below.
            If polyrad > 0 Then
                NewCommandGroup()
                ' One entity is reused for every side. It starts at the first vertex, and each
                ' pass moves the angle on by 2π/n, sets EndPt, adds the side, then moves StartPt
                ' to the new end. After n passes the angle has gone a full turn, so the last side
                ' closes on the first vertex.
                LVEntity = New GeometryEntity(entType.Feed, New dPoint(PPoints(1).X + Math.Cos(polyang) * polyrad, PPoints(1).Y + Math.Sin(polyang) * polyrad, 0), ZeroPt, Nothing, 0, CommandGroup, -1)
                For i = 1 To CurCFG.NumPolygonSides
                    polyang = polyang + (Math.PI * 2) / CurCFG.NumPolygonSides
                    LVEntity.EndPt = New dPoint(PPoints(1).X + Math.Cos(polyang) * polyrad, PPoints(1).Y + Math.Sin(polyang) * polyrad, 0)
                    AddEntity(LVEntity)
                    LVEntity.StartPt = LVEntity.EndPt
                Next
                If CurCFG.MarkCenter Then MarkPoint(PPoints(1), CommandGroup)
            End If
            TerminateCommand(False)

            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The radius, reference-point and mark items are only listed when the end type is RADIUS,
    ''' which matches the keys the Options handler accepts in that mode.
    ''' </summary>
    Public Sub CMD_StraightSlot_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Slot start point "
        ElseIf NPoints = 1 Then
            MsgM = " Slot end point "
        End If

        MsgM = MsgM & "(slot [W]idth=" & Format(CurCFG.StraightSlotWidth, vF)

        MsgM = MsgM & ", end [T]ype="
        If CurCFG.StraightSlotEndType = SlotEndType.RADIUS Then
            MsgM = MsgM & "radius"
            MsgM = MsgM & ", end [R]adius=" & Format(CurCFG.StraightSlotEndRadius, vF)
            MsgM = MsgM & ", end reference [P]oint="
            If CurCFG.StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
                MsgM = MsgM & "end"
            Else
                MsgM = MsgM & "radius center"
            End If
        Else
            MsgM = MsgM & "square"
        End If

        MsgM = MsgM & ", [M]ark center="
        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_StraightSlot_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If Left$(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                ' Changing the width also resets the end radius to half the width. "W8" gives
                ' width 8 and radius 4, which makes fully rounded ends.
                CurCFG.StraightSlotWidth = Val(Mid$(cmdStr, 2))
                CurCFG.StraightSlotEndRadius = CurCFG.StraightSlotWidth / 2
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If cmdStr = "T" Then
            If CurCFG.StraightSlotEndType = SlotEndType.RADIUS Then
                CurCFG.StraightSlotEndType = SlotEndType.SQUARE
            Else
                CurCFG.StraightSlotEndType = SlotEndType.RADIUS
            End If
            CMDMessage()
            UpdatePreview()
        End If

        ' R and P are ignored while the ends are square. The end radius is capped at half the
        ' width, so with width 8, "R5" is stored as 4.
        If CurCFG.StraightSlotEndType = SlotEndType.RADIUS Then
            If Left$(cmdStr, 1) = "R" Then
                If Len(cmdStr) > 1 Then
                    Dim EndRadius As Double = Val(Mid$(cmdStr, 2))
                    If EndRadius > CurCFG.StraightSlotWidth / 2 Then EndRadius = CurCFG.StraightSlotWidth / 2
                    CurCFG.StraightSlotEndRadius = EndRadius
                    CMDMessage()
                    UpdatePreview()
                End If
            End If
            If cmdStr = "P" Then
                If CurCFG.StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
                    CurCFG.StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_RAD_CENTER
                Else
                    CurCFG.StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END
                End If
                CMDMessage()
                UpdatePreview()
            End If
        End If

        ' This toggle works like the polygon one but also refreshes the preview.
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = 0
            Else
                CurCFG.MarkCenter = -1
            End If
            CMDMessage()
            UpdatePreview()
        End If
    End Sub

    ''' <summary>
    ''' The second click passes both points to CreateStraightSlotGeometry. The returned entities are
    ''' copied into gFile, and the centre mark goes at the midpoint of the two clicked points.
    ''' </summary>
    Public Sub CMD_StraightSlot_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim LVGeometry() As GeometryEntity

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP
            CMDMessage()
        ElseIf NPoints = 1 Then
            cP = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) <> 0 Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                End If
            End If
            ' When both points are the same, nothing is built and the command keeps waiting for a
            ' different second point.
            If PPoints(1) <> cP Then
                LVGeometry = CreateStraightSlotGeometry(PPoints(1), cP)
                CopyGeometry(LVGeometry, gFile)
                If CurCFG.MarkCenter Then MarkPoint(GetLineMidPoint(PPoints(1), cP), CommandGroup)

                TerminateCommand(False)

                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Three stages are prompted here: the centre, then the start and end points. Any NPoints value
    ''' of 2 or more shows the end-point text. The width is shown with CStr, not with the vF format
    ''' used for the other lengths.
    ''' </summary>
    Public Sub CMD_CircularSlot_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Slot center point "
        ElseIf NPoints = 1 Then
            MsgM = " Slot start point "
        Else
            MsgM = " Slot end point "
        End If

        MsgM = MsgM & "(slot [W]idth=" & CStr(CurCFG.CircularSlotWidth)

        MsgM = MsgM & ", end [T]ype="
        If CurCFG.CircularSlotEndType = SlotEndType.RADIUS Then
            MsgM = MsgM & "radius"
            MsgM = MsgM & ", end [R]adius=" & Format(CurCFG.CircularSlotEndRadius, vF)
            MsgM = MsgM & ", end reference [P]oint="
            If CurCFG.CircularSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
                MsgM = MsgM & "end"
            Else
                MsgM = MsgM & "radius center"
            End If
        Else
            MsgM = MsgM & "square"
        End If

        MsgM = MsgM & ", [M]ark center="
        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' The keys and rules are the same as for the straight slot, applied to the circular slot
    ''' fields: width resets the end radius to half the width, the radius is capped at half the
    ''' width, and R and P only work with radius ends.
    ''' </summary>
    Public Sub CMD_CircularSlot_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If Left$(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                CurCFG.CircularSlotWidth = Val(Mid$(cmdStr, 2))
                CurCFG.CircularSlotEndRadius = CurCFG.CircularSlotWidth / 2
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If cmdStr = "T" Then
            If CurCFG.CircularSlotEndType = SlotEndType.RADIUS Then
                CurCFG.CircularSlotEndType = SlotEndType.SQUARE
            Else
                CurCFG.CircularSlotEndType = SlotEndType.RADIUS
            End If
            CMDMessage()
            UpdatePreview()
        End If

        If CurCFG.CircularSlotEndType = SlotEndType.RADIUS Then
            If Left$(cmdStr, 1) = "R" Then
                If Len(cmdStr) > 1 Then
                    Dim EndRadius As Double = Val(Mid$(cmdStr, 2))
                    If EndRadius > CurCFG.CircularSlotWidth / 2 Then EndRadius = CurCFG.CircularSlotWidth / 2
                    CurCFG.CircularSlotEndRadius = EndRadius
                    CMDMessage()
                    UpdatePreview()
                End If
            End If
            If cmdStr = "P" Then
                If CurCFG.CircularSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
                    CurCFG.CircularSlotEndRefPoint = SlotEndRefPoint.SLOT_END_RAD_CENTER
                Else
                    CurCFG.CircularSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END
                End If
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = 0
            Else
                CurCFG.MarkCenter = -1
            End If
            CMDMessage()
            UpdatePreview()
        End If
    End Sub
End Module
