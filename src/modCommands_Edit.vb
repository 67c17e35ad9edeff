' Interactive editing commands for a geometry drawing, each built from three routines: a
' SetCMDMessage routine that builds the prompt in MsgM and hands it to frmMain.SetCommand, an
' Options routine that reads letters typed on the command line, and a Click routine that handles
' viewport clicks. Each Click routine is a small state machine stepped by the shared counters
' NObjs and NPoints. Picked entity indexes go in PObj and picked locations in PPoints, both used
' from slot 1. Entities live in the shared array gFile, which is also read from index 1, and
' FindPickEntity finds the entity under the cursor, returning a value above zero on a hit. After a
' change a routine calls CMDMessage to refresh the prompt, DrawViewport to repaint, and
' TerminateCommand once the command is finished.
Option Compare Text
Option Strict Off
Option Explicit On


Imports System.Math
Module modCommands_Edit
    ''' <summary>
    ''' Every handler writes its arguments here, and nothing in this module reads the value back.
    ''' </summary>
    Dim myDebugString As String = ""

    ' Sets the command message displayed
    Public Sub CMD_Unify_Chain_Directions_SetCMDMessage()
        ' The prompt lists both direction letters and then appends the direction currently stored
        ' in CurCFG.UnifyDir, so it shows the setting the next run will apply.
        MsgM = " Select all chains to set direction, [C]lockWise or Counter-Clock[W]ise = "
        ' Only the two enum values are handled; any other stored value leaves the prompt without a
        ' current direction.
        Select Case CurCFG.UnifyDir
            Case modConfiguration.ChainDirEnum.CW
                MsgM = MsgM & "ClockWise"
            Case modConfiguration.ChainDirEnum.CCW
                MsgM = MsgM & "CounterClockWise"
        End Select
        MsgM = MsgM & ":  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Unify_Chain_Directions_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' Only the first character counts, and Option Compare Text makes the test
        ' case-insensitive, so "c" and "cw" both select clockwise. The setting is kept in CurCFG,
        ' so it outlasts this run of the command.
        If Left(cmdStr, 1) = "C" Then ' ClockWise
            CurCFG.UnifyDir = modConfiguration.ChainDirEnum.CW
            ' Rebuilds the prompt so the newly chosen direction shows at once.
            CMDMessage()
        End If
        ' Any input that starts with neither letter is ignored and leaves the setting unchanged.
        If Left(cmdStr, 1) = "W" Then
            CurCFG.UnifyDir = modConfiguration.ChainDirEnum.CCW
            CMDMessage()
        End If
    End Sub

    ' Unifies all selected chain directions
    Public Sub CMD_Unify_Chain_Directions_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        ' A click on an entity toggles the selection of its whole chain. A click on empty space
        ' applies the direction to every selected chain and ends the command, so the user selects
        ' chains first and finishes with a click off the geometry.
        HLPoint = New dPoint(X, Y, 0)
        HLIndex = FindPickEntity(HLPoint)
        If HLIndex > 0 Then
            ' Points are not chained, so a click on a point does nothing and the command waits for
            ' another click.
            If gFile(HLIndex).Type = entType.Point Then Exit Sub
            ' The new state is the opposite of the clicked entity's own flag, so clicking an
            ' already selected chain deselects it.
            ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        Else
            ' Uses the direction last set through the Options letters, read from CurCFG.UnifyDir.
            UnifyChainDirections(CurCFG.UnifyDir)
            DrawViewport(VP, frmMain.Pic1, Nothing)
            ' Finishing here ends the command only after the chains have been redrawn in their new
            ' direction.
            TerminateCommand(False)
        End If
    End Sub


    ' Sets the command message displayed
    Public Sub CMD_Reverse_Chain_SetCMDMessage()
        MsgM = " Click path to reverse"
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Reverse_Chain_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Reverses directions of a selected chain
    Public Sub CMD_Reverse_Chain_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        HLPoint = New dPoint(X, Y, 0)
        ' Acts only while no object is held. The command stays active after each reversal, so
        ' several chains can be reversed one click at a time.
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' ReverseChainDirection receives the whole gFile array together with the clicked
                ' index and works on the chain that contains that entity.
                ReverseChainDirection(gFile, HLIndex, True)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

#Region "Select Chain"

    ' Called to set command message on the "Select Chain" window
    Public Sub CMD_Select_Chain_SetCMDMessage()
        MsgM = " Click path to select"
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Select_Chain_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Selects an entire chain at once, given the Index of any part of the chain
    Public Sub CMD_Select_Chain_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        HLPoint = New dPoint(X, Y, 0)
        ' Unlike the unify command, a click on empty space is ignored here and nothing is
        ' terminated.
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' The whole chain of the clicked entity takes the opposite of that entity's
                ' current flag, so repeated clicks toggle it.
                ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

#End Region

#Region "Select Inside Profile"

    ' Called to set command message on the "Select Inside Profile" window
    Public Sub CMD_Select_Inside_Profile_SetCMDMessage()
        MsgM = " Click a closed path"
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Select_Inside_Profile_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Selects all entities lying inside the clicked closed chain
    Public Sub CMD_Select_Inside_Profile_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        ' Profile holds a copy of the clicked chain. ReDim Profile(0) leaves slot 0 empty, so the
        ' copy starts at slot 1, as other lists in this module do.
        Dim Profile() As modGeometryDefinitions.GeometryEntity
        Dim sIndex, eIndex, Index As Integer

        ' Interval in milliseconds at which the scan loop restarts its stopwatch.
        Dim progressMsgInterval As Integer = 100 'ms
        Dim progressTimer As New Stopwatch
        progressTimer.Start()

        HLPoint = New dPoint(X, Y, 0)
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub

                ' FindChain gives the first and last gFile indexes of the chain that holds the
                ' clicked entity. The copy below treats the chain as the contiguous range sIndex
                ' to eIndex.
                FindChain(HLIndex, sIndex, eIndex)
                ReDim Profile(0)
                For Index = sIndex To eIndex
                    ' Each pass grows the array by one slot and fills the new last slot. Example:
                    ' a chain at indexes 5 to 8 gives Profile(1) to Profile(4) equal to gFile(5)
                    ' to gFile(8).
                    ReDim Preserve Profile(UBound(Profile) + 1)
                    Profile(UBound(Profile)) = gFile(Index)
                Next
                progressTimer.Restart()
                For Index = 1 To UBound(gFile)
                    ' Entities of the chain itself are skipped, so the outline is never selected
                    ' by this test. With the chain at 5 to 8, indexes 1 to 4 and 9 up to
                    ' UBound(gFile) are tested.
                    If (Index < sIndex) Or (Index > eIndex) Then
                        ' Only the end point of each entity is tested, so an entity that ends
                        ' inside the profile is selected even if part of it lies outside. Nothing
                        ' is cleared first, so earlier selections are kept.
                        If IsPointInsideProfile((gFile(Index).EndPt), Profile) Then gFile(Index).Selected = True
                    End If
                    If progressTimer.ElapsedMilliseconds > progressMsgInterval Then
                        progressTimer.Restart()
                    End If
                Next Index
                ' The command ends after one profile. Points are refused earlier and clicks on
                ' empty space do nothing, so neither of them ends it.
                TerminateCommand(False)
            End If
        End If
    End Sub

#End Region

    ' Called to set command message on the "Select Intersecting" window
    Public Sub CMD_Select_Intersecting_SetCMDMessage()
        MsgM = " Select entities for intersecting entity selection"
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Select_Intersecting_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Selects all entities that intersect the selected entities
    Public Sub CMD_Select_Intersecting_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap
        Dim sIndex, eIndex, Index, jIndex As Integer
        Dim pt1, pt2 As modGeometryDefinitions.dPoint

        Dim progressMsgInterval As Integer = 100 'ms
        Dim progressTimer As New Stopwatch
        progressTimer.Start()

        ' Clicks on entities build up the seed selection, and a click on empty space runs the
        ' search against those seeds.
        HLPoint = New dPoint(X, Y, 0)
        HLIndex = FindPickEntity(HLPoint)
        If HLIndex > 0 Then
            If gFile(HLIndex).Type = entType.Point Then Exit Sub

            ' Bit 1 of Shift (the Shift key in the Visual Basic mouse convention) selects the
            ' whole chain of the clicked entity. A Shift-click only ever adds the chain, while a
            ' plain click toggles just the clicked entity.
            If (Shift And 1) Then
                FindChain(HLIndex, sIndex, eIndex)
                SelectRange(gFile, sIndex, eIndex, True)
            Else
                gFile(HLIndex).Selected = Not gFile(HLIndex).Selected
            End If
            DrawViewport(VP, frmMain.Pic1, Nothing)

        Else
            Dim prText As Single
            ' The progress form is shown, and DoEvents lets it paint before the long loop starts.
            frmProgress.Message = "Selecting... %"
            ShowForm(frmProgress)
            Application.DoEvents()

            Dim SelectList() As Integer
            ' The seeds are captured as indexes and then cleared. After the loop, only entities
            ' found to intersect a seed carry the Selected flag.
            SelectList = GetSelectionIndexes(gFile)
            UnSelectAll(gFile)
            progressTimer.Restart()

            ' Each entity is compared with every seed, so the work grows as the number of entities
            ' times the number of seeds.
            For Index = 1 To UBound(gFile)

                ' Entities on disabled layers are never selected, although the seeds are compared
                ' whatever their layer.
                If DXFLayers(gFile(Index).Layer).Enable Then
                    ' Seeds are skipped, so a seed is never marked because it crosses itself or
                    ' another seed.
                    If Not IsIndexInList(SelectList, Index) Then
                        ' The loop starts at 1, so slot 0 of the list from GetSelectionIndexes is
                        ' never compared. A hit on any seed marks the entity, and the remaining
                        ' seeds are still checked.
                        For jIndex = 1 To UBound(SelectList)
                            '///  CAN BE SPED UP IF PT1, PT2 WOULD NOT HAVE TO BE INITIALIZED
                            If NumEntityIntersections(gFile(Index), gFile(SelectList(jIndex)), pt1, pt2) > 0 Then gFile(Index).Selected = True
                        Next
                    End If
                End If

                If progressTimer.ElapsedMilliseconds > progressMsgInterval Then
                    ' Gives the percentage of entities scanned, truncated by Fix. Index 250 of
                    ' 1000 gives 25, and index 999 of 1000 gives 99; the value 100 is set after
                    ' the loop.
                    prText = Fix(Index / UBound(gFile) * 100)
                    frmProgress.Value = prText
                    ' DoEvents lets the progress form repaint and the window respond during a long
                    ' scan. Updates happen at most once per progressMsgInterval milliseconds.
                    Application.DoEvents()
                    progressTimer.Restart()
                End If

            Next

            frmProgress.Value = 100
            frmProgress.Close()

            ' The seed indexes are handed back to modGeometryManagement.SelectList with False once
            ' the scan is done. The module qualifier is needed because the local array SelectList
            ' has the same name and would otherwise be indexed instead of called.
            modGeometryManagement.SelectList(gFile, SelectList, False)
            TerminateCommand(False)
        End If

    End Sub

    ' Called to set command message on the "Select By Color" window
    Public Sub CMD_Select_By_Color_SetCMDMessage()
        MsgM = " Click an entity with the desired color to select"
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Responds to command options, given proper command sequence
    Public Sub CMD_Select_By_Color_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Selects all entities having the color of the clicked entity
    Public Sub CMD_Select_By_Color_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim Index As Integer
        Dim Color As Long

        HLPoint = New dPoint(X, Y, 0)
        ' Runs only while no object is held. Points are allowed as the color sample, and matching
        ' entities are added to the existing selection rather than replacing it.
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                Color = GetColorValue(gFile(HLIndex))
                For Index = 1 To UBound(gFile)
                    ' The single-line nested If checks the color only after the layer check
                    ' passes. A matching entity on a disabled layer stays unselected, and the
                    ' clicked entity itself is included if its layer is enabled.
                    If DXFLayers(gFile(Index).Layer).Enable Then If GetColorValue(gFile(Index)) = Color Then gFile(Index).Selected = True
                Next
                TerminateCommand(False)
            End If
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Measure_SetCMDMessage()
        ' The prompt follows NPoints: 0 asks for the start point, and any other count asks for the
        ' end point.
        If NPoints = 0 Then
            MsgM = " Point to measure from:  "
        Else
            MsgM = " Point to measure to:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Measure_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Measure a linear distance
    Public Sub CMD_Measure_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then ' Begin distance measurement
            ' Unless snapping is suppressed, an entity snap is tried first, and the grid is used
            ' only when no entity snap was found.
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            NPoints = 1
            ' ReDim discards any earlier points and leaves slots 0 and 1; the start point goes in
            ' slot 1.
            ReDim PPoints(NPoints)
            PPoints(NPoints) = cP
            CMDMessage()
        Else ' continue linear distance measurement
            If NPoints = 1 Then
                If Not NoSnap Then
                    If Not SnapToEntity(cP.X, cP.Y) Then
                        Call SnapToGrid(cP.X, cP.Y)
                        ' Ortho snapping relative to the start point happens only on the grid path
                        ' and only with bit 1 of Shift held, so an entity snap is never changed by
                        ' it.
                        If Shift And 1 Then
                            Call SnapToOrtho((PPoints(1).X), (PPoints(1).Y), cP.X, cP.Y)
                        End If
                    End If
                End If
                ' The two points are wrapped in a temporary entity so ShowEntityInfo can display
                ' them the way it displays a drawn entity. The temporary entity is never added to
                ' gFile.
                Dim tempEntity As New modGeometryDefinitions.GeometryEntity
                tempEntity.StartPt = PPoints(1)
                tempEntity.EndPt = cP
                ShowEntityInfo(tempEntity, False)
                TerminateCommand(True)
            End If
        End If
    End Sub


    ' Sets the command message displayed
    Public Sub CMD_MeasureAngle_SetCMDMessage()
        ' The prompt has three stages: first base point, second base point, and the point to
        ' measure to.
        If NPoints = 0 Then
            MsgM = " First point of base line:  "
        ElseIf NPoints = 1 Then
            MsgM = " Second point of base line, or measure from default:  "
        Else
            MsgM = " Point to measure to:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_MeasureAngle_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Calculates an angle
    Public Sub CMD_MeasureAngle_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then ' measure angle of first baseline
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            NPoints = 1
            ReDim PPoints(NPoints)
            PPoints(NPoints) = cP
            CMDMessage()
        ElseIf NPoints = 1 Then ' measure angle of second baseline
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                    If Shift And 1 Then
                        Call SnapToOrtho((PPoints(1).X), (PPoints(1).Y), cP.X, cP.Y)
                    End If
                End If
            End If
            NPoints = 2
            ReDim Preserve PPoints(NPoints)
            PPoints(NPoints) = cP
            CMDMessage()
        ElseIf NPoints = 2 Then ' take measurement
            Dim tempEntity As New modGeometryDefinitions.GeometryEntity
            tempEntity.StartPt = PPoints(1)
            tempEntity.EndPt = cP
            ShowEntityInfo(tempEntity, False)
            TerminateCommand(True)
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Chain_Start_SetCMDMessage()
        MsgM = " Click the desired start point of a closed path"
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Chain_Start_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' selects the desired start point of a closed chain
    Public Sub CMD_Chain_Start_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        cP = New dPoint(X, Y, 0)
        ' The click counts only when SnapToEntity succeeds and OSnapType reports an end-point
        ' snap. Any other snap, or a miss, leaves the command waiting.
        If SnapToEntity(cP.X, cP.Y) Then
            If OSnapType = Snaps.sEnd Then
                ' Only a True result repaints and ends the command, so a failed attempt keeps the
                ' command active for another try.
                If SelectChainStartPoint(cP) Then
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                    TerminateCommand(False)
                End If
            End If
        End If
    End Sub

    ' Splits all selected entities half way through
    Public Sub CMD_SplitAtMidpoint_Click()
        ' A new array, strList, is built in one pass over gFile and then replaces it. Entity order
        ' is kept, and each split pair sits where its original was. strList is used from slot 1,
        ' and addCnt is its last filled index.
        Dim Index As Integer
        Dim Current As GeometryEntity
        Dim Added As GeometryEntity
        Dim addCnt As Integer = 0
        Dim strList(0) As GeometryEntity
        Dim copyTimer As New Stopwatch

        frmMain.SetStatusBarMessage("Splitting entities ...")

        For Index = 1 To UBound(gFile)
            Current = gFile(Index)
            If Current.Selected Then
                Select Case Current.Type
                    Case entType.Feed, entType.CCWArc, entType.CWArc
                        ' Entities of length 0.01 or less are copied unchanged instead of being
                        ' split.
                        If Current.Length > 0.01 Then

                            ' Current keeps its original start, and its end moves to the midpoint
                            ' read from Added. Added then starts at that same point, so the two
                            ' halves meet exactly.
                            Added = Current
                            Current.EndPt = Added.MidPoint
                            Added.StartPt = Current.EndPt
                            ' Two slots are reserved per split: addCnt - 1 for the first half and
                            ' addCnt for the second. Example: with three entities and only the
                            ' second one split, addCnt goes 1, 3, 4, and strList ends with four
                            ' entities.
                            addCnt += 2
                            ReDim Preserve strList(addCnt)
                            strList(addCnt - 1) = Current
                            strList(addCnt) = Added

                        Else ' skips entities that are too short
                            addCnt += 1
                            ReDim Preserve strList(addCnt)
                            strList(addCnt) = Current
                        End If
                    Case Else
                        ' Points and other entities that cannot be split are copied across as
                        ' they are.
                        addCnt += 1
                        ReDim Preserve strList(addCnt)
                        strList(addCnt) = Current
                End Select
            Else
                ' Unselected entities are usually most of the copy, so the array grows here in
                ' steps of 201 slots rather than one at a time. The final ReDim trims the spare
                ' slots.
                addCnt += 1
                If addCnt > UBound(strList) Then ReDim Preserve strList(addCnt + 200)
                strList(addCnt) = Current
            End If

            ' Gives the window a chance to process events during a long copy.
            If copyTimer.ElapsedMilliseconds > 0.5 Then
                Application.DoEvents()
                copyTimer.Restart()
            End If

        Next

        ' Trimming to exactly addCnt before the swap makes UBound(gFile) equal to the entity
        ' count.
        ReDim Preserve strList(addCnt)
        gFile = strList

        ' The undo entry and the edit flag are set only when DrawingChanged or LayersChanged
        ' reports a change.
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_BREAK)
            frmMain.SetEditFlag(True)
        End If

        DrawViewport(VP, frmMain.Pic1, Nothing)

        frmMain.SetStatusBarMessage("")

    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Split_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click an entity to split"
        Else
            If NPoints = 0 Then
                MsgM = " Click the location to split at"
            Else
                MsgM = " Click the next location to split at, right-click when finished"
            End If
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Split_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Splits an entity at the clicked locations
    Public Sub CMD_Split_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim Added As GeometryEntity
        Dim Loc As Double

        cP = New dPoint(X, Y, 0)
        HLPoint = New dPoint(X, Y, 0)
        ' First stage: a non-point entity is picked and highlighted, and later clicks split it.
        If NObjs = 0 Then ' select entity to split
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' The pick is stored in slot 1, where the next stage reads it as PObj(1). NPoints
                ' is reset so the prompt asks for the first split location.
                Call SetPickObject(1, HLIndex)
                NPoints = 0
                gFile(HLIndex).Selected = True
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then ' get split location, do actual split
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                    ' For arcs, ortho snapping with Shift is taken about the arc centre rather
                    ' than a picked point, and only on the grid path.
                    If gFile(PObj(1)).Type = entType.CWArc Or gFile(PObj(1)).Type = entType.CCWArc Then
                        If Shift And 1 Then
                            Call SnapToOrtho(gFile(PObj(1)).Center.X, gFile(PObj(1)).Center.Y, cP.X, cP.Y)
                        End If
                    End If
                End If
            End If
            ' The entity to split is found again from HLPoint, the raw click, while the split
            ' itself uses cP, the snapped location. After earlier splits, the piece nearest the
            ' click can differ from PObj(1).
            HLIndex = FindNearestEntity(gFile, HLPoint, Loc, True)
            If SplitEntity(gFile(HLIndex), Added, cP) Then
                ' The second piece is inserted next to the piece it came from, so the pieces stay
                ' in order, and the command stays active for more splits.
                Call InsertEntity(gFile, Added, HLIndex)
                ' NPoints = 1 only switches the prompt to ask for the next location.
                NPoints = 1
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_SplitGeometry_SetCMDMessage()
        MsgM = " Select entities to split"
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_SplitGeometry_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Splits all selected entites at intersections
    Public Sub CMD_SplitGeometry_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim NewLength As Integer, OldLength As Integer

        HLPoint = New dPoint(X, Y, 0)
        HLIndex = FindPickEntity(HLPoint)
        If HLIndex > 0 Then ' Change selection status of chain entities
            ' A click on a closed chain toggles the whole chain unless bit 2 of Shift (Ctrl in the
            ' Visual Basic mouse convention) is held. Open chains and Ctrl-clicks toggle just the
            ' clicked entity.
            If IsChainClosed(HLIndex) And (Shift And 2) = 0 Then
                Call ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                DrawViewport(VP, frmMain.Pic1, Nothing)
            Else
                gFile(HLIndex).Selected = Not gFile(HLIndex).Selected
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        Else ' split the entities
            ' The entity count before the split, used for the report at the end.
            OldLength = UBound(gFile)

            If GetSelectionCount(gFile) > 0 Then ' if at least one object is selected, proceed with split

                Dim tmpEnt(0) As GeometryEntity ' List for temporary storing of the split entitites. 
                ' The selected entities are moved out of gFile into tmpEnt, split among
                ' themselves, and copied back. Only the selection is split, and only against its
                ' own members.
                Call CopySelected(gFile, tmpEnt)
                Call DeleteSelected(gFile)
                ' The flag is cleared before the run so a cancel left over from an earlier
                ' operation does not stop this split.
                CancelOperation = False
                Call SplitGeometry(tmpEnt)
                Call CopyGeometry(tmpEnt, gFile)
                NewLength = UBound(gFile)
                TerminateCommand(False)
                DrawViewport(VP, frmMain.Pic1, Nothing)
                ' The message reports the growth of UBound(gFile). Example: 100 entities before
                ' and 112 after gives "12 new entities".
                frmMain.SetStatusBarMessage("Split completed, " & NewLength - OldLength & " new entities were created")
                Exit Sub
            End If
        End If
        ' Reached after a toggle, or after an empty click with nothing selected; in both cases the
        ' command stays active.
        CMDMessage()
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Join_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click first entity to join"
        ElseIf NObjs = 1 Then
            MsgM = " Click second entity to join"
        ElseIf NObjs = 2 Then
            MsgM = " Click near the desired intersection point"
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Join_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Joins two selected entites
    Public Sub CMD_Join_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        HLPoint = New dPoint(X, Y, 0)
        ' First stage: the entity and the click point are both stored, because JoinEntities later
        ' receives each entity together with where it was clicked.
        If NObjs = 0 Then ' selects first entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                Call SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                NPoints = 1
                ReDim PPoints(NPoints)
                PPoints(NPoints) = HLPoint
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then ' if second entity exists, join, else, get second entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' When both picks have a type below 2, the join happens on this second click, and
                ' the click serves as both the second pick point and the intersection hint. The
                ' Extend command treats the types below 2 as straight. Any other pair waits for a
                ' third click near the wanted intersection.
                If gFile(PObj(1)).Type < 2 And gFile(HLIndex).Type < 2 Then
                    JoinEntities(gFile(PObj(1)), PPoints(1), gFile(HLIndex), HLPoint, HLPoint)
                    Call UnSelectAll(gFile)
                    ' Resetting NObjs, PObj, NPoints and PPoints returns to the first stage, so
                    ' the command stays active for another pair.
                    NObjs = 0
                    ReDim PObj(NObjs)
                    NPoints = 0
                    ReDim PPoints(NPoints)
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                Else
                    Call SetPickObject(2, HLIndex)
                    gFile(HLIndex).Selected = True
                    NPoints = 2
                    ReDim Preserve PPoints(NPoints)
                    PPoints(NPoints) = HLPoint
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        ElseIf NObjs = 2 Then ' join second entity
            ' Third click: HLPoint is used unsnapped as the hint for which intersection to join
            ' at.
            JoinEntities(gFile(PObj(1)), PPoints(1), gFile(PObj(2)), PPoints(2), HLPoint)
            Call UnSelectAll(gFile)
            NObjs = 0
            ReDim PObj(NObjs)
            NPoints = 0
            ReDim PPoints(NPoints)
            CMDMessage()
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_JoinProfiles_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Select first"
        ElseIf NObjs = 1 Then
            MsgM = " Select second"
        End If
        MsgM = MsgM & " closed chain for boolean operation"
        Select Case CurCFG.ProfileBoolean
            Case 0
                MsgM = MsgM & "split"
            Case 1
                MsgM = MsgM & "union"
            Case 2
                MsgM = MsgM & "intersection"
            Case 3
                MsgM = MsgM & "difference"
        End Select
        MsgM = MsgM & ":  "
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_JoinProfiles_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' Only the first letter counts, without regard to case. The chosen mode is kept in CurCFG
        ' for later runs.
        If Left(cmdStr, 1) = "S" Then ' split
            CurCFG.ProfileBoolean = 0
            CMDMessage()
        End If
        If Left(cmdStr, 1) = "U" Then ' union
            CurCFG.ProfileBoolean = 1
            CMDMessage()
        End If
        If Left(cmdStr, 1) = "I" Then ' intersection
            CurCFG.ProfileBoolean = 2
            CMDMessage()
        End If
        If Left(cmdStr, 1) = "D" Then ' difference
            CurCFG.ProfileBoolean = 3
            CMDMessage()
        End If
    End Sub

    ' Joins two selected profiles
    Public Sub CMD_JoinProfiles_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        HLPoint = New dPoint(X, Y, 0)
        HLIndex = FindPickEntity(HLPoint)

        If HLIndex > 0 Then
            If gFile(HLIndex).Type = entType.Point Then
                PopupMessage = "Cannot select a point!"
                ShowForm(frmPopupMsg)
            End If
            ' Only closed chains count. Picking a chain that is already selected lowers NObjs, and
            ' picking an unselected one raises it.
            If IsChainClosed(HLIndex) Then
                If gFile(HLIndex).Selected Then
                    NObjs = NObjs - 1
                Else
                    NObjs = NObjs + 1
                End If
                ' All selection is cleared first and then only the clicked chain is selected, so
                ' CopySelected below captures exactly that chain.
                Call UnSelectAll(gFile)
                Call ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                Dim Index As Integer
                If NObjs = 1 Then
                    ReDim PObj(1)
                    PObj(1) = HLIndex
                    ' prFile1 holds a copy of the first chain; gFile itself is not changed until
                    ' both chains have been picked.
                    CopySelected(gFile, prFile1)
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                ElseIf NObjs = 2 Then
                    ReDim Preserve PObj(2)
                    PObj(2) = HLIndex
                    CopySelected(gFile, prFile2)
                    ' Mode 0 goes to SplitProfiles, and modes 1 to 3 go to JoinProfiles with the
                    ' mode value. Both work on the copies in prFile1 and prFile2, and the code
                    ' appends whatever those arrays hold afterwards.
                    Select Case CurCFG.ProfileBoolean
                        Case 0
                            Call SplitProfiles(prFile1, prFile2)
                        Case 1
                            Call JoinProfiles(prFile1, prFile2, CurCFG.ProfileBoolean)
                        Case 2
                            Call JoinProfiles(prFile1, prFile2, CurCFG.ProfileBoolean)
                        Case 3
                            Call JoinProfiles(prFile1, prFile2, CurCFG.ProfileBoolean)
                    End Select
                    ' The originals are removed by reselecting both chains from their stored
                    ' indexes and deleting the selection. This has to come before the append,
                    ' because gFile indexes have not moved up to this point.
                    UnSelectAll(gFile)
                    ChainSelect(PObj(1), True)
                    ChainSelect(HLIndex, True)
                    DeleteSelected(gFile)
                    Dim NewLength1, NewLength2 As Integer
                    ' NewLength1 is the first slot after the deletion, and the appended results
                    ' fill NewLength1 to NewLength2. Example: 40 entities left plus 6 and 4
                    ' results gives slots 41 to 50.
                    NewLength1 = UBound(gFile) + 1

                    For Index = 1 To UBound(prFile1)
                        Call AddEntity(prFile1(Index))
                    Next
                    For Index = 1 To UBound(prFile2)
                        Call AddEntity(prFile2(Index))
                    Next
                    NewLength2 = UBound(gFile)
                    ' Only the union, intersection and difference modes rechain the new entities;
                    ' the split mode leaves them as appended.
                    If CurCFG.ProfileBoolean <> 0 Then
                        ChainGeometry(NewLength1, NewLength2)
                        frmProgress.Value = 100
                        frmProgress.Close()
                    End If
                    TerminateCommand(False)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            Else
                PopupMessage = "Not a closed chain!"
                ShowForm(frmPopupMsg)
            End If
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_CreateDogbone_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = "Click the first side of a corner to dogbone"
        ElseIf NObjs = 1 Then
            MsgM = "Click the second side of a corner to dogbone"
        Else
            MsgM = "Click or enter the desired dogbone diameter or radius "
            ' The stored radius appears in both forms. Example: a radius of 1.5 shows D= 3 and
            ' R=1.5, formatted by RegionalFormat.
            MsgM = MsgM & "([D]= " & RegionalFormat(CurCFG.DogBoneRadius * 2, vF) & ", [R]=" & RegionalFormat(CurCFG.DogBoneRadius, vF)
            MsgM = MsgM & "):  "
        End If
        frmMain.SetCommand(MsgM, "")
        ' The preview is refreshed each time the prompt is rebuilt.
        UpdatePreview()
    End Sub

    Public Sub CMD_CreateDogbone_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' D takes a diameter and stores half of it, so "D6" sets the radius to 3, while R stores
        ' its value directly. A bare letter leaves the radius unchanged. Val returns 0 for text
        ' with no leading number, and a stored 0 makes the third click set the size.
        If Left(cmdStr, 1) = "D" Then ' set dogbone diameter
            If Len(cmdStr) > 1 Then CurCFG.DogBoneRadius = Val(Mid(cmdStr, 2)) / 2
        End If
        If Left(cmdStr, 1) = "R" Then ' set dogbone radius
            If Len(cmdStr) > 1 Then CurCFG.DogBoneRadius = Val(Mid(cmdStr, 2))
        End If
        CMDMessage()
    End Sub

    ' dogbones two straight entities
    Public Sub CMD_CreateDogbone_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        Dim Result As Integer
        Dim Added As modGeometryDefinitions.GeometryEntity
        Dim Added1 As modGeometryDefinitions.GeometryEntity
        Dim Pnt1, Pnt2, Pnt3, Pnt4 As dPoint
        cP = New dPoint(X, Y, 0)
        If NObjs = 0 Then ' selects first entity
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                ' Only entType.Feed entities are accepted as the first side.
                If gFile(HLIndex).Type = entType.Feed Then
                    Call SetPickObject(1, HLIndex)
                    gFile(HLIndex).Selected = True
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        ElseIf NObjs = 1 Then ' selects second entity, if it is a straight
            HLIndex = FindPickEntity(cP)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Feed Then
                    ' The second side must also be a Feed that LineIntersect reports as meeting
                    ' the first. Pnt1 receives the result but is overwritten later.
                    If LineIntersect(gFile(PObj(1)), gFile(HLIndex), Pnt1) Then
                        Call SetPickObject(2, HLIndex)
                        gFile(HLIndex).Selected = True
                        CMDMessage()
                        UpdatePreview()
                    End If
                End If
            End If
        Else ' if valid entities, create the dogbone
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            ' The code compares line ends with Added.StartPt, so the bisector from GetBisectorLine
            ' is expected to start at the shared corner.
            If GetBisectorLine(gFile(PObj(1)), gFile(PObj(2)), Added) Then
                Dim Radius As Double, R1 As Double

                ' With a stored radius of 0, the distance from the corner to the snapped click
                ' sets the size. Otherwise the click only triggers creation.
                If CurCFG.DogBoneRadius = 0 Then
                    Radius = Added.StartPt.DistanceTo(cP)
                Else
                    Radius = CurCFG.DogBoneRadius
                End If
                ' Added.EndPt is moved Radius along the bisector from its start.
                Added.EndPt = modGeometry.GetPointOnLine(Added, Radius)
                ' tempFillet is a CW arc that starts and ends at the corner and is built with
                ' Added.EndPt as its third argument. It is used to cut back both lines, and its
                ' copy Added1 becomes the dogbone arc.
                Dim tempFillet As New modGeometryDefinitions.GeometryEntity(entType.CWArc, Added.StartPt, Added.StartPt, Added.EndPt, 0, 0, -1)
                Added1 = tempFillet
                ' Only a result of 1 is handled. The end of the line that sits at the corner moves
                ' to whichever intersection point is not the corner, Pnt1 if it differs and Pnt2
                ' otherwise.
                Result = GetLAIntersect(gFile(PObj(1)), tempFillet, Pnt1, Pnt2)
                If Result = 1 Then
                    ' Which end of the first line lies at the corner decides whether its StartPt
                    ' or EndPt moves. The arc takes the matching end, so it starts where a line
                    ' start was cut back and ends where a line end was.
                    If gFile(PObj(1)).StartPt = Added.StartPt Then
                        If Pnt1 <> Added.StartPt Then
                            gFile(PObj(1)).StartPt = Pnt1
                        Else
                            If Pnt2 <> Added.StartPt Then
                                gFile(PObj(1)).StartPt = Pnt2
                            End If
                        End If
                        Added1.StartPt = gFile(PObj(1)).StartPt
                    Else
                        If Pnt1 <> Added.StartPt Then
                            gFile(PObj(1)).EndPt = Pnt1
                        Else
                            If Pnt2 <> Added.StartPt Then
                                gFile(PObj(1)).EndPt = Pnt2
                            End If
                        End If
                        Added1.EndPt = gFile(PObj(1)).EndPt
                    End If
                End If
                Result = GetLAIntersect(gFile(PObj(2)), tempFillet, Pnt1, Pnt2)
                If Result = 1 Then
                    If gFile(PObj(2)).StartPt = Added.StartPt Then
                        If Pnt1 <> Added.StartPt Then
                            gFile(PObj(2)).StartPt = Pnt1
                        Else
                            If Pnt2 <> Added.StartPt Then
                                gFile(PObj(2)).StartPt = Pnt2
                            End If
                        End If
                        ' When the first entity already took the arc's start, this one gives its end.
                        If Added1.StartPt = Added.StartPt Then Added1.StartPt = gFile(PObj(2)).StartPt Else Added1.EndPt = gFile(PObj(2)).StartPt
                    Else
                        If Pnt1 <> Added.StartPt Then
                            gFile(PObj(2)).EndPt = Pnt1
                        Else
                            If Pnt2 <> Added.StartPt Then
                                gFile(PObj(2)).EndPt = Pnt2
                            End If
                        End If
                        ' This mirrors the start case: if the arc's end is still at the corner,
                        ' the second line supplies it; otherwise the second line supplies the
                        ' arc's start.
                        If Added1.EndPt = Added.StartPt Then Added1.EndPt = gFile(PObj(2)).EndPt Else Added1.StartPt = gFile(PObj(2)).EndPt
                    End If
                End If

                ' The arc stays CW unless WithinSweep reports the bisector angle inside its sweep,
                ' in which case it turns CCW.
                If Added1.WithinSweep(Added.LineAngle) Then Added1.Type = entType.CCWArc

                ' The arc is added and NObjs is reset, so the command stays active for the next
                ' corner.
                AddEntity(Added1)
                NObjs = 0
                UnSelectAll(gFile)
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If

    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Extend_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click an entity to extend"
        Else
            MsgM = " New entity end point, or enter new [L]ength: "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Extend_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        Dim NewLen As Double
        Dim PosPt As dPoint
        Dim tmpf As modGeometryDefinitions.GeometryEntity
        ' The L option works only once an entity is picked. It turns the typed length into a point
        ' and replays a click with NoSnap True, so the result matches a click at that exact point.
        If NObjs = 1 Then
            tmpf = gFile(PObj(1))
            If Left(cmdStr, 1) = "L" Then ' set new length
                If Len(cmdStr) > 1 Then
                    NewLen = Val(Mid(cmdStr, 2))
                    Select Case tmpf.Type
                        Case entType.Feed
                            ' When extending the end, the point is found NewLen along the line as
                            ' measured by GetPointOnLine. When extending the start, the line is
                            ' reversed first so the measurement runs from the other end.
                            If ExtendingEnd Then
                                PosPt = modGeometry.GetPointOnLine(tmpf, NewLen)
                                ' After this call NObjs is back to 0 and the selection is cleared.
                                ' The info shown below comes from tmpf, the copy taken before the
                                ' change.
                                Call CMD_Extend_Click(PosPt.X, PosPt.Y, 0, True)
                                Call ShowPointInfo((tmpf.StartPt), (PosPt.X), (PosPt.Y))
                            Else
                                tmpf = ReverseObjDir(tmpf)
                                PosPt = modGeometry.GetPointOnLine(tmpf, NewLen)
                                Call CMD_Extend_Click((PosPt.X), (PosPt.Y), 0, True)
                                Call ShowPointInfo((tmpf.EndPt), (PosPt.X), (PosPt.Y))
                            End If
                        Case entType.CCWArc, entType.CWArc
                            If ExtendingEnd Then
                                PosPt = GetPointOnArc(tmpf, NewLen)
                                Call CMD_Extend_Click((PosPt.X), (PosPt.Y), 0, True)
                                ' For arcs, the copy's end is set to the new point so
                                ' ShowEntityInfo shows the extended arc; gFile was already changed
                                ' by the replayed click.
                                tmpf.EndPt = PosPt
                                ShowEntityInfo(tmpf, False)
                            Else
                                PosPt = GetPointOnArc(ReverseObjDir(tmpf), NewLen)
                                Call CMD_Extend_Click((PosPt.X), (PosPt.Y), 0, True)
                                tmpf.StartPt = PosPt
                                ShowEntityInfo(tmpf, False)
                            End If
                    End Select

                End If
            End If
        End If
    End Sub

    ' extends the start or end of a selected entity
    Public Sub CMD_Extend_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)

        myDebugString = X & Y & Shift & NoSnap
        cP = New dPoint(X, Y, 0)
        HLPoint = New dPoint(X, Y, 0)
        If NObjs = 0 Then ' pick first object
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                Call SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                ExtendingEnd = False
                ' For a line, the end nearer the click is extended. Example: with a line from
                ' (0,0) to (10,0) and a click at (7,1), the end is 3.16 away and the start 7.07
                ' away, so ExtendingEnd becomes True.
                If gFile(HLIndex).Type < 2 Then
                    If gFile(HLIndex).EndPt.DistanceTo(HLPoint) < gFile(HLIndex).StartPt.DistanceTo(HLPoint) Then ExtendingEnd = True
                Else
                    ' For an arc, the click's sweep angle is compared with half the arc's sweep.
                    ' On an arc sweeping 1.5, a click measuring 1.0 exceeds 0.75 and extends the
                    ' end, while 0.5 would extend the start.
                    If GetSweepAngle(gFile(HLIndex), HLPoint) > gFile(HLIndex).SweepAngle / 2 Then ExtendingEnd = True
                End If
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then ' set continue extend first entity until a second point is selected
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            Dim PerpPoint As dPoint ' create perp pnt to add to selected entity
            ' For a line, the chosen end moves to the point PointPerp returns for the snapped
            ' click, and the other end stays put.
            If gFile(PObj(1)).Type < 2 Then ' if entity is straight line,
                PerpPoint = modGeometry.PointPerp(gFile(PObj(1)), cP)
                If ExtendingEnd Then ' create point to extend entity's end
                    gFile(PObj(1)).EndPt = PerpPoint
                Else ' create point to extend entity's start
                    gFile(PObj(1)).StartPt = PerpPoint
                End If
            Else
                If Shift And 1 Then
                    Call SnapToOrtho(gFile(PObj(1)).Center.X, gFile(PObj(1)).Center.Y, cP.X, cP.Y)
                End If
                ' For an arc, the click's angle about the centre picks the new end on the arc's
                ' own circle. Centre and radius are unchanged, so the arc can grow or shrink along
                ' its circle.
                PerpPoint = modGeometry.GetPointOnCircle(gFile(PObj(1)), modGeometry.GetAngle(gFile(PObj(1)).Center, cP))
                If ExtendingEnd Then ' extend end
                    gFile(PObj(1)).EndPt = PerpPoint
                Else ' extend start
                    gFile(PObj(1)).StartPt = PerpPoint
                End If
            End If
            ' Returns to the pick stage, so the command stays active for another entity.
            NObjs = 0
            UnSelectAll(gFile)
            CMDMessage()
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Trim_SetCMDMessage()
        If NObjs = 0 Then
            MsgM = " Click an entity to cut at"
        Else
            MsgM = " Click the entity to trim on the side to remove"
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Trim_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
    End Sub

    ' Trims an entity to another
    '
    ' Entities are trimmed on the side of the pick point
    Public Sub CMD_Trim_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim Added As GeometryEntity
        HLPoint = New dPoint(X, Y, 0)
        ' First stage: the clicked entity becomes the cutting entity, and the click is kept in
        ' PPoints(1).
        If NObjs = 0 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                Call SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                NPoints = 1
                ReDim PPoints(NPoints)
                PPoints(NPoints) = HLPoint
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' The first pick stays as the cutting entity because NObjs is not reset, so
                ' further clicks keep trimming against it. The pick point decides which side is
                ' removed, and any piece TrimEntity returns is inserted after the trimmed entity,
                ' so a cutting entity further on moves up one index.
                If TrimEntity(gFile(PObj(1)), gFile(HLIndex), Added, HLPoint) Then InsertEntity(gFile, Added, HLIndex) : If PObj(1) > HLIndex Then PObj(1) += 1
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Move_Point_SetCMDMessage()
        If NPoints = 0 Then
            MsgM = " End point to move: "
        Else
            MsgM = " New point location: "
        End If
        MsgM = MsgM & "([M]ove arc center="
        If CurCFG.MoveCenter Then
            MsgM = MsgM & "yes"
        Else
            MsgM = MsgM & "no"
        End If
        MsgM = MsgM & "):  "

        frmMain.SetCommand(MsgM, "")
    End Sub

    Public Sub CMD_Move_Point_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        ' The whole input must be M, without regard to case, and each entry flips the stored
        ' setting.
        If cmdStr = "M" Then
            If CurCFG.MoveCenter Then
                CurCFG.MoveCenter = False
            Else
                CurCFG.MoveCenter = True
            End If
            CMDMessage()
        End If
    End Sub

    ' Moves a the start or end point of an entity
    Public Sub CMD_Move_Point_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        cP = New dPoint(X, Y, 0)
        If NPoints = 0 Then ' picking end point to move
            ' The first click is accepted only when it snaps to an entity end point, so the point
            ' to move is always an exact end location.
            If SnapToEntity(cP.X, cP.Y) Then
                If OSnapType = Snaps.sEnd Then
                    NPoints = 1
                    ReDim PPoints(NPoints)
                    PPoints(NPoints) = cP
                    CMDMessage()
                End If
            End If
        ElseIf NPoints = 1 Then ' picking new endpoint location
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                    If Shift And 1 Then
                        Call SnapToOrtho((PPoints(1).X), (PPoints(1).Y), cP.X, cP.Y)
                    End If
                End If
            End If

            ' When the new location equals the old one, nothing moves. Otherwise MovePoint
            ' receives the whole gFile together with the old and new locations.
            If PPoints(1) <> cP Then

                Call MovePoint(gFile, PPoints(1), cP)

            End If
            DrawViewport(VP, frmMain.Pic1, Nothing)
            ' The command ends after one move, whether or not anything moved.
            TerminateCommand(False)
        End If
    End Sub

    ' Sets the command message displayed
    Public Sub CMD_Fillet_SetCMDMessage()

        Dim StrA As String = ""

        If NObjs = 0 Then
            MsgM = " Click first entity to fillet"
        ElseIf NObjs = 1 Then
            MsgM = " Click second entity to fillet"
        ElseIf NObjs = 2 Then
            MsgM = " Click at desired fillet radius, or enter [R]adius: "
            ' The command line is prefilled with R and the last radius, with at least one decimal
            ' place: 2.5 gives "R2.5" and 3 gives "R3.0".
            StrA = "R" & Format(CMDFillet_R, "#####0.0######")
        End If

        frmMain.SetCommand(MsgM, StrA)

    End Sub

    Public Sub CMD_Fillet_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        Dim NewRadius As Double
        Dim NFig As Integer
        Dim mousePt As dPoint
        Dim iFig As GeometryEntity

        ' tmpFig starts with a single slot and is filled by GetCircleTanTanRadius with the
        ' candidate circles.
        Dim tmpFig() As GeometryEntity = New GeometryEntity(0) {}
        If NObjs = 2 Then
            If Left(cmdStr, 1) = "R" Then ' set fillet radius
                If Len(cmdStr) > 1 Then
                    ' CMDFillet_R is stored before the fillet is attempted, so the typed radius is
                    ' remembered even when no circle fits.
                    NewRadius = Val(Mid(cmdStr, 2))
                    CMDFillet_R = NewRadius
                    NFig = GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), NewRadius, tmpFig)
                    If NFig > 0 Then
                        ' Typed input has no click, so the current mouse position chooses among
                        ' the candidate circles.
                        mousePt = New dPoint(MouseCurrentX, MouseCurrentY, 0)
                        iFig = GetNearestCircle(mousePt, tmpFig)
                        ' Both entities go to FilletEntities together with their pick points, and
                        ' the arc is inserted only on success. Fig1 and Fig2 are read afterwards,
                        ' so they hold the ends as FilletEntities left them.
                        If FilletEntities(gFile(PObj(1)), PPoints(1), gFile(PObj(2)), PPoints(2), iFig) Then
                            iFig.Color = GetDefaultColor()
                            iFig.Layer = ActiveLayer
                            Dim Fig1 As GeometryEntity = gFile(PObj(1))
                            Dim Fig2 As GeometryEntity = gFile(PObj(2))
                            ' The arc is inserted next to one of the two entities, with its
                            ' direction matched to that entity's end. The last entity in gFile
                            ' takes priority; otherwise the lower index is used. Example: PObj 3
                            ' and 7 of 20 gives an insert at 3, reversed unless the arc starts at
                            ' Fig1.EndPt.
                            If PObj(1) = UBound(gFile) Then
                                If iFig.StartPt = Fig1.EndPt Then
                                    Call InsertEntity(gFile, iFig, PObj(1))
                                Else
                                    Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                                End If
                            ElseIf PObj(2) = UBound(gFile) Then
                                If iFig.StartPt = Fig2.EndPt Then
                                    Call InsertEntity(gFile, iFig, PObj(2))
                                Else
                                    Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                                End If
                            Else
                                If PObj(1) < PObj(2) Then
                                    If iFig.StartPt <> Fig1.EndPt Then
                                        Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                                    Else
                                        Call InsertEntity(gFile, iFig, PObj(1))
                                    End If
                                Else
                                    If iFig.StartPt <> Fig2.EndPt Then
                                        Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                                    Else
                                        Call InsertEntity(gFile, iFig, PObj(2))
                                    End If
                                End If
                            End If
                            ' The fillet returns to the first stage, so the command stays active
                            ' for another pair.
                            NObjs = 0
                            UnSelectAll(gFile)
                            CMDMessage()
                            DrawViewport(VP, frmMain.Pic1, Nothing)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ' Fillets two straight entities
    Public Sub CMD_Fillet_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim NFig As Double, IR As Double
        Dim iFig As GeometryEntity

        Dim tmpFig() As GeometryEntity = New GeometryEntity(0) {}
        cP = New dPoint(X, Y, 0)
        HLPoint = New dPoint(X, Y, 0)
        If NObjs = 0 Then ' select first entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                Call SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                NPoints = 1
                ReDim PPoints(NPoints)
                PPoints(NPoints) = HLPoint
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then ' select second entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                ' Picking the same entity twice is refused, and the command keeps waiting for a
                ' different second entity.
                If HLIndex <> PObj(1) Then
                    Call SetPickObject(2, HLIndex)
                    gFile(HLIndex).Selected = True
                    NPoints = 2
                    ReDim Preserve PPoints(NPoints)
                    PPoints(NPoints) = HLPoint
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        ElseIf NObjs = 2 Then ' Perform the Fillet
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            ' The value FindNearestEntity writes into IR is used as the fillet radius for the
            ' snapped third click.
            FindNearestEntity(gFile, cP, IR, True)
            NFig = GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), IR, tmpFig)

            If NFig > 0 Then
                iFig = GetNearestCircle(cP, tmpFig)
                If FilletEntities(gFile(PObj(1)), PPoints(1), gFile(PObj(2)), PPoints(2), iFig) Then
                    iFig.Color = GetDefaultColor()
                    iFig.Layer = ActiveLayer
                    ' The new arc joins the group of the first picked entity.
                    iFig.Group = gFile(PObj(1)).Group
                    Dim Fig1 As modGeometryDefinitions.GeometryEntity = gFile(PObj(1))
                    Dim Fig2 As modGeometryDefinitions.GeometryEntity = gFile(PObj(2))
                    If PObj(1) = UBound(gFile) Then
                        If iFig.StartPt = Fig1.EndPt Then
                            Call InsertEntity(gFile, iFig, PObj(1))
                        Else
                            Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                        End If
                    ElseIf PObj(2) = UBound(gFile) Then
                        If iFig.StartPt = Fig2.EndPt Then
                            Call InsertEntity(gFile, iFig, PObj(2))
                        Else
                            Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                        End If
                    Else
                        If PObj(1) < PObj(2) Then
                            If iFig.StartPt <> Fig1.EndPt Then
                                Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                            Else
                                Call InsertEntity(gFile, iFig, PObj(1))
                            End If
                        Else
                            If iFig.StartPt <> Fig2.EndPt Then
                                Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                            Else
                                Call InsertEntity(gFile, iFig, PObj(2))
                            End If
                        End If
                    End If
                    NObjs = 0
                    UnSelectAll(gFile)
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        End If
    End Sub


    ' Sets the command message displayed
    Public Sub CMD_Chamfer_SetCMDMessage()

        Dim StrA As String = ""

        If NObjs = 0 Then
            MsgM = " Click first entity to chamfer"
        ElseIf NObjs = 1 Then
            MsgM = " Click second entity to chamfer"
        ElseIf NObjs = 2 Then
            MsgM = " Click at desired chamfer length, or enter [L]ength: "
            ' The command line is prefilled with L and the last value, formatted the same way as
            ' the fillet radius.
            StrA = "L" & Format(CMDChamfer_L, "#####0.0######")
        End If

        frmMain.SetCommand(MsgM, StrA)

    End Sub

    Public Sub CMD_Chamfer_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        Dim NewLength As Double
        Dim NFig As Integer
        Dim mousePt As dPoint
        Dim iFig As modGeometryDefinitions.GeometryEntity

        Dim tmpFig() As modGeometryDefinitions.GeometryEntity = New modGeometryDefinitions.GeometryEntity(0) {}

        If NObjs = 2 Then
            If Left(cmdStr, 1) = "L" Then ' set chamfer length
                If Len(cmdStr) > 1 Then
                    NewLength = Val(Mid(cmdStr, 2))
                    CMDChamfer_L = NewLength

                    ' The typed value goes in as the radius argument of the same tangent-circle
                    ' call the fillet uses. The chamfer is then drawn between the two ends of the
                    ' arc that FilletEntities fits.
                    NFig = GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), NewLength, tmpFig)
                    If NFig > 0 Then
                        mousePt = New dPoint(MouseCurrentX, MouseCurrentY, 0)
                        iFig = GetNearestCircle(mousePt, tmpFig)
                        If FilletEntities(gFile(PObj(1)), PPoints(1), gFile(PObj(2)), PPoints(2), iFig) Then

                            ' The arc is replaced by a straight Feed between the same two ends, on
                            ' the active layer with group 0 and the default color.
                            iFig = New modGeometryDefinitions.GeometryEntity(entType.Feed, iFig.StartPt, iFig.EndPt, Nothing, ActiveLayer, 0, modColors.GetDefaultColor)

                            Dim Fig1 As modGeometryDefinitions.GeometryEntity = gFile(PObj(1))
                            Dim Fig2 As modGeometryDefinitions.GeometryEntity = gFile(PObj(2))
                            If PObj(1) = UBound(gFile) Then
                                If iFig.StartPt = Fig1.EndPt Then
                                    Call InsertEntity(gFile, iFig, PObj(1))
                                Else
                                    Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                                End If
                            ElseIf PObj(2) = UBound(gFile) Then
                                If iFig.StartPt = Fig2.EndPt Then
                                    Call InsertEntity(gFile, iFig, PObj(2))
                                Else
                                    Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                                End If
                            Else
                                If PObj(1) < PObj(2) Then
                                    If iFig.StartPt <> Fig1.EndPt Then
                                        Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                                    Else
                                        Call InsertEntity(gFile, iFig, PObj(1))
                                    End If
                                Else
                                    If iFig.StartPt <> Fig2.EndPt Then
                                        Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                                    Else
                                        Call InsertEntity(gFile, iFig, PObj(2))
                                    End If
                                End If
                            End If
                            NObjs = 0
                            UnSelectAll(gFile)
                            CMDMessage()
                            DrawViewport(VP, frmMain.Pic1, Nothing)

                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ' Chamfers two straight entities
    Public Sub CMD_Chamfer_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap
        Dim NFig As Double, IR As Double
        Dim iFig As modGeometryDefinitions.GeometryEntity

        Dim tmpFig() As modGeometryDefinitions.GeometryEntity = New modGeometryDefinitions.GeometryEntity(0) {}
        cP = New dPoint(X, Y, 0)
        HLPoint = New dPoint(X, Y, 0)
        If NObjs = 0 Then ' select first entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                Call SetPickObject(1, HLIndex)
                gFile(HLIndex).Selected = True
                NPoints = 1
                ReDim PPoints(NPoints)
                PPoints(NPoints) = HLPoint
                CMDMessage()
                DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        ElseIf NObjs = 1 Then ' select second entity
            HLIndex = FindPickEntity(HLPoint)
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub
                If HLIndex <> PObj(1) Then
                    Call SetPickObject(2, HLIndex)
                    gFile(HLIndex).Selected = True
                    NPoints = 2
                    ReDim Preserve PPoints(NPoints)
                    PPoints(NPoints) = HLPoint
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        ElseIf NObjs = 2 Then ' Perform the Chamfer
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            FindNearestEntity(gFile, cP, IR, True)
            NFig = GetCircleTanTanRadius(gFile(PObj(1)), gFile(PObj(2)), IR, tmpFig)

            If NFig > 0 Then
                iFig = GetNearestCircle(cP, tmpFig)
                If FilletEntities(gFile(PObj(1)), PPoints(1), gFile(PObj(2)), PPoints(2), iFig) Then

                    ' Unlike the typed option, the clicked chamfer takes the group of the first
                    ' picked entity.
                    iFig = New modGeometryDefinitions.GeometryEntity(entType.Feed, iFig.StartPt, iFig.EndPt, Nothing, ActiveLayer, gFile(PObj(1)).Group, modColors.GetDefaultColor)

                    Dim Fig1 As modGeometryDefinitions.GeometryEntity = gFile(PObj(1))
                    Dim Fig2 As modGeometryDefinitions.GeometryEntity = gFile(PObj(2))
                    If PObj(1) = UBound(gFile) Then
                        If iFig.StartPt = Fig1.EndPt Then
                            Call InsertEntity(gFile, iFig, PObj(1))
                        Else
                            Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                        End If
                    ElseIf PObj(2) = UBound(gFile) Then
                        If iFig.StartPt = Fig2.EndPt Then
                            Call InsertEntity(gFile, iFig, PObj(2))
                        Else
                            Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                        End If
                    Else
                        If PObj(1) < PObj(2) Then
                            If iFig.StartPt <> Fig1.EndPt Then
                                Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(1)) ' entity swapped
                            Else
                                Call InsertEntity(gFile, iFig, PObj(1))
                            End If
                        Else
                            If iFig.StartPt <> Fig2.EndPt Then
                                Call InsertEntity(gFile, ReverseObjDir(iFig), PObj(2)) ' entity swapped
                            Else
                                Call InsertEntity(gFile, iFig, PObj(2))
                            End If
                        End If
                    End If
                    NObjs = 0
                    UnSelectAll(gFile)
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        End If
    End Sub

    Public Sub CMD_AdjustRadius_SetCMDMessage()
        ' NObjs 0 asks for an arc, and a picked arc with NPoints 0 asks for the size. Any other
        ' state keeps the previous MsgM.
        If NObjs = 0 Then
            MsgM = " Select an arc to adjust "
        ElseIf NPoints = 0 Then
            MsgM = " Click at new arc radius or enter [R]adius or [D]iameter:  "
        End If
        frmMain.SetCommand(MsgM, "")
    End Sub

    ' Adjusts the radius of an arc
    Public Sub CMD_AdjustRadius_Options(ByVal cmdStr As String)
        myDebugString = cmdStr
        Dim NewRadius As Double
        If NObjs = 1 Then
            If Left(cmdStr, 1) = "R" Then  ' set arc radius
                If Len(cmdStr) > 1 Then
                    Dim ArcIn As modGeometryDefinitions.GeometryEntity
                    ArcIn = gFile(PObj(1))
                    NewRadius = Val(Mid(cmdStr, 2))
                    ' A circle is recognised by equal start and end points. Its start is placed at
                    ' the centre plus the radius along X. Example: centre (2,3) with R5 gives
                    ' start and end (7,3).
                    If ArcIn.StartPt = ArcIn.EndPt Then ' circle
                        gFile(PObj(1)).StartPt.X = gFile(PObj(1)).Center.X + NewRadius
                        gFile(PObj(1)).StartPt.Y = gFile(PObj(1)).Center.Y
                        gFile(PObj(1)).EndPt = gFile(PObj(1)).StartPt
                    Else
                        ' An arc of more than half a turn keeps going the long way round.
                        If ArcIn.SweepAngle > PI Then NewRadius = -NewRadius
                        ' GetArcCenterP works on the copy ArcIn, which is written back only on a
                        ' True result. On False the arc in gFile is unchanged.
                        If modGeometry.GetArcCenterP(ArcIn, NewRadius) Then

                            gFile(PObj(1)) = ArcIn

                        End If
                    End If
                    ' The selection clears and the state returns to the first stage, but PObj(1)
                    ' still holds the index that the info display reads next.
                    NObjs = 0
                    UnSelectAll(gFile)
                    CMDMessage()
                    ShowEntityInfo(gFile(PObj(1)), False)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            ElseIf Left(cmdStr, 1) = "D" Then  ' set arc diameter 
                If Len(cmdStr) > 1 Then
                    Dim ArcIn As modGeometryDefinitions.GeometryEntity
                    ArcIn = gFile(PObj(1))
                    ' D divides the typed value by 2, so "D10" gives a radius of 5.
                    NewRadius = Val(Mid(cmdStr, 2)) / 2
                    If ArcIn.StartPt = ArcIn.EndPt Then ' circle
                        gFile(PObj(1)).StartPt.X = gFile(PObj(1)).Center.X + NewRadius
                        gFile(PObj(1)).StartPt.Y = gFile(PObj(1)).Center.Y
                        gFile(PObj(1)).EndPt = gFile(PObj(1)).StartPt
                    Else
                        ' An arc of more than half a turn keeps going the long way round.
                        If ArcIn.SweepAngle > PI Then NewRadius = -NewRadius
                        If modGeometry.GetArcCenterP(ArcIn, NewRadius) Then

                            gFile(PObj(1)) = ArcIn

                        End If
                    End If
                    NObjs = 0
                    UnSelectAll(gFile)
                    CMDMessage()
                    ShowEntityInfo(gFile(PObj(1)), False)
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        End If
    End Sub

    ' Adjusts the radius of an arc
    Public Sub CMD_AdjustRadius_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = X & Y & Shift & NoSnap

        cP = New dPoint(X, Y, 0)
        Dim NewRadius As Double
        If NObjs = 0 Then
            HLIndex = FindPickEntity(New dPoint(X, Y, 0))
            If HLIndex > 0 Then
                ' Only CW and CCW arcs can be picked; any other click is ignored.
                If (gFile(HLIndex).Type = entType.CWArc Or gFile(HLIndex).Type = entType.CCWArc) Then
                    Call SetPickObject(1, HLIndex)
                    gFile(HLIndex).Selected = True
                    CMDMessage()
                    DrawViewport(VP, frmMain.Pic1, Nothing)
                End If
            End If
        ElseIf NObjs = 1 Then
            If Not NoSnap Then
                If Not SnapToEntity(cP.X, cP.Y) Then
                    Call SnapToGrid(cP.X, cP.Y)
                End If
            End If
            ' For a circle, the radius is the distance from the centre to the snapped click.
            ' Example: centre (0,0) and a click at (3,4) give radius 5, with start and end at
            ' (5,0).
            If gFile(PObj(1)).IsCircle Then
                NewRadius = gFile(PObj(1)).Center.DistanceTo(cP)
                gFile(PObj(1)).StartPt.X = gFile(PObj(1)).Center.X + NewRadius
                gFile(PObj(1)).StartPt.Y = gFile(PObj(1)).Center.Y
                gFile(PObj(1)).EndPt = gFile(PObj(1)).StartPt
            Else
                ' For an ordinary arc, the start and end stay fixed and the centre is recomputed
                ' from start, click and end, so the arc passes through the click.
                gFile(PObj(1)).Center = modGeometry.GetArcCenterFrom3Points(gFile(PObj(1)).StartPt, cP, gFile(PObj(1)).EndPt)

            End If
            NObjs = 0
            UnSelectAll(gFile)
            CMDMessage()
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
    End Sub

End Module
