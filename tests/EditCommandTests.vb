''' <summary>
''' Edit, Tools, Translate and toolpath commands, started from their menu items and toolbar buttons
''' and given their picks and values through the command line (x,y points and option letters) or
''' CMDClick / CMDOption, as the drawing area passes mouse clicks.
''' </summary>
Public Class EditCommandTests

    ''' <summary>An empty drawing with no command active.</summary>
    Private Shared Function Start() As SketchNC.frmMain
        App.NewDrawing()
        Return App.Main
    End Function

    ''' <summary>Makes the drawing as it is the undo baseline, as opening a drawing does.</summary>
    Private Shared Sub Baseline()
        ClearUndoStack()
        PushToUndoStack(cmdType.CMD_NONE)
    End Sub

    ''' <summary>A closed counter-clockwise square chain of four lines.</summary>
    Private Shared Sub Square(x As Double, y As Double, s As Double)
        AddLine(x, y, x + s, y) : AddLine(x + s, y, x + s, y + s) : AddLine(x + s, y + s, x, y + s) : AddLine(x, y + s, x, y)
    End Sub

    Private Shared Sub Circle(x As Double, y As Double, r As Double)
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(x, y), r))
    End Sub

    ''' <summary>Types text after the command line prompt, in place of any earlier entry, and presses Enter.</summary>
    Private Shared Sub Typed(s As String)
        Dim f = App.Main
        f.txtCMD.Text = Left(f.txtCMD.Text, CMDLength) & s
        Raise(f.txtCMD, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    Private Shared Function Selected() As GeometryEntity()
        Return GetSelection(gFile)
    End Function

    Private Shared Sub AssertPt(x As Double, y As Double, p As dPoint)
        Assert.Equal(x, p.X, 3)
        Assert.Equal(y, p.Y, 3)
    End Sub

    <Fact>
    Public Sub EditMenuAndToolbarUndoRedoClipboardDeleteGroupAndCleanup()
        Dim f = Start()
        Square(0, 0, 10)
        Baseline()

        gFile(1).Selected = True
        f.MnuEditCut.PerformClick()
        Assert.Equal(3, UBound(gFile))
        f.MnuEditUndo.PerformClick()
        Assert.Equal(4, UBound(gFile))
        f.tbEditRedo.PerformClick()
        Assert.Equal(3, UBound(gFile))
        f.MnuEditPaste.PerformClick()
        Assert.Equal(4, UBound(gFile))
        AssertPt(10, 0, gFile(4).EndPt)
        Assert.True(gFile(4).Selected)
        f.tbEditCopy.PerformClick()
        f.tbEditPaste.PerformClick()
        Assert.Equal(5, UBound(gFile))
        ' a line copied from a second layer pastes into a drawing of one layer on that layer
        ReDim Preserve DXFLayers(1)
        DXFLayers(1) = DXFLayers(0)
        gFile(5).Layer = 1
        f.tbEditCopy.PerformClick()
        Start()
        f.tbEditPaste.PerformClick()
        Assert.Equal(0, gFile(1).Layer)
        Start()
        Square(0, 0, 10)
        AddLine(0, 0, 10, 0)
        Baseline()
        gFile(5).Selected = True

        f.MnuEditDelete.PerformClick()
        Assert.Equal(4, UBound(gFile))
        Assert.Equal(cmdType.CMD_DELETE, CanUndo())

        gFile(1).Selected = True : gFile(2).Selected = True
        f.MnuEditGroupSelected.PerformClick()
        Assert.True(gFile(1).Group > 0)
        Assert.Equal(gFile(1).Group, gFile(2).Group)
        Assert.Equal(0, gFile(3).Group)
        f.MnuEditUngroupSelected.PerformClick()
        Assert.Equal(0, gFile(1).Group)

        ' the Cleanup button runs all five passes: join colinear, zero length, duplicates, chain, gaps
        Start()
        AddLine(0, 0, 5, 0) : AddLine(5, 0, 10, 0) : AddLine(3, 3, 3, 3) : AddLine(10, 10, 10, 0) : AddLine(10, 0, 10, 10) : AddLine(10.001, 10, 0, 10)
        Baseline()
        f.tbToolsCleanup.PerformButtonClick()
        Assert.Equal(3, UBound(gFile))
        AssertPt(0, 0, gFile(1).StartPt)
        AssertPt(10, 0, gFile(1).EndPt)
        AssertPt(10, 0, gFile(2).StartPt)
        Assert.Equal(gFile(2).EndPt, gFile(3).StartPt)
        Assert.Contains("1 endpoint was moved", f.stMessage.Text)
        Assert.Equal(cmdType.CMD_CLEANUP, CanUndo())
        f.MnuEditUndo.PerformClick()
        Assert.Equal(6, UBound(gFile))
        f.MnuCleanupRemoveZeroLengthEntities.PerformClick()
        Assert.Equal(5, UBound(gFile))
        f.MnuEditRemoveDuplicateEntities.PerformClick()
        Assert.Equal(4, UBound(gFile))

        ' two 120 degree arcs of one circle join into the 240 degree arc about its centre, and
        ' arcs whose centres differ a little into one arc that ends on its circle
        Dim c = 10 * Math.Cos(2 * Math.PI / 3), s = 10 * Math.Sin(2 * Math.PI / 3)
        For Each centre2 In {New dPoint(0, 0), New dPoint(0.1, 0)}
            Start()
            AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(10, 0), New dPoint(c, s), New dPoint(0, 0)))
            AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(c, s), New dPoint(c, -s), centre2))
            gFile(2).EndPt = New dPoint(centre2.X + gFile(2).StartRadius * Math.Cos(4 * Math.PI / 3), -gFile(2).StartRadius * Math.Sin(2 * Math.PI / 3))
            Baseline()
            f.tbToolsCleanup.PerformButtonClick()
            Assert.Equal(1, UBound(gFile))
            Assert.Equal(gFile(1).StartRadius, gFile(1).EndRadius, 3)
            Assert.InRange(gFile(1).Center.DistanceTo(centre2), 0, 0.2)
            Assert.Equal(4 * Math.PI / 3, gFile(1).SweepAngle, 1)
        Next
    End Sub

    <Fact>
    Public Sub EditSelectionsPickChainsLayersProfilesIntersectionsAndColours()
        Dim f = Start()
        Square(0, 0, 10) : Circle(5, 5, 2) : AddLine(20, -5, 20, 5) : AddLine(15, 0, 25, 0)
        gFile(2).Color = 255
        Baseline()

        f.tbEditSelectAll.PerformClick()
        Assert.Equal(7, Selected().Length - 1)
        f.MnuEditInvertSelection.PerformClick()
        Assert.Equal(0, Selected().Length - 1)

        f.tbEditSelectChain.PerformClick()
        Typed("5,0")
        Assert.True(gFile(1).Selected And gFile(4).Selected And Not gFile(5).Selected)
        f.MnuEditSelectLayer.PerformClick()
        Assert.Equal(7, Selected().Length - 1)

        UnselectAll(gFile)
        f.MnuEditSelectInsideProfile.PerformClick()
        Typed("0,5")
        Assert.True(gFile(5).Selected)
        Assert.Equal(1, Selected().Length - 1)

        ' picks the vertical line, then a click on empty space selects what crosses it
        UnselectAll(gFile)
        f.MnuEditSelectIntersecting.PerformClick()
        Typed("20,3")
        Typed("50,50")
        Assert.True(gFile(7).Selected And Not gFile(6).Selected)
        Assert.Equal(1, Selected().Length - 1)

        UnselectAll(gFile)
        f.MnuEditSelectOpenEnded.PerformClick()
        Assert.True(gFile(6).Selected And gFile(7).Selected)
        Assert.Equal(2, Selected().Length - 1)

        UnselectAll(gFile)
        f.MnuEditSelectByColor.PerformClick()
        Typed("10,5")
        Assert.True(gFile(2).Selected)
        Assert.Equal(1, Selected().Length - 1)

        ' Select Next adds the entity after the one it selected last
        UnselectAll(gFile)
        f.MnuEditSelectNext.PerformClick()
        Dim n = CInt(Val(f.stMessage.Text.Substring(f.stMessage.Text.IndexOf("#") + 1)))
        f.MnuEditSelectNext.PerformClick()
        Assert.Equal("Selected entity index #" & Math.Min(n + 1, 7), f.stMessage.Text)
        Assert.True(gFile(n).Selected And gFile(Math.Min(n + 1, 7)).Selected)
    End Sub

    <Fact>
    Public Sub ToolsChainBooleanSplitTrimJoinExtendAndCorners()
        Dim f = Start()
        ' chaining: lines out of order become one chain; reverse; unify; move start
        AddLine(0, 0, 10, 0) : AddLine(10, 10, 0, 10) : AddLine(10, 0, 10, 10) : AddLine(0, 10, 0, 0)
        Baseline()
        SelectAll(gFile)
        f.MnuToolsChainSelected.PerformClick()
        AssertPt(10, 10, gFile(3).StartPt)
        f.tbToolsReverseChain.PerformClick()
        Typed("5,0")
        AssertPt(0, 10, gFile(1).EndPt)
        f.MnuToolsUnifyChainDirections.PerformClick()
        CMDOption("W")
        Typed("5,0")
        Typed("50,50")
        AssertPt(10, 0, gFile(1).EndPt)
        f.tbToolsChainStartPt.PerformClick()
        CMDClick(10, 10, 0, False)
        AssertPt(10, 10, gFile(1).StartPt)

        ' booleans of two overlapping squares: the union is one closed outline of eight lines
        Dim booleans As ToolStripItem() = {f.MnuToolsBooleanUnion, f.tbToolsBooleanDifference, f.MnuToolsBooleanIntersection}
        Dim counts = {8, 6, 4}, widths = {15.0, 10.0, 5.0}
        For i = 0 To 2
            Start()
            Square(0, 0, 10) : Square(5, 5, 10)
            Baseline()
            booleans(i).PerformClick()
            Typed("5,0")
            Typed("10,15")
            Assert.False(CMDActive)
            Assert.Equal(counts(i), UBound(gFile))
            Assert.True(IsChainClosed(1))
            Assert.Equal(widths(i), GetExtents(gFile).Width, 6)
        Next

        ' split at a point, at the midpoint, and where entities cross; trim; join; extend by length
        Start()
        AddLine(0, 0, 10, 0) : AddLine(5, -5, 5, 5)
        Baseline()
        f.MnuToolsSplitEntity.PerformClick()
        Typed("2,0")
        Typed("4,0")
        TerminateCommand(False)
        AssertPt(4, 0, gFile(1).EndPt)
        AssertPt(4, 0, gFile(2).StartPt)
        UnselectAll(gFile)
        gFile(3).Selected = True
        f.tbToolsSplitMid.PerformClick()
        AssertPt(5, 0, gFile(3).EndPt)
        f.tbToolsSplitGeometry.PerformClick()
        Typed("7,0")
        Typed("50,50")
        Assert.Equal(5, UBound(gFile))
        Assert.Contains("new entities", f.stMessage.Text)
        ' a point selected with a line stays in the drawing
        Start()
        AddLine(0, 0, 10, 0) : AddEntity(New GeometryEntity(entType.Point, New dPoint(3, 3), New dPoint(3, 3), Nothing, 0, 0, -1))
        SelectAll(gFile)
        f.tbToolsSplitMid.PerformClick()
        Assert.Equal(3, UBound(gFile))
        AssertPt(3, 3, gFile(3).StartPt)
        ' a crossing at the origin is split too
        Start()
        AddLine(-5, 3, 5, 3) : AddLine(0, -5, 0, 5) : AddLine(-5, 0, 5, 0)
        Assert.Equal(2, UBound(SplitGeometry(gFile)))
        Assert.Equal(7, UBound(gFile))

        Start()
        AddLine(0, 0, 10, 0) : AddLine(5, -5, 5, 5) : AddLine(20, 0, 24, 0) : AddLine(25, 1, 25, 10)
        Baseline()
        f.MnuToolsTrimEntity.PerformClick()
        Typed("5,-3")
        Typed("8,0")
        TerminateCommand(False)
        AssertPt(5, 0, gFile(1).EndPt)
        f.tbToolsJoin.PerformClick()
        Typed("22,0")
        Typed("25,5")
        TerminateCommand(False)
        AssertPt(25, 0, gFile(3).EndPt)
        AssertPt(25, 0, gFile(4).StartPt)
        f.tbToolsExtend.PerformClick()
        Typed("25,9")
        Typed("L12")
        TerminateCommand(False)
        AssertPt(25, 12, gFile(4).EndPt)
        ' a circle drawn after two lines trims the middle out of both
        Start()
        AddLine(0, 0, 10, 0) : AddLine(0, 5, 10, 5) : Circle(5, 2.5, 4)
        Baseline()
        f.MnuToolsTrimEntity.PerformClick()
        Typed("9,2.5")
        Typed("5,0")
        Typed("5,5")
        TerminateCommand(False)
        Assert.Equal(5, UBound(gFile))
        AssertPt(1.8775, 5, gFile(3).EndPt)

        ' fillet, chamfer and dogbone of two meeting lines; each adds its entity and trims both
        Dim corners As ToolStripItem() = {f.MnuToolsFilletEntities, f.tbToolsChamfer, f.MnuToolsCreateDogbone}
        Dim values = {"R2", "L2", "R1"}
        Dim undos = {cmdType.CMD_FILLET, cmdType.CMD_CHAMFER, cmdType.CMD_CREATE_DOGBONE}
        For i = 0 To 2
            Start()
            AddLine(0, 0, 10, 0) : AddLine(10, 0, 10, 10)
            Baseline()
            corners(i).PerformClick()
            Typed("5,0")
            Typed("10,5")
            ' a typed radius or length takes the corner nearest the mouse
            MouseCurrentX = 9 : MouseCurrentY = 1
            Typed(values(i))
            If i = 2 Then Typed("9,1")
            TerminateCommand(False)
            Assert.Equal(3, UBound(gFile))
            Assert.Equal(gFile(3).EndPt, gFile(1).EndPt)
            Assert.Equal(gFile(3).StartPt, gFile(2).StartPt)
            Assert.Equal(undos(i), CanUndo())
            If i < 2 Then AssertPt(8, 0, gFile(1).EndPt) : AssertPt(10, 2, gFile(2).StartPt)
            If i = 0 Then AssertPt(8, 2, gFile(3).Center)
        Next
        ' the dogbone arc of radius 1 reaches into the corner along the bisector
        Assert.True(gFile(3).IsArc())
        Assert.Equal(1.0, gFile(3).Center.DistanceTo(New dPoint(10, 0)), 3)
        ' two lines that both start at the corner: the arc joins their new starts
        Start()
        AddLine(10, 0, 0, 0) : AddLine(10, 0, 10, 10)
        f.MnuToolsCreateDogbone.PerformClick()
        Typed("5,0")
        Typed("10,5")
        MouseCurrentX = 9 : MouseCurrentY = 1
        Typed("R1")
        Typed("9,1")
        TerminateCommand(False)
        Assert.Equal(gFile(3).StartPt, gFile(1).StartPt)
        Assert.Equal(gFile(3).EndPt, gFile(2).StartPt)

        ' adjust the radius of a circle and an arc; break an arc into lines; move an end point
        Start()
        Circle(0, 0, 5)
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(10, 0), New dPoint(0, 10), New dPoint(0, 0)))
        Baseline()
        f.tbToolsAdjustRadius.PerformClick()
        Typed("5,0")
        Typed("R3")
        Assert.Equal(3, gFile(1).StartRadius, 6)
        Typed("7.0710678,7.0710678")
        Typed("R12")
        TerminateCommand(False)
        Assert.Equal(12, gFile(2).StartRadius, 6)
        AssertPt(10, 0, gFile(2).StartPt)
        gFile(2).Selected = True
        f.MnuToolsBreakArcs.PerformClick()
        Assert.True(UBound(gFile) > 3)
        Assert.Equal(entType.Feed, gFile(2).Type)
        AssertPt(0, 10, gFile(UBound(gFile)).EndPt)
        ' a circle starting at its top is given the clicked radius, starting on +X
        Start()
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(0, 30), New dPoint(0, 30), New dPoint(0, 20)))
        f.tbToolsAdjustRadius.PerformClick()
        Typed("0,30")
        Typed("4,20")
        TerminateCommand(False)
        Assert.Equal(4, gFile(1).StartRadius, 6)
        AssertPt(4, 20, gFile(1).EndPt)
        ' an arc of three quarters of a turn keeps its long way round at the typed radius
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(25, 0), New dPoint(20, -5), New dPoint(20, 0)))
        f.tbToolsAdjustRadius.PerformClick()
        Typed("15,0")
        Typed("R5")
        TerminateCommand(False)
        AssertPt(20, 0, gFile(2).Center)

        Start()
        AddLine(0, 0, 10, 0) : AddLine(10, 0, 10, 10)
        Baseline()
        f.tbToolsMovePoint.PerformClick()
        CMDClick(10, 0, 0, False)
        Typed("12,1")
        AssertPt(12, 1, gFile(1).EndPt)
        AssertPt(12, 1, gFile(2).StartPt)

        ' measures show in the entity information
        f.MnuToolsMeasurePoints.PerformClick()
        Typed("0,0")
        Typed("3,4")
        Assert.Equal(5, Val(SketchNC.My.MyProject.Forms.FrmObjectProperties.txtLength.Text), 3)
        f.tbToolsMeasureAngle.PerformClick()
        Typed("0,0")
        Typed("1,0")
        ' the angle to the third point is read where the mouse is
        MouseCurrentX = 1 : MouseCurrentY = 1
        Typed("1,1")
        Assert.Equal(45, Val(SketchNC.My.MyProject.Forms.FrmObjectProperties.txtAngle.Text), 3)
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub TranslateMovesCopiesOffsetsMirrorsRotatesScalesAndSetsWorkZero()
        Dim f = Start()
        CurCFG.CopyGeometry = False
        Square(0, 0, 10)
        Baseline()
        SelectAll(gFile)
        f.MnuTranslateMove.PerformClick()
        Typed("0,0")
        Typed("5,5")
        AssertPt(5, 5, gFile(1).StartPt)
        f.tbTranslateCopy.PerformClick()
        Typed("0,0")
        Typed("20,0")
        TerminateCommand(False)
        Assert.Equal(8, UBound(gFile))
        AssertPt(25, 5, gFile(5).StartPt)
        f.MnuEditUndo.PerformClick()
        f.MnuEditUndo.PerformClick()
        AssertPt(0, 0, gFile(1).StartPt)

        ' an outward offset of the closed square is a larger closed outline
        SelectAll(gFile)
        f.tbTranslateOffset.PerformClick()
        Typed("D1")
        Typed("5,-3")
        Dim e = GetExtents(Selected())
        AssertPt(-1, -1, e.mP)
        AssertPt(11, 11, e.pP)
        Assert.Equal(12, UBound(gFile))

        For Each t In {"Mirror", "Rotate", "Scale"}
            Start()
            AddLine(1, 0, 2, 0)
            Baseline()
            SelectAll(gFile)
            Select Case t
                Case "Mirror" : f.MnuTranslateMirror.PerformClick() : Typed("0,0") : Typed("0,10")
                Case "Rotate" : f.tbTranslateRotate.PerformClick() : Typed("0,0") : Typed("A90")
                Case "Scale" : f.MnuTranslateScale.PerformClick() : Typed("0,0") : Typed("S2")
            End Select
            Assert.False(CMDActive)
            Select Case t
                Case "Mirror" : AssertPt(-1, 0, gFile(1).StartPt) : AssertPt(-2, 0, gFile(1).EndPt)
                Case "Rotate" : AssertPt(0, 1, gFile(1).StartPt) : AssertPt(0, 2, gFile(1).EndPt)
                Case "Scale" : AssertPt(2, 0, gFile(1).StartPt) : AssertPt(4, 0, gFile(1).EndPt)
            End Select
        Next

        f.MnuTranslateSetWorkZero.PerformClick()
        Typed("3,4")
        AssertPt(3, 4, WorkZeroPt)
        WorkZeroPt = New dPoint(0, 0)
    End Sub

    <Fact>
    Public Sub PocketVCarveAndRasterFillMakeTheirToolpaths()
        Dim f = Start()
        ' a pocket around a round island: the passes keep the tool (radius 1) off the island and wall
        Square(0, 0, 20) : Circle(10, 10, 3)
        Baseline()
        PREFS.PocketingMethod = False
        f.MnuDrawPocketToolpath.PerformClick()
        Typed("T2")
        Typed("F0")
        Typed("5,0")
        Typed("13,10")
        Typed("50,50")
        Assert.False(CMDActive)
        Assert.True(UBound(gFile) > 15)
        For i = 6 To UBound(gFile)
            Dim g = gFile(i)
            Assert.True(g.Group > 0)
            Dim d As Double = If(g.IsLine(), GetClosestDistL(g, New dPoint(10, 10)), GetClosestDistA(g, New dPoint(10, 10)))
            Assert.True(d >= 4 - 0.001, "pass " & i & " at " & d & " from the island centre")
        Next
        Dim ext = GetExtents(gFile.Skip(5).ToArray())
        AssertPt(1, 1, ext.mP)
        AssertPt(19, 19, ext.pP)

        ' the older method runs Pocket\pocket.exe on a DXF of the chain and reads its G-code back
        Start()
        Square(0, 0, 20)
        Baseline()
        PREFS.PocketingMethod = True
        Try
            f.tbDrawPocket.PerformClick()
            Typed("5,0")
            Typed("50,50")
        Finally
            PREFS.PocketingMethod = False
        End Try
        Assert.Equal(8, UBound(gFile))
        Assert.True(gFile(5).Group > 0)
        AssertPt(0, 0, gFile(5).StartPt)
        AssertPt(20, 20, gFile(6).EndPt)

        ' raster fill at stepover 2 across a 10 square: cuts at 2, 4, 6 and 8, back and forth
        Start()
        Square(0, 0, 10)
        Baseline()
        f.tbDrawRasterFill.PerformClick()
        Typed("S2")
        Typed("A0")
        Typed("D0")
        Typed("5,0")
        Typed("50,50")
        Assert.Equal(8, UBound(gFile))
        For i = 5 To 8
            Assert.Equal(2.0 * (i - 4), gFile(i).StartPt.Y, 6)
            Assert.Equal(If(i Mod 2 = 1, 10.0, 0.0), gFile(i).EndPt.X, 6)
        Next

        ' a V-carve inside the square follows its diagonals, deepest at the centre
        Start()
        Square(0, 0, 10)
        Baseline()
        CurCFG.VCarveToolType = VCarveToolEnum.VBIT
        CurCFG.VCarveWhichSide = VCarveWhichSideEnum.OUTSIDE
        f.tbDrawVCarve.PerformClick()
        Typed("A60")
        Typed("D20")
        Typed("S")
        Typed("5,0")
        Typed("50,50")
        Assert.True(UBound(gFile) > 20)
        Dim deepest = gFile.Skip(5).OrderBy(Function(g) g.EndPt.Z).First()
        AssertPt(5, 5, deepest.EndPt)
        Assert.Equal(-5 / Math.Tan(Math.PI / 6), deepest.EndPt.Z, 2)
    End Sub

    <Fact>
    Public Sub CommandsWithoutTheirSelectionOrPickSaySoAndChangeNothing()
        Dim f = Start()
        Square(0, 0, 10) : Square(20, 0, 5) : AddLine(40, 0, 50, 0)
        Baseline()
        For Each it As ToolStripItem In {f.tbTranslateMove, f.tbTranslateCopy, f.tbTranslateRotate, f.tbTranslateScale}
            f.stMessage.Text = ""
            it.PerformClick()
            Assert.Equal("Nothing is selected!", f.stMessage.Text)
            Assert.False(CMDActive)
        Next
        f.MnuToolsBreakArcs.PerformClick()
        Assert.Equal("No arcs are selected!", f.stMessage.Text)

        ' toolpaths and booleans take closed chains only; an island must lie inside the pocket
        For Each it As ToolStripItem In {f.tbDrawPocket, f.tbDrawRasterFill, f.tbDrawVCarve, f.tbToolsBooleanUnion}
            PopupMessage = ""
            it.PerformClick()
            Typed("45,0")
            Assert.Equal("Not a closed chain!", PopupMessage)
            TerminateCommand(False)
        Next
        f.tbDrawPocket.PerformClick()
        Typed("5,0")
        Typed("22,0")
        Assert.Equal("Island chains must be inside of the pocket profile!", PopupMessage)
        Assert.Equal(1, NObjs)
        Assert.False(gFile(5).Selected)
        TerminateCommand(False)
        SketchNC.My.MyProject.Forms.frmPopupMsg.Close()

        ' a length or radius typed before the entities are picked waits for the picks
        f.tbToolsExtend.PerformClick()
        Typed("L5")
        Assert.Contains("Click an entity to extend", f.txtCMD.Text)
        f.tbToolsFillet.PerformClick()
        Typed("R5")
        Assert.Contains("Click first entity to fillet", f.txtCMD.Text)
        TerminateCommand(False)

        ' nothing selected: delete, cut and group leave the drawing and the undo stack alone
        UnselectAll(gFile)
        f.MnuEditDelete.PerformClick()
        f.tbEditCut.PerformClick()
        f.MnuEditGroupSelected.PerformClick()
        Assert.Equal(9, UBound(gFile))
        Assert.Equal(cmdType.CMD_NONE, CanUndo())
    End Sub

End Class
