' Dispatches every menu item and the cleanup toolbar button to its action from one shared click
' handler. The handler upper-cases the sender's name and runs it through several Select Case
' blocks in turn, one each for file, edit, draw, translate, tools, view and help items. Each
' listed name appears in only one block, so a click runs one action. Most drawing, translate and
' tools items hand the control name to StartCommand, which starts an interactive command. The
' other items call their helper directly and redraw the viewport themselves when they change what
' is shown.
Option Compare Text

Imports SketchNC.modCommands
Imports SketchNC.modGeometryLayers
Imports SketchNC.modUndoRedo

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring sender as Object and reading sender.Name relies on late binding, so any control
    ''' added to this Handles list needs a Name that matches one of the upper-case literals below,
    ''' or its click does nothing.
    ''' </summary>
    Private Sub AllMenus_Click(sender As Object, e As EventArgs) Handles MnuNewDrawing.Click,
        MnuOpenDrawing.Click, MnuInsertDrawing.Click, MnuSaveDrawing.Click, MnuSaveDrawingAs.Click, MnuSaveSelected.Click, MnuPrint.Click, MnuExit.Click,
        MnuEditUndo.Click, MnuEditRedo.Click, MnuEditCut.Click, MnuEditCopy.Click, MnuEditPaste.Click, MnuEditDelete.Click, MnuEditGroupSelected.Click, MnuEditUngroupSelected.Click,
        MnuEditSelectAll.Click, MnuEditSelectChain.Click, MnuEditSelectLayer.Click, MnuEditSelectInsideProfile.Click, MnuEditSelectByColor.Click, MnuEditSelectByIndex.Click, MnuEditInvertSelection.Click, MnuEditPreferences.Click, MnuEdit3DconnexionSettings.Click,
        MnuDrawPolygon.Click, MnuDrawEllipseFromCenter.Click, MnuDrawEllipseFromCorner.Click, MnuDrawSketch.Click, MnuDrawPocketToolpath.Click, MnuDrawText.Click,
        MnuTranslateMove.Click, MnuTranslateCopy.Click, MnuTranslateOffset.Click, MnuTranslateMirror.Click, MnuTranslateRotate.Click, MnuTranslateScale.Click, MnuTranslateSetWorkZero.Click,
        MnuToolsChainSelected.Click, MnuToolsReverseChain.Click, MnuToolsMoveChainStart.Click, MnuToolsSplitChain.Click, MnuToolsJoinEntities.Click, MnuToolsFilletEntities.Click, MnuToolsExtendEntity.Click, MnuToolsAdjustRadius.Click, MnuToolsTrimEntity.Click, MnuToolsSplitEntity.Click, MnuToolsSplitAtMidpoint.Click, MnuToolsBreakArcs.Click, MnuToolsMovePoint.Click, MnuToolsMeasurePoints.Click,
        MnuViewZoomWindow.Click, MnuViewZoomExtents.Click, MnuViewZoomSelected.Click, MnuViewZoomIn.Click, MnuViewZoomOut.Click, MnuViewPan.Click,
        MnuHelpSketchNCHelp.Click, MnuHelpReleaseNotes.Click, MnuHelpAboutSketchNC.Click,
        MnuEditHealGaps.Click, MnuEditJoinColinearCocircularSegments.Click, MnuEditRemoveZeroLengthEntities.Click, MnuEditRemoveDuplicateEntities.Click, MnuEditChainTheDrawing.Click,
        tbToolsCleanup.ButtonClick,
        MnuCleanupHealGaps.Click, MnuCleanupJoinColinear.Click, MnuCleanupRemoveZeroLengthEntities.Click, MnuCleanupRemoveDuplicateEntities.Click, MnuCleanupChainTheDrawing.Click,
        MnuViewDrawingProperties.Click, MnuDrawRasterFill.Click, MnuViewShowNCProgram.Click,
        MnuToolsBooleanUnion.Click, MnuToolsBooleanDifference.Click, MnuToolsBooleanIntersection.Click,
        MnuViewSelectedProperties.Click, MnuDrawVCarveToolpath.Click, MnuToolsMeasureAngle.Click, MnuFontManager.Click, MnuClearRecent.Click,
        MnuDrawStraightSlot.Click, MnuDrawCircularSlot.Click, MnuSaveSelectedAsSymbol.Click, MnuInsertSymbol.Click,
        MnuDrawPoint.Click, MnuDrawPointAtEnd.Click, MnuDrawPointAtCenter.Click, MnuDrawPointsOnLineOrArc.Click,
        MnuDrawLine.Click, MnuDrawLinePerpendicular.Click, MnuDrawLineTangent.Click, MnuDrawBisectorLine.Click, MnuDrawLineBestFit.Click,
        MnuDrawRectangle.Click, MnuDrawRectangle3Point.Click, MnuDrawRectangleFromCenter.Click, MnuDrawRectangleFromEnd.Click, MnuDrawBoundingRectangle.Click,
        MnuDrawCircle.Click, MnuDrawCircleFromDiameter.Click, MnuDrawCircleFrom3Points.Click, MnuDrawCircleTangentToTwoEntities.Click, MnuDrawCircleTangentToThreeEntities.Click, MnuDrawCircleFitInsideProfile.Click,
        MnuToolsUnifyChainDirections.Click,
        MnuDrawDimensionHorizontal.Click, MnuDrawDimensionVertical.Click, MnuDrawDimensionParallel.Click, MnuDrawLeaderArrow.Click, MnuDrawDimensionRadius.Click, MnuDrawDimensionDiameter.Click, MnuDrawDimensionAngle.Click,
        MnuDrawArcCW.Click, MnuDrawArcCWFrom3Points.Click, MnuDrawArcCCW.Click, MnuDrawArcCCWFrom3Points.Click, MnuDrawArcThroughPoints.Click,
        MnuEditSelectIntersecting.Click, MnuEditSelectOpenEnded.Click, MnuRunVBScript.Click, MnuOpenScriptEditor.Click, MnuEditSelectSpiralArcs.Click,
        MnuToolsCreateDogbone.Click, MnuToolsChamferEntities.Click, MnuEditSelectNext.Click, MnuViewWindowSnap.Click

        ' The name is upper-cased so it can be compared with the upper-case literals; Option
        ' Compare Text already makes these comparisons ignore case.
        Select Case sender.Name.ToUpper
            Case "MNUNEWDRAWING"
                MnuFileNewProject()
            Case "MNUOPENDRAWING"
                ' Open passes False and both insert items pass True, so inserting a drawing and
                ' inserting a symbol share one loading path.
                MnuOpenProject(False)
            Case "MNUINSERTDRAWING"
                MnuOpenProject(True)
            Case "MNUINSERTSYMBOL"
                MnuOpenProject(True)
            Case "MNUOPENSCRIPTEDITOR"
                ShowForm(FrmScriptEditor)
            Case "MNURUNVBSCRIPT"
                ExecuteScriptFile()
            Case "MNUCLEARRECENT"
                ClearRecentFiles()
            Case "MNUSAVEDRAWING"
                SaveProject()
            Case "MNUSAVEDRAWINGAS"
                SaveProjectAs()
            Case "MNUSAVESELECTED"
                SaveSelectedAs()
            Case "MNUSAVESELECTEDASSYMBOL"
                ' Saving the selection and saving it as a symbol both call SaveSelectedAs; nothing
                ' here tells the two items apart.
                SaveSelectedAs()
            Case "MNUFONTMANAGER"
                ShowForm(FrmFontManager)
            Case "MNUPRINT"
                ' ShowDialog is modal, so this handler waits here until the print preview closes.
                FrmPrintPreview.ShowDialog()
            Case "MNUEXIT"
                Me.Close()
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUEDITUNDO"
                MnuUndo()
            Case "MNUEDITREDO"
                MnuRedo()
            Case "MNUEDITCUT"
                ' Cut changes the drawing, so the viewport is redrawn afterwards; Copy leaves the
                ' drawing as it is and skips the redraw.
                CMDCut()
                DrawViewport(VP, Pic1, Nothing)
            Case "MNUEDITCOPY"
                CMDCopy()
            Case "MNUEDITPASTE"
                CMDPaste()
            Case "MNUEDITDELETE"
                ' DeleteSelected works on gFile directly, and the undo entry is pushed afterwards.
                DeleteSelected(gFile)
                ' The undo entry and edit flag are set only if the entities or layers actually
                ' changed, so Delete with nothing selected adds no undo step and does not mark the
                ' drawing as edited. Or evaluates both calls even when the first is True.
                If DrawingChanged() Or LayersChanged() Then
                    PushToUndoStack(cmdType.CMD_DELETE)
                    SetEditFlag(True)
                End If
                ' The redraw runs whether or not anything was deleted.
                DrawViewport(VP, Pic1, Nothing)
            Case "MNUEDITGROUPSELECTED"
                CMDGroupSelected()
            Case "MNUEDITUNGROUPSELECTED"
                CMDUngroupSelected()
            Case "MNUEDITSELECTALL"
                CMDSelectAll()
            Case "MNUEDITSELECTCHAIN"
                ' Chain selection goes through CMDCommandStart with its command type rather than
                ' StartCommand, unlike the other select items.
                CMDCommandStart(cmdType.CMD_SELECT_CHAIN, True)
            Case "MNUEDITSELECTLAYER"
                ' SelectLayer only changes the selection state, so the viewport is redrawn to show
                ' the newly selected entities.
                SelectLayer(ActiveLayer)
                DrawViewport(VP, Pic1, Nothing)
            Case "MNUEDITSELECTINSIDEPROFILE"
                CMDSelectInsideProfile()
            Case "MNUEDITSELECTINTERSECTING"
                ' Select Intersecting is the only Edit item routed through StartCommand by its
                ' control name.
                StartCommand(sender.Name)
            Case "MNUEDITSELECTOPENENDED"
                CMDSelectOpenEnded()
            Case "MNUEDITSELECTSPIRALARCS"
                CMDSelectSpiralArcs()
            Case "MNUEDITSELECTBYCOLOR"
                CMDSelectByColor()
            Case "MNUEDITSELECTBYINDEX"
                CMDSelectByIndex()
            Case "MNUEDITSELECTNEXT"
                CMDSelectNext()
            Case "MNUEDITINVERTSELECTION"
                CMDSelectionInvert()
            Case "MNUEDITPREFERENCES"
                ShowForm(FrmPreferences)
            Case "MNUEDIT3DCONNEXIONSETTINGS"
                ShowForm(frm3DConnexionSetup)
            Case "TBTOOLSCLEANUP"
                ' The toolbar button turns on all five cleanup flags. Each menu item below turns
                ' on only one, in the order heal gaps, join colinear, remove zero length, remove
                ' duplicates and chain, matching its cmdType.
                CMDCleanup(cmdType.CMD_CLEANUP, True, True, True, True, True)
            ' The Cleanup menu and the Edit menu both have an item for each cleanup pass, so every
            ' case lists both names.
            Case "MNUCLEANUPHEALGAPS", "MNUEDITHEALGAPS"
                CMDCleanup(cmdType.CMD_CLEANUP_HEAL_GAPS, True, False, False, False, False)
            Case "MNUCLEANUPJOINCOLINEAR", "MNUEDITJOINCOLINEARCOCIRCULARSEGMENTS"
                CMDCleanup(cmdType.CMD_CLEANUP_JOIN_COLINEAR, False, True, False, False, False)
            Case "MNUCLEANUPREMOVEZEROLENGTHENTITIES", "MNUEDITREMOVEZEROLENGTHENTITIES"
                CMDCleanup(cmdType.CMD_CLEANUP_REMOVE_ZERO_LENGTH, False, False, True, False, False)
            Case "MNUCLEANUPREMOVEDUPLICATEENTITIES", "MNUEDITREMOVEDUPLICATEENTITIES"
                CMDCleanup(cmdType.CMD_CLEANUP_REMOVE_DUPLICATES, False, False, False, True, False)
            Case "MNUCLEANUPCHAINTHEDRAWING", "MNUEDITCHAINTHEDRAWING"
                CMDCleanup(cmdType.CMD_CLEANUP_CHAIN, False, False, False, False, True)
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUDRAWPOINT", _
            "MNUDRAWPOINTATCENTER", "MNUDRAWPOINTATEND", "MNUDRAWPOINTSONLINEORARC", _
            "MNUDRAWLINE", "MNUDRAWLINEPERPENDICULAR", "MNUDRAWLINETANGENT", "MNUDRAWBISECTORLINE", "MNUDRAWLINEBESTFIT", _
            "MNUDRAWRECTANGLE", "MNUDRAWRECTANGLE3POINT", "MNUDRAWRECTANGLEFROMCENTER", "MNUDRAWRECTANGLEFROMEND", "MNUDRAWBOUNDINGRECTANGLE", "MNUDRAWPOLYGON", _
            "MNUDRAWSTRAIGHTSLOT", "MNUDRAWCIRCULARSLOT", _
            "MNUDRAWLEADERARROW", "MNUDRAWDIMENSIONHORIZONTAL", "MNUDRAWDIMENSIONVERTICAL", "MNUDRAWDIMENSIONPARALLEL", "MNUDRAWDIMENSIONDIAMETER", "MNUDRAWDIMENSIONRADIUS", "MNUDRAWDIMENSIONANGLE", _
            "MNUDRAWCIRCLE", "MNUDRAWCIRCLEFROMDIAMETER", "MNUDRAWCIRCLEFROM3POINTS", "MNUDRAWCIRCLETANGENTTOTWOENTITIES", "MNUDRAWCIRCLETANGENTTOTHREEENTITIES", "MNUDRAWCIRCLEFITINSIDEPROFILE", _
            "MNUDRAWELLIPSEFROMCENTER", "MNUDRAWELLIPSEFROMCORNER", _
            "MNUDRAWARCCW", "MNUDRAWARCCWFROM3POINTS", "MNUDRAWARCCCW", "MNUDRAWARCCCWFROM3POINTS", "MNUDRAWARCTHROUGHPOINTS", _
            "MNUDRAWRASTERFILL", "MNUDRAWSKETCH", "MNUDRAWPOCKETTOOLPATH", "MNUDRAWTEXT", "MNUDRAWVCARVETOOLPATH"
                ' StartCommand gets the control's own name, not the upper-cased copy, so the name
                ' keeps its original casing.
                StartCommand(sender.Name)
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUTRANSLATEMOVE", "MNUTRANSLATECOPY", "MNUTRANSLATEOFFSET", "MNUTRANSLATEMIRROR", "MNUTRANSLATEROTATE", "MNUTRANSLATESCALE", "MNUTRANSLATESETWORKZERO"
                ' Translate items go through the same StartCommand path as the drawing items.
                StartCommand(sender.Name)
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUTOOLSCHAINSELECTED", _
            "MNUTOOLSREVERSECHAIN", "MNUTOOLSMOVECHAINSTART", "MNUTOOLSSPLITCHAIN", _
            "MNUTOOLSJOINENTITIES", "MNUTOOLSCREATEDOGBONE", "MNUTOOLSFILLETENTITIES", "MNUTOOLSCHAMFERENTITIES", "MNUTOOLSEXTENDENTITY", "MNUTOOLSADJUSTRADIUS", "MNUTOOLSTRIMENTITY", "MNUTOOLSSPLITENTITY", "MNUTOOLSSPLITATMIDPOINT", "MNUTOOLSBREAKARCS", "MNUTOOLSMOVEPOINT", _
            "MNUTOOLSMEASUREPOINTS", "MNUTOOLSMEASUREANGLE", "MNUTOOLSBOOLEANUNION", "MNUTOOLSBOOLEANINTERSECTION", "MNUTOOLSBOOLEANDIFFERENCE", _
            "MNUTOOLSUNIFYCHAINDIRECTIONS"
                ' Chain tools, entity edits, measuring and boolean operations all start as
                ' commands named after their menu item.
                StartCommand(sender.Name)
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUVIEWZOOMWINDOW"
                MnuZoomWindow()
            Case "MNUVIEWZOOMEXTENTS"
                ' Zoom Extents passes False and Zoom Selected passes True to the same
                ' ZoomWindowExtents call.
                ZoomWindowExtents(VP, Pic1, False)
            Case "MNUVIEWZOOMSELECTED"
                ZoomWindowExtents(VP, Pic1, True)
            Case "MNUVIEWZOOMIN"
                ' Zoom in uses 1.1 and zoom out 0.91, which is close to 1/1.1. One step in
                ' followed by one step out gives 1.1 × 0.91 = 1.001, so the scale ends up almost
                ' where it started.
                ZoomIn(1.1F, 0, 0)
            Case "MNUVIEWZOOMOUT"
                ZoomIn(0.91F, 0, 0)
            Case "MNUVIEWPAN"
                MnuPan()
            Case "MNUVIEWDRAWINGPROPERTIES"
                CMDDrawingProperties()
            Case "MNUVIEWSELECTEDPROPERTIES"
                CMDEntityProperties()
            Case "MNUVIEWWINDOWSNAP"
                ' Each click cycles the snap mode Left → Float → Right → Left. Any other stored
                ' value resets to Float, so a bad saved setting recovers on the next click.
                Select Case CurCFG.WindowSnap
                    Case WindowSnapEnum.Left
                        CurCFG.WindowSnap = WindowSnapEnum.Float
                    Case WindowSnapEnum.Float
                        CurCFG.WindowSnap = WindowSnapEnum.Right
                    Case WindowSnapEnum.Right
                        CurCFG.WindowSnap = WindowSnapEnum.Left
                    Case Else
                        CurCFG.WindowSnap = WindowSnapEnum.Float
                End Select
                ' Changing CurCFG alone does not move the window; SetWindowSnapStatus applies the
                ' new mode.
                SetWindowSnapStatus(CurCFG.WindowSnap)
            Case "MNUVIEWSHOWNCPROGRAM"
                ' The NC program item toggles FrmEdit: if the form is loaded it is closed,
                ' otherwise it is shown. The check mark is set to match on each click.
                If IsFormLoaded(FrmEdit) Then
                    FrmEdit.Close()
                    MnuViewShowNCProgram.Checked = False
                Else
                    ShowForm(FrmEdit)
                    MnuViewShowNCProgram.Checked = True
                End If
        End Select

        Select Case sender.Name.ToUpper
            Case "MNUHELPSKETCHNCHELP"
                MnuHelpShowHelp()
            Case "MNUHELPRELEASENOTES"
                MnuHelpShowReleaseNotes()
            Case "MNUHELPABOUTSKETCHNC"
                ' The About item shows frmSplash as a modal dialog.
                frmSplash.ShowDialog()
        End Select
    End Sub
End Class
