' Builds the line-drawing and text-drawing commands. Each command is a click handler that moves
' through steps recorded in the shared counters NObjs (entities picked) and NPoints (points
' collected). Picked entity indices are kept in PObj and collected points in PPoints. Unless
' NoSnap is set, a click snaps to an entity first and falls back to the grid. Finished geometry is
' added as Feed entities through AddEntity. The SetCMDMessage routines choose their prompt from
' the same counters, and CMDMessage is called after the steps that change them. The text command
' keeps its state in strDrawText and CurCFG instead, and empties ActiveText.gFile before each
' UpdatePreview.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Module modCommands_Draw
    
#Region "Draw Line" 'Line--------------------------------------------

    ''' <summary>
    ''' Draws connected segments. The first click stores the start in PPoints(1). Each later click
    ''' adds a segment from PPoints(1) to the new point and then moves PPoints(1) there, so NPoints
    ''' stays at 1 and the chain continues until the command ends.
    ''' </summary>
    Public Sub CMD_Line_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        'Apply mouse coords to current point
        cP = New dPoint(X, Y, 0)

        If NPoints = 0 Then
            'Snap
            If Not NoSnap Then
                ' Grid snapping is tried only when entity snapping returns False, so an entity
                ' snap is never moved onto the grid.
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If

            'First point
            NPoints = 1
            ' Discards any earlier points and leaves index 0 unused. Every handler here reads and
            ' writes the point at index 1 onward.
            ReDim PPoints(1)
            PPoints(NPoints) = cP

            CMDMessage()

        ElseIf NPoints = 1 Then

            'Snap
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    'Snap to ortho
                    If (Shift And vbShiftMask) Then
                        ' Ortho snapping is relative to the previous point and sits inside the
                        ' grid branch, so it applies only when Shift is held and no entity snap
                        ' happened.
                        SnapToOrtho(CSng(PPoints(1).X), CSng(PPoints(1).Y), cP.X, cP.Y)
                    End If
                End If
            End If

            Dim gCirc As New GeometryEntity

            ' Keeps the direction from the start point to the cursor but replaces the distance
            ' with LineConstrainedLength, so the segment has the typed length wherever the cursor
            ' is.
            If LineConstrainLength Then
                'Constrain to line length
                gCirc.Center = PPoints(1)
                cP = GetPointOnCircle(gCirc, GetAngle(cP.X - PPoints(1).X, cP.Y - PPoints(1).Y), LineConstrainedLength)
            ElseIf LineConstrainAngle Then
                'Constrain to angle
                gCirc.Center = PPoints(1)
                ' Angle constraint is entered in degrees and converted with RadCnvt; the cursor
                ' distance still sets the length.
                cP = GetPointOnCircle(gCirc, (LineConstrainedAngle * RadCnvt), gCirc.Center.DistanceTo(cP))
            End If

            Dim gLine As GeometryEntity
            ' A click on the start point adds no zero-length segment. The start point is still
            ' updated and the constraints are still cleared.
            If PPoints(1) <> cP Then
                gLine = New GeometryEntity(entType.Feed, PPoints(1), cP, Nothing, 0, 0, -1)
                AddEntity(gLine)
                pColor = DXFLayers(gLine.Layer).Color
                ' A negative layer colour marks a hidden layer and encodes a DXFColors index as
                ' abs(value) minus 1; for example, -3 draws with DXFColors(2).
                If pColor < 0 Then
                    'Negative color means hidden layer
                    pColor = (Math.Abs(pColor) - 1)
                    pColor = DXFColors(pColor)
                End If
                DrawEntity(VP, gLine, pColor)
            End If

            ' Both constraints are one-shot: they are cleared after every second-stage click, even
            ' when no segment was added.
            LineConstrainLength = False
            LineConstrainAngle = False

            CMDMessage()

            'Update point array
            PPoints(1) = cP
        End If
    End Sub
#End Region

#Region "Draw Line Perp"
    Public Sub CMD_Line_Perp_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click line to draw perpendicular to"
        Else
            If NPoints = 0 Then
                MsgM = " Line start point:  "
            Else
                MsgM = " Line end point:  "
            End If
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Line_Perp_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ''' <summary>
    ''' Three clicks: first pick a line, then a start point, then a point that sets how far the
    ''' perpendicular reaches. The command ends after one line.
    ''' </summary>
    Public Sub CMD_Line_Perp_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        Dim gPrim As GeometryEntity
        Dim gPerp As GeometryEntity
        Dim Pi As dPoint
        Dim Pe As dPoint

        'Apply mouse coords to current point
        cP = New dPoint(X, Y, 0)

        If NObjs = 0 Then
            'Pick the line

            'Hit testing of objects
            HLIndex = FindPickEntity(cP)
            ' A zero index means nothing was hit. Point entities are also refused, and the command
            ' stays waiting for a pick.
            If HLIndex > 0 Then
                'If enabled, highlight the line
                If gFile(HLIndex).Type = entType.Point Then
                    Exit Sub
                Else
                    'Zero solid return value - proceed
                    SetPickObject(1, HLIndex)
                    gFile(HLIndex).Selected = True
                End If
                CMDMessage()
                'Redraw to show highlights
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If

        ElseIf NObjs = 1 Then
            If NPoints = 0 Then
                'Snap
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        SnapToGrid(cP.X, cP.Y)
                    End If
                End If

                'First point
                NPoints = 1
                ReDim PPoints(1)
                PPoints(NPoints) = cP

                CMDMessage()
            ElseIf NPoints = 1 Then
                ' Pe starts from the raw click rather than cP, so snapping and ortho adjust Pe
                ' while PPoints(1) keeps the earlier start.
                Pe.X = X
                Pe.Y = Y
                'Snap
                If Not NoSnap Then
                    If Not SnapToEntity(Pe.X, Pe.Y) Then
                        SnapToGrid(Pe.X, Pe.Y)
                        'Snap to ortho
                        If (Shift And vbShiftMask) Then
                            SnapToOrtho(CSng(PPoints(1).X), CSng(PPoints(1).Y), Pe.X, Pe.Y)
                        End If
                    End If
                End If

                'Find point perp to the line selected
                gPrim.StartPt = gFile(PObj(1)).StartPt
                gPrim.EndPt = gFile(PObj(1)).EndPt
                ' The start point is projected onto the picked line, so the new line always starts
                ' on that line, not at the clicked spot.
                Pi = PointPerp(gPrim, PPoints(1))
                'Find the perp point
                gPerp.StartPt = Pi
                ' The picked direction (dx, dy) is turned a quarter turn to (dy, -dx) to build a
                ' perpendicular through Pi. The cursor is then projected onto it. For a picked
                ' line from (0,0) to (10,0) with Pi = (4,0), the helper runs to (4,-10), and a
                ' cursor at (7,5) gives Pe = (4,5).
                gPerp.EndPt.X = Pi.X + (gPrim.EndPt.Y - gPrim.StartPt.Y)
                gPerp.EndPt.Y = Pi.Y + (gPrim.StartPt.X - gPrim.EndPt.X)
                Pe = PointPerp(gPerp, Pe)

                Dim myLine As New GeometryEntity(entType.Feed, Pi, Pe, Nothing, 0, 0, -1)
                ' When the cursor projects back onto Pi, nothing is added, but the command still
                ' terminates.
                If myLine.Length > 0 Then
                    AddEntity(myLine)
                End If

                DrawViewport(VP, frmMain.Pic1, Nothing)
                TerminateCommand(False)
            End If
        End If
    End Sub
#End Region

#Region "Draw Line Tangent" 'Line Tangent----------------------------------
    Public Sub CMD_Line_Tangent_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Select a circle or arc to draw tangent from"
        Else
            MsgM = " Line end point:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Line_Tangent_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ''' <summary>
    ''' The first click must hit an arc. The pick position is saved in PPoints(1), and the second
    ''' click sets the line's far end.
    ''' </summary>
    Public Sub CMD_Line_Tangent_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        Dim g As GeometryEntity
        Dim gLine As GeometryEntity

        Dim cP0 As New dPoint(X, Y, 0)

        Dim Pi1 As dPoint = Nothing
        Dim Pi2 As dPoint = Nothing

        If NObjs = 0 Then
            'Pick the circle or arc

            'Hit testing of objects
            HLIndex = FindPickEntity(cP0)
            If HLIndex > 0 Then
                'If enabled, highlight the arc
                If (gFile(HLIndex).Type = entType.CWArc) Or (gFile(HLIndex).Type = entType.CCWArc) Then
                    'Zero solid return value - proceed
                    SetPickObject(1, HLIndex)
                    gFile(HLIndex).Selected = True

                    NPoints = 1
                    ReDim PPoints(1)
                    PPoints(NPoints) = cP0

                    CMDMessage()

                    'Redraw to show highlights
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If

        ElseIf NPoints = 1 Then
            'Snap
            If Not NoSnap Then
                If Not SnapToEntity(cP0.X, cP0.Y) Then
                    SnapToGrid(cP0.X, cP0.Y)
                End If
            End If

            g = gFile(PObj(1))

            ' GetLATangent returns two candidate tangent points for the cursor. The one nearer the
            ' original pick point is used, so the side of the arc that was clicked decides which
            ' tangent is drawn. When it returns False, the click does nothing and the command
            ' keeps waiting.
            If GetLATangent(g, cP0, Pi1, Pi2) Then
                'Select the tangent closest to the last click point
                If (PPoints(1).DistanceTo(Pi1) < PPoints(1).DistanceTo(Pi2)) Then
                    gLine = New GeometryEntity(entType.Feed, Pi1, cP0, Nothing, 0, 0, -1)
                Else
                    gLine = New GeometryEntity(entType.Feed, Pi2, cP0, Nothing, 0, 0, -1)
                End If
                ' A line is added and the command ended only when its ends differ; otherwise the
                ' command stays active for another click.
                If gLine.StartPt <> gLine.EndPt Then
                    AddEntity(gLine)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    TerminateCommand(False)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Draw Bisector Line"
    Public Sub CMD_Line_Bisector_SetCMDMessage()


        If NObjs = 0 Then
            MsgM = " Pick first entity:  "
        ElseIf NObjs = 1 Then
            MsgM = " Pick second entity:  "
        Else
            MsgM = " Line end point:  "
        End If

        frmMain.SetCommand(MsgM, "")

    End Sub

    Public Sub CMD_Line_Bisector_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ''' <summary>
    ''' Picks two entities, then uses a third click to set how far the bisector runs.
    ''' </summary>
    Public Sub CMD_Line_Bisector_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        'Apply mouse coords to current point
        cP = New dPoint(X, Y, 0)

        Dim gL As GeometryEntity
        Dim Pi As dPoint

        If NObjs = 0 Then
            'Pick 1st line

            'Hit testing of objects
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                'Zero solid return value - proceed
                SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True

                CMDMessage()

                'Redraw to show highlights
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If

        ElseIf NObjs = 1 Then
            'Pick 2nd line

            'Hit testing of objects
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                'Zero solid return value - proceed
                If LineIntersect(gFile(PObj(1)), gFile(HLIndex), Pi) Then
                    SetPickObject(2, HLIndex)
                    gFile(HLIndex).Selected = True

                    CMDMessage()

                    'Redraw to show highlights
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        Else

            'Snap
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If

            ' The end of the bisector returned by GetBisectorLine is replaced by the cursor's
            ' projection onto it, so the cursor only sets its length. The copy is then retyped as
            ' Feed, given default properties and deselected before it is added.
            If GetBisectorLine(gFile(PObj(1)), gFile(PObj(2)), gL) Then
                gL.EndPt = PointPerp(gL, cP)
                Dim gLine As GeometryEntity = gL
                gLine.Type = entType.Feed
                gLine.SetDefaultProperties()
                gLine.Selected = False
                AddEntity(gLine)
                TerminateCommand(False)
            End If
        End If
    End Sub
#End Region

#Region "Draw Line Through Points"
    Public Sub CMD_Line_ThroughPoints_SetCMDMessage()
        MsgM = " Select points to create a best fit line:  ([E]nd)"

        frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' Option Compare Text makes the key test case-insensitive, so "e" ends the command as well as
    ''' "E".
    ''' </summary>
    Public Sub CMD_Line_ThroughPoints_Options(ByVal cmdStr As String)
        myDebugString = cmdStr

        If Left(cmdStr, 1) = "E" Then
            ' The best-fit line comes from every collected point. Then UBound(PPoints) entries are
            ' cut from the end of gFile to remove the marker points the clicks appended; after
            ' three clicks, the last three entities go. This assumes nothing else was appended to
            ' gFile during the command.
            Dim gBF As GeometryEntity = ObjBestFit(PPoints)

            Dim Upper As Integer = UBound(PPoints)
            ReDim Preserve gFile(UBound(gFile) - Upper)

            AddEntity(gBF)

            TerminateCommand(False)
        End If


    End Sub

    ''' <summary>
    ''' Each click adds a selected Point entity as a visible marker and appends the snapped position
    ''' to PPoints.
    ''' </summary>
    Public Sub CMD_Line_ThroughPoints_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        'Apply mouse coords to current point
        cP = New dPoint(X, Y, 0)

        'Snap
        If Not NoSnap Then
            If Not SnapToEntity(cP.X, cP.Y) Then
                SnapToGrid(cP.X, cP.Y)
            End If
        End If

        Dim g As GeometryEntity
        g = New GeometryEntity(entType.Point, cP, Nothing, Nothing, 0, 0, -1)

        g.Selected = True
        AddEntity(g)
        DrawViewport(VP, frmMain.Pic1, Nothing)

        'Add point to points array
        Dim iUpper As Integer = UBound(PPoints) + 1
        NPoints = iUpper
        ReDim Preserve PPoints(iUpper)
        PPoints(NPoints) = cP
        CMDMessage()
    End Sub

#End Region

#Region "Draw Text"
    ''' <summary>
    ''' With no text yet, the prompt asks for the text. Otherwise it lists the options, and Mirror
    ''' is offered only when the text is not laid along a profile.
    ''' </summary>
    Public Sub CMD_Text_SetCMDMessage()

        If strDrawText = "" Then
            MsgM = " Enter text:  "
        Else

            If bDrawTextAlongProfile Then
                MsgM = " Set options ("

                'Current Font
                MsgM = MsgM & "[F]ont = " & GetFileName(CurCFG.DrawTextFontName)

                'Text Height
                MsgM = MsgM & ", [H]eight = " & RegionalFormat(CurCFG.DrawTextHeight, vF)

                'Text Spacing
                MsgM = MsgM & ", [S]pacing = " & RegionalFormat(CurCFG.DrawTextSpacing * 100, "##0.0") & "%"

                'Text
                MsgM = MsgM & ", [T]ext = " & Chr(34) & strDrawText & Chr(34)

                MsgM = MsgM & "):  "
            Else

                MsgM = " Text location ("

                'Current Font
                MsgM = MsgM & "[F]ont = " & GetFileName(CurCFG.DrawTextFontName)

                'Text Height
                MsgM = MsgM & ", [H]eight = " & RegionalFormat(CurCFG.DrawTextHeight, vF)

                'Text Spacing
                MsgM = MsgM & ", [S]pacing = " & RegionalFormat(CurCFG.DrawTextSpacing * 100, "##0.0") & "%"

                'Mirror
                MsgM = MsgM & ", [M]irror 0,1,2 = "
                ' A mirror value outside 0 to 2 leaves the label with nothing after it;
                ' CMD_Text_Options only stores values in that range.
                Select Case CurCFG.DrawTextMirror
                Case 0
                    MsgM = MsgM & "0: None"
                Case 1
                    MsgM = MsgM & "1: Mirror X"
                Case 2
                    MsgM = MsgM & "2: Mirror Y"
                End Select
                'Text
                MsgM = MsgM & ", [T]ext = " & Chr(34) & strDrawText & Chr(34)

                MsgM = MsgM & "):  "

            End If

        End If

        frmMain.SetCommand(MsgM, "")

    End Sub
    ''' <summary>
    ''' The first input after the text is cleared becomes the text itself. Only after that is the
    ''' first character read as a case-insensitive option key.
    ''' </summary>
    Public Sub CMD_Text_Options(ByVal cmdStr As String)
        myDebugString = cmdStr

        Dim dHold As Double

        If strDrawText = "" Then
            strDrawText = cmdStr
            UpdatePreview()
            CMDMessage()
            Exit Sub
        End If

        'Text
        If Left(cmdStr, 1) = "T" Then
            'T : Text
            MsgM = " Enter text:  "
            ' The current text is offered back as the default input. Clearing strDrawText makes
            ' the next entry be taken as the new text.
            frmMain.SetCommand(MsgM, strDrawText)
            strDrawText = ""
            'Reset the active text object gFile to clear the preview
            ReDim ActiveText.gFile(0)
            UpdatePreview()
        End If

        'Font
        If Left(cmdStr, 1) = "F" Then
            'F : Font
            ShowForm(frmFontSelection)
            CMDMessage()
        End If

        'Height
        If Left(cmdStr, 1) = "H" Then
            'H : Height
            If Len(cmdStr) > 1 Then
                ' Val reads the leading number, so "H2.5" sets 2.5 and non-numeric input gives 0.
                ' No range check is applied here.
                CurCFG.DrawTextHeight = Val(Mid(cmdStr, 2))
                ReDim ActiveText.gFile(0)
                CMDMessage()
                UpdatePreview()
            End If
        End If
        'Spacing
        If Left(cmdStr, 1) = "S" Then
            'S : Spacing
            If Len(cmdStr) > 1 Then
                ' Spacing is typed as a percentage: "S150" gives 1.5. Values outside 0.1 to 999.9
                ' leave the setting unchanged, but the preview is still rebuilt.
                dHold = Val(Mid(cmdStr, 2)) / 100
                If dHold >= 0.1 And dHold <= 999.9 Then
                    CurCFG.DrawTextSpacing = dHold
                End If
                ReDim ActiveText.gFile(0)
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If Not bDrawTextAlongProfile Then

            'Mirror
            If Left(cmdStr, 1) = "M" Then
                'M : Mirror
                If Len(cmdStr) > 1 Then
                    ' Fix truncates the value, so "M1.7" selects mode 1. Values outside 0 to 2 are
                    ' ignored.
                    dHold = Fix(Val(Mid(cmdStr, 2)))

                    If dHold >= 0 And dHold <= 2 Then CurCFG.DrawTextMirror = CInt(dHold)

                    ReDim ActiveText.gFile(0)
                    CMDMessage()

                    UpdatePreview()
                End If
            End If

        End If

    End Sub
#End Region

End Module
