' Implements the interactive drawing commands: single points, points at arc centers or entity end
' points, points spaced along a selected profile, freehand sketch lines, pocket toolpaths and
' rectangles. Each command has up to three handlers with the same shape. SetCMDMessage builds the
' prompt in MsgM and passes it to frmMain.SetCommand. Options parses typed text into CurCFG
' settings or exact coordinates, and Click reacts to a viewport pick. The handlers share outside
' state (NPoints, NObjs, HLIndex, cP, gFile, CommandGroup) and add geometry through AddEntity.
' Option Compare Text makes every option-letter comparison case-insensitive, so "s12" works like
' "S12".
Option Compare Text
Option Strict Off
Option Explicit On
Partial Module modCommands_Draw
    
    Dim myDebugString As String = ""
#Region "Point"
    ''' <summary>
    ''' The prompt is only rewritten while no point has been taken; otherwise MsgM keeps its current
    ''' text.
    ''' </summary>
    Public Sub CMD_Point_SetCMDMessage()

        'set command line message
        If NPoints = 0 Then
            MsgM = " Point location:  "
        End If

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_Point_Options(ByVal cmdStr As String)

        myDebugString = cmdStr


    End Sub
    Public Sub CMD_Point_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        ' NPoints is not advanced in this handler, so every click while it is 0 places another
        ' point.
        If NPoints = 0 Then

            'get point coordinates
            cP = New dPoint(X, Y, 0)

            'snap point
            If NoSnap = False Then
                ' Entity snapping is tried first, and grid snapping only when it reports no snap.
                ' NoSnap = True skips both, so typed or exact coordinates stay unchanged.
                If SnapToEntity(cP.X, cP.Y) = False Then
                    SnapToGrid(cP.X, cP.Y)
                End If
            End If

            'add point to object's list 
            Dim gEnt As GeometryEntity = New GeometryEntity(entType.Point, cP, Nothing, Nothing, 0, 0, -1) : AddEntity(gEnt)

            'draw it
            DrawEntity(VP, gEnt, GetObjectColor(gEnt))

            'ready for next
            CMDMessage()

        End If

    End Sub
#End Region
#Region "Point at Center"
    Public Sub CMD_PointAtCenter_SetCMDMessage()

        MsgM = " Select objects:  "

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_PointAtCenter_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

    End Sub
    Public Sub CMD_PointAtCenter_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        ' Select a feature to draw a point to its origin
        HLIndex = FindPickEntity(New dPoint(X, Y, 0))

        ' Only a positive index counts as a hit; PointsOnEntity treats a negative result as
        ' "nothing picked".
        If HLIndex > 0 Then

            With gFile(HLIndex)

                Dim Ent As GeometryEntity

                Select Case .Type

                    ' Only clockwise and counter-clockwise arcs have a center to mark. Picking any
                    ' other type adds nothing, but the viewport is still redrawn.
                    Case entType.CWArc, entType.CCWArc

                        Ent = New GeometryEntity(entType.Point, .Center, Nothing, Nothing, 0, 0, -1) : AddEntity(Ent)

                End Select

                'force a redraw
                DrawViewport(VP, frmMain.Pic1, Nothing)

            End With

        End If

    End Sub
    ''' <summary>
    ''' Batch form of Point at Center: it walks the current selection instead of a single pick, and
    ''' all points it creates share one new CommandGroup.
    ''' </summary>
    Public Sub CMDDrawPointAtCenter()

        NewCommandGroup()

        'add point at center operation
        For I = 1 To UBound(gFile)
            Dim ent As GeometryEntity = gFile(I)
            If ent.Selected Then
                Select Case ent.Type
                    Case entType.CWArc, entType.CCWArc

                        Dim pointEnt As GeometryEntity = New GeometryEntity(entType.Point, ent.Center, Nothing, Nothing, 0, CommandGroup, -1) : AddEntity(pointEnt)

                End Select
            End If
        Next
        TerminateCommand(False)
    End Sub
#End Region
#Region "Point at End"
    Public Sub CMD_PointAtEnd_SetCMDMessage()

        MsgM = " Select objects:  "

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_PointAtEnd_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

    End Sub
    Public Sub CMD_PointAtEnd_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        'select a feature to draw a point to its end point
        HLIndex = FindPickEntity(New dPoint(X, Y, 0))

        If HLIndex > 0 Then

            With gFile(HLIndex)

                ' Unlike the center variant, any picked entity type is accepted here, and its
                ' EndPt becomes the new point.
                Dim Ent As GeometryEntity = New GeometryEntity(entType.Point, .EndPt, Nothing, Nothing, 0, 0, -1) : AddEntity(Ent)

                'force a redraw
                DrawViewport(VP, frmMain.Pic1, Nothing)

            End With

        End If

    End Sub
    Public Sub CMDDrawPointAtEnd()

        NewCommandGroup()

        'add point at end operation
        For I = 1 To UBound(gFile)
            If gFile(I).Selected Then
                ' The end point is also passed as the second point, unlike the single-click
                ' version, which passes Nothing there.
                Dim gEnt As GeometryEntity = New GeometryEntity(entType.Point, gFile(I).EndPt, gFile(I).EndPt, Nothing, 0, CommandGroup, -1) : AddEntity(gEnt)
            End If
        Next
        TerminateCommand(False)
    End Sub
#End Region
#Region "Points on Entity"
    ''' <summary>
    ''' The prompt shows only the value of the active mode: the segment length or the segment count.
    ''' </summary>
    Public Sub CMD_PointsOnEntity_SetCMDMessage()

        MsgM = " Select an entity to draw points on "
        MsgM &= "(divide by [S]egment length or by [N]umber of segments:  "
        If CurCFG.PointsOnEntityByLength Then
            MsgM &= "Length=" & RegionalFormat(CurCFG.PointsOnEntityLength, vF)
        Else
            MsgM &= "Number=" & CurCFG.PointsOnEntityNumber
        End If
        MsgM &= "):  "

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_PointsOnEntity_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' "S" switches to length mode even with no number after it. A value is stored only if Val
        ' gives more than 0. For example, "S12.5" stores 12.5, while "Sx" only switches the mode
        ' because Val returns 0.
        If Left(cmdStr, 1) = "S" Then
            CurCFG.PointsOnEntityByLength = True
            If Len(cmdStr) > 1 Then
                Dim S As Double = Val(Mid(cmdStr, 2))
                If S > 0 Then
                    CurCFG.PointsOnEntityLength = S
                    CMDMessage()
                    UpdatePreview()
                End If
            End If
        End If
        ' Same rule for count mode: "N4" stores 4 and refreshes the prompt and preview. A bare "N"
        ' only switches the mode.
        If Left(cmdStr, 1) = "N" Then
            CurCFG.PointsOnEntityByLength = False
            If Len(cmdStr) > 1 Then
                Dim S As Double = Val(Mid(cmdStr, 2))
                If S > 0 Then
                    CurCFG.PointsOnEntityNumber = S
                    CMDMessage()
                    UpdatePreview()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' A click on empty space (HLIndex &lt; 0) turns the current selection into points. A click on
    ''' an entity instead edits the selection, so the user selects first and then clicks empty
    ''' space.
    ''' </summary>
    Public Sub CMD_PointsOnEntity_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        ' A single GE instance is passed to AddEntity on every pass; only its StartPt and EndPt
        ' are rewritten between calls.
        Dim GE As GeometryEntity = New GeometryEntity(entType.Point, ZeroPt, Nothing, Nothing, 0, 0, -1)

        ' Holds a copy of the selected entities in selection order, so the distances given to
        ' GetPointOnProfile are measured along this combined profile.
        Dim isl(0) As GeometryEntity

        HLIndex = FindPickEntity(New dPoint(X, Y, 0))
        If HLIndex < 0 Then

            'copy selected objects to profile array
            If GetSelectionCount(gFile) = 0 Then Exit Sub
            CopySelected(gFile, isl)

            'get the total length of all objects selected
            Dim plen As Double = GetTotalLength(isl)

            NewCommandGroup()
            ' Every generated point carries the same new group number, so they can later be
            ' selected together through SelectGroup.
            GE.Group = CommandGroup

            If CurCFG.PointsOnEntityByLength Then

                'mark a point on each projection length (from starting point)
                Dim Q As Integer = 0
                ' The test comes after the body, so a point at distance 0 is always added. With
                ' length 10 and plen 25, Q = 0, 1, 2 gives points at 0, 10 and 20; then 30 > 25
                ' stops the loop. With plen 30, a fourth point lands exactly at 30.
                Do
                    Dim p As dVector = GetPointOnProfile(isl, CurCFG.PointsOnEntityLength * Q)
                    GE.StartPt = p.Pt : GE.EndPt = GE.StartPt
                    AddEntity(GE)
                    ' increase counter
                    Q += 1
                Loop Until (CurCFG.PointsOnEntityLength * Q) > plen

            Else

                'based on total length divided by numpts
                Dim plen2 As Double = plen / CurCFG.PointsOnEntityNumber

                ' The range is inclusive, so N segments give N + 1 points and both ends get a
                ' point. With plen 20 and N = 4, plen2 = 5 and points fall at 0, 5, 10, 15 and 20.
                For Q As Integer = 0 To CInt(CurCFG.PointsOnEntityNumber)
                    Dim p As dVector = GetPointOnProfile(isl, plen2 * Q)
                    GE.StartPt = p.Pt : GE.EndPt = GE.StartPt
                    AddEntity(GE)
                Next Q

            End If

            CMDMessage()
            DrawViewport(VP, frmMain.Pic1, Nothing)

            ' After generation the handler drops to the HLIndex < 0 check below and exits without
            ' touching the selection.
            TerminateCommand(False)

        End If

        If HLIndex < 0 Then Exit Sub

        'toggle selection of clicked object
        If Shift = 0 Then

            'toggle the selected state of clicked object
            gFile(HLIndex).Selected = Not (gFile(HLIndex).Selected)

            'if this object is a member of a specific group, select/de-select all objects in this group also
            If gFile(HLIndex).Group > 0 Then
                SelectGroup(gFile, gFile(HLIndex).Group, gFile(HLIndex).Selected)
            End If

            'if shift is pressed then also do chain selection
        ElseIf Shift = 1 Then

            ChainSelect(HLIndex, Not (gFile(HLIndex).Selected))

        End If

        'show entity info
        ShowEntityInfo(gFile(HLIndex), False)

        'redraw viewport
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub
#End Region
#Region "Freehand Sketch"
    ''' <summary>
    ''' The group number is taken here, once per sketch command, so every segment drawn by later
    ''' clicks shares it. SketchLastPt is not reset here.
    ''' </summary>
    Public Sub CMD_Sketch_SetCMDMessage()

        'set command line message
        frmMain.SetCommand("Click to draw on the viewport", "")

        'each new command is assigned a new group number
        NewCommandGroup()

    End Sub
    Public Sub CMD_Sketch_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

    End Sub
    ''' <summary>
    ''' Sketch points are never snapped; NoSnap has no effect on this command.
    ''' </summary>
    Public Sub CMD_Sketch_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        'get point coordinates
        cP = New dPoint(X, Y, 0)

        'if it is in the minimum distance limit then don't add it
        If cP.DistanceTo(SketchLastPt) > PREFS.SketchMinLength Then

            'add point to object's list
            Dim gEnt As GeometryEntity = New GeometryEntity(entType.Feed, SketchLastPt, cP, Nothing, 0, CommandGroup, -1) : AddEntity(gEnt)

            'save this point for future connection
            SketchLastPt = cP

            'draw it
            DrawEntity(VP, gEnt, PREFS.clLineColor)

        End If

    End Sub
#End Region
#Region "Pocket"
    ''' <summary>
    ''' The first chain picked becomes the pocket boundary, so the prompt switches to asking for
    ''' islands once NObjs is above 0.
    ''' </summary>
    Public Sub CMD_Pocket_SetCMDMessage()

        'set command line message
        If NObjs = 0 Then
            MsgM = " Select pocket chain "
        Else
            MsgM = " Select island chains "
        End If
        MsgM &= "([T]ool diameter= " & RegionalFormat(CurCFG.PocketToolDiameter, vF)
        MsgM &= ", [S]tepover = " & RegionalFormat(CurCFG.PocketStepover, vF)
        MsgM &= ", [F]inish Amount = " & RegionalFormat(CurCFG.PocketFinishAmount, vF)
        MsgM &= ", [D]irection = "
        If CurCFG.PocketDirection = 0 Then
            MsgM &= "(Outside -> In)"
        Else
            MsgM &= "(Inside -> Out)"
        End If
        MsgM &= "):  "

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_Pocket_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' Setting the tool diameter also resets the stepover to half of it: "T10" gives diameter
        ' 10 and stepover 5. A custom stepover must therefore be typed after T.
        If Left(cmdStr, 1) = "T" Then
            If Len(cmdStr) > 1 Then
                CurCFG.PocketToolDiameter = Val(Mid(cmdStr, 2))
                CurCFG.PocketStepover = CurCFG.PocketToolDiameter / 2
                CMDMessage()
            End If
        End If

        If Left(cmdStr, 1) = "S" Then
            If Len(cmdStr) > 1 Then
                CurCFG.PocketStepover = Val(Mid(cmdStr, 2))
                CMDMessage()
            End If
        End If

        If Left(cmdStr, 1) = "F" Then
            If Len(cmdStr) > 1 Then
                CurCFG.PocketFinishAmount = Val(Mid(cmdStr, 2))
                CMDMessage()
            End If
        End If

        ' "D" flips between 0 (outside to inside) and 1 (inside to outside); any text after the
        ' letter is ignored.
        If Left(cmdStr, 1) = "D" Then
            If CurCFG.PocketDirection = 0 Then
                CurCFG.PocketDirection = 1
            Else
                CurCFG.PocketDirection = 0
            End If
            CMDMessage()
        End If

    End Sub
    Public Sub CMD_Pocket_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap

        ' Find the entity at stated location
        HLIndex = FindPickEntity(New dPoint(X, Y, 0))

        ' A picked entity adds or removes a chain. A click on empty space (the Else branch)
        ' generates the toolpath when at least one chain is held.
        If HLIndex > 0 Then

            'cannot select a point (just no-op)
            If gFile(HLIndex).Type = entType.Point Then PopupMessage = "Cannot select a point!" : ShowForm(frmPopupMsg) : CMDMessage() : Exit Sub

            'the chain must be closed
            If IsChainClosed(HLIndex) Then

                'toggle chain selection
                Dim chainselected As Boolean = gFile(HLIndex).Selected

                'increment the number of pocket objects
                If chainselected Then
                    ' Deselecting only lowers the count; chains are recorded in PocketChains only
                    ' on the selecting path below.
                    NObjs = NObjs - 1
                Else
                    NObjs = NObjs + 1
                End If

                'mark the whole chain
                ChainSelect(HLIndex, Not (chainselected))

                'if a profile is selected, get the result : can only be UNION if the object is selected, or DIFFERENCE if it is de-selected
                If NObjs > 0 And Not chainselected Then

                    'get an array of pts defining the island
                    Dim a As Integer
                    Dim b As Integer
                    ' The first selected chain resets PocketChains to indexes 0..1 and is stored
                    ' at 1 as the pocket boundary. Index 0 is left unused, and every later chain
                    ' is treated as an island.
                    If NObjs = 1 Then

                        ReDim PocketChains(NObjs)
                        PocketChains(NObjs).gFile = GetChain(gFile, HLIndex, a, b)
                        PocketChains(NObjs).ChainDir = GetChainDirection(PocketChains(NObjs).gFile)

                    Else

                        'get the island chain
                        Dim chainarray() As GeometryEntity
                        chainarray = GetChain(gFile, HLIndex, a, b)

                        'standardize the direction
                        If GetChainDirection(chainarray) = PocketChains(1).ChainDir Then
                            ReverseChainDirection(chainarray)
                        End If

                        'the island profile must be inside of the pocket profile
                        Dim r As Integer = ProfileTest(PocketChains(1).gFile, chainarray)
                        ' Only a ProfileTest result of 3 against the boundary chain is accepted.
                        ' Any other result undoes the pick by lowering NObjs, deselecting the
                        ' chain and showing the message.
                        If r = 3 Then

                            'the island profile must not be inside any other pocket chains
                            If UBound(PocketChains) > 1 Then
                                ' Each island already held must give ProfileTest result 1 against
                                ' the new chain, or the new island is rolled back the same way.
                                For I = 2 To UBound(PocketChains)
                                    Dim i2 As Integer = ProfileTest(PocketChains(I).gFile, chainarray)
                                    If i2 <> 1 Then
                                        NObjs = NObjs - 1
                                        ChainSelect(HLIndex, False)
                                        DrawViewport(VP, frmMain.Pic1, Nothing)
                                        PopupMessage = "Island chains must not be inside one another!"
                                        ShowForm(frmPopupMsg)
                                        CMDMessage()
                                        Exit Sub
                                    End If
                                Next
                            End If

                            'add this island to the chainarray structure
                            ReDim Preserve PocketChains(NObjs)
                            PocketChains(NObjs).gFile = CType(chainarray.Clone(), GeometryEntity())
                            PocketChains(NObjs).ChainDir = GetChainDirection(PocketChains(NObjs).gFile)

                        Else

                            'error out
                            NObjs = NObjs - 1
                            ChainSelect(HLIndex, False)
                            DrawViewport(VP, frmMain.Pic1, Nothing)
                            PopupMessage = "Island chains must be inside of the pocket profile!"
                            ShowForm(frmPopupMsg)
                            CMDMessage()
                            Exit Sub

                        End If
                    End If

                End If

                'ready for next
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)

            Else

                'entity is not a part of a closed chain
                PopupMessage = "Not a closed chain!"
                ShowForm(frmPopupMsg)
                CMDMessage()
                Exit Sub

            End If

        Else

            'terminate command
            If NObjs > 0 Then

                frmMain.SetCommand("Generating toolpath... ", "")

                ' PREFS.PocketingMethod picks between the two toolpath builders. Both read the
                ' chains collected in PocketChains.
                If PREFS.PocketingMethod Then
                    'method based on finding the equivalent profile of the pocketed polygon
                    CreatePocketToolpath_old()
                Else
                    'new method based on creating a new profile using boolean union of toolcircles
                    CreatePocketToolpath()
                End If

                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing) : Exit Sub
            End If
        End If

        CMDMessage()
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub
#End Region
#Region "Rectangle"
    ''' <summary>
    ''' The prompt follows the three stages of the rectangle: first corner, then width, then height,
    ''' driven by NPoints.
    ''' </summary>
    Public Sub CMD_Rectangle_SetCMDMessage()

        If NPoints = 0 Then
            MsgM = " First corner:  "
        ElseIf NPoints = 1 Then
            MsgM = " [W]idth: "
        Else
            MsgM = " [H]eight:  "
        End If
        MsgM &= "([M]ark center="
        If CurCFG.MarkCenter Then
            MsgM &= "yes"
        Else
            MsgM &= "no"
        End If
        MsgM &= "):  "

        frmMain.SetCommand(MsgM, "")

    End Sub
    Public Sub CMD_Rectangle_Options(ByVal cmdStr As String)

        myDebugString = cmdStr

        ' The typed width becomes a simulated click with NoSnap = True, so the point lands
        ' exactly. With the first corner at (5,5), "W20" clicks at (25,5), and "W-20" at (-15,5).
        ' A width of 0 is ignored.
        If NPoints = 1 Then
            ' [W]idth: 
            If Left(cmdStr, 1) = "W" Then
                If Len(cmdStr) > 1 Then
                    Dim tmpW As Double = Val(Mid(cmdStr, 2))
                    Dim X As Single = CSng(PPoints(1).X + tmpW)
                    Dim Y As Single = CSng(PPoints(1).Y)
                    If tmpW <> 0 Then
                        CMD_Rectangle_Click(X, Y, 0, True)
                        UpdatePreview()
                    End If
                End If
            End If
        End If
        ' The height is measured from the first corner's coordinates: with the corner at (5,5),
        ' "H10" clicks at (5,15). Negative heights are accepted and 0 is ignored.
        If NPoints = 2 Then
            ' [H]eight:  
            If Left(cmdStr, 1) = "H" Then
                If Len(cmdStr) > 1 Then
                    Dim tmpH As Double = Val(Mid(cmdStr, 2))
                    Dim X As Single = CSng(PPoints(1).X)
                    Dim Y As Single = CSng(PPoints(1).Y + tmpH)

                    If tmpH <> 0 Then
                        CMD_Rectangle_Click(X, Y, 0, True)
                        DrawViewport(VP, frmMain.Pic1, Nothing)
                    End If
                End If
            End If
        End If
        'toggle mark center option
        If cmdStr = "M" Then
            If CurCFG.MarkCenter Then
                CurCFG.MarkCenter = False
            Else
                CurCFG.MarkCenter = True
            End If
            CMDMessage()
        End If

    End Sub
#End Region
End Module
