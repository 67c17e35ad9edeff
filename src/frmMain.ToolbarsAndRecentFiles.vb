' Shows status-bar help text when the pointer enters menu items and toolbar buttons, and routes
' toolbar clicks to the form's file, edit, drawing, view and tool commands. It also flips view
' options kept in CurCFG and runs undo and redo. Work that must wait is deferred through one slot:
' SetCallbackAction stores an action and a parameter in CallBackAction and CallBackParameter and
' arms tmrAction, whose Tick runs it once. Picking a recent file goes through that path to
' OpenRecentDrawing. The recent-file list in RecentFiles is loaded from settings by
' GetRecentFiles, shown by UpdateRecentFiles and written back by SaveRecentFiles, always in that
' order.
Option Compare Text
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Threading
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'This subroutine is run when the mouse button enters a menu item. It sets the help message in the status bar at the bottom.
    Private Sub AllMenus_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        MnuNewDrawing.MouseEnter, MnuOpenDrawing.MouseEnter, MnuInsertDrawing.MouseEnter,
        MnuSaveDrawing.MouseEnter, MnuSaveDrawingAs.MouseEnter, MnuSaveSelected.MouseEnter,
        MnuPrint.MouseEnter, MnuExit.MouseEnter, MnuEditUndo.MouseEnter, MnuEditRedo.MouseEnter,
        MnuEditCut.MouseEnter, MnuEditCopy.MouseEnter, MnuEditPaste.MouseEnter, MnuEditDelete.MouseEnter,
        MnuEditGroupSelected.MouseEnter, MnuEditUngroupSelected.MouseEnter, MnuEditSelectAll.MouseEnter,
        MnuEditSelectChain.MouseEnter, MnuEditSelectLayer.MouseEnter, MnuEditSelectInsideProfile.MouseEnter,
        MnuEditSelectByColor.MouseEnter, MnuEditSelectByIndex.MouseEnter, MnuEditInvertSelection.MouseEnter,
        MnuEditPreferences.MouseEnter, MnuEdit3DconnexionSettings.MouseEnter, MnuDrawPolygon.MouseEnter,
        MnuDrawEllipseFromCenter.MouseEnter, MnuDrawEllipseFromCorner.MouseEnter,
        MnuDrawSketch.MouseEnter, MnuDrawPocketToolpath.MouseEnter, MnuDrawText.MouseEnter,
        MnuTranslateMove.MouseEnter, MnuTranslateCopy.MouseEnter, MnuTranslateOffset.MouseEnter,
        MnuTranslateMirror.MouseEnter, MnuTranslateRotate.MouseEnter, MnuTranslateScale.MouseEnter,
        MnuTranslateSetWorkZero.MouseEnter, MnuToolsChainSelected.MouseEnter, MnuToolsReverseChain.MouseEnter,
        MnuToolsMoveChainStart.MouseEnter, MnuToolsSplitChain.MouseEnter, MnuToolsJoinEntities.MouseEnter,
        MnuToolsFilletEntities.MouseEnter, MnuToolsExtendEntity.MouseEnter, MnuToolsAdjustRadius.MouseEnter,
        MnuToolsTrimEntity.MouseEnter, MnuToolsSplitEntity.MouseEnter, MnuToolsSplitAtMidpoint.MouseEnter,
        MnuToolsBreakArcs.MouseEnter, MnuToolsMovePoint.MouseEnter, MnuToolsMeasurePoints.MouseEnter,
        MnuViewZoomWindow.MouseEnter, MnuViewZoomExtents.MouseEnter, MnuViewZoomSelected.MouseEnter,
        MnuViewZoomIn.MouseEnter, MnuViewZoomOut.MouseEnter, MnuViewPan.MouseEnter, MnuViewShowGrid.MouseEnter,
        MnuViewShowArcCentersWhenSelected.MouseEnter, MnuViewShowStartPointsWhenSelected.MouseEnter,
        MnuViewShowAllPointsWhenSelected.MouseEnter, MnuHelpSketchNCHelp.MouseEnter, MnuHelpReleaseNotes.MouseEnter,
        MnuHelpAboutSketchNC.MouseEnter, MnuEditHealGaps.MouseEnter, MnuEditJoinColinearCocircularSegments.MouseEnter,
        MnuEditRemoveZeroLengthEntities.MouseEnter, MnuEditRemoveDuplicateEntities.MouseEnter,
        MnuEditChainTheDrawing.MouseEnter, MnuCleanupHealGaps.MouseEnter, MnuCleanupJoinColinear.MouseEnter,
        MnuCleanupRemoveZeroLengthEntities.MouseEnter, MnuCleanupRemoveDuplicateEntities.MouseEnter,
        MnuCleanupChainTheDrawing.MouseEnter, MnuViewDrawingProperties.MouseEnter, MnuDrawRasterFill.MouseEnter,
        MnuViewShowNCProgram.MouseEnter, MnuToolsBooleanUnion.MouseEnter, MnuToolsBooleanDifference.MouseEnter,
        MnuToolsBooleanIntersection.MouseEnter, MnuViewSelectedProperties.MouseEnter,
        MnuDrawVCarveToolpath.MouseEnter, MnuToolsMeasureAngle.MouseEnter, MnuFontManager.MouseEnter, MnuClearRecent.MouseEnter,
        MnuDrawStraightSlot.MouseEnter, MnuDrawCircularSlot.MouseEnter, MnuSaveSelectedAsSymbol.MouseEnter,
        MnuInsertSymbol.MouseEnter,
        MnuDrawPoint.MouseEnter, MnuDrawPointAtEnd.MouseEnter, MnuDrawPointAtCenter.MouseEnter,
        MnuDrawPointsOnLineOrArc.MouseEnter, MnuDrawLine.MouseEnter, MnuDrawLinePerpendicular.MouseEnter,
        MnuDrawLineTangent.MouseEnter, MnuDrawBisectorLine.MouseEnter, MnuDrawLineBestFit.MouseEnter,
        MnuDrawRectangle.MouseEnter, MnuDrawRectangle3Point.MouseEnter, MnuDrawRectangleFromCenter.MouseEnter,
        MnuDrawRectangleFromEnd.MouseEnter, MnuDrawBoundingRectangle.MouseEnter, MnuDrawCircle.MouseEnter,
        MnuDrawCircleFromDiameter.MouseEnter, MnuDrawCircleFrom3Points.MouseEnter,
        MnuDrawCircleTangentToTwoEntities.MouseEnter, MnuDrawCircleTangentToThreeEntities.MouseEnter,
        MnuDrawCircleFitInsideProfile.MouseEnter, MnuToolsUnifyChainDirections.MouseEnter,
        MnuDrawDimensionHorizontal.MouseEnter, MnuDrawDimensionVertical.MouseEnter,
        MnuDrawDimensionParallel.MouseEnter,
        MnuDrawLeaderArrow.MouseEnter, MnuDrawDimensionRadius.MouseEnter, MnuDrawDimensionDiameter.MouseEnter,
        MnuDrawDimensionAngle.MouseEnter, MnuDrawArcCW.MouseEnter, MnuDrawArcCWFrom3Points.MouseEnter,
        MnuDrawArcCCW.MouseEnter, MnuDrawArcCCWFrom3Points.MouseEnter, MnuDrawArcThroughPoints.MouseEnter,
        MnuEditSelectIntersecting.MouseEnter, MnuEditSelectOpenEnded.MouseEnter, MnuRunVBScript.MouseEnter,
        MnuOpenScriptEditor.MouseEnter, MnuEditSelectSpiralArcs.MouseEnter, MnuToolsCreateDogbone.MouseEnter,
        MnuToolsChamferEntities.MouseEnter, MnuEditSelectNext.MouseEnter, MnuViewWindowSnap.MouseEnter

        '*** Version 1.6.23 ***
        'Replace with the "Tag" property on the toolstrip's control added by the Forms Designer, with that on the menu item.
        stMessage.Text = sender.Tag
        ' Focus is taken back by the form each time the help text changes.
        Me.Focus()
    End Sub

    'This subroutine is run when the mouse button enters a toolbar button. It sets the help message in the status bar at the bottom.
    Private Sub AllToolbars_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        tbFileNew.MouseEnter, tbFileSave.MouseEnter, tbFileSaveAs.MouseEnter,
        tbEditUndo.MouseEnter, tbEditRedo.MouseEnter, tbEditCut.MouseEnter, tbEditCopy.MouseEnter,
        tbEditPaste.MouseEnter, tbEditDelete.MouseEnter, tbEditSelectChain.MouseEnter, tbEditSelectAll.MouseEnter,
        tbViewZoomWindow.MouseEnter, tbViewZoomExtents.MouseEnter, tbViewZoomSelected.MouseEnter,
        tbViewZoomIn.MouseEnter,
        tbViewZoomOut.MouseEnter, tbViewPan.MouseEnter, tbTranslateMove.MouseEnter, tbTranslateCopy.MouseEnter,
        tbTranslateOffset.MouseEnter, tbTranslateMirror.MouseEnter, tbTranslateRotate.MouseEnter,
        tbTranslateScale.MouseEnter, tbDrawPolygon.MouseEnter, tbDrawSketch.MouseEnter, tbDrawPocket.MouseEnter,
        tbDrawText.MouseEnter, tbToolsReverseChain.MouseEnter, tbToolsChainStartPt.MouseEnter,
        tbToolsJoin.MouseEnter, tbToolsFillet.MouseEnter, tbToolsExtend.MouseEnter, tbToolsAdjustRadius.MouseEnter,
        tbToolsTrim.MouseEnter, tbToolsSplit.MouseEnter, tbToolsSplitMid.MouseEnter, tbToolsBreakArcs.MouseEnter,
        tbToolsMovePoint.MouseEnter, tbToolsMeasure.MouseEnter, tbToolsMeasureAngle.MouseEnter, tbFileOpen.MouseEnter,
        tbDrawRasterFill.MouseEnter, tbToolsBooleanUnion.MouseEnter, tbToolsBooleanDifference.MouseEnter,
        tbToolsBooleanIntersection.MouseEnter, tbToolsSplitGeometry.MouseEnter, tbDrawVCarve.MouseEnter,
        tbDrawStraightSlot.MouseEnter, tbDrawCircularSlot.MouseEnter, tbDrawPoint.MouseEnter,
        tbDrawPointAtCenter.MouseEnter, tbDrawPointAtEnd.MouseEnter, tbDrawPointsOnLineOrArc.MouseEnter,
        tbDrawLine.MouseEnter, tbDrawLinePerpendicular.MouseEnter, tbDrawLineTangent.MouseEnter,
        tbDrawBisectorLine.MouseEnter, tbDrawLineBestFit.MouseEnter, tbDrawRectangle.MouseEnter,
        tbDrawRectangle3Point.MouseEnter, tbDrawRectangleFromCenter.MouseEnter, tbDrawBoundingRectangle.MouseEnter,
        tbDrawCircle.MouseEnter, tbDrawCircleFromDiameter.MouseEnter, tbDrawCircleFrom3Points.MouseEnter,
        tbDrawCircleTangentToTwoEntities.MouseEnter, tbDrawEllipseFromCenter.MouseEnter,
        tbDrawEllipseFromCorner.MouseEnter, tbDrawArcCW.MouseEnter, tbDrawArcCWFrom3Points.MouseEnter,
        tbDrawArcCCW.MouseEnter, tbDrawArcCCWFrom3Points.MouseEnter, tbDrawArcThroughPoints.MouseEnter,
        tbDrawLeaderArrow.MouseEnter, tbDrawDimensionHorizontal.MouseEnter,
        tbDrawDimensionVertical.MouseEnter, tbDrawDimensionParallel.MouseEnter, tbDrawDimensionRadius.MouseEnter,
        tbDrawDimensionDiameter.MouseEnter, tbDrawDimensionAngle.MouseEnter, tbDrawRectangleFromEnd.MouseEnter,
        tbToolsUnifyChains.MouseEnter, tbToolsChamfer.MouseEnter

        ' tmrToolbarClickHold is armed by every toolbar click and turns itself off on its first
        ' tick, so for about three seconds after a click, hovering over toolbar buttons leaves the
        ' status bar text as it is.
        If Not tmrToolbarClickHold.Enabled Then
            '*** Version 1.6.23 ***
            'Replace with the "Tag" property on the toolstrip's control added by the Forms Designer, with that on the supporting toolbar button
            'Also added toolstrip to make the needed designer code that makes two lines for some of the captions in a toolstrip button.
            stMessage.Text = sender.Tag
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Dispatches every toolbar button by its control name. tbFileOpen is a split button, so only
    ''' its main part arrives here through ButtonClick; its drop-down list of recent files is
    ''' handled by MnuOpenRecentDrawing_DropDownItemClicked. A sender whose name has no Case does
    ''' nothing except arm the hold timer.
    ''' </summary>
    Private Sub AllToolbars_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        tbFileNew.Click, tbFileSave.Click, tbFileSaveAs.Click,
        tbEditUndo.Click, tbEditRedo.Click, tbEditCut.Click, tbEditCopy.Click,
        tbEditPaste.Click, tbEditDelete.Click, tbEditSelectChain.Click, tbEditSelectAll.Click,
        tbViewZoomWindow.Click, tbViewZoomExtents.Click, tbViewZoomSelected.Click, tbViewZoomIn.Click,
        tbViewZoomOut.Click, tbViewPan.Click, tbTranslateMove.Click, tbTranslateCopy.Click,
        tbTranslateOffset.Click, tbTranslateMirror.Click, tbTranslateRotate.Click, tbTranslateScale.Click,
        tbDrawPolygon.Click, tbDrawSketch.Click, tbDrawPocket.Click, tbDrawText.Click,
        tbToolsReverseChain.Click, tbToolsChainStartPt.Click, tbToolsJoin.Click, tbToolsFillet.Click,
        tbToolsExtend.Click, tbToolsAdjustRadius.Click, tbToolsTrim.Click, tbToolsSplit.Click,
        tbToolsSplitMid.Click, tbToolsBreakArcs.Click, tbToolsMovePoint.Click, tbToolsMeasure.Click,
        tbToolsMeasureAngle.Click, tbFileOpen.ButtonClick,
        tbDrawRasterFill.Click, tbToolsBooleanUnion.Click,
        tbToolsBooleanDifference.Click, tbToolsBooleanIntersection.Click, tbToolsSplitGeometry.Click,
        tbDrawVCarve.Click, tbDrawStraightSlot.Click, tbDrawCircularSlot.Click, tbDrawPoint.Click,
        tbDrawPointAtCenter.Click, tbDrawPointAtEnd.Click, tbDrawPointsOnLineOrArc.Click, tbDrawLine.Click,
        tbDrawLinePerpendicular.Click, tbDrawLineTangent.Click, tbDrawBisectorLine.Click,
        tbDrawLineBestFit.Click, tbDrawRectangle.Click,
        tbDrawRectangle3Point.Click, tbDrawRectangleFromCenter.Click, tbDrawBoundingRectangle.Click,
        tbDrawCircle.Click, tbDrawCircleFromDiameter.Click, tbDrawCircleFrom3Points.Click,
        tbDrawCircleTangentToTwoEntities.Click, tbDrawEllipseFromCenter.Click, tbDrawEllipseFromCorner.Click,
        tbDrawArcCW.Click, tbDrawArcCWFrom3Points.Click, tbDrawArcCCW.Click, tbDrawArcCCWFrom3Points.Click,
        tbDrawArcThroughPoints.Click, tbDrawLeaderArrow.Click, tbDrawDimensionHorizontal.Click,
        tbDrawDimensionVertical.Click,
        tbDrawDimensionParallel.Click, tbDrawDimensionRadius.Click, tbDrawDimensionDiameter.Click,
        tbDrawDimensionAngle.Click, tbDrawRectangleFromEnd.Click, tbToolsUnifyChains.Click, tbToolsChamfer.Click

        ' Name is read late-bound from sender, upper-cased, and matched against upper-case labels.
        ' Every handled control in the Handles list must have a matching label here, or its click
        ' does nothing.
        Select Case (sender.Name.ToUpper)
            Case "TBFILENEW"
                MnuFileNewProject()
            Case "TBFILEOPEN"
                MnuOpenProject(False)
            Case "TBFILESAVE"
                SaveProject()
            Case "TBFILESAVEAS"
                SaveProjectAs()
            Case "TBEDITUNDO"
                MnuUndo()
            Case "TBEDITREDO"
                MnuRedo()
            Case "TBEDITCUT"
                CMDCut()
                ' Cut changes the drawing, so the viewport is redrawn at once; Copy leaves the
                ' drawing alone and does not redraw.
                DrawViewport(VP, Pic1)
            Case "TBEDITCOPY"
                CMDCopy()
            Case "TBEDITPASTE"
                CMDPaste()
            Case "TBEDITDELETE"
                DeleteSelected(gFile)
                ' An undo step is pushed and the edit flag set only when a drawing or layer change
                ' is reported, so a delete with nothing selected adds no undo entry.
                If DrawingChanged() Or LayersChanged() Then
                    PushToUndoStack(cmdType.CMD_DELETE)
                    SetEditFlag(True)
                End If
                DrawViewport(VP, Pic1)
            Case "TBEDITSELECTALL"
                CMDSelectAll()
            Case "TBEDITSELECTCHAIN"
                CMDCommandStart(cmdType.CMD_SELECT_CHAIN, True)
            Case "TBDRAWPOINT", "TBDRAWPOINTATCENTER", "TBDRAWPOINTATEND", "TBDRAWPOINTSONLINEORARC",
                    "TBDRAWLINE", "TBDRAWLINEPERPENDICULAR", "TBDRAWLINETANGENT", "TBDRAWBISECTORLINE",
                    "TBDRAWLINEBESTFIT", "TBDRAWRECTANGLE", "TBDRAWRECTANGLE3POINT", "TBDRAWRECTANGLEFROMCENTER", "TBDRAWRECTANGLEFROMEND",
                    "TBDRAWBOUNDINGRECTANGLE", "TBDRAWPOLYGON", "TBDRAWSTRAIGHTSLOT", "TBDRAWCIRCULARSLOT", "TBDRAWLEADERARROW",
                    "TBDRAWDIMENSIONHORIZONTAL", "TBDRAWDIMENSIONVERTICAL", "TBDRAWDIMENSIONPARALLEL",
                    "TBDRAWDIMENSIONRADIUS", "TBDRAWDIMENSIONDIAMETER", "TBDRAWDIMENSIONANGLE",
                    "TBDRAWCIRCLE", "TBDRAWCIRCLEFROMDIAMETER", "TBDRAWCIRCLEFROM3POINTS", "TBDRAWCIRCLETANGENTTOTWOENTITIES",
                    "TBDRAWELLIPSEFROMCENTER", "TBDRAWELLIPSEFROMCORNER",
                    "TBDRAWARCCW", "TBDRAWARCCWFROM3POINTS", "TBDRAWARCCCW", "TBDRAWARCCCWFROM3POINTS", "TBDRAWARCTHROUGHPOINTS",
                    "TBDRAWRASTERFILL", "TBDRAWSKETCH", "TBDRAWPOCKET", "TBDRAWVCARVE", "TBDRAWTEXT"
                ' StartCommand receives the control's own name with its original casing, not the
                ' upper-cased text used for matching.
                StartCommand(sender.name)
            Case "TBTRANSLATEMOVE", "TBTRANSLATECOPY", "TBTRANSLATEOFFSET", "TBTRANSLATEMIRROR",
                    "TBTRANSLATEROTATE", "TBTRANSLATESCALE"
                ' Translate buttons start their command the same way as the drawing buttons,
                ' passing the control name.
                StartCommand(sender.name)
            Case "TBTOOLSREVERSECHAIN", "TBTOOLSUNIFYCHAINS", "TBTOOLSCHAINSTARTPT",
                    "TBTOOLSBOOLEANUNION", "TBTOOLSBOOLEANDIFFERENCE", "TBTOOLSBOOLEANINTERSECTION",
                    "TBTOOLSSPLIT", "TBTOOLSSPLITMID", "TBTOOLSSPLITGEOMETRY",
                    "TBTOOLSTRIM", "TBTOOLSJOIN", "TBTOOLSEXTEND", "TBTOOLSFILLET", "TBTOOLSCHAMFER",
                    "TBTOOLSADJUSTRADIUS", "TBTOOLSBREAKARCS", "TBTOOLSMOVEPOINT", "TBTOOLSMEASURE", "TBTOOLSMEASUREANGLE"
                ' Tool buttons also pass the control name to StartCommand, which picks the tool
                ' from it.
                StartCommand(sender.name)
            Case "TBVIEWZOOMWINDOW"
                MnuZoomWindow()
            Case "TBVIEWZOOMEXTENTS"
                ZoomWindowExtents(VP, Pic1, False)
            Case "TBVIEWZOOMSELECTED"
                ZoomWindowExtents(VP, Pic1, True)
            Case "TBVIEWZOOMIN"
                ' Zoom in and zoom out differ only in the factor passed: 1.1 for in, 0.9 for out.
                ZoomIn(1.1, 0, 0)
            Case "TBVIEWZOOMOUT"
                ZoomIn(0.9, 0, 0)
            Case "TBVIEWPAN"
                MnuPan()
        End Select

        ' Armed after every branch of the Select, including names with no matching Case. While it
        ' is on, AllToolbars_MouseEnter leaves the status bar unchanged.
        TimerEnable(Me.tmrToolbarClickHold, 3000)

    End Sub

    ''' <summary>
    ''' Turning the timer off on its first tick makes the hold one-shot: one three-second window per
    ''' click, renewed by each later click.
    ''' </summary>
    Private Sub TmrToolbarClickHold_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrToolbarClickHold.Tick
        tmrToolbarClickHold.Enabled = False
    End Sub

    ''' <summary>
    ''' Serves both the File menu's recent-drawing list and the toolbar Open button's drop-down. The
    ''' clicked item's text is the full stored path, because UpdateRecentFiles adds each path as the
    ''' item text.
    ''' </summary>
    Private Sub MnuOpenRecentDrawing_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles _
            MnuOpenRecentDrawing.DropDownItemClicked, tbFileOpen.DropDownItemClicked
        ' The open is not run here. It is queued with a 10 ms delay and performed by
        ' TmrAction_Tick, so this handler returns and the three drop-downs close before the
        ' drawing is read.
        SetCallbackAction(CallbackActionType.Open_Recent_File, e.ClickedItem.Text, 10)
        ' All three drop-downs are closed because the click may come from either the menu or the
        ' toolbar.
        MnuFile.DropDown.Close()
        MnuOpenRecentDrawing.DropDown.Close()
        tbFileOpen.DropDown.Close()
    End Sub

    Private Sub MnuViewShowGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuViewShowGrid.Click
        ' Flips the setting: on becomes off and off becomes on.
        If CurCFG.GridON Then
            CurCFG.GridON = False
        Else
            CurCFG.GridON = True
        End If
        ' The menu check is set from the config after the flip, so the two cannot disagree
        ' whatever the starting value was.
        MnuViewShowGrid.Checked = CurCFG.GridON

        ' Redrawn at once so the grid appears or disappears without waiting for another paint.
        DrawViewport(VP, Pic1)

    End Sub

    Private Sub MnuViewShowArcCentersWhenSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            MnuViewShowArcCentersWhenSelected.Click
        ' Flips the arc-center display setting; the check mark and the redraw follow the same
        ' pattern as the grid toggle.
        If CurCFG.ViewArcCenters Then
            CurCFG.ViewArcCenters = False
        Else
            CurCFG.ViewArcCenters = True
        End If
        MnuViewShowArcCentersWhenSelected.Checked = CurCFG.ViewArcCenters

        DrawViewport(VP, Pic1)
    End Sub

    Private Sub MnuViewShowStartPointsWhenSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            MnuViewShowStartPointsWhenSelected.Click
        ' The start-points and all-points options exclude each other. Turning this one on clears
        ' all-points. Turning it off leaves all-points unchanged, so both may end up off.
        If CurCFG.ViewStartPointsWhenSelected Then
            CurCFG.ViewStartPointsWhenSelected = False
        Else
            CurCFG.ViewStartPointsWhenSelected = True
            CurCFG.ViewAllPointsWhenSelected = False
        End If
        ' Both check marks are refreshed because either setting may have changed in the branch
        ' above.
        MnuViewShowStartPointsWhenSelected.Checked = CurCFG.ViewStartPointsWhenSelected
        MnuViewShowAllPointsWhenSelected.Checked = CurCFG.ViewAllPointsWhenSelected

        DrawViewport(VP, Pic1)
    End Sub

    Private Sub MnuViewShowAllPointsWhenSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            MnuViewShowAllPointsWhenSelected.Click
        ' Mirror of the start-points toggle. Turning all-points on clears start-points, and
        ' turning it off leaves start-points alone.
        If CurCFG.ViewAllPointsWhenSelected Then
            CurCFG.ViewAllPointsWhenSelected = False
        Else
            CurCFG.ViewAllPointsWhenSelected = True
            CurCFG.ViewStartPointsWhenSelected = False
        End If
        ' Both menu checks are set again so the menu matches CurCFG after the mutual exclusion.
        MnuViewShowStartPointsWhenSelected.Checked = CurCFG.ViewStartPointsWhenSelected
        MnuViewShowAllPointsWhenSelected.Checked = CurCFG.ViewAllPointsWhenSelected

        DrawViewport(VP, Pic1)
    End Sub

    Private Sub MnuHelpShowHelp()
        ' The help file path is built from AppPath, so the Manuals folder must sit beside the
        ' program. The desktop's opener shows it: Mono's shell execute hands a document to none.
        Call ShellFile("xdg-open", """" & Path.Combine(AppPath, "Manuals", "SketchNC Help.chm") & """")
    End Sub

    ''' <summary>
    ''' Opened the same way as the help file, from the Manuals folder beside the program. The path
    ''' is wrapped in double quotes because the file name contains a space.
    ''' </summary>
    Private Sub MnuHelpShowReleaseNotes()
        Call ShellFile("xdg-open", """" & Path.Combine(AppPath, "Manuals", "Release Notes.txt") & """")
    End Sub

    ''' <summary>
    ''' Does nothing when CanUndo reports no step. After an undo, the button states, the layer list
    ''' (only if that window is loaded) and the viewport are refreshed, since the restored state may
    ''' change any of them.
    ''' </summary>
    Private Sub MnuUndo()
        If CanUndo() Then
            DoUndo()
            UpdateButtonStates()
            If IsFormLoaded(My.Forms.FrmLayers) Then My.Forms.FrmLayers.DisplayLayers()
            DrawViewport(VP, Pic1)
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as MnuUndo, but it checks and replays the redo side. The same three refreshes
    ''' follow so the screen matches the restored state.
    ''' </summary>
    Private Sub MnuRedo()
        If CanRedo() Then
            DoRedo()
            UpdateButtonStates()
            If IsFormLoaded(My.Forms.FrmLayers) Then My.Forms.FrmLayers.DisplayLayers()
            DrawViewport(VP, Pic1)
        End If
    End Sub

    ''' <summary>
    ''' tmrAction holds a single pending action. A second call before the tick replaces the first
    ''' action and parameter, so only the last request runs. For example, a Refresh followed within
    ''' 10 ms by Open_Recent_File runs only the open. iDelay is the timer interval in milliseconds
    ''' and must be at least 1.
    ''' </summary>
    Private Sub SetCallbackAction(ByVal iAction As CallbackActionType, ByVal iParameter As String, ByVal iDelay As Integer)
        ' The timer is stopped before the interval is changed, so re-enabling it below restarts
        ' the countdown from the full delay instead of continuing an older one.
        tmrAction.Enabled = False
        tmrAction.Interval = iDelay
        CallBackAction = iAction
        CallBackParameter = iParameter
        tmrAction.Enabled = True
    End Sub

    Private Sub TmrAction_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAction.Tick
        ' Disabled first so the action runs once per request rather than every interval.
        tmrAction.Enabled = False
        Select Case CallBackAction
            Case CallbackActionType.Refresh
                DrawViewport(VP, Pic1)
                ' On Refresh, the command preview is also rebuilt while a command is active,
                ' because redrawing the viewport alone does not restore it.
                If CMDActive Then UpdatePreview()
            Case CallbackActionType.Resize
                Form_Resize()
            Case CallbackActionType.Open_Recent_File
                ' CallBackParameter is only read by this case; it holds the path taken from the
                ' clicked recent-file item.
                OpenRecentDrawing(CallBackParameter)
        End Select
    End Sub

    ''' <summary>
    ''' Loads stored entries File01 to File30 and packs the non-empty ones into RecentFiles(1)
    ''' onward, closing gaps. For example, File01 "a", File02 empty and File03 "b" give
    ''' RecentFiles(1) "a", RecentFiles(2) "b" and "" in slots 3 to 30.
    ''' </summary>
    Private Sub GetRecentFiles()
        Dim i As Integer
        Dim j As Integer = 1
        For i = 1 To 30
            ' Format(i, "00") builds the key names File01 through File30. A missing key returns
            ' the default "", so it is skipped like an empty entry.
            Dim sFile As String = GetSetting("SketchNC.v1", "Recent Files", "File" & Format(i, "00"), "")
            If sFile <> "" Then
                RecentFiles(j) = sFile
                j = j + 1
            End If
        Next
        ' The slots after the last file are emptied, not left Nothing: AddRecentFile and
        ' RemoveRecentFile call ToUpper on every slot.
        For i = j To 30
            ' This loop always ends with slots 1 to 30 all set, which SaveRecentFiles depends on
            ' for its IsNothing check.
            RecentFiles(i) = ""
        Next
        ' UpdateRecentFiles rebuilds the menus and then saves, so loading also rewrites the stored
        ' keys in packed order.
        UpdateRecentFiles()
    End Sub

    Private Sub UpdateRecentFiles()
        ' Both lists are cleared and rebuilt from RecentFiles, keeping the menu and the toolbar
        ' drop-down identical and in slot order.
        MnuOpenRecentDrawing.DropDownItems.Clear()
        tbFileOpen.DropDownItems.Clear()
        For i As Integer = 0 To 30
            ' Slot 0 is checked too, although GetRecentFiles never fills it. A Nothing slot counts
            ' as equal to "" in this string comparison, so it adds no item.
            If RecentFiles(i) <> "" Then
                MnuOpenRecentDrawing.DropDownItems.Add(RecentFiles(i))
                tbFileOpen.DropDownItems.Add(RecentFiles(i))
            End If
        Next
        ' Every rebuild also persists the list, so callers that change RecentFiles and then call
        ' this need no separate save.
        SaveRecentFiles()
    End Sub

    ''' <summary>
    ''' Writes RecentFiles(1) to RecentFiles(30) to keys File01 onward. j only skips slots that are
    ''' Nothing.
    ''' </summary>
    Private Sub SaveRecentFiles()
        Dim i As Integer
        Dim j As Integer = 1
        For i = 1 To 30
            ' An empty string is not Nothing, so blank slots are still written, as "". After
            ' GetRecentFiles has run, all 30 keys are written, and the blank ones overwrite any
            ' older values in their keys.
            If Not IsNothing(RecentFiles(i)) Then
                SaveSetting("SketchNC.v1", "Recent Files", "File" & Format(j, "00"), RecentFiles(i))
                j = j + 1
            End If
        Next
    End Sub

End Class
