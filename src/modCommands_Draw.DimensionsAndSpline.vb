' Runs the mouse and keyboard input for the parallel, radius, diameter and angle dimension
' commands, and collects points for a spline. Each click handler works through stages, keyed on
' the shared counters NPoints and NObjs. Picked points go into the 1-based PPoints array and the
' picked arc into PObj. Option handlers read a one-letter code, change the shared arrow and scale
' settings in CurCFG, then refresh the prompt and the preview. On the final click, the handler
' passes the cursor point to CreateDimensionGeometry, appends the result to gFile with
' CopyGeometry, then calls TerminateCommand and redraws the viewport.
Option Compare Text
Option Strict Off
Option Explicit On

Imports SketchNC.modGeometryDefinitions

Partial Module modCommands_Draw

    ''' <summary>
    ''' The first character picks the option, and Option Compare Text makes "w" match "W". A toggles
    ''' autosize and takes no value. W, L and S read the rest of the string with Val, which parses
    ''' leading numeric text and yields 0 when there is none. For example, "W2.5" sets width 2.5 and
    ''' "Wx" sets 0.
    ''' </summary>
    Public Sub CMD_Dimension_Parallel_Options(cmdStr As String)
        myDebugString = cmdStr
        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize = True Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            CMDMessage()
            UpdatePreview()
        End If
        If Left(cmdStr, 1) = "W" Then
            ' A bare letter with no value is ignored, so nothing changes and nothing is redrawn.
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                ' Setting the length also resets the width to half of it. For example, "L4" gives
                ' length 4 and width 2, so a custom width must be entered after the length.
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes three clicks. The first two are the points being measured and the third places the
    ''' dimension. The current stage is read from NPoints.
    ''' </summary>
    Public Sub CMD_Dimension_Parallel_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP.X = X
        cP.Y = Y
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If
            NPoints = 1
            ' Points are stored from index 1, and the array is sized to NPoints + 1, so the slot
            ' after the newest point is also allocated.
            ReDim Preserve PPoints(NPoints + 1)
            PPoints(NPoints) = cP
            CMDMessage()
            UpdatePreview()
        Else
            If NPoints = 1 Then
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        SnapToGrid(cP.X, cP.Y)
                        ' Shift constrains the second point to horizontal or vertical from the
                        ' first. This only applies when no entity snap took place, and it runs
                        ' after the grid snap.
                        If CBool(Shift And vbShiftMask) Then
                            SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                        End If
                    End If
                End If
                NPoints = 2
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                CMDMessage()
                UpdatePreview()
            Else
                If NPoints = 2 Then
                    If Not NoSnap Then
                        If Not SnapToEntity(cP.X, cP.Y) Then
                            SnapToGrid(cP.X, cP.Y)
                        End If
                    End If
                    ' When both measured points coincide, nothing is created and NPoints stays at
                    ' 2.
                    If PPoints(1) <> PPoints(2) Then
                        ' The third click point is passed as the dimension position. The new
                        ' geometry is copied into gFile before the command ends and the viewport
                        ' is redrawn.
                        Dim ge = CreateDimensionGeometry(cP, dimType.Parallel)
                        CopyGeometry(ge, gFile)
                        TerminateCommand()
                        DrawViewport(VP, frmMain.Pic1)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The stage text depends on NObjs (is an arc picked yet?) and NPoints. It is followed by the
    ''' current arrow settings, formatted with RegionalFormat, and the bracketed letters are the
    ''' option codes.
    ''' </summary>
    Public Sub CMD_Dimension_Radius_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Pick entity to measure:  "
        Else
            If NPoints = 0 Then
                MsgM = " start of dimension leader:  "
            Else
                MsgM = " end of dimension leader:  "
            End If
        End If
        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize = True Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Same parsing as the parallel options. L again resets the width to half the length.
    ''' </summary>
    Public Sub CMD_Dimension_Radius_Options(cmdStr As String)
        myDebugString = cmdStr
        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize = True Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            CMDMessage()
            UpdatePreview()
        End If
        If Left(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first phase needs a click on an arc. FindPickEntity must return an index above 0, and an
    ''' entity of any other type returns early with nothing selected, so the user can simply click
    ''' again.
    ''' </summary>
    Public Sub CMD_Dimension_Radius_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP.X = X
        cP.Y = Y
        If NObjs = 0 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type <> entType.CWArc And gFile(HLIndex).Type <> entType.CCWArc Then Return
                SetPickObject(1, HLIndex)
                ' The arc stays highlighted while the leader is placed, and the flag is cleared
                ' only once the dimension is created.
                gFile(HLIndex).Selected = True
                CMDMessage()
                UpdatePreview()
                DrawViewport(VP, frmMain.Pic1)
            End If
        Else
            ' The leader start point is snapped to an entity or the grid, unless NoSnap is set.
            If NPoints = 0 Then
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        SnapToGrid(cP.X, cP.Y)
                    End If
                End If
                NPoints = 1
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                CMDMessage()
                UpdatePreview()
            Else
                ' The leader end point is stored as clicked, without any snapping.
                NPoints = 2
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                ' The dimension is created only when GetClosestDistA returns a positive value for
                ' the arc and the end point. Otherwise NPoints stays at 2, and every later click
                ' overwrites PPoints(2) and repeats this test.
                If GetClosestDistA(gFile(PObj(1)), cP) > 0 Then
                    Dim ge = CreateDimensionGeometry(cP, dimType.Radius)
                    CopyGeometry(ge, gFile)
                    gFile(PObj(1)).Selected = False
                    TerminateCommand()
                    DrawViewport(VP, frmMain.Pic1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Identical in behaviour to the radius prompt.
    ''' </summary>
    Public Sub CMD_Dimension_Diameter_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Pick entity to measure:  "
        Else
            If NPoints = 0 Then
                MsgM = " start of dimension leader:  "
            Else
                MsgM = " end of dimension leader:  "
            End If
        End If
        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize = True Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' Same option parsing as the radius and parallel commands.
    ''' </summary>
    Public Sub CMD_Dimension_Diameter_Options(cmdStr As String)
        myDebugString = cmdStr
        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize = True Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            CMDMessage()
            UpdatePreview()
        End If
        If Left(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                CMDMessage()
                UpdatePreview()
            End If
        End If
        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same stages as the radius click, but builds a diameter dimension from the picked
    ''' arc.
    ''' </summary>
    Public Sub CMD_Dimension_Diameter_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP.X = X
        cP.Y = Y
        If NObjs = 0 Then
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type <> entType.CWArc And gFile(HLIndex).Type <> entType.CCWArc Then Return
                SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                CMDMessage()
                UpdatePreview()
                DrawViewport(VP, frmMain.Pic1)
            End If
        Else
            If NPoints = 0 Then
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        SnapToGrid(cP.X, cP.Y)
                    End If
                End If
                NPoints = 1
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                CMDMessage()
                UpdatePreview()
            Else
                NPoints = 2
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                If GetClosestDistA(gFile(PObj(1)), cP) > 0 Then
                    Dim ge = CreateDimensionGeometry(cP, dimType.Diameter)
                    CopyGeometry(ge, gFile)
                    gFile(PObj(1)).Selected = False
                    TerminateCommand()
                    DrawViewport(VP, frmMain.Pic1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Four prompt stages are keyed on NPoints: two base-line points, the point to measure to, and
    ''' then the dimension location.
    ''' </summary>
    Public Sub CMD_Dimension_Angle_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " First point of base line:  "
        ElseIf NPoints = 1 Then
            MsgM = " Second point of base line, or measure from default:  "
        ElseIf NPoints = 2 Then
            MsgM = " Point to measure to:  "
        Else
            MsgM = " Dimension location:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    ''' <summary>
    ''' This command has no options, so the input is only recorded.
    ''' </summary>
    Public Sub CMD_Dimension_Angle_Options(cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ''' <summary>
    ''' Takes four clicks: two base-line points, the point to measure to, and the dimension
    ''' location. None of these stages calls UpdatePreview.
    ''' </summary>
    Public Sub CMD_Dimension_Angle_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        Dim ArcEnt As GeometryEntity
        Dim ge As GeometryEntity()

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP.X = X
        cP.Y = Y
        If NPoints = 0 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If
            NPoints = 1
            ReDim Preserve PPoints(NPoints + 1)
            PPoints(NPoints) = cP
            CMDMessage()
        Else
            If NPoints = 1 Then
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        SnapToGrid(cP.X, cP.Y)
                        If CBool(Shift And vbShiftMask) Then
                            SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                        End If
                    End If
                End If
                NPoints = 2
                ReDim Preserve PPoints(NPoints + 1)
                PPoints(NPoints) = cP
                CMDMessage()
            Else
                If NPoints = 2 Then
                    If Not NoSnap Then
                        If Not SnapToEntity(cP.X, cP.Y) Then
                            SnapToGrid(cP.X, cP.Y)
                            ' Ortho snapping for the third and fourth points is measured from
                            ' PPoints(1), not from the previous point.
                            If CBool(Shift And vbShiftMask) Then
                                SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                            End If
                        End If
                    End If
                    NPoints = 3
                    ReDim Preserve PPoints(NPoints + 1)
                    PPoints(NPoints) = cP
                    CMDMessage()
                Else
                    If NPoints = 3 Then
                        If Not NoSnap Then
                            If Not SnapToEntity(cP.X, cP.Y) Then
                                SnapToGrid(cP.X, cP.Y)
                                If CBool(Shift And vbShiftMask) Then
                                    SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
                                End If
                            End If
                        End If
                        ' This counter-clockwise arc, built from the three stored points, is only
                        ' passed to ShowEntityInfo and is never added to gFile.
                        ArcEnt = New GeometryEntity(entType.CCWArc, PPoints(2), PPoints(3), PPoints(1))
                        ShowEntityInfo(ArcEnt, False)
                        ' The fourth click is passed as the location. NPoints is not advanced past
                        ' 3 before the command terminates.
                        ge = CreateDimensionGeometry(cP, dimType.Angle)
                        CopyGeometry(ge, gFile)
                        TerminateCommand()
                        DrawViewport(VP, frmMain.Pic1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The spline prompt is empty, and the spline options handler only records its input.
    ''' </summary>
    Public Sub CMD_Spline_SetCMDMessage()
    End Sub

    Public Sub CMD_Spline_Options(cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ''' <summary>
    ''' Each click appends one point, which is always snapped to an entity or the grid, because
    ''' NoSnap and Shift are not consulted. No click here ends the spline.
    ''' </summary>
    Public Sub CMD_Spline_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        cP.X = X
        cP.Y = Y
        If Not SnapToEntity(cP.X, cP.Y) Then
            SnapToGrid(cP.X, cP.Y)
        End If
        NPoints = NPoints + 1
        ' Unlike the dimension handlers, the array is sized to exactly NPoints, with no slot
        ' beyond the newest point.
        ReDim Preserve PPoints(NPoints)
        PPoints(NPoints) = cP
    End Sub

End Module
