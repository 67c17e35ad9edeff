' Implements the interactive transform commands of a drawing editor: shift, rotate, mirror, scale,
' copy, offset, shear and placing work zero. Each command has three entry points: a prompt builder
' keyed on how many points (or, for offset, entities) have been picked, an options handler for
' typed command letters, and a click handler. Clicks are snapped and stored with SetPickPoint, and
' the prompt is refreshed with CMDMessage. The final pick applies the transform to the selection
' in gFile, redraws the viewport and usually ends the command. State is shared through NPoints,
' PPoints, cP, MsgM and CurCFG.CopyGeometry, and Option Compare Text makes every letter test
' case-insensitive, so "m" matches "M".
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module modCommands_Translate
    ''' <summary>
    ''' Every options and click handler overwrites this with the last typed option, or with X, Y,
    ''' Shift and NoSnap joined with no separator; nothing shown reads it.
    ''' </summary>
    Private myDebugString As String = ""

#Region "Shift"
    ''' <summary>
    ''' The prompt has two stages: with no pick it asks for the origin, otherwise for the
    ''' destination.
    ''' </summary>
    Public Sub CMD_Shift_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Point to move from ([M]iddle of selected):  "
        Else
            MsgM = " Point to move to:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_Shift_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' The whole string must equal M. Point 1 becomes the midpoint of the selection's extents,
        ' so the next click supplies the destination.
        If cmdStr = "M" Then
            SetPickPoint(1, GetExtents(GetSelection(gFile), False).MidPoint())
            CMDMessage()
            UpdatePreview()
        End If
    End Sub
    ''' <summary>
    ''' The first click snaps to an entity, else to the grid, and stores the origin. The second
    ''' click snaps the same way, then moves the selection by the difference and ends the command.
    ''' </summary>
    Public Sub CMD_Shift_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        Dim sDP As dPoint
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    ' Bit 1 of Shift turns on the ortho constraint relative to the origin. It
                    ' applies only after a grid snap, never to a point that snapped to an entity.
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' The displacement is destination minus origin with Z fixed at 0; origin (2,3) and
            ' destination (5,1) give (3,-2).
            sDP = New dPoint(cP.X - PPoints(1).X, cP.Y - PPoints(1).Y, 0)
            ' The False copy flag moves the originals, whereas Copy passes True for the same call.
            Call ShiftGeometry(gFile, sDP, False, True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "Rotate"
    ''' <summary>
    ''' The rotate prompt has three stages, and [M]iddle is offered only before the center is
    ''' picked.
    ''' </summary>
    Public Sub CMD_Rotate_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Rotation center point "
        ElseIf NPoints = 1 Then
            MsgM = " Reference point or rotation [A]ngle "
        Else
            MsgM = " Second reference point "
        End If
        MsgM = MsgM & "([C]opy="
        If CurCFG.CopyGeometry Then MsgM = MsgM & "yes" Else MsgM = MsgM & "no"
        If NPoints = 0 Then MsgM = MsgM & ", [M]iddle of selected entities"
        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_Rotate_Options(ByVal cmdStr As String)
        Dim Angle As Double
        Dim selExtents As dExtents

        myDebugString = cmdStr
        ' C toggles the copy flag at any stage, and the prompt is rebuilt so it shows the new
        ' yes/no value.
        If cmdStr = "C" Then
            If CurCFG.CopyGeometry Then
                CurCFG.CopyGeometry = False
            Else
                CurCFG.CopyGeometry = True
            End If
            CMDMessage()
        End If
        If NPoints = 1 Then
            ' "A" followed by a number rotates about the center by that value. Val reads the
            ' leading number, so "A45" gives 45 and "Axyz" gives 0. The typed value is passed as
            ' is, while the click path divides by RadCnvt.
            If Left(cmdStr, 1) = "A" Then
                If Len(cmdStr) > 1 Then
                    Angle = Val(Mid(cmdStr, 2))
                    RotateGeometry(gFile, PPoints(1), Angle, CurCFG.CopyGeometry, True)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    ' In copy mode the command stays at one pick, so each further A entry makes
                    ' another rotated copy about the same center.
                    If Not CurCFG.CopyGeometry Then TerminateCommand(False)
                End If
            End If
        End If
        If NPoints = 0 Then
            If Left(cmdStr, 1) = "M" Then
                ' The center is averaged from the mP and pP corners; corners (0,0) and (10,4) give
                ' (5,2).
                selExtents = GetExtents(GetSelection(gFile), False)
                cP = New dPoint((selExtents.mP.X + selExtents.pP.X) / 2, (selExtents.mP.Y + selExtents.pP.Y) / 2, 0)
                SetPickPoint(1, cP)
                CMDMessage()
                UpdatePreview()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks are the center, a reference point and a target. The rotation is the angle from the
    ''' center to the target minus the angle from the center to the reference.
    ''' </summary>
    Public Sub CMD_Rotate_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim EntAngle As Double
        Dim US As Double
        Dim vA2 As Double
        Dim vA1 As Double
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' The reference point is stored without comparing it to the center, unlike Scale.
            SetPickPoint(2, cP)
            CMDMessage()
        ElseIf NPoints = 2 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If

            ' If the reference lies at 30 and the target at 75 in GetAngle's units, EntAngle is
            ' 45, which is then divided by RadCnvt.
            vA1 = GetAngle(PPoints(1), PPoints(2))
            vA2 = GetAngle(PPoints(1), cP)
            EntAngle = vA2 - vA1
            US = EntAngle / RadCnvt
            RotateGeometry(gFile, PPoints(1), US, CurCFG.CopyGeometry, True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
            ' In copy mode NPoints stays at 2, so each further click adds a copy measured against
            ' the same center and reference.
            If Not CurCFG.CopyGeometry Then TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "Mirror"
    ''' <summary>
    ''' Besides the stage text, the prompt shows the copy flag.
    ''' </summary>
    Public Sub CMD_Mirror_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Base point of the mirror axis "
        ElseIf NPoints = 1 Then
            MsgM = " End of mirror axis "
        End If
        MsgM = MsgM & "([C]opy="
        If CurCFG.CopyGeometry = True Then MsgM = MsgM & "yes" Else MsgM = MsgM & "no"
        MsgM = MsgM & " ):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    ''' <summary>
    ''' Mirror accepts only C, which toggles the copy flag.
    ''' </summary>
    Public Sub CMD_Mirror_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If cmdStr = "C" Then
            If CurCFG.CopyGeometry Then
                CurCFG.CopyGeometry = False
            Else
                CurCFG.CopyGeometry = True
            End If
            CMDMessage()
        End If
    End Sub
    ''' <summary>
    ''' The axis runs from the first pick to the second.
    ''' </summary>
    Public Sub CMD_Mirror_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim GL As GeometryEntity
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' When both picks are equal there is no axis, so nothing is mirrored, but the view is
            ' still redrawn and the command ends unless copying.
            If PPoints(1) <> cP Then
                GL.StartPt = PPoints(1)
                GL.EndPt = cP
                MirrorGeometry(gFile, GL, CurCFG.CopyGeometry)
            End If
            DrawViewport(VP, frmMain.Pic1, Nothing)
            ' In copy mode the base point is kept, so every further click mirrors about a new axis
            ' through it.
            If CurCFG.CopyGeometry = False Then TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "Scale"
    Public Sub CMD_Scale_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Scaling base point "
        ElseIf NPoints = 1 Then
            MsgM = " First reference point, [S]cale factor, [X] scale factor or [Y] scale factor  "
        Else
            MsgM = " Second reference point, [S]cale factor, [X] scale factor or [Y] scale factor "
        End If
        MsgM = MsgM & "([C]opy="
        If CurCFG.CopyGeometry Then MsgM = MsgM & "yes" Else MsgM = MsgM & "no"
        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    ''' <summary>
    ''' C toggles copy. S, X and Y need the base point picked and a factor after the letter.
    ''' </summary>
    Public Sub CMD_Scale_Options(ByVal cmdStr As String)
        Dim US As Double
        Dim UM As Double
        myDebugString = cmdStr
        If cmdStr = "C" Then
            If CurCFG.CopyGeometry Then
                CurCFG.CopyGeometry = False
            Else
                CurCFG.CopyGeometry = True
            End If
            CMDMessage()
        End If
        ' "S2" scales both axes by 2 about PPoints(1), "X0.5" halves X only and "Y3" triples Y
        ' only; a non-numeric factor gives 0 through Val.
        If NPoints > 0 Then
            If Left(cmdStr, 1) = "S" Then
                If Len(cmdStr) > 1 Then
                    US = Val(Mid(cmdStr, 2))
                    ScaleGeometry(gFile, PPoints(1), US, US, CurCFG.CopyGeometry)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    ' A typed factor ends the command even in copy mode, unlike Rotate's typed
                    ' angle.
                    TerminateCommand(False)
                End If
            End If
        End If
        If NPoints > 0 Then
            If Left(cmdStr, 1) = "X" Then
                If Len(cmdStr) > 1 Then
                    US = Val(Mid(cmdStr, 2))
                    ScaleGeometry(gFile, PPoints(1), US, 1, CurCFG.CopyGeometry)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    TerminateCommand(False)
                End If
            End If
        End If
        If NPoints > 0 Then
            If Left(cmdStr, 1) = "Y" Then
                If Len(cmdStr) > 1 Then
                    UM = Val(Mid(cmdStr, 2))
                    ScaleGeometry(gFile, PPoints(1), 1, UM, CurCFG.CopyGeometry)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    TerminateCommand(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks are the base, a first reference and a second reference; the uniform factor is the
    ''' ratio of their distances from the base.
    ''' </summary>
    Public Sub CMD_Scale_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim US As Double
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            If PPoints(1) <> cP Then SetPickPoint(2, cP)
            CMDMessage()
        ElseIf NPoints = 2 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            If PPoints(1) <> cP Then
                ' Base (0,0), first reference (2,0) and second reference (5,0) give 5/2 = 2.5.
                US = PPoints(1).DistanceTo(cP) / PPoints(1).DistanceTo(PPoints(2))
                ScaleGeometry(gFile, PPoints(1), US, US, CurCFG.CopyGeometry)
            End If
            DrawViewport(VP, frmMain.Pic1, Nothing)
            ' Scale ends after one application even when copying.
            TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "Copy"
    Public Sub CMD_Copy_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Point to copy from:  "
        Else
            MsgM = " Point to copy to:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub
    ''' <summary>
    ''' Copy has no typed options; the string is only recorded.
    ''' </summary>
    Public Sub CMD_Copy_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub
    ''' <summary>
    ''' The picks are handled as in Shift, but the copy flag is True and the command does not end.
    ''' NPoints stays 1, so each further click drops another copy offset from the same origin.
    ''' </summary>
    Public Sub CMD_Copy_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim sDP As dPoint
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            sDP = New dPoint(cP.X - PPoints(1).X, cP.Y - PPoints(1).Y, 0)
            ShiftGeometry(gFile, sDP, True, True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub
#End Region
#Region "Offset"
    ''' <summary>
    ''' The stage depends on NObjs, the picked entity count. A distance of 0 means the offset is
    ''' measured from the click.
    ''' </summary>
    Public Sub CMD_Offset_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click an entity to offset "
        Else
            If CurCFG.OffsetDistance = 0 Then
                MsgM = " Click at the desired offset distance and side to offset "
            Else
                MsgM = " Click on side to offset "
            End If
        End If
        ' The current distance is formatted with RegionalFormat and vF, and the D0 hint is shown
        ' only while a fixed distance is set.
        MsgM = MsgM & "([D]istance=" & RegionalFormat(CurCFG.OffsetDistance, vF)
        If Not CurCFG.OffsetDistance = 0 Then MsgM = MsgM & ", Enter ""D0"" for dynamic offsetting"
        If OffsetDebug > 0 Then MsgM = MsgM & ", Debug ON: " & CStr(OffsetDebug)
        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_Offset_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        If Left(cmdStr, 1) = "D" Then
            If Len(cmdStr) > 1 Then
                ' D plus a number sets a fixed distance; Abs drops any sign because the click
                ' decides the side. "D0" returns to dynamic mode.
                CurCFG.OffsetDistance = Math.Abs(Val(Mid(cmdStr, 2)))
                CMDMessage()
                UpdatePreview()
            End If
        End If
        ' Q cycles OffsetDebug through 0 to 5: at 5 the increment gives 6, which wraps to 0.
        If Left(cmdStr, 1) = "Q" Then
            OffsetDebug = OffsetDebug + 1
            If OffsetDebug > 5 Then OffsetDebug = 0
            CMDMessage()
        End If
    End Sub
    ''' <summary>
    ''' The first click picks a non-point entity to offset. The second click chooses the side and,
    ''' in dynamic mode, the distance, then OffsetPath's result is added to gFile.
    ''' </summary>
    Public Sub CMD_Offset_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim US As Double
        Dim UO As Double
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        UO = CurCFG.OffsetDistance
        ' Clicks are ignored while OffsetInProgress is set.
        If OffsetInProgress Then Exit Sub
        cP = New dPoint(X, Y, 0)
        If Not NoSnap Then
            If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
        End If
        ' The entity is picked with the raw click, while the snapped cP is used for side and
        ' distance.
        HLPoint = New dPoint(X, Y, 0)
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            ' A positive index is a hit, and point entities are ignored because they cannot be
            ' offset.
            If HLIndex > 0 Then
                If gFile(HLIndex).IsPoint() Then Exit Sub
                SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then
            HLIndex = FindNearestEntity(gFile, cP, 0, True)
            ' A negative index from FindNearestEntity is clamped to 0, so gFile(0) is consulted.
            If HLIndex < 1 Then HLIndex = 0
            If gFile(HLIndex).IsPoint() Then Exit Sub
            ' A positive fixed distance is used directly; otherwise the distance from cP to the
            ' nearest line or arc is measured.
            If UO > 0 Then
                US = UO
            Else
                If gFile(HLIndex).IsLine() Then
                    US = GetClosestDistL(gFile(HLIndex), cP)
                Else
                    US = GetClosestDistA(gFile(HLIndex), cP)
                End If
            End If
            ' For a line the offset is positive when cP is left of start-to-end. A clockwise arc
            ' negates it when the click lies inside the radius, and other arcs negate it outside;
            ' a counter-clockwise arc of radius 10 clicked at distance 12 gives a negative offset.
            If gFile(HLIndex).IsLine() Then
                If Not IsLeft(gFile(HLIndex).StartPt, gFile(HLIndex).EndPt, cP) Then US = -US
            ElseIf gFile(HLIndex).IsArc() Then
                If gFile(HLIndex).Type = entType.CWArc Then
                    If gFile(HLIndex).StartRadius() > gFile(HLIndex).Center.DistanceTo(cP) Then US = -US
                Else
                    If gFile(HLIndex).StartRadius() < gFile(HLIndex).Center.DistanceTo(cP) Then US = -US
                End If
            End If
            Dim offsetResult() As GeometryEntity

            ' Selections under 400 entities pass True as OffsetPath's third argument, and larger
            ' ones pass False.
            If GetSelectionCount(gFile) < 400 Then
                offsetResult = OffsetPath(gFile, US, True, True)
            Else
                offsetResult = OffsetPath(gFile, US, False, True)
            End If
            ' At OffsetDebug 0 or 1 the new entities stay selected, and the original selection is
            ' cleared before the result is copied into gFile.
            If OffsetDebug < 2 Then SelectAll(offsetResult)
            UnselectAll(gFile)
            CopyGeometry(offsetResult, gFile)
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "Shear"
    ''' <summary>
    ''' Shear uses a reference point or a typed value, with copy and S options.
    ''' </summary>
    Public Sub CMD_Shear_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Reference point or shear value "
        Else
            MsgM = " Click at desired shear amount "
        End If
        MsgM = MsgM & "([C]opy="
        If CurCFG.CopyGeometry Then MsgM = MsgM & "yes" Else MsgM = MsgM & "no"
        MsgM = MsgM & ", [S]hear"
        MsgM = MsgM & " ):  "
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_Shear_Options(ByVal cmdStr As String)
        Dim US As Double
        myDebugString = cmdStr
        If cmdStr = "C" Then
            If CurCFG.CopyGeometry Then
                CurCFG.CopyGeometry = False
            Else
                CurCFG.CopyGeometry = True
            End If
            CMDMessage()
        End If
        ' S plus a value is clamped to the range -3 to 3, so "S5" gives 3 and "S-4" gives -3.
        ' ShearGeometry takes only the factor, not a point.
        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                US = Val(Mid(cmdStr, 2))
                If US < -3 Then US = -3
                If US > 3 Then US = 3
                ShearGeometry(gFile, US, CurCFG.CopyGeometry)
                DrawViewport(VP, frmMain.Pic1, Nothing)
                TerminateCommand(False)
            End If
        End If
    End Sub
    Public Sub CMD_Shear_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim US As Double
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            ' The first pick is refused when the snapped Y is within 0.5 of zero, which keeps the
            ' divisor of the shear factor away from zero.
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
            End If
            If Math.Abs(cP.Y) < 0.5 Then Exit Sub
            SetPickPoint(1, cP)
            CMDMessage()
        ElseIf NPoints = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                    If (Shift And 1) Then
                        SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                    End If
                End If
            End If
            ' The factor is the horizontal move from the first pick over the first pick's Y; picks
            ' at (2,4) and (6,y) give (6-2)/4 = 1. It is not clamped, unlike a typed value.
            US = (cP.X - PPoints(1).X) / PPoints(1).Y
            ShearGeometry(gFile, US, CurCFG.CopyGeometry)
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub
#End Region
#Region "SelectWorkZero"
    Public Sub CMD_SelectWorkZero_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " Select location for work zero:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub
    Public Sub CMD_SelectWorkZero_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub
    ''' <summary>
    ''' A single click sets WorkZeroPt, snapped to an entity or else the grid, with no ortho step
    ''' because there is no earlier pick.
    ''' </summary>
    Public Sub CMD_SelectWorkZero_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If
            WorkZeroPt = cP
            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)
        End If
    End Sub
#End Region
End Module
