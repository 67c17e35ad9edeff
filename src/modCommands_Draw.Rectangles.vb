' Rectangle drawing commands built from the shared pick state NPoints, PPoints and cP: each click
' handler stores one picked point per call and closes the rectangle on the third. Each
' SetCMDMessage builds the prompt from NPoints and CurCFG.MarkCenter. Each Options routine turns a
' typed letter plus number into a point and passes it to the matching click handler with NoSnap
' True. A finished rectangle is four Feed edges in one new command group, with an optional center
' mark, then the command ends and the viewport is redrawn. Option Compare Text makes the letter
' tests below case-insensitive, so "l10" matches "L".
Option Compare Text
Option Strict Off
Option Explicit On

Partial Module modCommands_Draw

    ''' <summary>
    ''' Axis-aligned rectangle from three picks: the first is one corner, the second gives the width
    ''' (only its X is used) and the third gives the height (only its Y is used).
    ''' </summary>
    Public Sub CMD_Rectangle_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap
        Dim dx, dy As Double
        Dim TempGeom As GeometryEntity

        'processing for rectangle defined by corner point & corner point

        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                ' Grid snapping only happens when no entity snap was found.
                If SnapToEntity(cP.X, cP.Y) = False Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP
            CMDMessage()
        ElseIf NPoints = 1 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Bit 0 of Shift requests an orthogonal snap relative to the first corner,
                    ' applied only after a grid snap, never over an entity snap.
                    If (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            NPoints = 2
            ReDim Preserve PPoints(2)
            PPoints(2) = cP
            CMDMessage()

        ElseIf NPoints = 2 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' Width comes from the second pick and height from this pick, e.g. P1=(0,0), second
            ' pick (10,3), this pick (4,5) gives dx=10, dy=5.
            dx = PPoints(2).X - PPoints(1).X
            dy = cP.Y - PPoints(1).Y
            ' cP becomes the opposite corner, (10,5) in the example above.
            cP = New dPoint(PPoints(1).X + dx, PPoints(1).Y + dy, 0)
            'avoid zero length line
            If System.Math.Abs(dx) > 0.0# And System.Math.Abs(dy) > 0.0# Then

                ' The group is opened only once the size is known to be nonzero, so a degenerate
                ' pick adds no empty group.
                NewCommandGroup()

                ' Edges are traced P1, (P1.X,cP.Y), cP, (cP.X,P1.Y) and back to P1, e.g.
                ' (0,0)→(0,5)→(10,5)→(10,0)→(0,0).
                TempGeom = New GeometryEntity(entType.Feed, PPoints(1), New dPoint(PPoints(1).X, cP.Y, 0), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, New dPoint(PPoints(1).X, cP.Y, 0), cP, Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, cP, New dPoint(cP.X, PPoints(1).Y, 0), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, New dPoint(cP.X, PPoints(1).Y, 0), PPoints(1), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                ' The midpoint of the diagonal is the rectangle center, (5,2.5) in the example.
                If CurCFG.MarkCenter = True Then
                    MarkPoint(GetLineMidPoint(PPoints(1), cP), CommandGroup)
                End If

            End If
            ' The command ends even when dx or dy was zero, so a degenerate rectangle discards the
            ' picks rather than waiting for another click.
            TerminateCommand(False)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The third prompt is shown for any NPoints of 2 or more, and the [M] state is always
    ''' appended.
    ''' </summary>
    Public Sub CMD_Rectangle3Pt_SetCMDMessage()

        If NPoints = 0 Then
            MsgM = " First corner point:  "
        ElseIf NPoints = 1 Then
            MsgM = " Second corner point:  "
        Else
            MsgM = " [L]ength of rectangle  "
        End If

        MsgM = MsgM & "(" & "[M]ark center="

        If CurCFG.MarkCenter = True Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Both options are handled in one call: "L&lt;number&gt;" only once two points exist, and "M"
    ''' at any step.
    ''' </summary>
    Public Sub CMD_Rectangle3Pt_Options(ByVal cmdStr As String)

        Dim TempLine1 As GeometryEntity
        Dim Length As Double
        myDebugString = cmdStr

        If NPoints = 2 Then
            ' Val reads the leading number, so "L" followed by text gives 0, and the Length check
            ' below then ignores it.
            If Left$(cmdStr, 1) = "L" Then
                If Len(cmdStr) > 1 Then
                    Length = Val(Mid$(cmdStr, 2))
                    ' Sets the end point Length away from the second point, at a right angle to
                    ' the first edge (the PPoints(2)→PPoints(1) angle minus π/2), so the width is
                    ' entered as a distance rather than clicked.
                    TempLine1 = CreateLineAtAngle(PPoints(2), GetAngle(PPoints(2), PPoints(1)) - Math.PI / 2, Length)
                    Dim dx As Single = TempLine1.EndPt.X
                    Dim dy As Single = TempLine1.EndPt.Y
                    ' The end point goes through the normal third-click path with snapping off.
                    If Length <> 0 Then
                        CMD_Rectangle3Pt_Click(dx, dy, 0, True)
                    End If
                End If
            End If
        End If

        If cmdStr = "M" Then
            ' "M" toggles the setting and refreshes the prompt so its yes/no text follows.
            If CurCFG.MarkCenter = True Then CurCFG.MarkCenter = False Else CurCFG.MarkCenter = True
            CMDMessage()
        End If

    End Sub

    ''' <summary>
    ''' Rectangle at any angle: the first two picks form one edge and the third pick's offset from
    ''' that edge's line sets the width and which side the rectangle lies on.
    ''' </summary>
    Public Sub CMD_Rectangle3Pt_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap
        Dim TempGeom As GeometryEntity
        Dim TempPt As dPoint
        Dim dR As Double
        Dim TempLine1, TempLine2 As GeometryEntity

        'processing for rectangle defined corner point, corner point and width

        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP
            CMDMessage()
        ElseIf NPoints = 1 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If
            NPoints = 2
            ReDim Preserve PPoints(2)
            PPoints(2) = cP
            CMDMessage()

        ElseIf NPoints = 2 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Ortho on the third pick is relative to the first corner, unlike the second
                    ' pick, which never uses ortho.
                    If (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            'avoid zero length line
            If cP.DistanceTo(PointPerp(New GeometryEntity(entType.Feed, PPoints(1), PPoints(2), Nothing, 0, CommandGroup, -1), cP)) > 0.0# Then

                NewCommandGroup()

                TempGeom = New GeometryEntity(entType.Feed, PPoints(1), PPoints(2), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)
                ' dR is the distance from cP to the point PointPerp returns on the first edge, and
                ' the direction TempPt→cP is the side the rectangle extends to.
                TempPt = PointPerp(TempGeom, cP)
                dR = cP.DistanceTo(TempPt)

                ' Both first-edge corners are moved dR along the same direction, giving the two
                ' opposite corners as the end points of these lines.
                TempLine1 = CreateLineAtAngle(PPoints(1), GetAngle(TempPt, cP), dR)
                TempLine2 = CreateLineAtAngle(PPoints(2), GetAngle(TempPt, cP), dR)

                TempGeom = New GeometryEntity(entType.Feed, TempLine2.StartPt, TempLine2.EndPt, Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                ' The remaining edges run P2→P2', P2'→P1' and P1'→P1, closing the loop that starts
                ' with the P1→P2 edge added above.
                TempGeom = New GeometryEntity(entType.Feed, TempLine2.EndPt, TempLine1.EndPt, Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, TempLine1.EndPt, PPoints(1), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                If CurCFG.MarkCenter = True Then
                    ' The midpoint of the diagonal from P1 to the corner opposite it is the
                    ' center.
                    MarkPoint(GetLineMidPoint(PPoints(1), TempLine2.EndPt), CommandGroup)
                End If

            End If
            TerminateCommand(False)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Prompts step through center, width and height, and the last one is shown for any NPoints of
    ''' 2 or more.
    ''' </summary>
    Public Sub CMD_RectangleFromCenter_SetCMDMessage()

        If NPoints = 0 Then
            MsgM = " Rectangle center point "
        ElseIf NPoints = 1 Then
            MsgM = " [W]idth: "
        Else
            MsgM = " [H]eight: "
        End If

        MsgM = MsgM & "(" & "[M]ark center="

        If CurCFG.MarkCenter = True Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' The W and H blocks are separate Ifs, so after "W" moves NPoints to 2 the H block is reached
    ''' in the same call but skipped by its prefix test.
    ''' </summary>
    Public Sub CMD_RectangleFromCenter_Options(ByVal cmdStr As String)

        Dim XLength As Double
        Dim YHeight As Double
        Dim dx, dy As Single
        myDebugString = cmdStr

        If NPoints = 1 Then
            If Left$(cmdStr, 1) = "W" Then
                If Len(cmdStr) > 1 Then
                    XLength = Val(Mid$(cmdStr, 2))
                    ' The typed value is the full width, so the point is placed half of it from
                    ' the center, e.g. center (5,5) and "W10" give (10,5).
                    dx = PPoints(1).X + XLength * 0.5
                    dy = PPoints(1).Y
                    If XLength <> 0 Then
                        CMD_RectangleFromCenter_Click(dx, dy, 0, True)
                        UpdatePreview()
                    End If
                End If
            End If
        End If

        ' "H<number>" keeps the X of the second point and places Y half the height above the
        ' center, which completes the rectangle.
        If NPoints = 2 Then
            If Left$(cmdStr, 1) = "H" Then
                If Len(cmdStr) > 1 Then
                    YHeight = Val(Mid$(cmdStr, 2))
                    dx = PPoints(2).X
                    dy = PPoints(1).Y + YHeight * 0.5
                    If YHeight <> 0 Then
                        CMD_RectangleFromCenter_Click(dx, dy, 0, True)
                        DrawViewport(VP, frmMain.Pic1, Nothing)
                    End If
                End If
            End If
        End If

        If cmdStr = "M" Then
            If CurCFG.MarkCenter = True Then CurCFG.MarkCenter = False Else CurCFG.MarkCenter = True
            CMDMessage()
        End If

    End Sub

    ''' <summary>
    ''' Rectangle centered on the first pick: the second pick's X offset is the half-width and the
    ''' third pick's Y offset is the half-height.
    ''' </summary>
    Public Sub CMD_RectangleFromCenter_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap
        Dim dx, dy As Double
        Dim TempGeom As GeometryEntity
        Dim p1, P2 As dPoint

        'processing for rectangle defined center point, 
        'point on edge (width) & height

        If NPoints = 0 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim PPoints(1)
            PPoints(1) = cP
            CMDMessage()
        ElseIf NPoints = 1 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            NPoints = 2
            ReDim Preserve PPoints(2)
            PPoints(2) = cP
            CMDMessage()

        ElseIf NPoints = 2 Then
            cP = New dPoint(X, Y, 0)
            If NoSnap = False Then
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) <> 0 Then
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' Only PPoints(2).X and this pick's Y matter, e.g. center (5,5), second pick (8,9),
            ' third pick (1,7) give dx=3, dy=2.
            dx = PPoints(2).X - PPoints(1).X
            dy = cP.Y - PPoints(1).Y
            cP = New dPoint(PPoints(1).X + dx, PPoints(1).Y + dy, 0)
            'avoid zero length line
            If System.Math.Abs(cP.X - PPoints(1).X) > 0.0# And System.Math.Abs(cP.Y - PPoints(1).Y) > 0.0# Then
                ' Absolute values make the result the same whichever side the picks fall on:
                ' p1=(8,7) and P2=(2,3) in the example, opposite corners of the rectangle.
                p1.X = PPoints(1).X + System.Math.Abs(cP.X - PPoints(1).X)
                p1.Y = PPoints(1).Y + System.Math.Abs(cP.Y - PPoints(1).Y)
                P2.X = PPoints(1).X - System.Math.Abs(cP.X - PPoints(1).X)
                P2.Y = PPoints(1).Y - System.Math.Abs(cP.Y - PPoints(1).Y)

                NewCommandGroup()

                TempGeom = New GeometryEntity(entType.Feed, p1, New dPoint(p1.X, P2.Y, 0), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, New dPoint(p1.X, P2.Y, 0), P2, Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, P2, New dPoint(P2.X, p1.Y, 0), Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                TempGeom = New GeometryEntity(entType.Feed, New dPoint(P2.X, p1.Y, 0), p1, Nothing, 0, CommandGroup, -1)
                AddEntity(TempGeom)

                ' The mark goes on the picked center itself.
                If CurCFG.MarkCenter = True Then
                    MarkPoint(PPoints(1), CommandGroup)
                End If

                ' Unlike the other two commands, a zero width or height keeps the command at
                ' NPoints=2 and waits for another third pick.
                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only NPoints 0 and 1 set the leading text, and the stored width is always shown using the vF
    ''' format.
    ''' </summary>
    Public Sub CMD_RectangleFromEnd_SetCMDMessage()

        If NPoints = 0 Then
            MsgM = " Rectangle start point "
        ElseIf NPoints = 1 Then
            MsgM = " Rectangle end point "
        End If
        MsgM = MsgM & "(rectangle [W]idth=" & Format(CurCFG.RectangleWidth, vF)

        MsgM = MsgM & ", [M]ark center="

        If CurCFG.MarkCenter = True Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' The width is saved in CurCFG, so it applies at any step, stays after this command ends and
    ''' is refreshed in both the prompt and the preview.
    ''' </summary>
    Public Sub CMD_RectangleFromEnd_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        If Left$(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                ' A non-numeric value after "W" is saved as 0, since nothing here checks for zero.
                CurCFG.RectangleWidth = Val(Mid$(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If cmdStr = "M" Then
            If CurCFG.MarkCenter = True Then CurCFG.MarkCenter = False Else CurCFG.MarkCenter = True
            CMDMessage()
        End If

    End Sub

End Module
