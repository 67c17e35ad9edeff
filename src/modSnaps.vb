''' <summary>
''' Moves a cursor position, passed by reference, to the grid, to an angle increment around a base
''' point, or to the nearest object snap point on nearby entities. SnapToEntity first collects the
''' enabled-layer entities within a ten-pixel window of the cursor. It then builds parallel lists of
''' candidate points and their type codes through AddPoints, and finally moves the cursor to the
''' closest candidate if that one is still inside the window. The codes it stores match the Snaps
''' values, so the winner's code is cast straight into OSnapType.
''' </summary>
Module modSnaps

    Public Enum Snaps
        sEnd = 1
        sMid = 2
        sInt = 3
        sCtr = 4
        sQuad = 5
        sTan = 6
        sPoint = 7

    End Enum


    Public Sub SnapToGrid(ByRef X As Single, ByRef Y As Single)

        Dim a, b As Double

        If CurCFG.SnapOn = False Then Exit Sub

        ' Adjusts X,Y to nearest grid point

        a = X
        ' Rounds to the nearest grid multiple, away from zero. With GridX 0.5 and X 1.3, 2.6 has
        ' fraction 0.6, so a becomes 1.8 and Fix(3.6)*0.5 gives 1.5. With X 1.2, the fraction is
        ' 0.4 and the result is 1.0. A fraction of exactly 0.5 rounds toward zero.
        If Math.Abs(a) / PREFS.GridX - Fix(Math.Abs(a) / PREFS.GridX) > 0.5 Then
            If a >= 0 Then
                a = a + PREFS.GridX
            Else
                a = a - PREFS.GridX
            End If
        End If
        ' Fix truncates toward zero, so the sign-dependent step above makes negative values round
        ' symmetrically: -1.3 gives -1.5.
        X = Fix(a / PREFS.GridX) * PREFS.GridX

        b = Y
        If Math.Abs(b) / PREFS.GridY - Fix(Math.Abs(b) / PREFS.GridY) > 0.5 Then
            If b >= 0 Then
                b = b + PREFS.GridY
            Else
                b = b - PREFS.GridY
            End If
        End If
        Y = Fix(b / PREFS.GridY) * PREFS.GridY

    End Sub

    Public Sub SnapToOrtho(ByVal bX As Single, ByVal bY As Single, ByRef X As Single, ByRef Y As Single)

        Dim a, b As Double

        'Adjusts X,Y to nearest ortho increment
        a = GetAngle(X - bX, Y - bY) / RadCnvt
        ' The angle is converted by RadCnvt into OrthoAngle's unit and then rounded to the nearest
        ' multiple. With OrthoAngle 45, an angle of 70 gives 1.56, which rounds up to 90, while 50
        ' rounds down to 45.
        b = (a / PREFS.OrthoAngle) - Fix((a / PREFS.OrthoAngle))
        If b > 0.5 Then
            a = Fix(a / PREFS.OrthoAngle) * PREFS.OrthoAngle + PREFS.OrthoAngle
        Else
            a = Fix(a / PREFS.OrthoAngle) * PREFS.OrthoAngle
        End If
        ' The distance from the base point is kept, so only the direction changes.
        b = Math.Sqrt((X - bX) ^ 2 + (Y - bY) ^ 2)
        X = bX + Math.Cos(a * RadCnvt) * b
        Y = bY + Math.Sin(a * RadCnvt) * b

    End Sub

    Public Function SnapToEntity(ByRef X As Single, ByRef Y As Single) As Boolean
        'Adjusts X,Y to the closest snap point


        Dim nc, dl As Integer
        Dim e(0) As GeometryEntity
        Dim el As Integer = 0
        Dim flist(0) As dPoint
        Dim ilist() As Integer = {0}
        Dim np, ip As dPoint
        Dim ne, oe, le As GeometryEntity
        Dim n, t As Integer
        Dim td As Double
        Dim tmin As Double
        Dim dl1, dl2 As Double
        Dim arc As GeometryEntity

        ' With object snap off, snapping still happens for the chain-start command and for the
        ' first point of a move. Only end points and point entities are offered then, because the
        ' block that adds the other snap types is skipped for those cases.
        If CurCFG.OSnapOn = True Then GoTo Snap

        'If not on then snap only to origin when moving or setting chain start
        If ActiveCommand <> cmdType.CMD_MOVE_POINT And ActiveCommand <> cmdType.CMD_CHAIN_START Then GoTo badSnap

        'if moving only snap to first point
        If ActiveCommand = cmdType.CMD_MOVE_POINT And NPoints <> 0 Then GoTo badSnap

Snap:
        '---Get XY in drawing units at screen resolution for comparison
        tmin = 10 / VP.Scale
        ip.X = X
        ip.Y = Y


        '---Set SNAP_POINTS
        'Extract all endpoints, midpoints, circle centers, circle quadrant points, intersections

        For nc = 1 To UBound(gFile)

            'Skip entity if layer is disabled
            If DXFLayers(gFile(nc).Layer).Enable = False Then GoTo Nextnc

            Select Case gFile(nc).Type

                Case entType.Rapid, entType.Feed

                    '---Make sure entity is in window first
                    dl1 = gFile(nc).StartPt.DistanceTo(ip)
                    dl2 = gFile(nc).EndPt.DistanceTo(ip)
                    ' The cursor is near the segment when the sum of its distances to both ends
                    ' exceeds the segment length by at most tmin.
                    If dl1 + dl2 <= gFile(nc).StartPt.DistanceTo(gFile(nc).EndPt) + tmin Then
                        el = el + 1
                        If el > UBound(e) Then
                            ' The list grows by 50 spare slots at a time and is trimmed to el
                            ' afterwards. Slot 0 stays unused, so every list here counts from 1.
                            ReDim Preserve e(el + 50)
                        End If
                        e(el) = gFile(nc)
                    End If

                Case entType.CWArc, entType.CCWArc

                    '---Make sure arc is in window first
                    dl1 = gFile(nc).Center.DistanceTo(ip)
                    ' An arc is kept when the cursor is near its center, near either radius, or
                    ' between the start and end radius.
                    If dl1 <= tmin Or Math.Abs(dl1 - gFile(nc).StartRadius) <= tmin Or Math.Abs(dl1 - gFile(nc).EndRadius) <= tmin _
                    Or dl1 >= gFile(nc).StartRadius And dl1 <= gFile(nc).EndRadius Or dl1 >= gFile(nc).EndRadius And dl1 <= gFile(nc).StartRadius _
                     Then
                        el = el + 1
                        If el > UBound(e) Then
                            ReDim Preserve e(el + 50)
                        End If
                        e(el) = gFile(nc)
                    End If


                Case entType.Point
                    If gFile(nc).StartPt.DistanceTo(ip) < tmin Then
                        el = el + 1
                        If el > UBound(e) Then
                            ReDim Preserve e(el + 50)
                        End If
                        e(el) = gFile(nc)
                    End If


            End Select


Nextnc:
        Next nc

        ' Trimming makes UBound(e) equal the number of collected entities, which the zero test
        ' below relies on.
        ReDim Preserve e(el)

        '---Do we have any entities in the window
        If UBound(e) = 0 Then
            Return False '--we are done

        End If

        'Get end points and midpoint of plot commands and add to snap points
        For nc = 1 To UBound(e)
            If e(nc).Type = entType.Point Then

                dl = 7
                np = e(nc).StartPt
                Call AddPoints(flist, ilist, np, dl)

            Else

                dl = 1
                np = e(nc).StartPt
                Call AddPoints(flist, ilist, np, dl)

                np = e(nc).EndPt
                Call AddPoints(flist, ilist, np, dl)

            End If


        Next nc


        'midpoints
        If (ActiveCommand <> cmdType.CMD_MOVE_POINT Or NPoints <> 0) And ActiveCommand <> cmdType.CMD_CHAIN_START Then

            dl = 2

            For nc = 1 To UBound(e)

                Select Case e(nc).Type
                    Case entType.Rapid, entType.Feed
                        np.X = (e(nc).StartPt.X + e(nc).EndPt.X) / 2
                        np.Y = (e(nc).StartPt.Y + e(nc).EndPt.Y) / 2
                        Call AddPoints(flist, ilist, np, dl)
                    Case entType.CWArc, entType.CCWArc
                        arc = e(nc)
                        np = arc.MidPoint
                        Call AddPoints(flist, ilist, np, dl)

                End Select
            Next nc


            '--intersection points (lines only!)
            dl = 3

            'Add extended entities if our Extend command and we only have one selected
            If ActiveCommand = cmdType.CMD_EXTEND And NObjs = 1 Then
                ' For the extend command, an extra stretched copy of the selected entity is added.
                ' A line gets new ends from GetPointOnLine at 10000 and -10000, and an arc becomes
                ' a full circle with the radius measured to its start point. Intersections with
                ' that copy can then be offered.
                le = gFile(PObj(1))

                If le.Type < entType.CWArc Then

                    le.EndPt = GetPointOnLine(le, 10000)
                    le.StartPt = GetPointOnLine(le, -10000)


                ElseIf le.Type = entType.CWArc Or le.Type = entType.CCWArc Then

                    le = CreateCircle(le.Center, le.Center.DistanceTo(le.StartPt))

                End If
                ReDim Preserve e(UBound(e) + 1)
                e(UBound(e)) = le

            End If
            For nc = 1 To UBound(e)

                ' Starting t at nc and skipping t = nc tests each unordered pair once.
                For t = nc To UBound(e)

                    If nc <> t Then
                        'Only find intersection of two lines (speeds things up
                        If e(nc).Type < entType.CWArc And e(t).Type < entType.CWArc Then

                            ne = e(nc)
                            oe = e(t)
                            ' ip is reused for intersection results from here on, which is why the
                            ' cursor position is reloaded before the nearest-point search.
                            If LineIntersect(ne, oe, ip) = True Then

                                'If line is too short, point becomes a dup
                                If ne.StartPt.DistanceTo(ip) > 0.001 And ne.EndPt.DistanceTo(ip) > 0.001 Then
                                    'is the intersection point within the segment
                                    If IsPointOnLine(ne, ip, 0.0002) And IsPointOnLine(oe, ip, 0.0002) Then
                                        Call AddPoints(flist, ilist, ip, dl)
                                    End If
                                End If
                            End If


                        ElseIf ((e(nc).Type < entType.CWArc) = (e(t).Type > entType.Feed)) Then

                            If e(nc).Type < entType.CWArc Then
                                ne = e(nc)
                                arc = e(t)
                            ElseIf e(t).Type < entType.CWArc Then
                                ne = e(t)
                                arc = e(nc)
                            End If

                            n = GetLAIntersect(ne, arc, ip, np)
                            ' The return code decides how much is tested: for 1, both ip and np
                            ' are checked against both entities; for 2, only ip is checked.
                            If n = 1 Then

                                If IsPointOnLine(ne, ip, 0.0002) And IsPointOnArc(arc, ip, 0.0002) Then
                                    Call AddPoints(flist, ilist, ip, dl)
                                End If

                                If IsPointOnLine(ne, np, 0.0002) And IsPointOnArc(arc, np, 0.0002) Then
                                    ip = np

                                    Call AddPoints(flist, ilist, ip, dl)
                                End If


                            ElseIf n = 2 Then

                                If IsPointOnLine(ne, ip, 0.0002) And IsPointOnArc(arc, ip, 0.0002) Then
                                    Call AddPoints(flist, ilist, ip, dl)
                                End If

                            End If

                        ElseIf e(nc).Type > entType.Feed And e(t).Type > entType.Feed Then

                            arc = e(nc)
                            oe = e(t)

                            n = GetAAIntersect(arc, oe, ip, np)
                            If n = 1 Then

                                If IsPointOnArc(arc, ip, 0.0002) And IsPointOnArc(oe, ip, 0.0002) Then
                                    Call AddPoints(flist, ilist, ip, dl)
                                End If

                                If IsPointOnArc(arc, np, 0.0002) And IsPointOnArc(oe, np, 0.0002) Then
                                    ip = np
                                    Call AddPoints(flist, ilist, ip, dl)
                                End If


                            ElseIf n = 2 Then

                                If IsPointOnArc(arc, ip, 0.0002) And IsPointOnArc(oe, ip, 0.0002) Then
                                    Call AddPoints(flist, ilist, ip, dl)
                                End If


                            End If

                        End If
                    End If

                Next t


            Next nc

            'circle centers
            dl = 4

            For nc = 1 To UBound(e)

                If e(nc).Type = entType.CWArc Or e(nc).Type = entType.CCWArc Then
                    ip = e(nc).Center
                    Call AddPoints(flist, ilist, ip, dl)
                End If
            Next nc

            'Circle quadrant points
            dl = 5


            For nc = 1 To UBound(e)

                If e(nc).Type = entType.CWArc Or e(nc).Type = entType.CCWArc Then
                    arc = e(nc)
                    ip = arc.Center
                    ' The radius is evaluated at 0, π/2, π and 3π/2 around the center. A quadrant
                    ' point is kept only if it lies on the drawn part of the arc.
                    ip.X += arc.Radius(0)
                    If IsPointOnArc(arc, ip, 0.0002) Then Call AddPoints(flist, ilist, ip, dl)
                    ip = arc.Center
                    ip.Y += arc.Radius(Math.PI / 2)
                    If IsPointOnArc(arc, ip, 0.0002) Then Call AddPoints(flist, ilist, ip, dl)
                    ip = arc.Center
                    ip.X -= arc.Radius(Math.PI)
                    If IsPointOnArc(arc, ip, 0.0002) Then Call AddPoints(flist, ilist, ip, dl)
                    ip = arc.Center
                    ip.Y -= arc.Radius(Math.PI * 1.5)
                    If IsPointOnArc(arc, ip, 0.0002) Then Call AddPoints(flist, ilist, ip, dl)
                End If
            Next nc


            'Tangent points
            dl = 6

            'For line command only tangent to arcs if tangent point is already set.
            If ActiveCommand = cmdType.CMD_LINE And NPoints = 1 Then

                For nc = 1 To UBound(e)

                    If e(nc).Type = entType.CWArc Or e(nc).Type = entType.CCWArc Then
                        ' While drawing a line whose first point is set, the tangent points from
                        ' that point to each nearby arc are offered.
                        If GetLATangent(e(nc), PPoints(1), ip, np) Then
                            Call AddPoints(flist, ilist, ip, dl)
                            ip = np
                            Call AddPoints(flist, ilist, ip, dl)

                        End If
                    End If

                Next nc


            ElseIf ActiveCommand = cmdType.CMD_LINE_TAN And NObjs = 1 Then

                Dim obj As GeometryEntity
                'line-arc tangency
                obj = gFile(PObj(1))

                For nc = 1 To UBound(e)

                    If e(nc).Type = entType.CWArc Or e(nc).Type = entType.CCWArc Then
                        arc = e(nc)
                        ' For the tangent-line command, the outer and inner tangent results
                        ' against the one selected object are tested. Each returned entity's ends
                        ' are kept only if they lie on the candidate arc.
                        If GetAATangentO(obj, arc, ne, oe) Then
                            If IsPointOnArc(arc, ne.StartPt, 0.0002) Then
                                ip = ne.StartPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, ne.EndPt, 0.0002) Then
                                ip = ne.EndPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, oe.StartPt, 0.0002) Then
                                ip = oe.StartPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, oe.EndPt, 0.0002) Then
                                ip = oe.EndPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If

                        End If
                        If GetAATangentI(obj, arc, ne, oe) Then
                            If IsPointOnArc(arc, ne.StartPt, 0.0002) Then
                                ip = ne.StartPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, ne.EndPt, 0.0002) Then
                                ip = ne.EndPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, oe.StartPt, 0.0002) Then
                                ip = oe.StartPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If
                            If IsPointOnArc(arc, oe.EndPt, 0.0002) Then
                                ip = oe.EndPt
                                Call AddPoints(flist, ilist, ip, dl)

                            End If

                        End If
                    End If

                Next nc

            ElseIf ActiveCommand = cmdType.CMD_CIRCLE Or _
                    ActiveCommand = cmdType.CMD_ARCCW Or ActiveCommand = cmdType.CMD_ARCCCW Then
                If NPoints > 0 Then

                    For nc = 1 To UBound(e)

                        If e(nc).Type = entType.CWArc Or e(nc).Type = entType.CCWArc Then
                            arc = e(nc)
                            ' For circle and arc commands, the offered point is where the
                            ' direction toward the first picked point crosses each arc's circle.
                            ip = GetPointOnLine(arc.Center, PPoints(1), arc.Center.DistanceTo(arc.StartPt))
                            Call AddPoints(flist, ilist, ip, dl)
                        End If

                    Next nc

                End If
            Else
                'None of these

            End If

        End If

        '---do we have any snap points
        If UBound(flist) = 0 Then
            GoTo badSnap
        End If


        ' The cursor is restored into ip because the intersection code above overwrote it.
        ip.X = X
        ip.Y = Y

        ' A linear scan for the nearest candidate; on a tie the earlier entry wins, so end points
        ' added first take precedence.
        tmin = ip.DistanceTo(flist(1))
        n = 1
        For nc = 2 To UBound(flist)
            td = ip.DistanceTo(flist(nc))

            If td < tmin Then
                tmin = td
                n = nc
            End If
        Next nc

        '---Snap to the corresponding snap point if we are within a 10 pixel window

        If tmin < 10 / VP.Scale Then
            X = flist(n).X
            Y = flist(n).Y

            OSnapType = CType(ilist(n), Snaps)
            Return True
        Else
' Failure returns leave X and Y unchanged.
badSnap:
            Return False

        End If


    End Function

    ''' <summary>
    ''' Grows both lists by one each time, so a point and its type code always share the same index.
    ''' Index 0 holds the initial placeholder and is never a candidate.
    ''' </summary>
    Private Sub AddPoints(ByRef oPts() As dPoint, ByRef oType() As Integer, ByVal cp As dPoint, ByVal iType As Integer)

        '---Add point to snap list
        ReDim Preserve oPts(UBound(oPts) + 1)
        oPts(UBound(oPts)) = cp
        ReDim Preserve oType(UBound(oType) + 1)
        oType(UBound(oType)) = iType

    End Sub

End Module
