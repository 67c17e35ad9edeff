' Handles the drawing commands for tangent circles, three-point arcs, full circles and constrained
' lines, all as handlers on one shared module state. Each command has a SetCMDMessage sub that
' builds its prompt from the pick count (NObjs, PObj for entities; NPoints, PPoints for points),
' an Options sub for typed input, and a Click sub that advances one step per mouse click. A
' command finishes by adding an entity, optionally marking its center, redrawing VP and calling
' TerminateCommand. Option Compare Text makes the letter tests below case-insensitive, so "m",
' "r10" or "d4" act like "M", "R10" or "D4".
Option Compare Text

Partial Module modCommands_Draw

    ''' <summary>
    ''' Picks the prompt from how many entities are picked so far; with NObjs = 1 and MarkCenter on,
    ''' the result is " Second entity to be tangent to ([M]ark center=yes):  ".
    ''' </summary>
    Public Sub CMD_CircleTanTanRadius_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " First entity to be tangent to "
        ElseIf NObjs = 1 Then
            MsgM = " Second entity to be tangent to "
        Else
            MsgM = " Center of circle or [R]adius "
        End If
        MsgM += "([M]ark center="
        If CurCFG.MarkCenter Then MsgM += "yes" Else MsgM += "no"
        MsgM += "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Typed input for the tangent-tangent-radius circle: "M" toggles center marking at any stage,
    ''' and "R&lt;number&gt;" builds the circle once both entities are picked.
    ''' </summary>
    Public Sub CMD_CircleTanTanRadius_Options(ByVal cmdStr As String)
        Dim Rad As Double, np As Integer

        ' Save debug
        myDebugString = cmdStr

        ' Detect [M]ark center
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            ' Rebuilds the prompt so its yes/no shows the new setting; "M" then falls through and
            ' leaves at the "R" test below.
            CMDMessage()
        End If

        If NObjs <> 2 Then Exit Sub
        If Left(cmdStr, 1) <> "R" Then Exit Sub
        If Len(cmdStr) <= 1 Then Exit Sub

        ' Val reads the leading number after the letter, so "R12.5" gives 12.5 and "Rx" gives 0;
        ' no range check is made here, and any value goes to the solver.
        Rad = Val(Mid(cmdStr, 2))

        Dim Arr(0) As modGeometryDefinitions.GeometryEntity
        ' Arr receives the candidate circles tangent to both picked entities; only a positive
        ' result goes on, otherwise the command stays open for another entry.
        np = modGeometry.GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), Rad, Arr)
        If np <= 0 Then Exit Sub

        ' With typed input there is no click, so the current mouse position is what
        ' GetNearestCircle uses to choose among the candidates.
        Dim dP As New dPoint(MouseCurrentX, MouseCurrentY, 0)
        Dim geom As GeometryEntity = GetNearestCircle(dP, Arr)
        geom.SetDefaultProperties()
        AddEntity(geom)

        ' Draw center
        If CurCFG.MarkCenter Then MarkPoint(geom.Center)

        ' Update
        DrawViewport(VP, frmMain.Pic1)

        ' Terminate
        TerminateCommand()
    End Sub

    ''' <summary>
    ''' Mouse handler for the same command: the first two clicks pick the tangent entities, the
    ''' third sets the radius and chooses the solution.
    ''' </summary>
    Public Sub CMD_CircleTanTanRadius_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim IsEdge As Boolean
        Dim Cir As GeometryEntity
        Dim NewRadius As Double

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        cP = New dPoint(X, Y, 0)

        If NObjs = 0 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                ' Point entities are refused as tangent targets; the click is ignored and the pick
                ' count stays at 0.
                If gFile(HLIndex).Type = entType.Point Then Exit Sub

                ' Increment object number
                SetPickObject(1, HLIndex)

                ' Highlight current object
                gFile(HLIndex).Selected = True

                ' Command
                CMDMessage()

                ' Update
                DrawViewport(VP, frmMain.Pic1)
            End If
            Exit Sub
        End If

        If NObjs = 1 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' The same entity cannot be picked twice, so a click on the first pick again is
                ' ignored.
                If HLIndex = PObj(1) Then Exit Sub

                ' Increment object number
                SetPickObject(2, HLIndex)

                ' Highlight current object
                gFile(HLIndex).Selected = True

                ' Command
                CMDMessage()

                ' Update
                DrawViewport(VP, frmMain.Pic1)
            End If
            Exit Sub
        End If

        ' Third click: the snapped point both sets the radius and, below, chooses which tangent
        ' solution to keep.
        If NObjs = 2 Then
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then SnapToGrid(cP.X, cP.Y)
            End If

            ' The radius used below is NewRadius as left by this call, taken from the entity
            ' nearest to the snapped point.
            FindNearestEntity(gFile, cP, NewRadius, True)

            Dim Arr(0) As modGeometryDefinitions.GeometryEntity
            Dim np As Double = modGeometry.GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), NewRadius, Arr)
            ' Unlike the typed "R" path, this path ends the command even when no tangent circle
            ' exists, so nothing is added in that case.
            If np > 0 Then
                ' Set center & radius
                Cir = GetNearestCircle(cP, Arr)

                ' Set properties
                Cir.SetDefaultProperties()

                ' Add entity
                AddEntity(Cir)

                ' Draw center
                If CurCFG.MarkCenter Then MarkPoint(Cir.Center)
            End If

            ' Update
            DrawViewport(VP, frmMain.Pic1)

            ' Terminate
            TerminateCommand()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The fourth prompt appears once three entities are held and asks for a click that selects one
    ''' of the solutions.
    ''' </summary>
    Public Sub CMD_CircleTan3_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " First entity to be tangent to "
        ElseIf NObjs = 1 Then
            MsgM = " Second entity to be tangent to "
        ElseIf NObjs = 2 Then
            MsgM = " Third entity to be tangent to "
        Else
            MsgM = " Click at desired solution "
        End If
        MsgM += "([M]ark center="
        If CurCFG.MarkCenter Then MsgM += "yes" Else MsgM += "no"
        MsgM += "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Only "M" is recognised here; this command has no typed radius.
    ''' </summary>
    Public Sub CMD_CircleTan3_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' Detect [M]ark center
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
    ''' Three clicks pick three distinct non-point entities; a fourth click computes the tangent
    ''' circles and keeps the one chosen by that click.
    ''' </summary>
    Public Sub CMD_CircleTan3_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim obj1 As GeometryEntity, obj2 As GeometryEntity, obj3 As GeometryEntity
        Dim arc As GeometryEntity
        Dim np As Integer

        ' Save debug
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' Arr is filled by GetCircleTangent3 further down, on the fourth click.
        Dim Arr(0) As modGeometryDefinitions.GeometryEntity

        cP = New dPoint(X, Y, 0)

        If NObjs = 0 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub

                ' Increment object number
                NObjs = 1
                ' The first pick resets PObj to hold one picked index, so any earlier picks do not
                ' carry into this command.
                ReDim PObj(1)
                PObj(1) = HLIndex

                ' Highlight current object
                gFile(HLIndex).Selected = True

                ' Command
                CMDMessage()

                ' Update
                DrawViewport(VP, frmMain.Pic1)
            End If
            Exit Sub
        End If

        If NObjs = 1 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                If HLIndex = PObj(1) Then Exit Sub

                ' Increment object number
                SetPickObject(2, HLIndex)

                ' Highlight current object
                gFile(HLIndex).Selected = True

                ' Command
                CMDMessage()

                ' Update
                DrawViewport(VP, frmMain.Pic1)
            End If
            Exit Sub
        End If

        If NObjs = 2 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' The third pick must differ from both earlier picks.
                If HLIndex = PObj(1) Or HLIndex = PObj(2) Then Exit Sub

                ' Increment object number
                SetPickObject(3, HLIndex)

                ' Highlight current object
                gFile(HLIndex).Selected = True

                ' Command
                CMDMessage()

                ' Update
                DrawViewport(VP, frmMain.Pic1)
            End If
            Exit Sub
        End If

        ' Reached only once NObjs has passed 2, so PObj(1) to PObj(3) are all set.
        obj1 = gFile(PObj(1))
        obj2 = gFile(PObj(2))
        obj3 = gFile(PObj(3))

        ' Highlights are cleared before solving; if no solution exists the sub exits with NObjs
        ' still 3, so the next click tries the solve again with the same three entities.
        gFile(PObj(1)).Selected = False
        gFile(PObj(2)).Selected = False
        gFile(PObj(3)).Selected = False

        CMDMessage()

        np = modGeometry.GetCircleTangent3(obj1, obj2, obj3, Arr)
        If np <= 0 Then Exit Sub

        arc = GetNearestCircle(cP, Arr)

        ' Set properties
        arc.SetDefaultProperties()

        ' Add entity
        AddEntity(arc)

        ' Draw center
        If CurCFG.MarkCenter Then MarkPoint(arc.Center)

        ' Update
        DrawViewport(VP, frmMain.Pic1)

        ' Terminate
        TerminateCommand()
    End Sub

    ''' <summary>
    ''' Prompt steps through center, start and end as NPoints goes 0, 1, 2.
    ''' </summary>
    Public Sub CMD_Arc_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Arc center point "
        ElseIf NPoints = 1 Then
            MsgM = " Arc start point "
        Else
            MsgM = " Arc end point "
        End If
        MsgM += "([M]ark center="
        If CurCFG.MarkCenter Then MsgM += "yes" Else MsgM += "no"
        MsgM += "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Arc_Options(ByVal cmdStr As String)

        ' Save debug
        myDebugString = cmdStr

        ' Detect [M]ark center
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
    ''' Arc by center, start and end point; the same handler serves both arc directions, chosen by
    ''' ActiveCommand.
    ''' </summary>
    Public Sub CMD_Arc_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim arc As GeometryEntity, myArc As GeometryEntity
        Dim IsEdge As Boolean

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        cP = New dPoint(X, Y, 0)

        If NPoints = 0 Then

            ' 1. First point: center
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ' ReDim Preserve grows PPoints to index NPoints so index 1 holds the center.
            ReDim Preserve PPoints(NPoints)
            PPoints(1) = cP
            CMDMessage()

            Exit Sub
        End If

        If NPoints = 1 Then

            ' 2. Second point: start point
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Shift bit 1 constrains the point horizontally or vertically relative to the
                    ' center, and only when no entity snap occurred.
                    If Shift And 1 Then ' Constrain to Ortho
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' A start point equal to the center is rejected: NPoints stays 1 and the prompt is
            ' shown again.
            If PPoints(1) <> cP Then
                NPoints = 2
                ReDim Preserve PPoints(NPoints)
                PPoints(2) = cP
            End If
            CMDMessage()

            Exit Sub
        End If

        If NPoints = 2 Then

            ' 3. Third point: end point
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then
                    SnapToGrid(cP.X, cP.Y)
                    If Shift And 1 Then ' Constrain to Ortho
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If

            ' Center and StartPt are set before GetPointOnCircle so the end point lies on the
            ' circle through the start point; the third click contributes only its direction from
            ' the center.
            myArc.Center = PPoints(1)
            myArc.StartPt = PPoints(2)
            myArc.EndPt = modGeometry.GetPointOnCircle(myArc, modGeometry.GetAngle(myArc.Center, cP))
            ' CMD_ARCCW gives a clockwise arc; every other command routed here gives a
            ' counter-clockwise one.
            If ActiveCommand = cmdType.CMD_ARCCW Then
                myArc.Type = entType.CWArc
            Else
                myArc.Type = entType.CCWArc
            End If
            arc = myArc

            ' Set properties
            arc.SetDefaultProperties()

            ' Add entity
            AddEntity(arc)

            ' Draw center
            If CurCFG.MarkCenter Then MarkPoint(arc.Center)

            ' Update
            DrawViewport(VP, frmMain.Pic1)

            ' Terminate
            TerminateCommand()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' After the center is set the prompt offers a picked point or a typed radius or diameter.
    ''' </summary>
    Public Sub CMD_Circle_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Circle center point "
        Else
            MsgM = " Point on radius, or enter [R]adius / [D]iameter "
        End If
        MsgM += "([M]ark center="
        If CurCFG.MarkCenter Then MsgM += "yes" Else MsgM += "no"
        MsgM += "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Typed input for the circle: "M" toggles marking, and "R&lt;number&gt;" or "D&lt;number&gt;"
    ''' finishes the circle once the center exists.
    ''' </summary>
    Public Sub CMD_Circle_Options(ByVal cmdStr As String)
        Dim arc As GeometryEntity, myArc As GeometryEntity
        Dim Rad As Double

        myDebugString = cmdStr

        ' Detect [M]ark center
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If

        ' A radius or diameter needs the center point first
        If NPoints = 0 Then Exit Sub

        ' Detect Diameter input
        If Left(cmdStr, 1) = "D" Then

            If Len(cmdStr) <= 1 Then Exit Sub
            ' A diameter is halved, so "D10" gives a radius of 5; "D0", "D-4" or "Dx" give a
            ' radius of 0 or less and are ignored.
            Rad = Val(Mid(cmdStr, 2)) / 2
            If Rad <= 0 Then Exit Sub

            myArc.Center = PPoints(1)
            ' A full circle is stored as a CWArc whose start and end are the same point, to the
            ' right of the center; center (2,3) and radius 5 give start and end (7,3).
            myArc.StartPt = New dPoint(myArc.Center.X + Rad, myArc.Center.Y, 0)
            myArc.EndPt = myArc.StartPt
            myArc.Type = entType.CWArc
            arc = myArc

            ' Set properties
            arc.SetDefaultProperties()

            ' Add entity
            AddEntity(arc)

            ' Draw center
            If CurCFG.MarkCenter Then MarkPoint(arc.Center)

            ' Update
            DrawViewport(VP, frmMain.Pic1)

            ' Terminate
            TerminateCommand()
            Exit Sub
        End If

        ' Detect Radius input
        If Left(cmdStr, 1) = "R" Then

            If Len(cmdStr) <= 1 Then Exit Sub
            ' Same construction as the diameter branch but with the number used as the radius
            ' directly; "R0" or "Rx" are ignored.
            Rad = Val(Mid(cmdStr, 2))
            If Rad <= 0 Then Exit Sub

            myArc.Center = PPoints(1)
            myArc.StartPt = New dPoint(myArc.Center.X + Rad, myArc.Center.Y, 0)
            myArc.EndPt = myArc.StartPt
            myArc.Type = entType.CWArc
            arc = myArc

            ' Set properties
            arc.SetDefaultProperties()

            ' Add entity
            AddEntity(arc)

            ' Draw center
            If CurCFG.MarkCenter Then MarkPoint(arc.Center)

            ' Update
            DrawViewport(VP, frmMain.Pic1)

            ' Terminate
            TerminateCommand()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' First click sets the center, second click sets the radius as the distance from the center to
    ''' the snapped point.
    ''' </summary>
    Public Sub CMD_Circle_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim IsEdge As Boolean
        Dim Rad As Double
        Dim arc As GeometryEntity, myArc As GeometryEntity

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        cP = New dPoint(X, Y, 0)

        If NPoints = 0 Then

            ' 1. First point: center
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then SnapToGrid(cP.X, cP.Y)
            End If
            NPoints = 1
            ReDim Preserve PPoints(NPoints)
            PPoints(1) = cP
            CMDMessage()

            Exit Sub
        End If

        If NPoints = 1 Then

            ' 2. Second point: radius
            If Not NoSnap Then
                ' Detect snap to entity
                IsEdge = SnapToEntity(cP.X, cP.Y)
                If Not IsEdge Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Ortho constraint is relative to the center and applies only when no entity
                    ' snap occurred.
                    If Shift And 1 Then ' Constrain to Ortho
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If

            ' Default circle: center and radius
            If PPoints(1) <> cP Then
                ' Center (0,0) and a click at (3,4) give radius 5 and start/end point (5,0).
                Rad = PPoints(1).DistanceTo(cP)

                myArc.Center = PPoints(1)
                myArc.StartPt = New dPoint(myArc.Center.X + Rad, myArc.Center.Y, 0)
                myArc.EndPt = myArc.StartPt
                myArc.Type = entType.CWArc
                arc = myArc

                ' Set properties
                arc.SetDefaultProperties()

                ' Add entity
                AddEntity(arc)

                ' Draw center
                If CurCFG.MarkCenter Then MarkPoint(arc.Center)
            End If

            ' Update
            DrawViewport(VP, frmMain.Pic1)

            ' Terminate
            TerminateCommand()
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' After the start point the prompt lists the active length and angle constraints with their
    ''' values, formatted by RegionalFormat with vF.
    ''' </summary>
    Public Sub CMD_Line_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Line start point:  "
        Else
            MsgM = " Line end point ([L]ength"
            If LineConstrainLength Then MsgM += "=" & RegionalFormat(LineConstrainedLength, vF)
            MsgM += ", [A]ngle"
            If LineConstrainAngle Then MsgM += "=" & RegionalFormat(LineConstrainedAngle, vF)
            MsgM += "):  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Typed constraints for the line end point; once both length and angle are set the end point
    ''' is computed and fed to the click handler as though clicked.
    ''' </summary>
    Public Sub CMD_Line_Options(ByVal cmdStr As String)

        ' Save debug
        myDebugString = cmdStr

        If NPoints = 1 Then

            ' Detect angle input
            If Left(cmdStr, 1) = "A" AndAlso Len(cmdStr) > 1 Then
                LineConstrainAngle = True
                LineConstrainedAngle = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If

            ' A length is taken only when it is greater than 0, so "L0" or "Lx" leave the length
            ' constraint unchanged.
            If Left(cmdStr, 1) = "L" AndAlso Len(cmdStr) > 1 AndAlso Val(Mid(cmdStr, 2)) > 0 Then
                LineConstrainLength = True
                LineConstrainedLength = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If

        End If

        ' Both constraints must be active; setting only one just updates the prompt and preview.
        If Not (LineConstrainLength And LineConstrainAngle) Then Exit Sub

        Dim ents As GeometryEntity
        ents.Center = PPoints(1)
        ' The point lies LineConstrainedLength from the start point at the angle converted to
        ' radians, so "A90" becomes π/2.
        cP = GetPointOnCircle(ents, LineConstrainedAngle * (Math.PI / 180), LineConstrainedLength)
        ' Both flags are cleared before the simulated click, so the next line starts without
        ' constraints.
        LineConstrainAngle = False
        LineConstrainLength = False
        ' NoSnap is True so the computed end point is used exactly, without grid, entity or ortho
        ' snapping.
        CMD_Line_Click(cP.X, cP.Y, 0, True)
    End Sub

End Module
