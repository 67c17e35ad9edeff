' Provides interactive drawing commands for three-point arcs, ellipses by center or by two
' corners, and circles by diameter or through three points. Each command has three routines: a
' prompt builder that writes MsgM from the current click count, an options handler for typed keys,
' and a click handler that snaps and stores each picked point. Picked points live in the shared
' PPoints array, used from index 1, and NPoints is the step counter, so the click handler picks
' its branch by how many points are already taken. The final click builds the shape, redraws the
' viewport and ends the command with TerminateCommand. CurCFG.MarkCenter is shared by all these
' commands and is toggled by typing M.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module modCommands_Draw

    'Draw 3 point arc
    Public Sub CMD_Arc3Pt_SetCMDMessage()
        ' The prompt follows NPoints, which the click handler advances. Only the third-point step
        ' offers R, matching the NPoints = 2 check in CMD_Arc3Pt_Options.
        If NPoints = 0 Then
            MsgM = " First point on arc "
        ElseIf NPoints = 1 Then
            MsgM = " Second point on arc "
        Else
            MsgM = " Third point on arc or [R]adius "
        End If

        ' The current toggle state is appended so the user sees it. The options handler calls
        ' CMDMessage after a toggle to rebuild this text.
        MsgM = MsgM & "([M]ark center="

        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Arc3Pt_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' With Option Compare Text in effect this comparison ignores case, so typing m also
        ' toggles the setting. The R test below is also case-insensitive.
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            ' Rebuilds the prompt so the yes/no shown matches the new setting.
            CMDMessage()
        End If

        If NPoints = 2 Then 'Drawing arc based on radius instead of third point
            If VB.Left(cmdStr, 1) = "R" Then 'Command is [R]adius
                If VB.Len(cmdStr) > 1 Then 'Radius value follows R command
                    Dim tArc As GeometryEntity
                    Dim tArc2 As GeometryEntity
                    ' The arc direction follows the active command: the clockwise three-point
                    ' command gives CWArc, and any other gives CCWArc.
                    If ActiveCommand = cmdType.CMD_ARCCW_3PT Then
                        tArc.Type = entType.CWArc
                    Else
                        tArc.Type = entType.CCWArc
                    End If
                    ' The two picked points become the arc ends, so only the center is left to
                    ' find from the radius.
                    tArc.StartPt = PPoints(1)
                    tArc.EndPt = PPoints(2)
                    ' Val reads the number that leads the text after R, so R12.5 gives 12.5 and
                    ' text with no number gives 0.
                    Dim dR As Double = Val(Mid(cmdStr, 2))
                    ' If no center is found, the sub returns with the command still active and
                    ' both points kept, so the user can type another radius or click a third
                    ' point.
                    If Not GetArcCenterP(tArc, dR) Then Exit Sub
                    'Create this arc and terminate
                    tArc2 = tArc
                    tArc2.SetDefaultProperties()
                    AddEntity(tArc2)

                    'Refresh screen
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    TerminateCommand(False)
                    Exit Sub
                End If
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Moves the three-point arc on by one step per click. The first two clicks are stored, and the
    ''' third builds the arc and ends the command.
    ''' </summary>
    Public Sub CMD_Arc3Pt_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim tPoint As dPoint, tArc As GeometryEntity, tArc2 As GeometryEntity
        myDebugString = CType(X, String) & CType(Y, String) & CType(Shift, String) & CType(NoSnap, String)
        If NPoints = 0 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                ' An entity snap takes priority. A grid snap applies only when no entity was hit,
                ' and NoSnap skips both.
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                End If
            End If
            NPoints = 1
            ' ReDim without Preserve discards points left from an earlier run. Index 0 of PPoints
            ' is left unused.
            ReDim PPoints(NPoints)
            PPoints(NPoints) = tPoint
            ' Refreshes the prompt for the next step now that NPoints has advanced.
            CMDMessage()
        ElseIf NPoints = 1 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    ' Bit 1 of Shift is the Shift key. The ortho constraint is applied only after
                    ' a grid snap and never to a point snapped onto an entity.
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If
            NPoints = 2
            ' Preserve keeps the first point while the array grows to hold the second.
            ReDim Preserve PPoints(NPoints)
            PPoints(NPoints) = tPoint
            CMDMessage()
        ElseIf NPoints = 2 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    ' For the third pick the ortho reference is the second point, which was the
                    ' previous pick.
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(2).X, PPoints(2).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If

            ' The first try treats the third click as lying between the two picked ends by passing
            ' it as the middle argument.
            tArc = GetArc3Point(PPoints(1), tPoint, PPoints(2))
            If ActiveCommand = cmdType.CMD_ARCCW_3PT Then
                tArc.Type = entType.CWArc
            Else
                tArc.Type = entType.CCWArc
            End If
            ' If the clicked point's angle about the computed center falls outside the arc's
            ' sweep, the arc is rebuilt with the clicked point as the last argument instead.
            If Not tArc.WithinSweep(GetAngle(tArc.Center, tPoint)) Then
                tArc = GetArc3Point(PPoints(1), PPoints(2), tPoint)
            End If
            ' GetArc3Point returns a fresh entity, so the direction is assigned again whether or
            ' not the fallback ran.
            If ActiveCommand = cmdType.CMD_ARCCW_3PT Then
                tArc.Type = entType.CWArc
            Else
                tArc.Type = entType.CCWArc
            End If
            tArc2 = tArc
            tArc2.SetDefaultProperties()
            AddEntity(tArc2)

            'Refresh screen
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub

    'Draw ellipse command
    Public Sub CMD_Ellipse_SetCMDMessage()
        ' Two steps, center then corner, matching the two branches of CMD_Ellipse_Click.
        If NPoints = 0 Then
            MsgM = " Ellipse center point "
        Else
            MsgM = " Corner point "
        End If

        MsgM = MsgM & "([M]ark center="

        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Ellipse_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If
    End Sub

    ''' <summary>
    ''' Builds an ellipse from its center and one corner of its bounding box. The vertical offset
    ''' becomes the radius along Y, and the horizontal offset sets the width through a ratio.
    ''' </summary>
    Public Sub CMD_Ellipse_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim tPoint As dPoint, tArc As GeometryEntity, dRad As Double, dRatio As Double
        myDebugString = CType(X, String) & CType(Y, String) & CType(Shift, String) & CType(NoSnap, String)
        If NPoints = 0 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                End If
            End If
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(NPoints) = tPoint
            CMDMessage()
        ElseIf NPoints = 1 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If

            ' Both offsets are taken as magnitudes only to test for a flat shape. dRatio briefly
            ' holds the horizontal offset here.
            dRad = Abs(tPoint.Y - PPoints(1).Y)
            dRatio = Abs(tPoint.X - PPoints(1).X)
            ' A corner level with the center or straight above it gives a zero offset, so no
            ' ellipse is built.
            If dRatio > 0 And dRad > 0 Then
                'Create an ellipse
                tArc.Center = PPoints(1)
                ' The start point sits dRad from the center along the vertical axis. The end
                ' equals the start, so the shape is closed.
                tArc.StartPt.X = tArc.Center.X
                tArc.StartPt.Y = tArc.Center.Y + dRad
                tArc.EndPt = tArc.StartPt
                tArc.Type = entType.CWArc
                ' The ratio is recomputed with its sign as horizontal over vertical offset. For
                ' center (0,0) and corner (6,3), dRad is 3 and the ratio is 6/3 = 2, while corner
                ' (-6,3) gives -2. The check above keeps the divisor nonzero.
                dRatio = (tPoint.X - PPoints(1).X) / (tPoint.Y - PPoints(1).Y)
                EllipseToGeometry(tArc, dRatio)
            End If

            ' The redraw and termination run even when no ellipse was built, so a flat pick ends
            ' the command rather than waiting for another corner.
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub

    'Draw ellipse from corner command
    Public Sub CMD_EllipseFromCorner_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " First corner "
        Else
            MsgM = " Second corner "
        End If

        MsgM = MsgM & "([M]ark center="

        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_EllipseFromCorner_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If
    End Sub

    ''' <summary>
    ''' Works like CMD_Ellipse_Click, except that the two clicks are opposite corners. The center is
    ''' their midpoint and the Y radius is half the height.
    ''' </summary>
    Public Sub CMD_EllipseFromCorner_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim tPoint As dPoint, tArc As GeometryEntity, dRad As Double, dRatio As Double
        myDebugString = CType(X, String) & CType(Y, String) & CType(Shift, String) & CType(NoSnap, String)
        If NPoints = 0 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                End If
            End If
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(NPoints) = tPoint
            CMDMessage()
        ElseIf NPoints = 1 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If

            ' Half the vertical span gives the Y radius. Corners (0,0) and (8,4) give 2.
            dRad = Abs(tPoint.Y - PPoints(1).Y) / 2
            dRatio = Abs(tPoint.X - PPoints(1).X)
            If dRatio > 0 And dRad > 0 Then
                'Create an ellipse
                tArc.Center.X = (PPoints(1).X + tPoint.X) / 2
                tArc.Center.Y = (PPoints(1).Y + tPoint.Y) / 2
                tArc.StartPt.X = tArc.Center.X
                tArc.StartPt.Y = tArc.Center.Y + dRad
                tArc.EndPt = tArc.StartPt
                tArc.Type = entType.CWArc
                ' Full width over full height equals half-width over half-height, so the ratio
                ' follows CMD_Ellipse_Click's convention: 8/4 = 2 in the example.
                dRatio = (tPoint.X - PPoints(1).X) / (tPoint.Y - PPoints(1).Y)
                EllipseToGeometry(tArc, dRatio)
            End If

            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub

    'Draw circle by diameter
    Public Sub CMD_CircleDiameter_SetCMDMessage()
        ' Only steps 0 and 1 exist, because the circle is finished on the second click.
        If NPoints = 0 Then
            MsgM = " First point on circle "
        ElseIf NPoints = 1 Then
            MsgM = " Second point on circle "
        End If

        MsgM = MsgM & "([M]ark center="

        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_CircleDiameter_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If
    End Sub

    Public Sub CMD_CircleDiameter_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        ' tArc starts as a clockwise arc at ZeroPt, so its type is already set when it is filled
        ' in below.
        Dim tPoint As dPoint, tArc As New GeometryEntity(entType.CWArc, ZeroPt, ZeroPt, ZeroPt, 0, 0, -1L), tArc2 As GeometryEntity, dRad As Double

        myDebugString = CType(X, String) & CType(Y, String) & CType(Shift, String) & CType(NoSnap, String)

        If NPoints = 0 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                End If
            End If
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(NPoints) = tPoint
            CMDMessage()
        ElseIf NPoints = 1 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If

            ' Coincident points would give a zero radius, so no circle is added, although the
            ' command still ends.
            If PPoints(1) <> tPoint Then
                ' The center is the midpoint of the two picks and the radius is the distance to
                ' the second pick. Picks (0,0) and (4,0) give center (2,0) and radius 2.
                tArc.Center = GetLineMidPoint(PPoints(1), tPoint)
                dRad = tArc.Center.DistanceTo(tPoint)
                ' The start sits at angle zero on the circle, (4,0) in that example. The end
                ' equals the start, which forms a full circle.
                tArc.StartPt = New dPoint(tArc.Center.X + dRad, tArc.Center.Y, 0)
                tArc.EndPt = tArc.StartPt
                AddEntity(tArc)
            End If

            'User might have selected the mark center option during this command
            If CurCFG.MarkCenter AndAlso PPoints(1) <> tPoint Then
                ' The same inequality test above keeps the mark off when no circle was made, since
                ' tArc.Center would still be ZeroPt.
                MarkPoint(tArc.Center)
            End If

            'Refresh screen
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub

    'Draw 3 point circle
    Public Sub CMD_Circle3Pt_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " First point on circle "
        ElseIf NPoints = 1 Then
            MsgM = " Second point on circle "
        Else
            MsgM = " Third point on circle "
        End If

        MsgM = MsgM & "([M]ark center="

        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Circle3Pt_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If
    End Sub

    ''' <summary>
    ''' Three clicks define the circle. A second click on top of the first is ignored, and a third
    ''' click on top of the second falls back to a circle on the first two as diameter.
    ''' </summary>
    Public Sub CMD_Circle3Pt_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim tPoint As dPoint, tArc As GeometryEntity, tArc2 As GeometryEntity, dRad As Double

        myDebugString = CType(X, String) & CType(Y, String) & CType(Shift, String) & CType(NoSnap, String)
        If NPoints = 0 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                End If
            End If
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(NPoints) = tPoint
            CMDMessage()
        ElseIf NPoints = 1 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If
            ' If the second pick equals the first, NPoints stays 1 and the prompt is shown again,
            ' so the next click is taken as the second point.
            If PPoints(1) <> tPoint Then
                NPoints = 2
                ReDim Preserve PPoints(NPoints)
                PPoints(NPoints) = tPoint
            End If
            CMDMessage()
        ElseIf NPoints = 2 Then
            tPoint = New dPoint(X, Y, 0)
            If Not NoSnap Then
                If Not SnapToEntity(tPoint.X, tPoint.Y) Then
                    SnapToGrid(tPoint.X, tPoint.Y)
                    ' On the third pick the ortho reference is the first point.
                    If (Shift And 1) Then
                        'Ortho snap
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, tPoint.X, tPoint.Y)
                    End If
                End If
            End If

            If PPoints(2) = tPoint Then
                'Third point is the same as the second point
                'Snap to the midpoint between the first and second point
                dRad = PPoints(1).DistanceTo(tPoint) / 2
                ' For example, a first pick at (0,0) and second and third picks at (0,6) give
                ' radius 3, center (0,3) and a start at (3,3).
                tArc.Center = New dPoint((PPoints(1).X + tPoint.X) / 2, (PPoints(1).Y + tPoint.Y) / 2, 0)
                tArc.StartPt = New dPoint(tArc.Center.X + dRad, tArc.Center.Y, 0)
                tArc.EndPt = tArc.StartPt
                tArc.Type = entType.CWArc
                tArc2 = tArc
                tArc2.SetDefaultProperties()
                AddEntity(tArc2)
            Else
                ' Finds the circle through the three picks. Only the center and radius of the
                ' computed arc are kept.
                tArc = GetArc3Point(PPoints(1), PPoints(2), tPoint)
                dRad = tArc.StartRadius()
                ' The start is reset to the point at angle zero and the end is made equal to it,
                ' turning the computed arc into a full circle wherever the picks lay.
                tArc.StartPt = New dPoint(tArc.Center.X + dRad, tArc.Center.Y, 0)
                tArc.EndPt = tArc.StartPt
                tArc.Type = entType.CWArc
                tArc2 = tArc
                tArc2.SetDefaultProperties()
                AddEntity(tArc2)
            End If

            'User might have selected the mark center option during this command
            If CurCFG.MarkCenter Then
                ' Both branches set tArc.Center, so the mark lands on the circle's center
                ' whichever branch ran.
                MarkPoint(tArc.Center)
            End If

            'Refresh screen
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub

End Module
