' Starts and runs the drawing, editing and selection commands of the main form against the shared
' entity array gFile, which the loops here read from index 1 up to UBound. Most interactive
' commands follow one pattern: they end any running command, set ActiveCommand and CMDActive,
' clear the pick counters NObjs and NPoints, and then call Form_Resize and CMDMessage, so the real
' work happens later as the user picks. Immediate commands instead loop over gFile, change the
' selection or geometry, and push an undo step only when DrawingChanged or LayersChanged reports a
' difference. Long scans show frmProgress and check CancelOperation between progress updates.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "  CAM and Editor commands "

    ''' <summary>
    ''' Generic start for an interactive command. Any running command is ended first so its state
    ''' does not carry into the new one, and both counters are zeroed so picks are collected from
    ''' scratch.
    ''' </summary>
    Private Sub CMDCommandStart(iCmd As cmdType, Optional blnUnselect As Boolean = False)
        If CMDActive Then
            TerminateCommand(False)
        End If

        If blnUnselect Then
            UnselectAll(gFile)
        End If

        ActiveCommand = iCmd
        CMDActive = True
        NObjs = 0
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub

    ''' <summary>
    ''' With a selection present, the selected chains are reversed at once and the command ends in
    ''' the same call. With nothing selected, the command stays active so chains can be picked
    ''' afterwards.
    ''' </summary>
    Private Sub CMDChainReverse()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_REVERSE_CHAIN
        CMDActive = True
        NObjs = 0
        LastSelection = 0
        If GetSelectionCount(gFile) = 0 Then
            UnselectAll(gFile)
            DrawViewport(VP, Pic1, Nothing)
        Else
            ReverseSelectedChains(True)
            TerminateCommand(False)
        End If

        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Starts the unify command, which waits for picks; no geometry changes here.
    ''' </summary>
    Private Sub CMDUnifyChainDirections()
        'make sure all chains are going in the same direction
        If CMDActive Then
            TerminateCommand(False)
        End If

        ActiveCommand = cmdType.CMD_UNIFY_CHAIN_DIR
        CMDActive = True
        NObjs = 0
        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDSelectInsideProfile()
        'select entities inside profile and between traced tool chain
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_SELECT_INSIDE_PROFILE
        CMDActive = True
        NObjs = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Runs to completion in one call instead of waiting for picks, so ActiveCommand is left alone
    ''' and CMDActive is cleared at the end.
    ''' </summary>
    Public Sub CMDSelectSpiralArcs()
        'select arcs where dR is greater than threshold
        If CMDActive Then TerminateCommand(False)

        Dim ii As Integer
        Dim E As GeometryEntity
        Dim dProgressVal As Single
        Dim sw As Stopwatch = Stopwatch.StartNew()

        CMDActive = True
        NObjs = 0

        ' The tolerance comes from an input box with 0.0005 as the default. Val turns non-numeric
        ' text into 0, and then any arc whose radii differ at all is selected.
        Dim strR As String = MyInputBox("Enter minimum radius difference:", "SketchNC", "0.0005", FormStartPosition.CenterScreen, 60000)
        If frmInputBox.blnCancel Then Exit Sub
        Dim minR As Double = Val(strR)
        frmProgress.Message = "Selecting... %"
        ShowForm(frmProgress)
        Application.DoEvents()

        CancelOperation = False
        For ii = 1 To UBound(gFile)
            E = gFile(ii)
            ' Entities whose layer is disabled are skipped. DXFLayers is indexed by the entity's
            ' layer number.
            If DXFLayers(E.Layer).Enable Then
                Select Case E.Type
                    Case entType.CWArc, entType.CCWArc
                        ' An arc passes when its start and end radii differ by more than minR. Its
                        ' end point is then moved onto the start radius at the end angle, and the
                        ' arc is selected. For example, with radii 1.0 and 1.001 and minR 0.0005,
                        ' the difference of 0.001 passes and the end point is pulled in to radius
                        ' 1.0.
                        If Math.Abs(E.StartRadius() - E.EndRadius()) > minR Then
                            gFile(ii).EndPt = GetPointAtAngle(E.Center, E.EndAngle, E.StartRadius)
                            gFile(ii).Selected = True
                        End If
                End Select
            End If

            ' The progress display is refreshed only after more than 250 ms have passed, not on
            ' every entity. DoEvents lets pending UI events run, so CancelOperation can change
            ' during the loop; it is only checked at these refresh points.
            If sw.ElapsedMilliseconds > 250 Then
                ' Fix truncates the percentage. For example, entity 333 of 1000 gives 33.
                dProgressVal = Fix(ii / UBound(gFile) * 100)
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                sw.Restart()
                If CancelOperation Then Exit For
            End If
        Next

        frmProgress.Value = 100
        frmProgress.Close()
        CMDActive = False

        Form_Resize()
        DrawViewport(VP, Pic1, Nothing)
        stMessage.Text = "Selection complete"

    End Sub
    ''' <summary>
    ''' Deleting open-ended entities can leave new free ends on their neighbours, so selection and
    ''' deletion repeat until a pass selects nothing or the operation is cancelled. For example, a
    ''' dangling tail of three connected entities loses its outer one on each pass and is gone after
    ''' three passes.
    ''' </summary>
    Public Sub CMDDeleteOpenEnded()
        UnselectAll(gFile)
        Do ' keep deleting in a loop until nothing is left
            CMDSelectOpenEnded()
            If GetSelectionCount(gFile) = 0 Then Exit Do
            DeleteSelected(gFile)
            ' CMDSelectOpenEnded sets CancelOperation back to False at its start, so this test
            ' reflects only the latest pass.
            If CancelOperation Then Exit Do
        Loop

        DrawViewport(VP, Pic1, Nothing)

    End Sub

    ''' <summary>
    ''' Adds entities with a free end to the current selection without clearing it first.
    ''' </summary>
    Public Sub CMDSelectOpenEnded()
        If CMDActive Then TerminateCommand(False)

        CMDActive = True
        NObjs = 0

        frmProgress.Message = "Selecting... %"
        ShowForm(frmProgress)
        Application.DoEvents()

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim dProgressVal As Single
        Dim ii As Integer
        Dim E As GeometryEntity

        CancelOperation = False
        For ii = 1 To UBound(gFile)
            If DXFLayers(gFile(ii).Layer).Enable Then
                E = gFile(ii)
                Select Case E.Type
                    ' Only Point, Feed and the two arc types are tested; entities of any other
                    ' type are never selected here.
                    Case entType.Point, entType.Feed, entType.CWArc, entType.CCWArc
                        ' A match count of exactly 1 at either end selects the entity, so an
                        ' entity with one or two such ends is picked.
                        If NumMatchingPoints(E.StartPt, gFile) = 1 Then gFile(ii).Selected = True
                        If NumMatchingPoints(E.EndPt, gFile) = 1 Then gFile(ii).Selected = True
                End Select
            End If

            If sw.ElapsedMilliseconds > 250 Then
                dProgressVal = Fix(ii / UBound(gFile) * 100)
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                sw.Restart()
                If CancelOperation Then Exit For
            End If
        Next

        frmProgress.Value = 100
        frmProgress.Close()
        CMDActive = False

        Form_Resize()
        DrawViewport(VP, Pic1, Nothing)
        stMessage.Text = "Selection complete"

    End Sub
    ''' <summary>
    ''' The copy has to run before DeleteSelected, because the clipboard text is built from the
    ''' selected entities that deletion removes. Undo is recorded only if something actually
    ''' changed, so a cut with nothing selected leaves the undo stack as it was.
    ''' </summary>
    Private Sub CMDCut()
        'put selected geometry into clipboard, remove it from the drawing
        CMDCopy()
        DeleteSelected(gFile)

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_CUT)
            SetEditFlag(True)
        End If

    End Sub
    ''' <summary>
    ''' Each selected entity becomes one line of text ending in CRLF, the separator CMDPaste splits
    ''' on.
    ''' </summary>
    Private Sub CMDCopy()
        'put selected items into clipboard
        Dim ii As Integer
        Dim strClip As String = ""

        For ii = 1 To UBound(gFile)
            If gFile(ii).Selected Then
                strClip += ClipGeometryToString(gFile(ii)) & vbCrLf
            End If
        Next

        ' The clipboard is cleared even when nothing is selected, so copying an empty selection
        ' empties it.
        Clipboard.Clear()
        If strClip <> "" Then Clipboard.SetText(strClip)

    End Sub
    Private Sub CMDPaste()
        'paste items from clipboard
        Dim ii As Integer
        Dim ifileSize As Integer
        Dim strClipboard As String
        Dim strPasted() As String

        strClipboard = Clipboard.GetText()
        If Trim(strClipboard) = "" Then Exit Sub

        ' The CRLF after the last entity leaves an empty final element, and the loop below skips
        ' it.
        strPasted = Split(strClipboard, vbCrLf)    'convert to an array of strings
        ' Only the first line is checked to decide whether the clipboard holds geometry. Other
        ' text is appended to the command box, but only while a command is active.
        If Not ClipStringOK(strPasted(LBound(strPasted))) Then
            If CMDActive Then 'maybe we can paste this into the command window
                txtCMD.Text += strClipboard
                txtCMD.SelectionStart = Len(txtCMD.Text)
            End If

            Exit Sub
        End If

        ' Unselecting first leaves only the pasted entities selected, so a following move or copy
        ' acts on them alone.
        UnselectAll(gFile)
        ' New entities are appended after the current last index, and the array grows by one slot
        ' for each non-empty line.
        ifileSize = UBound(gFile)

        For ii = LBound(strPasted) To UBound(strPasted)      'now paste in all the objects
            If strPasted(ii) <> "" Then
                ifileSize += 1
                ReDim Preserve gFile(ifileSize)
                gFile(ifileSize) = ClipStringToGeometry(strPasted(ii))
                ' An entity copied from a layer that this drawing lacks goes on the active layer.
                If gFile(ifileSize).Layer > UBound(DXFLayers) Then gFile(ifileSize).Layer = ActiveLayer
                gFile(ifileSize).Selected = True         'select each new entity
            End If
        Next ii

        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_PASTE)
            SetEditFlag(True)
        End If

        DrawViewport(VP, Pic1, Nothing)
    End Sub
    ''' <summary>
    ''' Gives each selected entity the same new group number from GetNextAvailableGroup. If that
    ''' number is 0 or less, nothing is grouped and the message reports 0 entities.
    ''' </summary>
    Private Sub CMDGroupSelected()
        'check for a selection and create a new group number

        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) <= 0 Then Exit Sub

        ActiveCommand = cmdType.CMD_GROUP
        CMDActive = True
        Dim iGrp As Integer = GetNextAvailableGroup(gFile)
        Dim ii As Integer
        Dim iCount As Integer = 0

        If iGrp > 0 Then
            For ii = 1 To UBound(gFile)
                If gFile(ii).Selected Then
                    gFile(ii).Group = iGrp
                    iCount += 1
                End If
            Next
        End If

        stMessage.Text = iCount & " entities were grouped"
        sBar.Refresh()

        Form_Resize()
        ' The command is ended straight away, so grouping never leaves a command waiting for
        ' input.
        TerminateCommand(False)
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_GROUP)
        End If
        SetEditFlag(True)

    End Sub
    ''' <summary>
    ''' Sets Group to 0 on each selected entity, the value that ShowSelectionCount treats as
    ''' ungrouped because it only reports groups above 0.
    ''' </summary>
    Private Sub CMDUngroupSelected()
        Dim ii As Integer

        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) <= 0 Then Exit Sub

        ActiveCommand = cmdType.CMD_UNGROUP
        CMDActive = True

        For ii = 1 To UBound(gFile)
            If gFile(ii).Selected Then
                gFile(ii).Group = 0
            End If
        Next

        Form_Resize()
        TerminateCommand(False)
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_UNGROUP)
        End If
        SetEditFlag(True)
    End Sub
    ''' <summary>
    ''' Only NPoints is cleared; the current selection is kept for the points picked afterwards.
    ''' </summary>
    Private Sub CMDMirror()
        If CMDActive Then TerminateCommand(False)

        ActiveCommand = cmdType.CMD_MIRROR
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' The selection is cleared and the view redrawn before the command starts, so the point to
    ''' move comes from a fresh pick.
    ''' </summary>
    Private Sub CMDMovePoint()
        'move an entity point to a new location

        If CMDActive Then TerminateCommand(False)

        UnselectAll(gFile)
        DrawViewport(VP, Pic1, Nothing)

        ActiveCommand = cmdType.CMD_MOVE_POINT
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Refuses to start without a selection. Because any previous command was already terminated,
    ''' no command is active afterwards.
    ''' </summary>
    Private Sub CMDRotate()
        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) = 0 Then
            stMessage.Text = "Nothing is selected!"
            sBar.Refresh()
            Exit Sub
        End If
        ActiveCommand = cmdType.CMD_ROTATE
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' CheckSelection runs after the counters are cleared, so an existing selection is taken into
    ''' the new command's state.
    ''' </summary>
    Private Sub CMDSplit()
        'split entity at a selected point
        If CMDActive Then
            TerminateCommand(False)
        End If

        ActiveCommand = cmdType.CMD_SPLIT
        CMDActive = True
        NPoints = 0
        CheckSelection()
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Public start for the geometry split command; it only arms the command and prompts.
    ''' </summary>
    Public Sub CMDSplitGeometry()

        If CMDActive Then
            TerminateCommand(False)
        End If

        ActiveCommand = cmdType.CMD_SPLIT_GEOMETRY
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' The index offered as the default is first clamped into 1 to UBound(gFile); for example, a
    ''' stored 0 becomes 1.
    ''' </summary>
    Private Sub CMDSelectByIndex()
        'select a single entitiy by its' array index
        If LastSelectedIndex < 1 Then LastSelectedIndex = 1
        If LastSelectedIndex > UBound(gFile) Then LastSelectedIndex = UBound(gFile)
        Dim strIndex As String = MyInputBox("Enter index number", "Select by index", LastSelectedIndex, FormStartPosition.CenterParent, 60000)
        If frmInputBox.blnCancel Then Exit Sub

        If strIndex = "" Then Exit Sub
        ' Val gives 0 for text that is not a number, and the range check below then rejects it.
        Dim ixSelect As Integer = Val(strIndex)
        If ixSelect < 1 Or ixSelect > UBound(gFile) Then Exit Sub

        ' The entity is added to the existing selection, which is not cleared.
        gFile(ixSelect).Selected = True
        LastSelectedIndex = ixSelect        'need to track the last selection index separately because
        'the array could have become re-ordered some other way.
        '(by intriducing a sorting list command, or a way to change the index of an item)

        ShowEntityInfo(gFile(ixSelect), False)
        DrawViewport(VP, Pic1, Nothing)
    End Sub
    ''' <summary>
    ''' Steps to the next index and clamps it, so repeated calls stop at the last entity and select
    ''' it again rather than wrapping. For example, with 10 entities and LastSelectedIndex at 10, it
    ''' stays at 10.
    ''' </summary>
    Private Sub CMDSelectNext()
        LastSelectedIndex += 1
        If LastSelectedIndex < 1 Then LastSelectedIndex = 1
        If LastSelectedIndex > UBound(gFile) Then LastSelectedIndex = UBound(gFile)

        gFile(LastSelectedIndex).Selected = True
        ShowEntityInfo(gFile(LastSelectedIndex), False)
        DrawViewport(VP, Pic1, Nothing)
        stMessage.Text = "Selected entity index #" & LastSelectedIndex
        sBar.Refresh()
    End Sub
    Private Sub CMDSelectionInvert()
        'only invert visible layers
        Dim ii As Integer
        For ii = 1 To UBound(gFile)
            ' Entities on disabled layers keep their selection state as it was.
            If DXFLayers(gFile(ii).Layer).Enable Then
                gFile(ii).Selected = Not gFile(ii).Selected
            End If
        Next

        DrawViewport(VP, Pic1, Nothing)
    End Sub

    Private Sub CMDSelectByColor()
        ' select all geometry having the same color as the 1st selected object
        ' user selects color by clicking on an entity
        If CMDActive Then TerminateCommand(False)
        ' Clearing the selection first makes the next pick the only source of the colour to match.
        UnselectAll(gFile)
        DrawViewport(VP, Pic1, Nothing)

        ActiveCommand = cmdType.CMD_SELECT_BY_COLOR
        CMDActive = True
        NObjs = 0
        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDSelectAll()
        'respect the visibility flag for each layer
        Dim iCount As Integer
        SelectAll(gFile)
        DrawViewport(VP, Pic1, Nothing)

        iCount = GetSelectionCount(gFile)
        ' No message is set when nothing was selected, so the status bar keeps its previous text.
        If iCount = 1 Then
            stMessage.Text = "1 entity was selected"
        ElseIf iCount > 1 Then
            stMessage.Text = iCount & " entities were selected"
        End If

        sBar.Refresh()
    End Sub
    ''' <summary>
    ''' Like rotate and move, scaling refuses to start without a selection and then waits for
    ''' points.
    ''' </summary>
    Private Sub CMDScale()
        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) = 0 Then
            stMessage.Text = "Nothing is selected!"
            sBar.Refresh()
            Exit Sub
        End If

        ActiveCommand = cmdType.CMD_SCALE
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Passes the option flags to CleanUpGeometry and records the undo step under the caller's
    ''' cCMD, so each cleanup variant is undone under its own command type.
    ''' </summary>
    Private Sub CMDCleanup(cCMD As cmdType, blnHealGaps As Boolean,
                           blnJoin As Boolean, blnZL As Boolean,
                           blnRD As Boolean, blnChain As Boolean)

        CleanUpGeometry(blnHealGaps, blnJoin, blnZL, blnRD, blnChain)

        If DrawingChanged() Or LayersChanged() Then
            'could clean-up make no changes?
            'yes, if someone is doing a redundant clean-up 2x in a row
            PushToUndoStack(cCMD)
            SetEditFlag(True)
        End If

        DrawViewport(VP, Pic1, Nothing)

    End Sub
    Private Sub CMDBreakArc()
        'Break selected arcs into 2 pieces, each half the included angle of original
        'retain original as one of the pieces to maintain order in gFile.

        BreakArcs(gFile, 0)
        ActiveCommand = cmdType.CMD_BREAK_ARCS

        ' Whether any arcs were selected is judged by whether the drawing changed. With no change,
        ' only the status message is shown and the viewport is not redrawn.
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_BREAK_ARCS)
            TerminateCommand(False)
        Else
            SetStatusBarMessage("No arcs are selected!")
            Exit Sub
        End If

        DrawViewport(VP, Pic1, Nothing)
    End Sub
    ''' <summary>
    ''' Builds one status line from the selection counts before and after a pick at selIndex. It
    ''' states whether the chain is closed or open, then describes the change as a text object, a
    ''' group or a plain count, and ends with the total selected.
    ''' </summary>
    Private Sub ShowSelectionCount(CountBefore As Integer, CountAfter As Integer, selIndex As Integer)
        ' This holds the size of the selection change regardless of direction.
        Dim iCount As Integer = Math.Abs(CountAfter - CountBefore)
        ' GetUsedGroups runs first so that uGroups matches the current gFile before it is compared
        ' with the size of the selection change.
        GetUsedGroups(gFile)
        Dim strMsg As String
        Dim ixGrp As Integer
        If IsChainClosed(selIndex) Then
            strMsg = "Closed chain selected, "
        Else
            strMsg = "Open chain selected, "
        End If

        ixGrp = gFile(selIndex).Group
        ' Group numbers above 4096 are reported as text objects, using the total selected count
        ' rather than the size of the change.
        If ixGrp > 4096 Then
            If CountAfter = 1 Then
                strMsg &= "Text object selected, containing 1 entity"
            Else
                strMsg &= "Text object selected, containing " & CountAfter & " entities"
            End If
        ElseIf ixGrp > 0 And uGroups(ixGrp) = (CountAfter - CountBefore) Then
            'is a group
            If iCount = 1 Then
                ' In this branch the number of newly selected entities equals the group's count,
                ' so iCount is the group's size.
                strMsg &= "Group " & gFile(selIndex).Group & " selected, containing 1 entity"
            Else
                strMsg &= "Group " & gFile(selIndex).Group & " selected, containing " & iCount & " entities"
            End If

        Else

            ' Reached for ungrouped entities, for deselections and for partial group changes,
            ' because a deselection makes CountAfter - CountBefore negative and it can never equal
            ' a group's count. For example, going from 5 to 8 reports 3 added, while going from 8
            ' to 7 reports one de-selection and also shows that entity's details.
            If (Math.Abs(CountAfter - CountBefore) = 1) Then
                If CountAfter > CountBefore Then
                    strMsg &= "1 Entity selected, index #" & selIndex
                Else
                    strMsg &= "1 Entity de-selected, index #" & selIndex
                End If

                ShowEntityInfo(gFile(selIndex), False)

            Else
                If CountAfter > CountBefore Then
                    If (CountAfter - CountBefore) = 1 Then
                        strMsg &= "1 entity added to selection"
                    Else
                        strMsg &= (CountAfter - CountBefore) & " entities added to selection"
                    End If
                Else
                    If (CountBefore - CountAfter = 1) Then
                        strMsg &= "1 entity removed from selection"
                    Else
                        strMsg &= (CountBefore - CountAfter) & " entities removed from selection"
                    End If
                End If
            End If
        End If

        ' The running total is appended in every case.
        If CountAfter = 1 Then
            strMsg &= ", 1 entity is selected"
        Else
            strMsg &= ", " & CountAfter & " entites are selected"
        End If

        stMessage.Text = strMsg
        sBar.Refresh()
    End Sub

    ''' <summary>
    ''' With a selection, the point is drawn at once through CMDDrawPointAtCenter; otherwise the
    ''' command waits for picks and prompts.
    ''' </summary>
    Private Sub CMDPointAtCenter()
        If CMDActive Then TerminateCommand(False)

        ActiveCommand = cmdType.CMD_POINT_AT_CENTER
        CMDActive = True
        NPoints = 0
        NObjs = 0

        If GetSelectionCount(gFile) > 0 Then
            CMDDrawPointAtCenter()
        Else
            Form_Resize()
            CMDMessage()
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the center variant: act on an existing selection at once, or otherwise wait for
    ''' picks.
    ''' </summary>
    Private Sub CMDPointAtEnd()
        If CMDActive Then TerminateCommand(False)

        ActiveCommand = cmdType.CMD_POINT_AT_END
        CMDActive = True
        NPoints = 0
        NObjs = 0

        If GetSelectionCount(gFile) > 0 Then
            CMDDrawPointAtEnd()
        Else
            Form_Resize()
            CMDMessage()
        End If
    End Sub
    Private Sub CMDDrawLine()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_LINE
        ' Length and angle constraints are cleared so that each new line command starts
        ' unconstrained.
        LineConstrainLength = False
        LineConstrainAngle = False
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDDrawPocket()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_POCKET
        CMDActive = True
        ' The selection is cleared after the command is armed, so the pocket starts from fresh
        ' picks.
        UnselectAll(gFile)
        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDDrawText()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_TEXT
        CMDActive = True
        ' The text buffer and ActiveText geometry are reset, with the geometry set to a single
        ' empty slot. If anything is selected when the command starts, the text is laid out along
        ' the selected profile.
        strDrawText = ""
        ActiveText.gFile = New GeometryEntity(0) {}

        bDrawTextAlongProfile = (GetSelectionCount(gFile) > 0)
        ' The font is loaded before the font form is shown, and TopMost keeps that form above the
        ' main window.
        LoadCharacters(CurCFG.DrawTextFontName)
        ShowForm(frmFontSelection)
        frmFontSelection.TopMost = True

        Form_Resize()
        CMDMessage()
    End Sub

    Private Sub CMDLineThroughPoints()
        'create a line by fitting existing points to it

        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_LINE_THROUGH_POINTS
        CMDActive = True

        If GetSelectionCount(gFile) > 0 Then
            'loop through selected objects
            ReDim PPoints(0 To 0)
            Dim ii As Integer, kk As Integer = 0
            For ii = 1 To UBound(gFile)
                If gFile(ii).Selected Then
                    If (gFile(ii).Type = entType.Point) Then
                        kk += 1
                        ReDim Preserve PPoints(0 To kk)
                        PPoints(kk) = gFile(ii).StartPt
                    End If
                End If
            Next ii

            Dim tmpLine As GeometryEntity = ObjBestFit(PPoints)

            ' The fitted line is added and the command ended in one call, so nothing stays active
            ' afterwards.
            AddEntity(tmpLine)
            TerminateCommand(False)
            ReDim PPoints(0 To 0)

        Else
            ' With no selection, the command stays active with empty counters and an empty point
            ' list, waiting for points to be picked.
            NObjs = 0
            NPoints = 0
            ReDim PPoints(0 To 0)
        End If

        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDAdjustRadius()
        If CMDActive Then
            TerminateCommand(False)
        End If

        ActiveCommand = cmdType.CMD_ADJUST_RADIUS
        CMDActive = True
        NObjs = 0
        NPoints = 0
        ' Only a single selected entity is carried into the command; any other selection count is
        ' cleared.
        If GetSelectionCount(gFile) = 1 Then
            CheckSelection()
        Else
            UnselectAll(gFile)
            DrawViewport(VP, Pic1, Nothing)
        End If

        ' An entity whose entType value is below CWArc clears the selection, which relies on the
        ' arc types sitting at or above CWArc in the enumeration.
        If NObjs > 0 Then
            'require 1 selected circle/arc
            If gFile(PObj(1)).Type < entType.CWArc Then UnselectAll(gFile)
        End If

        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDShear()
        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) = 0 Then
            stMessage.Text = "Nothing is selected!"
            sBar.Refresh()
            Exit Sub
        End If

        ActiveCommand = cmdType.CMD_SHEAR
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDTrim()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_TRIM
        CMDActive = True
        NObjs = 0

        ' Any other number of selected entities is cleared, so the trim object is then picked.
        If GetSelectionCount(gFile) = 1 Then
            'special case: single selected object is automatically the trim object
            CheckSelection()
        Else
            UnselectAll(gFile)
            DrawViewport(VP, Pic1, Nothing)
        End If

        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDOffset()
        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_OFFSET
        CMDActive = True

        ' NObjs becomes 1 for any selection, whatever its size; for example, five selected
        ' entities still give 1.
        If GetSelectionCount(gFile) > 0 Then
            NObjs = 1
        Else
            NObjs = 0
        End If

        Form_Resize()
        CMDMessage()
    End Sub
    Private Sub CMDMove()
        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) = 0 Then
            stMessage.Text = "Nothing is selected!"
            sBar.Refresh()
            Exit Sub
        End If
        ' Moving selected geometry uses the CMD_SHIFT command type and refuses to start without a
        ' selection.
        ActiveCommand = cmdType.CMD_SHIFT
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()
    End Sub
    ''' <summary>
    ''' Copy placement works like move: it requires a selection and then waits for the points that
    ''' define the copy.
    ''' </summary>
    Private Sub CMDCopySelected()
        If CMDActive Then TerminateCommand(False)
        If GetSelectionCount(gFile) = 0 Then
            stMessage.Text = "Nothing is selected!"
            sBar.Refresh()
            Exit Sub
        End If
        ActiveCommand = cmdType.CMD_COPY
        CMDActive = True
        NPoints = 0
        Form_Resize()
        CMDMessage()

    End Sub
    ''' <summary>
    ''' Runs the fit at once and then ends the command, so this command never stays active waiting
    ''' for input.
    ''' </summary>
    Private Sub CMDArcFit()

        If CMDActive Then TerminateCommand(False)
        ActiveCommand = cmdType.CMD_ARC_FIT
        CMDActive = True
        CMDArcFitOld()
        TerminateCommand(False)
        DrawViewport(VP, Pic1, Nothing)

    End Sub
    Private Sub CMDArcFitOld()
        'create an arc through the selected points: first, middle and last in drawing order

        Dim ii As Integer, kk As Integer = 0
        ' Selected Point entities are collected in gFile order into PPoints, starting at index 1.
        ReDim PPoints(0 To 0)
        For ii = 1 To UBound(gFile)
            If gFile(ii).Selected And gFile(ii).Type = entType.Point Then
                kk += 1
                ReDim Preserve PPoints(0 To kk)
                PPoints(kk) = gFile(ii).StartPt
            End If
        Next ii
        ' At least three points are needed; with fewer, the message is shown and no arc is
        ' created.
        If kk < 3 Then
            stMessage.Text = "Select 3 or more points!"
            Exit Sub
        End If

        ' The middle index uses integer division, so 5 points give (5+1)\2 = 3 and 4 points give
        ' 2. Selected points other than these three do not shape the arc.
        Dim sPt As dPoint = PPoints(1), mPt As dPoint = PPoints((kk + 1) \ 2), ePt As dPoint = PPoints(kk)
        ' For example, points (0,0), (1,1) and (2,0) give a cross product of 1*(-1) - 1*1 = -2,
        ' which is a right turn, so the arc stays CW.
        Dim tmpArc As GeometryEntity = GetArc3Point(sPt, mPt, ePt)
        ' GetArc3Point types every arc CW; a left turn at the middle point makes it CCW.
        If tmpArc.Type = entType.CWArc And (mPt.X - sPt.X) * (ePt.Y - mPt.Y) - (mPt.Y - sPt.Y) * (ePt.X - mPt.X) > 0 Then tmpArc.Type = entType.CCWArc
        tmpArc.SetDefaultProperties()
        ' SetDefaultProperties runs before the check, and the result is added only if it is an
        ' arc.
        If tmpArc.IsArc Then AddEntity(tmpArc)
        ' PPoints is reset so the next command that uses it starts empty.
        ReDim PPoints(0 To 0)
    End Sub

#End Region
End Class
