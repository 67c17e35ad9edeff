' Interactive drawing commands for a circular slot, a leader arrow and horizontal and vertical
' dimensions, each split into a click handler, a prompt builder and an option parser that share
' module-level state. Each click handler is a small state machine keyed on NPoints. A click snaps
' the picked point, stores it one-based in PPoints, advances NPoints and refreshes prompt and
' preview; the last click builds geometry, copies it into gFile, calls TerminateCommand and
' redraws the viewport. Prompt builders read NPoints to choose what to ask for and append the
' arrow settings from CurCFG and LeaderArrowAutoSize. Option parsers take a letter plus a value
' typed on the command line, and Option Compare Text makes that letter match regardless of case.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Module modCommands_Draw

    ''' <summary>
    ''' Three clicks build the slot: the center, then a point setting the width, then a final point.
    ''' NPoints records which of these comes next, and the third click commits.
    ''' </summary>
    Public Sub CMD_CircularSlot_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        ' *******************************************************************************************************************
        ' *** This sub creates a circular slot                                                                           ***
        ' *******************************************************************************************************************

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' * USER INTERACTION & DRAWING SECTION *

        ' 1. Pick center point of slot:
        If NPoints = 0 Then
            ' Snapping rewrites cP's X and Y in place, so the stored point is the snapped one.
            ' Grid snap is tried only when entity snap reports no hit, and NoSnap skips both.
            cP = New dPoint(X, Y, 0)
            'Try object snap to entity and to grid: 
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)
            NPoints = 1
            ' ReDim without Preserve drops any earlier picks and allocates indices 0 to 1. Index 0
            ' stays unused, so PPoints(n) is the nth pick.
            ReDim PPoints(NPoints)
            PPoints(1) = cP
            ' Called after NPoints changes, so the prompt and the preview match the stage that
            ' comes next.
            CMDMessage()
            Call UpdatePreview()

            ' 2. Pick width of slot
        ElseIf NPoints = 1 Then
            ' On the following snap line the colon places the ortho call inside the innermost
            ' single-line If. The point is therefore constrained against the center (Shift value 1
            ' set) only when NoSnap is false and no entity snap was found. A grid-snapped point
            ' can still be moved by ortho.
            cP = New dPoint(X, Y, 0)

            'Try object snap to entity and to grid: 
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y) : If (Shift And 1) Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
            NPoints = 2
            ' Preserve keeps the center in PPoints(1) while the array grows to hold the second
            ' pick.
            ReDim Preserve PPoints(NPoints)
            PPoints(2) = cP
            ' The prompt and preview are refreshed again so the user sees the request for the
            ' final point.
            CMDMessage()
            Call UpdatePreview()

            ' 3. Draw slot
        ElseIf NPoints = 2 Then
            ' The final pick uses the same entity, grid and ortho rules as the width pick. If it
            ' lands exactly on the center, nothing is created and NPoints stays at 2, so the next
            ' click tries again.
            cP = New dPoint(X, Y, 0)

            'Try object snap to entity and to grid: 
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y) : If (Shift And 1) Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)

            ' End point is real point:
            If PPoints(1) <> cP Then

                ' The width pick, the final pick and the center are passed in that order to a
                ' clockwise arc entity, which CreateCircularSlotGeometry turns into a geometry
                ' array. The same CommandGroup is later given to MarkPoint for the center mark.
                Dim nEnt = New GeometryEntity(entType.CWArc, PPoints(2), cP, PPoints(1), 0, CommandGroup, -1)
                Dim gNew() = CreateCircularSlotGeometry(nEnt)

                ' Copy geometry to drawing file:
                Call CopyGeometry(gNew, gFile)

                ' Mark slot center:
                If CurCFG.MarkCenter Then Call MarkPoint(PPoints(1), CommandGroup)

                ' Terminate drawing...                        
                Call TerminateCommand(False)
                ' Redraws the viewport on the main picture box so the committed slot becomes
                ' visible.
                Call DrawViewport(VP, frmMain.Pic1, Nothing)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for the arrow point before any pick and for the leader start point afterwards. It then
    ''' lists the current arrow width, length and autosize flag, whose bracketed letters match the
    ''' option parser.
    ''' </summary>
    Public Sub CMD_LeaderArrow_SetCMDMessage()

        ' *******************************************************************************************************************
        ' *** This sub sets command focus and command message on message bar when "leader arrow" command is running      ***
        ' *******************************************************************************************************************

        If NPoints = 0 Then
            MsgM = " Pick arrow point:  "
        Else
            MsgM = " Leader start point:  "
        End If

        ' Both sizes go through RegionalFormat with vF. For example, after "L5" the width part
        ' shows the derived 2.5.
        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "

        Call frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' Only the first character selects the option and the rest is its value. A bare "W", "L" or
    ''' "S" with nothing after it is ignored, while "A" needs no value. At most one branch can match
    ''' a given string.
    ''' </summary>
    Public Sub CMD_LeaderArrow_Options(ByVal cmdStr As String)

        ' *******************************************************************************************************************
        ' *** This sub sets options for "leader arrow" command                                                           ***
        ' *******************************************************************************************************************

        myDebugString = cmdStr

        ' "A" flips the flag, so sending it twice restores the earlier setting.
        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            Call CMDMessage()
            Call UpdatePreview()
        End If

        If Left(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                ' Val reads leading numeric text and stops at the first character it can't use. So
                ' "W2.5" sets 2.5, "W3x" sets 3 and "Wx" sets 0, and Val always expects a period
                ' as the decimal separator.
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                ' Setting the length also resets the width to half of it, so "L6" gives length 6
                ' and width 3. To keep a different width, send "W" after "L".
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                ' The value goes into CurCFG.dimScale, which the prompt does not display.
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Two clicks: the arrow point, then the leader's start point. The second click commits.
    ''' </summary>
    Public Sub CMD_LeaderArrow_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        ' *******************************************************************************************************************
        ' *** This sub creates a leader arrow                                                                            ***
        ' *******************************************************************************************************************

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' * USER INTERACTION & DRAWING SECTION *

        ' 0. Pick start point for leader arrow:
        If NPoints = 0 Then
            ' The first pick is what the prompt calls the arrow point.
            cP = New dPoint(X, Y, 0)
            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(1) = cP
            ' Refreshing here switches the prompt from the arrow point request to the leader start
            ' request, since NPoints is now 1.
            CMDMessage()
            Call UpdatePreview()

            ' 1. Create leader arrow...
        ElseIf NPoints = 1 Then
            ' The snapping rules match the slot command. Ortho against the arrow point applies
            ' only when Shift value 1 is set, NoSnap is false and no entity snap was found.
            cP = New dPoint(X, Y, 0)

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y) : If (Shift And 1) Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)

            ' A second pick on top of the arrow point creates nothing and leaves NPoints at 1, so
            ' the command waits for another click.
            If PPoints(1) <> cP Then

                ' The second pick is passed before the arrow point, the reverse of pick order. The
                ' entity uses entType.Feed with 0 where the slot passed CommandGroup.
                Dim nEnt = New GeometryEntity(entType.Feed, cP, PPoints(1), Nothing, 0, 0, -1)
                ' LeaderArrowAutoSize, toggled by the "A" option, is given to the geometry builder
                ' together with the entity.
                Dim gNew() = CreateLeaderArrowGeometry(nEnt, LeaderArrowAutoSize)

                ' Copy geometry to drawing file:
                Call CopyGeometry(gNew, gFile)

                ' Terminate drawing...                        
                Call TerminateCommand(False)
                ' Redraws so the committed leader arrow appears.
                Call DrawViewport(VP, frmMain.Pic1, Nothing)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Asks for the first point, then the second, and for any NPoints of 2 or more the dimension
    ''' location. The arrow settings follow in the same form as the leader prompt.
    ''' </summary>
    Public Sub CMD_Dimension_Horizontal_SetCMDMessage()

        ' *******************************************************************************************************************
        ' *** This sub sets command focus and command message on message bar when "dimension horizontal" command is running***
        ' *******************************************************************************************************************

        If NPoints = 0 Then
            MsgM = " Pick first point:  "
        ElseIf NPoints = 1 Then
            MsgM = " Pick second point:  "
        Else
            MsgM = " Pick dimension location:  "
        End If

        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "

        Call frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' Same letters and effects as the leader arrow options. The values live in CurCFG and
    ''' LeaderArrowAutoSize, so a change made here also appears in the leader arrow command.
    ''' </summary>
    Public Sub CMD_Dimension_Horizontal_Options(ByVal cmdStr As String)

        ' *******************************************************************************************************************
        ' *** This sub sets options for "dimension horizontal" command                                                   ***
        ' *******************************************************************************************************************

        myDebugString = cmdStr

        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            Call CMDMessage()
            Call UpdatePreview()
        End If

        If Left(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                ' As with the leader option, the new length is halved into the width, so "L4"
                ' gives width 2.
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                ' "S5", for example, sets dimScale to 5; "S" alone leaves it unchanged.
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Three clicks: two measured points, then where the dimension sits. cP is built before the
    ''' stage test, so every stage starts from the fresh pick.
    ''' </summary>
    Public Sub CMD_Dimension_Horizontal_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        ' *******************************************************************************************************************
        ' *** This sub creates a horizontal dimension                                                                    ***
        ' *******************************************************************************************************************

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' * USER INTERACTION & DRAWING SECTION *
        cP = New dPoint(X, Y, 0)

        ' 0. Pick first dimension point:
        If NPoints = 0 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)
            ' The first pick restarts the point array, dropping any picks left from an earlier
            ' run.
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(1) = cP
            CMDMessage()
            Call UpdatePreview()

            ' 1. Pick second dimension point:
        ElseIf NPoints = 1 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y) : If (Shift And 1) Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
            ' The second point may be ortho-constrained against the first, under the same
            ' conditions as in the other commands.
            NPoints = 2
            ReDim Preserve PPoints(NPoints)
            PPoints(2) = cP
            CMDMessage()
            Call UpdatePreview()

            ' 2. Draw dimension
        ElseIf NPoints = 2 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)

            ' End point is real point:
            If PPoints(1) <> PPoints(2) Then

                ' The location pick is snapped to an entity or the grid but never
                ' ortho-constrained. Only it and the dimension type are passed as arguments. If
                ' the two measured points coincide, the click creates nothing and NPoints stays at
                ' 2.
                Dim DimG() = CreateDimensionGeometry(cP, dimType.Horizontal)

                ' Copy geometry to drawing file:
                Call CopyGeometry(DimG, gFile)

                ' Terminate drawing...                        
                Call TerminateCommand(False)
                ' Redraws the main picture box so the committed dimension appears.
                Call DrawViewport(VP, frmMain.Pic1, Nothing)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same prompt sequence and settings text as the horizontal dimension.
    ''' </summary>
    Public Sub CMD_Dimension_Vertical_SetCMDMessage()

        ' *******************************************************************************************************************
        ' *** This sub sets command focus and command message on message bar when "dimension vertical" command is running  ***
        ' *******************************************************************************************************************

        If NPoints = 0 Then
            MsgM = " Pick first point:  "
        ElseIf NPoints = 1 Then
            MsgM = " Pick second point:  "
        Else
            MsgM = " Pick dimension location:  "
        End If

        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "

        Call frmMain.SetCommand(MsgM, "")

    End Sub

    ''' <summary>
    ''' Parses options exactly as the horizontal and leader commands do, writing to the same shared
    ''' settings.
    ''' </summary>
    Public Sub CMD_Dimension_Vertical_Options(ByVal cmdStr As String)

        ' *******************************************************************************************************************
        ' *** This sub sets options for "dimension vertical" command                                                     ***
        ' *******************************************************************************************************************

        myDebugString = cmdStr

        If Left(cmdStr, 1) = "A" Then
            If LeaderArrowAutoSize Then
                LeaderArrowAutoSize = False
            Else
                LeaderArrowAutoSize = True
            End If
            Call CMDMessage()
            Call UpdatePreview()
        End If

        If Left(cmdStr, 1) = "W" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowWidth = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.LeadArrowLength = Val(Mid(cmdStr, 2))
                CurCFG.LeadArrowWidth = CurCFG.LeadArrowLength / 2
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.dimScale = Val(Mid(cmdStr, 2))
                Call CMDMessage()
                Call UpdatePreview()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the horizontal command step for step; only dimType.Vertical, passed at commit,
    ''' differs.
    ''' </summary>
    Public Sub CMD_Dimension_Vertical_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        ' *******************************************************************************************************************
        ' *** This sub creates a vertical dimension                                                                      ***
        ' *******************************************************************************************************************

        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)

        ' * USER INTERACTION & DRAWING SECTION *
        cP = New dPoint(X, Y, 0)

        ' 0. Pick first dimension point:
        If NPoints = 0 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)
            ' The array restarts at indices 0 to 1, so the first measured point is PPoints(1).
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(1) = cP
            CMDMessage()
            Call UpdatePreview()

            ' 1. Pick second dimension point:
        ElseIf NPoints = 1 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y) : If (Shift And 1) Then SnapToOrtho(PPoints(1).X, PPoints(1).Y, cP.X, cP.Y)
            ' Preserve keeps the first measured point while the second is added at index 2.
            NPoints = 2
            ReDim Preserve PPoints(NPoints)
            PPoints(2) = cP
            CMDMessage()
            Call UpdatePreview()

            ' 2. Draw dimension
        ElseIf NPoints = 2 Then

            'Try object snap to entity and to grid:
            If Not NoSnap Then If Not SnapToEntity(cP.X, cP.Y) Then Call SnapToGrid(cP.X, cP.Y)

            ' End point is real point:
            If PPoints(1) <> PPoints(2) Then

                ' As in the horizontal case, only the two measured points must differ. The
                ' location click itself is not compared with them.
                Dim DimG() = CreateDimensionGeometry(cP, dimType.Vertical)

                ' Copy geometry to drawing file:
                Call CopyGeometry(DimG, gFile)

                ' Terminate drawing...                        
                Call TerminateCommand(False)
                ' Redraws so the vertical dimension becomes visible.
                Call DrawViewport(VP, frmMain.Pic1, Nothing)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for the first point, then the second, then the location once NPoints reaches 2 or more,
    ''' followed by the shared arrow settings.
    ''' </summary>
    Public Sub CMD_Dimension_Parallel_SetCMDMessage()

        ' *******************************************************************************************************************
        ' *** This sub sets command focus and command message on message bar when "dimension parallel" command is running***
        ' *******************************************************************************************************************

        If NPoints = 0 Then
            MsgM = " Pick first point:  "
        ElseIf NPoints = 1 Then
            MsgM = " Pick second point:  "
        Else
            MsgM = " Pick dimension location:  "
        End If

        MsgM = MsgM & "(Arrow [W]idth = " & RegionalFormat(CurCFG.LeadArrowWidth, vF)
        MsgM = MsgM & ", arrow [L]ength = " & RegionalFormat(CurCFG.LeadArrowLength, vF)
        MsgM = MsgM & ", arrow [A]utosize = "
        If LeaderArrowAutoSize Then
            MsgM = MsgM & "Yes"
        Else
            MsgM = MsgM & "No"
        End If
        MsgM = MsgM & "):  "

        ' Pushes the assembled prompt to the message bar with an empty second argument, as the
        ' other prompt builders do.
        Call frmMain.SetCommand(MsgM, "")

    End Sub

End Module
