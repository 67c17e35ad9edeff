Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module modCommands_Draw

#Region "Text ========================================================"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'COMMAND: TEXT
    Public Sub CMD_Text_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        Dim iG As Integer
        Dim [iF] As Integer
        Dim entCount As Integer
        Dim strokeArray() As GeometryEntity
        Dim strokeArrayCopy() As GeometryEntity
        Dim ent As GeometryEntity
        Dim tObj As TextObject

        tObj = New TextObject
        ReDim strokeArray(0)

        'if the frmFontSelection dialog is still open, shut it down
        If IsFormLoaded(frmFontSelection) Then
            frmFontSelection.TopMost = False
            frmFontSelection.Close()
        End If

        'save the first click point
        cP = New dPoint(X, Y, 0)

        'snap to nearest entity
        If Not NoSnap Then
            ' The grid snap is used only when no entity is close enough.
            If Not SnapToEntity(cP.X, cP.Y) Then SnapToGrid(cP.X, cP.Y)
        End If

        'new approach for v0.48
        'create a new TextObject and add it to the arrays
        '  configure the Textobject's properties from CurCFG settings
        '  this create both a defined text object, and the geometry that represents the string
        With tObj
            .Font = CurCFG.DrawTextFontName
            .Text = strDrawText
            .Height = CurCFG.DrawTextHeight
            .Mirror = CurCFG.DrawTextMirror
            .Spacing = CurCFG.DrawTextSpacing
            .Location = cP    'original picpoint
        End With

        'draw new way with align along profile
        '  still draws down and to the right from the original picpoint
        If bDrawTextAlongProfile Then
            ' The current selection is used as the path the text follows.
            CopySelected(gFile, strokeArray)
            strokeArrayCopy = StringAlongProfile(tObj, strokeArray)
        Else
            strokeArrayCopy = StringToGeometry(tObj)
        End If

        'increment the Text definitions array and store this TextObject data for later regeneration
        entCount = UBound(TObjects) + 1
        ReDim Preserve TObjects(entCount)
        TObjects(entCount) = tObj

        'define a new group for the the pieces of the Text
        CommandGroup = GetNextAvailableGroup(gFile)

        'add the stroke lines to the gfile array
        [iF] = UBound(gFile)
        ' Index 0 of the stroke array is skipped, so entries run from 1 to UBound.
        For iG = 1 To UBound(strokeArrayCopy)
            ent = strokeArrayCopy(iG)
            ent.SetDefaultProperties()
            ent.Group = CommandGroup
            AddEntity(gFile, ent, [iF])
        Next iG
        ' gFile is resized once, after the loop, so iF must hold the last used index when the loop
        ' ends.
        ReDim Preserve gFile([iF])

        'reset variables
        strDrawText = ""

        CMDMessage()
        TerminateCommand(False)
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

#End Region

#Region "Rasterize Closed Profile ========================================================"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' COMMAND:  RASTER FILL OF CLOSED PROFILE
    Public Sub CMD_Profile_Rasterize_SetCMDMessage()

        'by default, this is the 1st command entered
        MsgM = " Select closed chains for raster fill ("

        ' The letters shown in brackets are the prefixes that CMD_Profile_Rasterize_Options
        ' accepts.
        MsgM = MsgM & "[S]tepover = " & RegionalFormat(CurCFG.RasterStepover, vF)

        MsgM = MsgM & ", [A]ngle = " & RegionalFormat(CurCFG.RasterAngle, vF)

        MsgM = MsgM & ", [D]irection 0,1,2 = "
        Select Case CurCFG.RasterDirection
            Case RasterDirectionType.BIDIRECTIONAL
                MsgM = MsgM & "0: Bidirectional"
            Case RasterDirectionType.LEFT_TO_RIGHT
                MsgM = MsgM & "1: Left to right"
            Case RasterDirectionType.RIGHT_TO_LEFT
                MsgM = MsgM & "2: Right to left"
        End Select

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")

    End Sub

    Public Sub CMD_Profile_Rasterize_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' Option Compare Text makes these letter tests case-insensitive. A letter with nothing
        ' after it is ignored. Val reads only the leading number, so "Sx" sets the stepover to 0,
        ' and no range check follows.
        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.RasterStepover = val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "A" Then
            If Len(cmdStr) > 1 Then
                CurCFG.RasterAngle = val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If Left(cmdStr, 1) = "D" Then
            If Len(cmdStr) > 1 Then
                ' Fix truncates, so "D1.7" gives 1. Text that does not start with a number reads
                ' as 0, which is Bidirectional. The next two lines clamp the value into 0..2.
                CurCFG.RasterDirection = CInt(Fix(val(Mid(cmdStr, 2))))
                If CurCFG.RasterDirection < 0 Then CurCFG.RasterDirection = RasterDirectionType.BIDIRECTIONAL
                If CurCFG.RasterDirection > 2 Then CurCFG.RasterDirection = RasterDirectionType.RIGHT_TO_LEFT
                CMDMessage()
                UpdatePreview()
            End If
        End If

    End Sub


    Public Sub CMD_Profile_Rasterize_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        'find nearest entity
        HLIndex = FindPickEntity(New dPoint(X, Y, 0))

        ' A click away from any entity, with chains already selected, finishes the command. With
        ' nothing selected it only refreshes the prompt.
        If HLIndex > 0 Then
            'only valid on closed chains
            If gFile(HLIndex).Type = entType.Point Then
                PopupMessage = "Cannot select a point!"
                ShowForm(frmPopupMsg)
            End If
            ' The whole chain takes the opposite of the picked entity's current selection state.
            If IsChainClosed(HLIndex) Then
                ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            Else
                PopupMessage = "Not a closed chain!"
                ShowForm(frmPopupMsg)
            End If
        Else
            'if there are closed chains already marked, go ahead and rasterize them
            If GetSelectionCount(gFile) > 0 Then

                'now go through each closed chain
                '  create a polygonal region
                '  generate an infill strokeArray

                'the selected closed chain array
                Dim closedChains(0) As GeometryEntity
                CopySelected(gFile, closedChains)

                'rasterize it
                RasterizeProfile(closedChains, CurCFG.RasterAngle, CurCFG.RasterStepover)

                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing)
                Exit Sub
            End If
        End If

        CMDMessage()

    End Sub
#End Region

#Region "Bounding Rectangle ==============================================="

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'COMMAND: 1st CLICK DRAWS BOUNDING RECTANGLE
    Public Sub CMD_Rectangle_Bounding_SetCMDMessage()

        'first command entered
        MsgM = " Select entities for bounding rectangle ("

        MsgM = MsgM & "[A]ngle = " & RegionalFormat(CurCFG.BoundingRectangleAngle, vF)
        MsgM = MsgM & ",[M]ark center="
        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If
        MsgM = MsgM & ", [H] - find smallest bounding area"

        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")

    End Sub

    Public Sub CMD_Rectangle_Bounding_Options(ByVal cmdStr As String)

        Dim sA() As GeometryEntity
        Dim area As Double

        myDebugString = cmdStr

        If Left(cmdStr, 1) = "A" Then
            If Len(cmdStr) > 1 Then
                CurCFG.BoundingRectangleAngle = val(Mid(cmdStr, 2))
                ' With entities already selected, a new angle draws the rectangle at once and ends
                ' the command. Without a selection the angle is only stored.
                If GetSelectionCount(gFile) > 0 Then
                    ReDim sA(0)
                    'get the selection
                    CopySelected(gFile, sA)
                    'create rectangle at specified angle
                    CreateBoundingRectangle(sA, CurCFG.BoundingRectangleAngle)
                    'reset
                    TerminateCommand(False)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        End If

        ' This must match the whole string, so "M" followed by anything does not toggle here.
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If

        ' Any text starting with H runs the search. It does nothing unless entities are already
        ' selected.
        If Left(cmdStr, 1) = "H" Then
            If GetSelectionCount(gFile) > 0 Then

                Dim ans As Double
                ReDim sA(0)
                'get the selection
                CopySelected(gFile, sA)
                'create the smallest bounding rectangle
                ans = CreateMinimumBoundingRectangle(sA, area)
                frmMain.SetStatusBarMessage("Angle and area of bounding rectangle = " & RegionalFormat(area, vF) & ", " & RegionalFormat(ans, vF))
                'reset
                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing)

            End If
        End If

    End Sub

    Public Sub CMD_Rectangle_Bounding_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        Dim sA() As GeometryEntity
        Dim tP As dPoint

        'save the first click point
        cP = New dPoint(X, Y, 0)

        'can't find an entity to preselect, so get to choosing a boundary

        HLIndex = FindPickEntity(cP)

        If HLIndex > 0 Then
            'single click on a chain selects it
            '  with Shift key, on an ENTITY selects the entity
            If IsChainClosed(HLIndex) And (Shift And 2) = 0 Then
                ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            Else
                gFile(HLIndex).Selected = Not gFile(HLIndex).Selected
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        Else
            'if there are selected entities already marked, go ahead and create the rectangle
            If GetSelectionCount(gFile) > 0 Then
                ReDim sA(0)
                'get the selection
                CopySelected(gFile, sA)

                ' The rectangle's angle is measured from the centre of the selection's extents to
                ' the click point.
                Dim ext As dExtents = GetExtents(sA, False)
                tP = GetLineMidPoint(ext.mP, ext.pP)

                'snap to nearest entity
                If Not NoSnap Then
                    ' Snapping moves cP in place after the pick and the extents are done. Only a
                    ' grid snap may then be made orthogonal to the centre.
                    If Not SnapToEntity(cP.X, cP.Y) Then 'If not snapped to an entity
                        SnapToGrid(cP.X, cP.Y)
                        If CBool(Shift And 1) Then  'Is Shift key pressed
                            SnapToOrtho(CSng(tP.X), CSng(tP.Y), cP.X, cP.Y)
                        End If
                    End If
                End If

                'calc the angle between the center and the 1st click
                '  then create rectangle based at that angle
                Dim currentAngle As Double
                Dim ans As Double

                ' Dividing by PI/180 turns radians into degrees, so PI/2 becomes 90.
                currentAngle = GetAngle(tP, cP) / (PI / 180)
                ans = CreateBoundingRectangle(sA, currentAngle)

                frmMain.SetStatusBarMessage("Angle and area of bounding rectangle = " & RegionalFormat(currentAngle, vF) & ", " & RegionalFormat(ans, vF))

                'reset
                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing)
                Exit Sub
            End If
        End If

        'set the command message
        CMDMessage()

    End Sub

#End Region

#Region "Circle Fit ==============================================="

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'CIRCLE FIT COMMAND
    Public Sub CMD_CircleFit_SetCMDMessage()

        'default command message
        If NObjs = 0 Then
            MsgM = " Select a closed chain to bound the circle ("
        ElseIf NObjs = 1 Then
            MsgM = " Pick a point inside the chain to draw a circle ("
        End If

        'command prompt
        MsgM = MsgM & "max [R]adius=" & RegionalFormat(CurCFG.FitArcMaxRadius, vF)
        MsgM = MsgM & ", [M]ark center="
        If CurCFG.MarkCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If
        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")

    End Sub

    Public Sub CMD_CircleFit_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        If Left(cmdStr, 1) = "R" Then
            If Len(cmdStr) > 1 Then
                CurCFG.FitArcMaxRadius = Val(Mid(cmdStr, 2))
                CMDMessage()
                UpdatePreview()
            End If
        End If

        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If

    End Sub

    Public Sub CMD_CircleFit_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        Dim newEnt As GeometryEntity

        'save the picbox location of the 1st click
        HLPoint = New dPoint(X, Y, 0)

        'find nearest entity
        HLIndex = FindPickEntity(HLPoint)

        ' Any Shift value goes back to chain selection, even after a chain has been chosen.
        If NObjs = 0 Or Shift > 0 Then  'first click is to select chain

            If HLIndex > 0 Then
                'only valid on closed chains
                If gFile(HLIndex).Type = entType.Point Then
                    PopupMessage = "Cannot select a point!"
                    ShowForm(frmPopupMsg)
                End If
                If IsChainClosed(HLIndex) Then
                    ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                    ' prFile1 is rebuilt after every toggle, so it always holds the current
                    ' selection for the second click.
                    ReDim prFile1(0)
                    CopySelected(gFile, prFile1)
                    ' The command stays at step 1 only while something is selected. Deselecting
                    ' the last chain returns it to step 0.
                    If GetSelectionCount(gFile) > 0 Then
                        NObjs = 1
                    Else
                        NObjs = 0
                    End If
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                Else
                    PopupMessage = "Not a closed chain!"
                    ShowForm(frmPopupMsg)
                End If
            End If

        Else    '2nd click is location to fit circle

            cP = New dPoint(X, Y, 0)
            'snap to nearest entity
            If Not NoSnap Then
                ' Only an entity snap is tried here, with no grid fallback.
                SnapToEntity(cP.X, cP.Y)
            End If

            'select and break arcs to get themselves and their neighbors into segments
            'this is needed to make FitCircleInsideProfile() work
            SelectAll(prFile1)
            BreakArcs(prFile1, 0.0002)

            newEnt = FitCircleInsideProfile(prFile1, cP)
            newEnt.SetDefaultProperties()
            AddEntity(newEnt)

            'if requested, put a point in the center
            If CurCFG.MarkCenter Then MarkPoint(newEnt.Center)

            DrawViewport(VP, frmMain.Pic1, Nothing)
            TerminateCommand(False)

        End If


    End Sub

#End Region

#Region "V-CARVE ========================================================"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'V-CARVE COMMAND
    Public Sub CMD_VCarve_SetCMDMessage()

        'default command message
        MsgM = " Select closed chains to create V-Carve toolpaths "

        MsgM = MsgM & "(Tool [T]ype="
        If CurCFG.VCarveToolType = VCarveToolEnum.VBIT Then
            MsgM = MsgM & "V-Bit"
            ' The tool angle is shown only for a V-bit, because a ball nose does not use it.
            MsgM = MsgM & ", Tool [A]ngle=" & RegionalFormat(CurCFG.VCarveToolAngle, "##0.000")
        ElseIf CurCFG.VCarveToolType = VCarveToolEnum.BALLNOSE Then
            MsgM = MsgM & "Ball nose"
        End If

        MsgM = MsgM & ", Tool [D]iameter=" & RegionalFormat(CurCFG.VCarveToolDiameter, vF)
        MsgM = MsgM & ", Step [L]ength=" & RegionalFormat(CurCFG.VCarveStepLength, vF)
        MsgM = MsgM & ", Set [M]aximum depth"
        MsgM = MsgM & ", Which [S]ide="
        ' OUTSIDE is shown as "Right" and INSIDE as "Left".
        If CurCFG.VCarveWhichSide = VCarveWhichSideEnum.OUTSIDE Then
            MsgM = MsgM & "Right"
        ElseIf CurCFG.VCarveWhichSide = VCarveWhichSideEnum.INSIDE Then
            MsgM = MsgM & "Left"
        End If

        MsgM = MsgM & "):  "
        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_VCarve_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' Reverses the chain in LastSelection only when it is a valid index. The view is redrawn
        ' either way.
        If Left(cmdStr, 1) = "R" Then
            If IsValidIndex(LastSelection) Then
                ReverseChainDirection(gFile, LastSelection, False)
            End If
            DrawViewport(VP, frmMain.Pic1, Nothing)
            CMDMessage()
        End If

        ' Any tool type other than V-bit switches to V-bit.
        If Left(cmdStr, 1) = "T" Then
            If CurCFG.VCarveToolType = VCarveToolEnum.VBIT Then
                CurCFG.VCarveToolType = VCarveToolEnum.BALLNOSE
            Else
                CurCFG.VCarveToolType = VCarveToolEnum.VBIT
            End If
            CMDMessage()
        End If

        ' Changing the angle leaves diameter and step length as they were. Only a later D or M
        ' recomputes them.
        If Left(cmdStr, 1) = "A" Then
            If Len(cmdStr) > 1 Then
                CurCFG.VCarveToolAngle = Val(Mid(cmdStr, 2))
            End If
            CMDMessage()
        End If

        If Left(cmdStr, 1) = "D" Then
            If Len(cmdStr) > 1 Then
                CurCFG.VCarveToolDiameter = Val(Mid(cmdStr, 2))
                ' Step length is the arc of 5 degrees on the tool's circumference, PI * D / 360 *
                ' 5. For D = 6 that gives about 0.2618. A new diameter always replaces any step
                ' length set earlier with L.
                CurCFG.VCarveStepLength = System.Math.PI * CurCFG.VCarveToolDiameter / 360 * 5
            End If
            CMDMessage()
        End If

        If Left(cmdStr, 1) = "M" Then
            If Len(cmdStr) > 1 Then
                Dim depth As Double
                depth = Abs(Val(Mid(cmdStr, 2)))
                ' Depth is taken as positive, so "M-0.25" and "M0.25" act the same. For a V-bit
                ' the stored angle is halved before Tan. For example, depth 0.25 with a 90 degree
                ' bit gives D = 2 * 0.25 * Tan(45) = 0.5.
                If CurCFG.VCarveToolType = VCarveToolEnum.VBIT Then
                    'tool diam from input depth `d`, tool angle `t` and tool diam `D`
                    '  d = 0.5*D/Tan(t)  
                    '  D = 2*d*Tan(t)
                    CurCFG.VCarveToolDiameter = depth * Math.Tan(CurCFG.VCarveToolAngle * (PI / 180) * 0.5) * 2
                    ' Step length is recomputed from the new diameter, as the D option does.
                    CurCFG.VCarveStepLength = PI * CurCFG.VCarveToolDiameter / 360 * 5
                ElseIf CurCFG.VCarveToolType = VCarveToolEnum.BALLNOSE Then
                    ' A ball nose cutting to this depth has a radius equal to the depth, so the
                    ' diameter is twice the depth.
                    CurCFG.VCarveToolDiameter = depth * 2
                    CurCFG.VCarveStepLength = PI * CurCFG.VCarveToolDiameter / 360 * 5
                End If
            End If
            CMDMessage()
        End If

        ' A step length set here holds only until the next D or M, which overwrite it.
        If Left(cmdStr, 1) = "L" Then
            If Len(cmdStr) > 1 Then
                CurCFG.VCarveStepLength = Val(Mid(cmdStr, 2))
            End If
            CMDMessage()
        End If

        If Left(cmdStr, 1) = "S" Then
            If CurCFG.VCarveWhichSide = VCarveWhichSideEnum.OUTSIDE Then
                CurCFG.VCarveWhichSide = VCarveWhichSideEnum.INSIDE
            Else
                CurCFG.VCarveWhichSide = VCarveWhichSideEnum.OUTSIDE
            End If
            CMDMessage()
        End If

    End Sub

#End Region

End Module
