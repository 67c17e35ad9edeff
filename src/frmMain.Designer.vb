Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.sBar = New System.Windows.Forms.StatusStrip()
        Me.sbarEdit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stWindowSnap = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarGSnap = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarOSnap = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbarPoints = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuNewDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOpenDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOpenRecentDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInsertDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInsertSymbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuClearRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuSaveDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSaveDrawingAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSaveSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSaveSelectedAsSymbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuOpenScriptEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRunVBScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuFontManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditCleanupTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditHealGaps = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditJoinColinearCocircularSegments = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditRemoveZeroLengthEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditRemoveDuplicateEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditChainTheDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditGroupSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditUngroupSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectChain = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectInsideProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectIntersecting = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectOpenEnded = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectSpiralArcs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectByColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectByIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditSelectNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEditInvertSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuEditPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEdit3DconnexionSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDraw = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuDrawPointsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawPointAtEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawPointAtCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawPointsOnLineOrArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLineMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLinePerpendicular = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLineTangent = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawBisectorLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLineBestFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawRectangleMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawRectangle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawRectangle3Point = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawRectangleFromCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawRectangleFromEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawBoundingRectangle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleFromDiameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleFrom3Points = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleTangentToTwoEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleTangentToThreeEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircleFitInsideProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcCW = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcCWFrom3Points = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcCCW = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcCCWFrom3Points = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawArcThroughPoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawLeaderArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionHorizontal = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionVertical = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionParallel = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionRadius = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionDiameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawDimensionAngle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuDrawPolygon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawStraightSlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawCircularSlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuDrawEllipseFromCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawEllipseFromCorner = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuDrawRasterFill = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawPocketToolpath = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawText = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDrawVCarveToolpath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuDrawSketch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateOffset = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateMirror = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTranslateScale = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTranslateSetWorkZero = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsChainSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsReverseChain = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsUnifyChainDirections = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsMoveChainStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuToolsBooleanUnion = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsBooleanDifference = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsBooleanIntersection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuToolsSplitEntity = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsSplitAtMidpoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsTrimEntity = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsSplitChain = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuToolsJoinEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsExtendEntity = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsCreateDogbone = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsFilletEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsChamferEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsAdjustRadius = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsBreakArcs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsMovePoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuToolsMeasurePoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolsMeasureAngle = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewZoomWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewZoomExtents = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewZoomSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewPan = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuViewDrawingProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewSelectedProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuViewShowNCProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuViewShowGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewShowArcCentersWhenSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewShowStartPointsWhenSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewShowAllPointsWhenSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpSketchNCHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpReleaseNotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpAboutSketchNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbFile = New System.Windows.Forms.ToolStrip()
        Me.tbFileNew = New System.Windows.Forms.ToolStripButton()
        Me.tbFileOpen = New System.Windows.Forms.ToolStripSplitButton()
        Me.tbFileSave = New System.Windows.Forms.ToolStripButton()
        Me.tbFileSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.tbEdit = New System.Windows.Forms.ToolStrip()
        Me.tbEditUndo = New System.Windows.Forms.ToolStripButton()
        Me.tbEditRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditCut = New System.Windows.Forms.ToolStripButton()
        Me.tbEditCopy = New System.Windows.Forms.ToolStripButton()
        Me.tbEditPaste = New System.Windows.Forms.ToolStripButton()
        Me.tbEditDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbEditSelectAll = New System.Windows.Forms.ToolStripButton()
        Me.tbEditSelectChain = New System.Windows.Forms.ToolStripButton()
        Me.tbView = New System.Windows.Forms.ToolStrip()
        Me.tbViewZoomWindow = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomExtents = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomSelected = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tbViewZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tbViewPan = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslate = New System.Windows.Forms.ToolStrip()
        Me.tbTranslateMove = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslateCopy = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslateOffset = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslateMirror = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslateRotate = New System.Windows.Forms.ToolStripButton()
        Me.tbTranslateScale = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawMisc = New System.Windows.Forms.ToolStrip()
        Me.tbDrawPolygon = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawStraightSlot = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawCircularSlot = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawRasterFill = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawPocket = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawText = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawVCarve = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawSketch = New System.Windows.Forms.ToolStripButton()
        Me.tbTools = New System.Windows.Forms.ToolStrip()
        Me.tbToolsReverseChain = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsUnifyChains = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsChainStartPt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbToolsBooleanUnion = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsBooleanDifference = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsBooleanIntersection = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbToolsSplit = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsSplitMid = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsSplitGeometry = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsTrim = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbToolsJoin = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsExtend = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsFillet = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsChamfer = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsAdjustRadius = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsBreakArcs = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsMovePoint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator35 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbToolsMeasure = New System.Windows.Forms.ToolStripButton()
        Me.tbToolsMeasureAngle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbToolsCleanup = New System.Windows.Forms.ToolStripSplitButton()
        Me.MnuCleanupHealGaps = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCleanupJoinColinear = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCleanupRemoveZeroLengthEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCleanupRemoveDuplicateEntities = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCleanupChainTheDrawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbContainer = New System.Windows.Forms.ToolStripContainer()
        Me.Split1 = New System.Windows.Forms.SplitContainer()
        Me.txtCMD = New System.Windows.Forms.TextBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.tsDrawRectangle = New System.Windows.Forms.ToolStrip()
        Me.tbDrawRectangle = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawRectangle3Point = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawRectangleFromCenter = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawRectangleFromEnd = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawBoundingRectangle = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawArc = New System.Windows.Forms.ToolStrip()
        Me.tbDrawArcCW = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawArcCWFrom3Points = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawArcCCW = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawArcCCWFrom3Points = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawArcThroughPoints = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawDimension = New System.Windows.Forms.ToolStrip()
        Me.tbDrawLeaderArrow = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionHorizontal = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionVertical = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionParallel = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionRadius = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionDiameter = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawDimensionAngle = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawLines = New System.Windows.Forms.ToolStrip()
        Me.tbDrawLine = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawLinePerpendicular = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawLineTangent = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawBisectorLine = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawLineBestFit = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawCircle = New System.Windows.Forms.ToolStrip()
        Me.tbDrawCircle = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawCircleFromDiameter = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawCircleFrom3Points = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawCircleTangentToTwoEntities = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawEllipseFromCenter = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawEllipseFromCorner = New System.Windows.Forms.ToolStripButton()
        Me.tsDrawPoints = New System.Windows.Forms.ToolStrip()
        Me.tbDrawPoint = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawPointAtCenter = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawPointAtEnd = New System.Windows.Forms.ToolStripButton()
        Me.tbDrawPointsOnLineOrArc = New System.Windows.Forms.ToolStripButton()
        Me.tmrAction = New System.Windows.Forms.Timer(Me.components)
        Me.tmrToolbarClickHold = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFormsTopmost = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.MnuViewWindowSnap = New System.Windows.Forms.ToolStripMenuItem()
        Me.sBar.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        Me.tbFile.SuspendLayout()
        Me.tbEdit.SuspendLayout()
        Me.tbView.SuspendLayout()
        Me.tbTranslate.SuspendLayout()
        Me.tsDrawMisc.SuspendLayout()
        Me.tbTools.SuspendLayout()
        Me.tbContainer.ContentPanel.SuspendLayout()
        Me.tbContainer.TopToolStripPanel.SuspendLayout()
        Me.tbContainer.SuspendLayout()
        CType(Me.Split1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Split1.Panel1.SuspendLayout()
        Me.Split1.Panel2.SuspendLayout()
        Me.Split1.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsDrawRectangle.SuspendLayout()
        Me.tsDrawArc.SuspendLayout()
        Me.tsDrawDimension.SuspendLayout()
        Me.tsDrawLines.SuspendLayout()
        Me.tsDrawCircle.SuspendLayout()
        Me.tsDrawPoints.SuspendLayout()
        Me.SuspendLayout()
        '
        'sBar
        '
        Me.sBar.BackColor = System.Drawing.SystemColors.Control
        Me.sBar.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.sBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbarEdit, Me.stWindowSnap, Me.sbarPos, Me.sbarGSnap, Me.sbarOSnap, Me.sbarPoints, Me.stMessage})
        Me.sBar.Location = New System.Drawing.Point(0, 678)
        Me.sBar.Name = "sBar"
        Me.sBar.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sBar.Size = New System.Drawing.Size(1162, 28)
        Me.sBar.TabIndex = 2
        Me.sBar.Text = "Status"
        '
        'sbarEdit
        '
        Me.sbarEdit.AutoSize = False
        Me.sbarEdit.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarEdit.Name = "sbarEdit"
        Me.sbarEdit.Size = New System.Drawing.Size(40, 23)
        Me.sbarEdit.Text = "EDIT"
        '
        'stWindowSnap
        '
        Me.stWindowSnap.AutoSize = False
        Me.stWindowSnap.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stWindowSnap.Name = "stWindowSnap"
        Me.stWindowSnap.Size = New System.Drawing.Size(80, 23)
        '
        'sbarPos
        '
        Me.sbarPos.AutoSize = False
        Me.sbarPos.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarPos.Name = "sbarPos"
        Me.sbarPos.Size = New System.Drawing.Size(190, 23)
        Me.sbarPos.Text = "0.0000, 0.0000"
        Me.sbarPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sbarGSnap
        '
        Me.sbarGSnap.AutoSize = False
        Me.sbarGSnap.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarGSnap.Name = "sbarGSnap"
        Me.sbarGSnap.Size = New System.Drawing.Size(115, 23)
        Me.sbarGSnap.Text = "Grid Snap OFF"
        '
        'sbarOSnap
        '
        Me.sbarOSnap.AutoSize = False
        Me.sbarOSnap.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarOSnap.Name = "sbarOSnap"
        Me.sbarOSnap.Size = New System.Drawing.Size(115, 23)
        Me.sbarOSnap.Text = "Object Snap OFF"
        '
        'sbarPoints
        '
        Me.sbarPoints.AutoSize = False
        Me.sbarPoints.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbarPoints.Name = "sbarPoints"
        Me.sbarPoints.Size = New System.Drawing.Size(130, 23)
        Me.sbarPoints.Text = "Show Points OFF"
        '
        'stMessage
        '
        Me.stMessage.AutoSize = False
        Me.stMessage.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stMessage.Name = "stMessage"
        Me.stMessage.Size = New System.Drawing.Size(605, 23)
        Me.stMessage.Spring = True
        Me.stMessage.Text = "Message"
        Me.stMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MainMenu
        '
        Me.MainMenu.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuEdit, Me.MnuDraw, Me.MnuTranslate, Me.MnuTools, Me.MnuView, Me.MnuHelp})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu.Size = New System.Drawing.Size(1162, 25)
        Me.MainMenu.TabIndex = 5
        Me.MainMenu.Text = "MenuStrip1"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuNewDrawing, Me.MnuOpenDrawing, Me.MnuOpenRecentDrawing, Me.MnuInsertDrawing, Me.MnuInsertSymbol, Me.ToolStripSeparator40, Me.MnuClearRecent, Me.ToolStripSeparator6, Me.MnuSaveDrawing, Me.MnuSaveDrawingAs, Me.MnuSaveSelected, Me.MnuSaveSelectedAsSymbol, Me.ToolStripSeparator11, Me.MnuOpenScriptEditor, Me.MnuRunVBScript, Me.ToolStripSeparator39, Me.MnuFontManager, Me.ToolStripSeparator7, Me.MnuPrint, Me.ToolStripSeparator8, Me.MnuExit})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(39, 21)
        Me.MnuFile.Text = "File"
        '
        'MnuNewDrawing
        '
        Me.MnuNewDrawing.Image = CType(resources.GetObject("MnuNewDrawing.Image"), System.Drawing.Image)
        Me.MnuNewDrawing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuNewDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuNewDrawing.Name = "MnuNewDrawing"
        Me.MnuNewDrawing.Size = New System.Drawing.Size(229, 30)
        Me.MnuNewDrawing.Tag = "Start a new drawing"
        Me.MnuNewDrawing.Text = "New Drawing"
        Me.MnuNewDrawing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuOpenDrawing
        '
        Me.MnuOpenDrawing.Image = CType(resources.GetObject("MnuOpenDrawing.Image"), System.Drawing.Image)
        Me.MnuOpenDrawing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuOpenDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuOpenDrawing.Name = "MnuOpenDrawing"
        Me.MnuOpenDrawing.Size = New System.Drawing.Size(229, 30)
        Me.MnuOpenDrawing.Tag = "Open an existing drawing"
        Me.MnuOpenDrawing.Text = "Open A Drawing"
        Me.MnuOpenDrawing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuOpenRecentDrawing
        '
        Me.MnuOpenRecentDrawing.Image = CType(resources.GetObject("MnuOpenRecentDrawing.Image"), System.Drawing.Image)
        Me.MnuOpenRecentDrawing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuOpenRecentDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuOpenRecentDrawing.Name = "MnuOpenRecentDrawing"
        Me.MnuOpenRecentDrawing.Size = New System.Drawing.Size(229, 30)
        Me.MnuOpenRecentDrawing.Text = "Open Recent Drawing"
        Me.MnuOpenRecentDrawing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuInsertDrawing
        '
        Me.MnuInsertDrawing.Image = CType(resources.GetObject("MnuInsertDrawing.Image"), System.Drawing.Image)
        Me.MnuInsertDrawing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuInsertDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuInsertDrawing.Name = "MnuInsertDrawing"
        Me.MnuInsertDrawing.Size = New System.Drawing.Size(229, 30)
        Me.MnuInsertDrawing.Tag = "Insert a drawing file into the current drawing"
        Me.MnuInsertDrawing.Text = "Insert A Drawing"
        Me.MnuInsertDrawing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuInsertSymbol
        '
        Me.MnuInsertSymbol.Image = CType(resources.GetObject("MnuInsertSymbol.Image"), System.Drawing.Image)
        Me.MnuInsertSymbol.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuInsertSymbol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuInsertSymbol.Name = "MnuInsertSymbol"
        Me.MnuInsertSymbol.Size = New System.Drawing.Size(229, 30)
        Me.MnuInsertSymbol.Tag = "Insert a symbol file into the current drawing"
        Me.MnuInsertSymbol.Text = "Insert a Symbol"
        Me.MnuInsertSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        Me.ToolStripSeparator40.Size = New System.Drawing.Size(226, 6)
        '
        'MnuClearRecent
        '
        Me.MnuClearRecent.Image = CType(resources.GetObject("MnuClearRecent.Image"), System.Drawing.Image)
        Me.MnuClearRecent.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuClearRecent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuClearRecent.Name = "MnuClearRecent"
        Me.MnuClearRecent.Size = New System.Drawing.Size(229, 30)
        Me.MnuClearRecent.Tag = "Clear the list of recent files"
        Me.MnuClearRecent.Text = "Clear Recent Files"
        Me.MnuClearRecent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(226, 6)
        '
        'MnuSaveDrawing
        '
        Me.MnuSaveDrawing.Image = CType(resources.GetObject("MnuSaveDrawing.Image"), System.Drawing.Image)
        Me.MnuSaveDrawing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuSaveDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuSaveDrawing.Name = "MnuSaveDrawing"
        Me.MnuSaveDrawing.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MnuSaveDrawing.Size = New System.Drawing.Size(229, 30)
        Me.MnuSaveDrawing.Tag = "Save the current drawing"
        Me.MnuSaveDrawing.Text = "Save Drawing"
        Me.MnuSaveDrawing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuSaveDrawingAs
        '
        Me.MnuSaveDrawingAs.Image = CType(resources.GetObject("MnuSaveDrawingAs.Image"), System.Drawing.Image)
        Me.MnuSaveDrawingAs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuSaveDrawingAs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuSaveDrawingAs.Name = "MnuSaveDrawingAs"
        Me.MnuSaveDrawingAs.Size = New System.Drawing.Size(229, 30)
        Me.MnuSaveDrawingAs.Tag = "Save the current drawing with a new name"
        Me.MnuSaveDrawingAs.Text = "Save Drawing As"
        Me.MnuSaveDrawingAs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuSaveSelected
        '
        Me.MnuSaveSelected.Image = CType(resources.GetObject("MnuSaveSelected.Image"), System.Drawing.Image)
        Me.MnuSaveSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuSaveSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuSaveSelected.Name = "MnuSaveSelected"
        Me.MnuSaveSelected.Size = New System.Drawing.Size(229, 30)
        Me.MnuSaveSelected.Tag = "Save only the selected entities to a file"
        Me.MnuSaveSelected.Text = "Save Selected As"
        Me.MnuSaveSelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuSaveSelectedAsSymbol
        '
        Me.MnuSaveSelectedAsSymbol.Image = CType(resources.GetObject("MnuSaveSelectedAsSymbol.Image"), System.Drawing.Image)
        Me.MnuSaveSelectedAsSymbol.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuSaveSelectedAsSymbol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuSaveSelectedAsSymbol.Name = "MnuSaveSelectedAsSymbol"
        Me.MnuSaveSelectedAsSymbol.Size = New System.Drawing.Size(229, 30)
        Me.MnuSaveSelectedAsSymbol.Tag = "Save only the selected entities to a symbol file"
        Me.MnuSaveSelectedAsSymbol.Text = "Save Selected As Symbol"
        Me.MnuSaveSelectedAsSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(226, 6)
        '
        'MnuOpenScriptEditor
        '
        Me.MnuOpenScriptEditor.Image = CType(resources.GetObject("MnuOpenScriptEditor.Image"), System.Drawing.Image)
        Me.MnuOpenScriptEditor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuOpenScriptEditor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuOpenScriptEditor.Name = "MnuOpenScriptEditor"
        Me.MnuOpenScriptEditor.Size = New System.Drawing.Size(229, 30)
        Me.MnuOpenScriptEditor.Tag = "Open the VBScript Editor"
        Me.MnuOpenScriptEditor.Text = "Open Script Editor"
        Me.MnuOpenScriptEditor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuRunVBScript
        '
        Me.MnuRunVBScript.Image = CType(resources.GetObject("MnuRunVBScript.Image"), System.Drawing.Image)
        Me.MnuRunVBScript.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuRunVBScript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuRunVBScript.Name = "MnuRunVBScript"
        Me.MnuRunVBScript.Size = New System.Drawing.Size(229, 30)
        Me.MnuRunVBScript.Tag = "Browse for and execute a VBScript file"
        Me.MnuRunVBScript.Text = "Run Script File"
        Me.MnuRunVBScript.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        Me.ToolStripSeparator39.Size = New System.Drawing.Size(226, 6)
        '
        'MnuFontManager
        '
        Me.MnuFontManager.Image = CType(resources.GetObject("MnuFontManager.Image"), System.Drawing.Image)
        Me.MnuFontManager.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuFontManager.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuFontManager.Name = "MnuFontManager"
        Me.MnuFontManager.Size = New System.Drawing.Size(229, 30)
        Me.MnuFontManager.Tag = "Open the font manager window"
        Me.MnuFontManager.Text = "Open Font Manager"
        Me.MnuFontManager.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(226, 6)
        '
        'MnuPrint
        '
        Me.MnuPrint.Image = CType(resources.GetObject("MnuPrint.Image"), System.Drawing.Image)
        Me.MnuPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuPrint.Name = "MnuPrint"
        Me.MnuPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MnuPrint.Size = New System.Drawing.Size(229, 30)
        Me.MnuPrint.Tag = "Print the current view"
        Me.MnuPrint.Text = "Print"
        Me.MnuPrint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(226, 6)
        '
        'MnuExit
        '
        Me.MnuExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MnuExit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuExit.Name = "MnuExit"
        Me.MnuExit.Size = New System.Drawing.Size(229, 30)
        Me.MnuExit.Tag = "Close this application"
        Me.MnuExit.Text = "Exit"
        Me.MnuExit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MnuEdit
        '
        Me.MnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEditUndo, Me.MnuEditRedo, Me.ToolStripSeparator1, Me.MnuEditCut, Me.MnuEditCopy, Me.MnuEditPaste, Me.MnuEditDelete, Me.ToolStripSeparator2, Me.MnuEditCleanupTools, Me.ToolStripSeparator3, Me.MnuEditGroupSelected, Me.MnuEditUngroupSelected, Me.ToolStripSeparator4, Me.MnuEditSelectAll, Me.MnuEditSelectChain, Me.MnuEditSelectLayer, Me.MnuEditSelectInsideProfile, Me.MnuEditSelectIntersecting, Me.MnuEditSelectOpenEnded, Me.MnuEditSelectSpiralArcs, Me.MnuEditSelectByColor, Me.MnuEditSelectByIndex, Me.MnuEditSelectNext, Me.MnuEditInvertSelection, Me.ToolStripSeparator5, Me.MnuEditPreferences, Me.MnuEdit3DconnexionSettings})
        Me.MnuEdit.Name = "MnuEdit"
        Me.MnuEdit.Size = New System.Drawing.Size(42, 21)
        Me.MnuEdit.Text = "Edit"
        '
        'MnuEditUndo
        '
        Me.MnuEditUndo.Image = CType(resources.GetObject("MnuEditUndo.Image"), System.Drawing.Image)
        Me.MnuEditUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditUndo.Name = "MnuEditUndo"
        Me.MnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.MnuEditUndo.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditUndo.Tag = "Undo the previous operation"
        Me.MnuEditUndo.Text = "Undo"
        '
        'MnuEditRedo
        '
        Me.MnuEditRedo.Image = CType(resources.GetObject("MnuEditRedo.Image"), System.Drawing.Image)
        Me.MnuEditRedo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditRedo.Name = "MnuEditRedo"
        Me.MnuEditRedo.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditRedo.Tag = "Redo the last undone operation"
        Me.MnuEditRedo.Text = "Redo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(248, 6)
        '
        'MnuEditCut
        '
        Me.MnuEditCut.Image = CType(resources.GetObject("MnuEditCut.Image"), System.Drawing.Image)
        Me.MnuEditCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditCut.Name = "MnuEditCut"
        Me.MnuEditCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MnuEditCut.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditCut.Tag = "Cut the selected entities to the clipboard"
        Me.MnuEditCut.Text = "Cut"
        '
        'MnuEditCopy
        '
        Me.MnuEditCopy.Image = CType(resources.GetObject("MnuEditCopy.Image"), System.Drawing.Image)
        Me.MnuEditCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditCopy.Name = "MnuEditCopy"
        Me.MnuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MnuEditCopy.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditCopy.Tag = "Copy the selected entities to the clipboard"
        Me.MnuEditCopy.Text = "Copy"
        '
        'MnuEditPaste
        '
        Me.MnuEditPaste.Image = CType(resources.GetObject("MnuEditPaste.Image"), System.Drawing.Image)
        Me.MnuEditPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditPaste.Name = "MnuEditPaste"
        Me.MnuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MnuEditPaste.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditPaste.Tag = "Paste the contents of the clipboard onto the drawing"
        Me.MnuEditPaste.Text = "Paste"
        '
        'MnuEditDelete
        '
        Me.MnuEditDelete.Image = CType(resources.GetObject("MnuEditDelete.Image"), System.Drawing.Image)
        Me.MnuEditDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditDelete.Name = "MnuEditDelete"
        Me.MnuEditDelete.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditDelete.Tag = "Delete the selected entities"
        Me.MnuEditDelete.Text = "Delete Selected"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(248, 6)
        '
        'MnuEditCleanupTools
        '
        Me.MnuEditCleanupTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEditHealGaps, Me.MnuEditJoinColinearCocircularSegments, Me.MnuEditRemoveZeroLengthEntities, Me.MnuEditRemoveDuplicateEntities, Me.MnuEditChainTheDrawing})
        Me.MnuEditCleanupTools.Image = CType(resources.GetObject("MnuEditCleanupTools.Image"), System.Drawing.Image)
        Me.MnuEditCleanupTools.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditCleanupTools.Name = "MnuEditCleanupTools"
        Me.MnuEditCleanupTools.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditCleanupTools.Text = "Cleanup Tools"
        '
        'MnuEditHealGaps
        '
        Me.MnuEditHealGaps.AutoSize = False
        Me.MnuEditHealGaps.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditHealGaps.Name = "MnuEditHealGaps"
        Me.MnuEditHealGaps.Size = New System.Drawing.Size(277, 30)
        Me.MnuEditHealGaps.Tag = "The 'Heal gaps' tool will connect endpoints that are within the maximum gap distan" &
    "ce of each other"
        Me.MnuEditHealGaps.Text = "Heal Gaps"
        '
        'MnuEditJoinColinearCocircularSegments
        '
        Me.MnuEditJoinColinearCocircularSegments.AutoSize = False
        Me.MnuEditJoinColinearCocircularSegments.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditJoinColinearCocircularSegments.Name = "MnuEditJoinColinearCocircularSegments"
        Me.MnuEditJoinColinearCocircularSegments.Size = New System.Drawing.Size(277, 30)
        Me.MnuEditJoinColinearCocircularSegments.Tag = "The 'Join colinear, cocirular segments' tool will merge together entities that can" &
    " be represented by a single entity"
        Me.MnuEditJoinColinearCocircularSegments.Text = "Join Colinear, Cocircular Segments"
        '
        'MnuEditRemoveZeroLengthEntities
        '
        Me.MnuEditRemoveZeroLengthEntities.AutoSize = False
        Me.MnuEditRemoveZeroLengthEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditRemoveZeroLengthEntities.Name = "MnuEditRemoveZeroLengthEntities"
        Me.MnuEditRemoveZeroLengthEntities.Size = New System.Drawing.Size(277, 30)
        Me.MnuEditRemoveZeroLengthEntities.Tag = "The 'Remove zero length entities' tool will remove any line or arc entities that h" &
    "ave a length of zero"
        Me.MnuEditRemoveZeroLengthEntities.Text = "Remove Zero Length Entities"
        '
        'MnuEditRemoveDuplicateEntities
        '
        Me.MnuEditRemoveDuplicateEntities.AutoSize = False
        Me.MnuEditRemoveDuplicateEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditRemoveDuplicateEntities.Name = "MnuEditRemoveDuplicateEntities"
        Me.MnuEditRemoveDuplicateEntities.Size = New System.Drawing.Size(277, 30)
        Me.MnuEditRemoveDuplicateEntities.Tag = "The 'Remove duplicate entities' tool will remove entities that appear to be the s" &
    "ame"
        Me.MnuEditRemoveDuplicateEntities.Text = "Remove Duplicate Entities"
        '
        'MnuEditChainTheDrawing
        '
        Me.MnuEditChainTheDrawing.AutoSize = False
        Me.MnuEditChainTheDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditChainTheDrawing.Name = "MnuEditChainTheDrawing"
        Me.MnuEditChainTheDrawing.Size = New System.Drawing.Size(277, 30)
        Me.MnuEditChainTheDrawing.Tag = "The 'Chain the drawing' tool will sort the drawing entities into connected paths"
        Me.MnuEditChainTheDrawing.Text = "Chain the Drawing"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(248, 6)
        '
        'MnuEditGroupSelected
        '
        Me.MnuEditGroupSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditGroupSelected.Name = "MnuEditGroupSelected"
        Me.MnuEditGroupSelected.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.MnuEditGroupSelected.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditGroupSelected.Tag = "Combine the selected entities into a new group"
        Me.MnuEditGroupSelected.Text = "Group Selected"
        '
        'MnuEditUngroupSelected
        '
        Me.MnuEditUngroupSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditUngroupSelected.Name = "MnuEditUngroupSelected"
        Me.MnuEditUngroupSelected.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.MnuEditUngroupSelected.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditUngroupSelected.Tag = "Ungroup any selected entities"
        Me.MnuEditUngroupSelected.Text = "Ungroup Selected"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(248, 6)
        '
        'MnuEditSelectAll
        '
        Me.MnuEditSelectAll.Image = CType(resources.GetObject("MnuEditSelectAll.Image"), System.Drawing.Image)
        Me.MnuEditSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectAll.Name = "MnuEditSelectAll"
        Me.MnuEditSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MnuEditSelectAll.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectAll.Tag = "Selects all the entities on the drawing"
        Me.MnuEditSelectAll.Text = "Select All"
        '
        'MnuEditSelectChain
        '
        Me.MnuEditSelectChain.Image = CType(resources.GetObject("MnuEditSelectChain.Image"), System.Drawing.Image)
        Me.MnuEditSelectChain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectChain.Name = "MnuEditSelectChain"
        Me.MnuEditSelectChain.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectChain.Tag = "Pick an entity, it and all connected entities will be selected"
        Me.MnuEditSelectChain.Text = "Select Chain"
        '
        'MnuEditSelectLayer
        '
        Me.MnuEditSelectLayer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectLayer.Name = "MnuEditSelectLayer"
        Me.MnuEditSelectLayer.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.MnuEditSelectLayer.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectLayer.Tag = "Select all entities on the current layer"
        Me.MnuEditSelectLayer.Text = "Select Layer"
        '
        'MnuEditSelectInsideProfile
        '
        Me.MnuEditSelectInsideProfile.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectInsideProfile.Name = "MnuEditSelectInsideProfile"
        Me.MnuEditSelectInsideProfile.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectInsideProfile.Tag = "Pick a closed chain and all entities inside of the chain will be selected"
        Me.MnuEditSelectInsideProfile.Text = "Select Inside Profile"
        '
        'MnuEditSelectIntersecting
        '
        Me.MnuEditSelectIntersecting.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectIntersecting.Name = "MnuEditSelectIntersecting"
        Me.MnuEditSelectIntersecting.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectIntersecting.Tag = "Select entities that intersect with the selected geometry"
        Me.MnuEditSelectIntersecting.Text = "Select Intersecting"
        '
        'MnuEditSelectOpenEnded
        '
        Me.MnuEditSelectOpenEnded.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectOpenEnded.Name = "MnuEditSelectOpenEnded"
        Me.MnuEditSelectOpenEnded.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectOpenEnded.Tag = "Selects entities that are open on at least one end"
        Me.MnuEditSelectOpenEnded.Text = "Select Open Ended"
        '
        'MnuEditSelectSpiralArcs
        '
        Me.MnuEditSelectSpiralArcs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectSpiralArcs.Name = "MnuEditSelectSpiralArcs"
        Me.MnuEditSelectSpiralArcs.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectSpiralArcs.Tag = "Select spiral arcs"
        Me.MnuEditSelectSpiralArcs.Text = "Select Spiral Arcs"
        '
        'MnuEditSelectByColor
        '
        Me.MnuEditSelectByColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectByColor.Name = "MnuEditSelectByColor"
        Me.MnuEditSelectByColor.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectByColor.Tag = "Pick an entity and all entities of the same color will be selected"
        Me.MnuEditSelectByColor.Text = "Select By Color"
        '
        'MnuEditSelectByIndex
        '
        Me.MnuEditSelectByIndex.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditSelectByIndex.Name = "MnuEditSelectByIndex"
        Me.MnuEditSelectByIndex.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.MnuEditSelectByIndex.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectByIndex.Tag = "Enter an entity index and that entity will be selected"
        Me.MnuEditSelectByIndex.Text = "Select By Index"
        '
        'MnuEditSelectNext
        '
        Me.MnuEditSelectNext.Name = "MnuEditSelectNext"
        Me.MnuEditSelectNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.MnuEditSelectNext.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditSelectNext.Tag = "Adds the next entity to the selection set"
        Me.MnuEditSelectNext.Text = "Select Next"
        '
        'MnuEditInvertSelection
        '
        Me.MnuEditInvertSelection.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditInvertSelection.Name = "MnuEditInvertSelection"
        Me.MnuEditInvertSelection.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditInvertSelection.Tag = "The selected state of all entities will be inverted"
        Me.MnuEditInvertSelection.Text = "Invert Selection"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(248, 6)
        '
        'MnuEditPreferences
        '
        Me.MnuEditPreferences.Image = CType(resources.GetObject("MnuEditPreferences.Image"), System.Drawing.Image)
        Me.MnuEditPreferences.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEditPreferences.Name = "MnuEditPreferences"
        Me.MnuEditPreferences.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.MnuEditPreferences.Size = New System.Drawing.Size(251, 30)
        Me.MnuEditPreferences.Tag = "Opens the preferences dialog window"
        Me.MnuEditPreferences.Text = "Preferences"
        '
        'MnuEdit3DconnexionSettings
        '
        Me.MnuEdit3DconnexionSettings.Image = CType(resources.GetObject("MnuEdit3DconnexionSettings.Image"), System.Drawing.Image)
        Me.MnuEdit3DconnexionSettings.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuEdit3DconnexionSettings.Name = "MnuEdit3DconnexionSettings"
        Me.MnuEdit3DconnexionSettings.Size = New System.Drawing.Size(251, 30)
        Me.MnuEdit3DconnexionSettings.Tag = "Opens the 3Dconnexion settings dialog window"
        Me.MnuEdit3DconnexionSettings.Text = "3Dconnexion Device Settings"
        '
        'MnuDraw
        '
        Me.MnuDraw.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator15, Me.MnuDrawPointsMenu, Me.MnuDrawLineMenu, Me.MnuDrawRectangleMenu, Me.MnuDrawCircleMenu, Me.MnuDrawArcMenu, Me.MnuDrawDimensionMenu, Me.ToolStripSeparator13, Me.MnuDrawPolygon, Me.MnuDrawStraightSlot, Me.MnuDrawCircularSlot, Me.ToolStripSeparator12, Me.MnuDrawEllipseFromCenter, Me.MnuDrawEllipseFromCorner, Me.ToolStripSeparator10, Me.MnuDrawRasterFill, Me.MnuDrawPocketToolpath, Me.MnuDrawText, Me.MnuDrawVCarveToolpath, Me.ToolStripSeparator38, Me.MnuDrawSketch})
        Me.MnuDraw.Name = "MnuDraw"
        Me.MnuDraw.Size = New System.Drawing.Size(50, 21)
        Me.MnuDraw.Text = "Draw"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.AutoSize = False
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(196, 6)
        '
        'MnuDrawPointsMenu
        '
        Me.MnuDrawPointsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawPoint, Me.MnuDrawPointAtEnd, Me.MnuDrawPointAtCenter, Me.MnuDrawPointsOnLineOrArc})
        Me.MnuDrawPointsMenu.Name = "MnuDrawPointsMenu"
        Me.MnuDrawPointsMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawPointsMenu.Text = "Point"
        '
        'MnuDrawPoint
        '
        Me.MnuDrawPoint.Image = CType(resources.GetObject("MnuDrawPoint.Image"), System.Drawing.Image)
        Me.MnuDrawPoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPoint.Name = "MnuDrawPoint"
        Me.MnuDrawPoint.Size = New System.Drawing.Size(205, 30)
        Me.MnuDrawPoint.Tag = "Draw a point"
        Me.MnuDrawPoint.Text = "Point"
        '
        'MnuDrawPointAtEnd
        '
        Me.MnuDrawPointAtEnd.Image = CType(resources.GetObject("MnuDrawPointAtEnd.Image"), System.Drawing.Image)
        Me.MnuDrawPointAtEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPointAtEnd.Name = "MnuDrawPointAtEnd"
        Me.MnuDrawPointAtEnd.Size = New System.Drawing.Size(205, 30)
        Me.MnuDrawPointAtEnd.Tag = "Draw a point at the end point of a line or arc"
        Me.MnuDrawPointAtEnd.Text = "Point at End"
        '
        'MnuDrawPointAtCenter
        '
        Me.MnuDrawPointAtCenter.Image = CType(resources.GetObject("MnuDrawPointAtCenter.Image"), System.Drawing.Image)
        Me.MnuDrawPointAtCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPointAtCenter.Name = "MnuDrawPointAtCenter"
        Me.MnuDrawPointAtCenter.Size = New System.Drawing.Size(205, 30)
        Me.MnuDrawPointAtCenter.Tag = "Draw a point at the center of an arc or the midpoint of a line"
        Me.MnuDrawPointAtCenter.Text = "Point at Center"
        '
        'MnuDrawPointsOnLineOrArc
        '
        Me.MnuDrawPointsOnLineOrArc.Image = CType(resources.GetObject("MnuDrawPointsOnLineOrArc.Image"), System.Drawing.Image)
        Me.MnuDrawPointsOnLineOrArc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPointsOnLineOrArc.Name = "MnuDrawPointsOnLineOrArc"
        Me.MnuDrawPointsOnLineOrArc.Size = New System.Drawing.Size(205, 30)
        Me.MnuDrawPointsOnLineOrArc.Tag = "Draw points along a line or arc at specified intervals"
        Me.MnuDrawPointsOnLineOrArc.Text = "Points on Line or Arc"
        '
        'MnuDrawLineMenu
        '
        Me.MnuDrawLineMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawLine, Me.MnuDrawLinePerpendicular, Me.MnuDrawLineTangent, Me.MnuDrawBisectorLine, Me.MnuDrawLineBestFit})
        Me.MnuDrawLineMenu.Name = "MnuDrawLineMenu"
        Me.MnuDrawLineMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawLineMenu.Text = "Line"
        '
        'MnuDrawLine
        '
        Me.MnuDrawLine.Image = CType(resources.GetObject("MnuDrawLine.Image"), System.Drawing.Image)
        Me.MnuDrawLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawLine.Name = "MnuDrawLine"
        Me.MnuDrawLine.Size = New System.Drawing.Size(244, 30)
        Me.MnuDrawLine.Tag = "Draw a line"
        Me.MnuDrawLine.Text = "Line"
        '
        'MnuDrawLinePerpendicular
        '
        Me.MnuDrawLinePerpendicular.Image = CType(resources.GetObject("MnuDrawLinePerpendicular.Image"), System.Drawing.Image)
        Me.MnuDrawLinePerpendicular.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawLinePerpendicular.Name = "MnuDrawLinePerpendicular"
        Me.MnuDrawLinePerpendicular.Size = New System.Drawing.Size(244, 30)
        Me.MnuDrawLinePerpendicular.Tag = "Draw a line perpendicular to another line"
        Me.MnuDrawLinePerpendicular.Text = "Line Perpendicular"
        '
        'MnuDrawLineTangent
        '
        Me.MnuDrawLineTangent.Image = CType(resources.GetObject("MnuDrawLineTangent.Image"), System.Drawing.Image)
        Me.MnuDrawLineTangent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawLineTangent.Name = "MnuDrawLineTangent"
        Me.MnuDrawLineTangent.Size = New System.Drawing.Size(244, 30)
        Me.MnuDrawLineTangent.Tag = "Draw a line tangent from an arc"
        Me.MnuDrawLineTangent.Text = "Line Tangent"
        '
        'MnuDrawBisectorLine
        '
        Me.MnuDrawBisectorLine.Image = CType(resources.GetObject("MnuDrawBisectorLine.Image"), System.Drawing.Image)
        Me.MnuDrawBisectorLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawBisectorLine.Name = "MnuDrawBisectorLine"
        Me.MnuDrawBisectorLine.Size = New System.Drawing.Size(244, 30)
        Me.MnuDrawBisectorLine.Tag = "Draw a line that bisects two lines"
        Me.MnuDrawBisectorLine.Text = "Bisector Line"
        '
        'MnuDrawLineBestFit
        '
        Me.MnuDrawLineBestFit.Image = CType(resources.GetObject("MnuDrawLineBestFit.Image"), System.Drawing.Image)
        Me.MnuDrawLineBestFit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawLineBestFit.Name = "MnuDrawLineBestFit"
        Me.MnuDrawLineBestFit.Size = New System.Drawing.Size(244, 30)
        Me.MnuDrawLineBestFit.Tag = "Draw a line that best fits a selected group of points"
        Me.MnuDrawLineBestFit.Text = "Line Best Fit Through Points"
        '
        'MnuDrawRectangleMenu
        '
        Me.MnuDrawRectangleMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawRectangle, Me.MnuDrawRectangle3Point, Me.MnuDrawRectangleFromCenter, Me.MnuDrawRectangleFromEnd, Me.MnuDrawBoundingRectangle})
        Me.MnuDrawRectangleMenu.Name = "MnuDrawRectangleMenu"
        Me.MnuDrawRectangleMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawRectangleMenu.Text = "Rectangle"
        '
        'MnuDrawRectangle
        '
        Me.MnuDrawRectangle.Image = CType(resources.GetObject("MnuDrawRectangle.Image"), System.Drawing.Image)
        Me.MnuDrawRectangle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawRectangle.Name = "MnuDrawRectangle"
        Me.MnuDrawRectangle.Size = New System.Drawing.Size(234, 30)
        Me.MnuDrawRectangle.Tag = "Draw a rectangle"
        Me.MnuDrawRectangle.Text = "Rectangle"
        '
        'MnuDrawRectangle3Point
        '
        Me.MnuDrawRectangle3Point.Image = CType(resources.GetObject("MnuDrawRectangle3Point.Image"), System.Drawing.Image)
        Me.MnuDrawRectangle3Point.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawRectangle3Point.Name = "MnuDrawRectangle3Point"
        Me.MnuDrawRectangle3Point.Size = New System.Drawing.Size(234, 30)
        Me.MnuDrawRectangle3Point.Tag = "Draw a rectangle from three points"
        Me.MnuDrawRectangle3Point.Text = "Rectangle 3 Point"
        '
        'MnuDrawRectangleFromCenter
        '
        Me.MnuDrawRectangleFromCenter.Image = CType(resources.GetObject("MnuDrawRectangleFromCenter.Image"), System.Drawing.Image)
        Me.MnuDrawRectangleFromCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawRectangleFromCenter.Name = "MnuDrawRectangleFromCenter"
        Me.MnuDrawRectangleFromCenter.Size = New System.Drawing.Size(234, 30)
        Me.MnuDrawRectangleFromCenter.Tag = "Draw a rectangle from its center point"
        Me.MnuDrawRectangleFromCenter.Text = "Rectangle From Center"
        '
        'MnuDrawRectangleFromEnd
        '
        Me.MnuDrawRectangleFromEnd.Image = CType(resources.GetObject("MnuDrawRectangleFromEnd.Image"), System.Drawing.Image)
        Me.MnuDrawRectangleFromEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawRectangleFromEnd.Name = "MnuDrawRectangleFromEnd"
        Me.MnuDrawRectangleFromEnd.Size = New System.Drawing.Size(234, 30)
        Me.MnuDrawRectangleFromEnd.Tag = "Draw rectangle from two end points"
        Me.MnuDrawRectangleFromEnd.Text = "Rectangle From End"
        '
        'MnuDrawBoundingRectangle
        '
        Me.MnuDrawBoundingRectangle.Image = CType(resources.GetObject("MnuDrawBoundingRectangle.Image"), System.Drawing.Image)
        Me.MnuDrawBoundingRectangle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawBoundingRectangle.Name = "MnuDrawBoundingRectangle"
        Me.MnuDrawBoundingRectangle.Size = New System.Drawing.Size(234, 30)
        Me.MnuDrawBoundingRectangle.Tag = "Draw a rectangle that bounds a selected group of entities"
        Me.MnuDrawBoundingRectangle.Text = "Draw Bounding Rectangle"
        '
        'MnuDrawCircleMenu
        '
        Me.MnuDrawCircleMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawCircle, Me.MnuDrawCircleFromDiameter, Me.MnuDrawCircleFrom3Points, Me.MnuDrawCircleTangentToTwoEntities, Me.MnuDrawCircleTangentToThreeEntities, Me.MnuDrawCircleFitInsideProfile})
        Me.MnuDrawCircleMenu.Name = "MnuDrawCircleMenu"
        Me.MnuDrawCircleMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawCircleMenu.Text = "Circle"
        '
        'MnuDrawCircle
        '
        Me.MnuDrawCircle.Image = CType(resources.GetObject("MnuDrawCircle.Image"), System.Drawing.Image)
        Me.MnuDrawCircle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircle.Name = "MnuDrawCircle"
        Me.MnuDrawCircle.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircle.Tag = "Draw a circle"
        Me.MnuDrawCircle.Text = "Circle"
        '
        'MnuDrawCircleFromDiameter
        '
        Me.MnuDrawCircleFromDiameter.Image = CType(resources.GetObject("MnuDrawCircleFromDiameter.Image"), System.Drawing.Image)
        Me.MnuDrawCircleFromDiameter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircleFromDiameter.Name = "MnuDrawCircleFromDiameter"
        Me.MnuDrawCircleFromDiameter.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircleFromDiameter.Tag = "Draw a circle from two points that represent its diameter"
        Me.MnuDrawCircleFromDiameter.Text = "Circle From Diameter"
        '
        'MnuDrawCircleFrom3Points
        '
        Me.MnuDrawCircleFrom3Points.Image = CType(resources.GetObject("MnuDrawCircleFrom3Points.Image"), System.Drawing.Image)
        Me.MnuDrawCircleFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircleFrom3Points.Name = "MnuDrawCircleFrom3Points"
        Me.MnuDrawCircleFrom3Points.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircleFrom3Points.Tag = "Draw a circle that passes through three points"
        Me.MnuDrawCircleFrom3Points.Text = "Circle From 3 Points"
        '
        'MnuDrawCircleTangentToTwoEntities
        '
        Me.MnuDrawCircleTangentToTwoEntities.Image = CType(resources.GetObject("MnuDrawCircleTangentToTwoEntities.Image"), System.Drawing.Image)
        Me.MnuDrawCircleTangentToTwoEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircleTangentToTwoEntities.Name = "MnuDrawCircleTangentToTwoEntities"
        Me.MnuDrawCircleTangentToTwoEntities.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircleTangentToTwoEntities.Tag = "Draw a circle that is tangent to two entities"
        Me.MnuDrawCircleTangentToTwoEntities.Text = "Circle Tangent to 2 Entities"
        '
        'MnuDrawCircleTangentToThreeEntities
        '
        Me.MnuDrawCircleTangentToThreeEntities.Image = CType(resources.GetObject("MnuDrawCircleTangentToThreeEntities.Image"), System.Drawing.Image)
        Me.MnuDrawCircleTangentToThreeEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircleTangentToThreeEntities.Name = "MnuDrawCircleTangentToThreeEntities"
        Me.MnuDrawCircleTangentToThreeEntities.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircleTangentToThreeEntities.Tag = "Draw a circle that is tangent to three entities"
        Me.MnuDrawCircleTangentToThreeEntities.Text = "Circle Tangent to 3 Entities"
        '
        'MnuDrawCircleFitInsideProfile
        '
        Me.MnuDrawCircleFitInsideProfile.Image = CType(resources.GetObject("MnuDrawCircleFitInsideProfile.Image"), System.Drawing.Image)
        Me.MnuDrawCircleFitInsideProfile.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircleFitInsideProfile.Name = "MnuDrawCircleFitInsideProfile"
        Me.MnuDrawCircleFitInsideProfile.Size = New System.Drawing.Size(238, 30)
        Me.MnuDrawCircleFitInsideProfile.Tag = "Draw a circle that fits inside of a profile at the selected point"
        Me.MnuDrawCircleFitInsideProfile.Text = "Circle Fit Inside Profile"
        '
        'MnuDrawArcMenu
        '
        Me.MnuDrawArcMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawArcCW, Me.MnuDrawArcCWFrom3Points, Me.MnuDrawArcCCW, Me.MnuDrawArcCCWFrom3Points, Me.MnuDrawArcThroughPoints})
        Me.MnuDrawArcMenu.Name = "MnuDrawArcMenu"
        Me.MnuDrawArcMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawArcMenu.Text = "Arc"
        '
        'MnuDrawArcCW
        '
        Me.MnuDrawArcCW.Image = CType(resources.GetObject("MnuDrawArcCW.Image"), System.Drawing.Image)
        Me.MnuDrawArcCW.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawArcCW.Name = "MnuDrawArcCW"
        Me.MnuDrawArcCW.Size = New System.Drawing.Size(219, 30)
        Me.MnuDrawArcCW.Tag = "Draw a clockwise arc"
        Me.MnuDrawArcCW.Text = "Arc CW"
        '
        'MnuDrawArcCWFrom3Points
        '
        Me.MnuDrawArcCWFrom3Points.Image = CType(resources.GetObject("MnuDrawArcCWFrom3Points.Image"), System.Drawing.Image)
        Me.MnuDrawArcCWFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawArcCWFrom3Points.Name = "MnuDrawArcCWFrom3Points"
        Me.MnuDrawArcCWFrom3Points.Size = New System.Drawing.Size(219, 30)
        Me.MnuDrawArcCWFrom3Points.Tag = "Draw a clockwise arc that passes through three points"
        Me.MnuDrawArcCWFrom3Points.Text = "Arc CW From 3 Points"
        '
        'MnuDrawArcCCW
        '
        Me.MnuDrawArcCCW.Image = CType(resources.GetObject("MnuDrawArcCCW.Image"), System.Drawing.Image)
        Me.MnuDrawArcCCW.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawArcCCW.Name = "MnuDrawArcCCW"
        Me.MnuDrawArcCCW.Size = New System.Drawing.Size(219, 30)
        Me.MnuDrawArcCCW.Tag = "Draw a counter-clockwise arc"
        Me.MnuDrawArcCCW.Text = "Arc CCW"
        '
        'MnuDrawArcCCWFrom3Points
        '
        Me.MnuDrawArcCCWFrom3Points.Image = CType(resources.GetObject("MnuDrawArcCCWFrom3Points.Image"), System.Drawing.Image)
        Me.MnuDrawArcCCWFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawArcCCWFrom3Points.Name = "MnuDrawArcCCWFrom3Points"
        Me.MnuDrawArcCCWFrom3Points.Size = New System.Drawing.Size(219, 30)
        Me.MnuDrawArcCCWFrom3Points.Tag = "Draw a counter-clockwise arc that passes through three points"
        Me.MnuDrawArcCCWFrom3Points.Text = "Arc CCW From 3 Points"
        '
        'MnuDrawArcThroughPoints
        '
        Me.MnuDrawArcThroughPoints.Image = CType(resources.GetObject("MnuDrawArcThroughPoints.Image"), System.Drawing.Image)
        Me.MnuDrawArcThroughPoints.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawArcThroughPoints.Name = "MnuDrawArcThroughPoints"
        Me.MnuDrawArcThroughPoints.Size = New System.Drawing.Size(219, 30)
        Me.MnuDrawArcThroughPoints.Tag = "Draw a series of arcs that pass through a series of points"
        Me.MnuDrawArcThroughPoints.Text = "Arc Through Points"
        '
        'MnuDrawDimensionMenu
        '
        Me.MnuDrawDimensionMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDrawLeaderArrow, Me.MnuDrawDimensionHorizontal, Me.MnuDrawDimensionVertical, Me.MnuDrawDimensionParallel, Me.MnuDrawDimensionRadius, Me.MnuDrawDimensionDiameter, Me.MnuDrawDimensionAngle})
        Me.MnuDrawDimensionMenu.Name = "MnuDrawDimensionMenu"
        Me.MnuDrawDimensionMenu.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawDimensionMenu.Text = "Dimension"
        '
        'MnuDrawLeaderArrow
        '
        Me.MnuDrawLeaderArrow.Image = CType(resources.GetObject("MnuDrawLeaderArrow.Image"), System.Drawing.Image)
        Me.MnuDrawLeaderArrow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawLeaderArrow.Name = "MnuDrawLeaderArrow"
        Me.MnuDrawLeaderArrow.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawLeaderArrow.Tag = "Draw a leader arrow"
        Me.MnuDrawLeaderArrow.Text = "Leader Arrow"
        '
        'MnuDrawDimensionHorizontal
        '
        Me.MnuDrawDimensionHorizontal.Image = CType(resources.GetObject("MnuDrawDimensionHorizontal.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionHorizontal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionHorizontal.Name = "MnuDrawDimensionHorizontal"
        Me.MnuDrawDimensionHorizontal.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionHorizontal.Tag = "Draw a horizontal dimension"
        Me.MnuDrawDimensionHorizontal.Text = "Horizontal Dimension"
        '
        'MnuDrawDimensionVertical
        '
        Me.MnuDrawDimensionVertical.Image = CType(resources.GetObject("MnuDrawDimensionVertical.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionVertical.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionVertical.Name = "MnuDrawDimensionVertical"
        Me.MnuDrawDimensionVertical.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionVertical.Tag = "Draw a vertical dimension"
        Me.MnuDrawDimensionVertical.Text = "Vertical Dimension"
        '
        'MnuDrawDimensionParallel
        '
        Me.MnuDrawDimensionParallel.Image = CType(resources.GetObject("MnuDrawDimensionParallel.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionParallel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionParallel.Name = "MnuDrawDimensionParallel"
        Me.MnuDrawDimensionParallel.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionParallel.Tag = "Draw a parallel dimension"
        Me.MnuDrawDimensionParallel.Text = "Parallel Dimension"
        '
        'MnuDrawDimensionRadius
        '
        Me.MnuDrawDimensionRadius.Image = CType(resources.GetObject("MnuDrawDimensionRadius.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionRadius.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionRadius.Name = "MnuDrawDimensionRadius"
        Me.MnuDrawDimensionRadius.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionRadius.Tag = "Draw a radius dimension"
        Me.MnuDrawDimensionRadius.Text = "Radius Dimension"
        '
        'MnuDrawDimensionDiameter
        '
        Me.MnuDrawDimensionDiameter.Image = CType(resources.GetObject("MnuDrawDimensionDiameter.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionDiameter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionDiameter.Name = "MnuDrawDimensionDiameter"
        Me.MnuDrawDimensionDiameter.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionDiameter.Tag = "Draw a diameter dimension"
        Me.MnuDrawDimensionDiameter.Text = "Diameter Dimension"
        '
        'MnuDrawDimensionAngle
        '
        Me.MnuDrawDimensionAngle.Image = CType(resources.GetObject("MnuDrawDimensionAngle.Image"), System.Drawing.Image)
        Me.MnuDrawDimensionAngle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawDimensionAngle.Name = "MnuDrawDimensionAngle"
        Me.MnuDrawDimensionAngle.Size = New System.Drawing.Size(209, 30)
        Me.MnuDrawDimensionAngle.Tag = "Draw an angle dimension"
        Me.MnuDrawDimensionAngle.Text = "Angle Dimension"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.AutoSize = False
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(196, 6)
        '
        'MnuDrawPolygon
        '
        Me.MnuDrawPolygon.Image = CType(resources.GetObject("MnuDrawPolygon.Image"), System.Drawing.Image)
        Me.MnuDrawPolygon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPolygon.Name = "MnuDrawPolygon"
        Me.MnuDrawPolygon.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawPolygon.Tag = "Draw a polygon"
        Me.MnuDrawPolygon.Text = "Polygon"
        '
        'MnuDrawStraightSlot
        '
        Me.MnuDrawStraightSlot.Image = CType(resources.GetObject("MnuDrawStraightSlot.Image"), System.Drawing.Image)
        Me.MnuDrawStraightSlot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawStraightSlot.Name = "MnuDrawStraightSlot"
        Me.MnuDrawStraightSlot.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawStraightSlot.Tag = "Draw a linear slot"
        Me.MnuDrawStraightSlot.Text = "Straight Slot"
        '
        'MnuDrawCircularSlot
        '
        Me.MnuDrawCircularSlot.Image = CType(resources.GetObject("MnuDrawCircularSlot.Image"), System.Drawing.Image)
        Me.MnuDrawCircularSlot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawCircularSlot.Name = "MnuDrawCircularSlot"
        Me.MnuDrawCircularSlot.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawCircularSlot.Tag = "Draw a circular slot"
        Me.MnuDrawCircularSlot.Text = "Circular Slot"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(196, 6)
        '
        'MnuDrawEllipseFromCenter
        '
        Me.MnuDrawEllipseFromCenter.Image = CType(resources.GetObject("MnuDrawEllipseFromCenter.Image"), System.Drawing.Image)
        Me.MnuDrawEllipseFromCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawEllipseFromCenter.Name = "MnuDrawEllipseFromCenter"
        Me.MnuDrawEllipseFromCenter.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawEllipseFromCenter.Tag = "Draw an ellipse from its center point"
        Me.MnuDrawEllipseFromCenter.Text = "Ellipse From Center"
        '
        'MnuDrawEllipseFromCorner
        '
        Me.MnuDrawEllipseFromCorner.Image = CType(resources.GetObject("MnuDrawEllipseFromCorner.Image"), System.Drawing.Image)
        Me.MnuDrawEllipseFromCorner.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawEllipseFromCorner.Name = "MnuDrawEllipseFromCorner"
        Me.MnuDrawEllipseFromCorner.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawEllipseFromCorner.Tag = "Draw an ellipse from two corner points"
        Me.MnuDrawEllipseFromCorner.Text = "Ellipse From Corner"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(196, 6)
        '
        'MnuDrawRasterFill
        '
        Me.MnuDrawRasterFill.Image = CType(resources.GetObject("MnuDrawRasterFill.Image"), System.Drawing.Image)
        Me.MnuDrawRasterFill.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawRasterFill.Name = "MnuDrawRasterFill"
        Me.MnuDrawRasterFill.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawRasterFill.Tag = "Fill a closed chain with a series of lines"
        Me.MnuDrawRasterFill.Text = "Raster Fill"
        '
        'MnuDrawPocketToolpath
        '
        Me.MnuDrawPocketToolpath.Image = CType(resources.GetObject("MnuDrawPocketToolpath.Image"), System.Drawing.Image)
        Me.MnuDrawPocketToolpath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawPocketToolpath.Name = "MnuDrawPocketToolpath"
        Me.MnuDrawPocketToolpath.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawPocketToolpath.Tag = "Creates a pocketing toolpath inside the selected outline and island paths"
        Me.MnuDrawPocketToolpath.Text = "Pocket Toolpath"
        '
        'MnuDrawText
        '
        Me.MnuDrawText.Image = CType(resources.GetObject("MnuDrawText.Image"), System.Drawing.Image)
        Me.MnuDrawText.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawText.Name = "MnuDrawText"
        Me.MnuDrawText.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawText.Tag = "Draw text"
        Me.MnuDrawText.Text = "Text"
        '
        'MnuDrawVCarveToolpath
        '
        Me.MnuDrawVCarveToolpath.Image = CType(resources.GetObject("MnuDrawVCarveToolpath.Image"), System.Drawing.Image)
        Me.MnuDrawVCarveToolpath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawVCarveToolpath.Name = "MnuDrawVCarveToolpath"
        Me.MnuDrawVCarveToolpath.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawVCarveToolpath.Tag = "Creates a V-Carve toolpath inside the selected closed profiles"
        Me.MnuDrawVCarveToolpath.Text = "V-Carve Toolpath"
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        Me.ToolStripSeparator38.Size = New System.Drawing.Size(196, 6)
        '
        'MnuDrawSketch
        '
        Me.MnuDrawSketch.Image = CType(resources.GetObject("MnuDrawSketch.Image"), System.Drawing.Image)
        Me.MnuDrawSketch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuDrawSketch.Name = "MnuDrawSketch"
        Me.MnuDrawSketch.Size = New System.Drawing.Size(199, 30)
        Me.MnuDrawSketch.Tag = "Use the mouse to sketch on the viewport"
        Me.MnuDrawSketch.Text = "Sketch"
        '
        'MnuTranslate
        '
        Me.MnuTranslate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuTranslateMove, Me.MnuTranslateCopy, Me.MnuTranslateOffset, Me.MnuTranslateMirror, Me.MnuTranslateRotate, Me.MnuTranslateScale, Me.ToolStripSeparator16, Me.MnuTranslateSetWorkZero})
        Me.MnuTranslate.Name = "MnuTranslate"
        Me.MnuTranslate.Size = New System.Drawing.Size(72, 21)
        Me.MnuTranslate.Text = "Translate"
        '
        'MnuTranslateMove
        '
        Me.MnuTranslateMove.Image = CType(resources.GetObject("MnuTranslateMove.Image"), System.Drawing.Image)
        Me.MnuTranslateMove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateMove.Name = "MnuTranslateMove"
        Me.MnuTranslateMove.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateMove.Tag = "Move the selected entities"
        Me.MnuTranslateMove.Text = "Move"
        '
        'MnuTranslateCopy
        '
        Me.MnuTranslateCopy.Image = CType(resources.GetObject("MnuTranslateCopy.Image"), System.Drawing.Image)
        Me.MnuTranslateCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateCopy.Name = "MnuTranslateCopy"
        Me.MnuTranslateCopy.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateCopy.Tag = "Copy the selected entities"
        Me.MnuTranslateCopy.Text = "Copy"
        '
        'MnuTranslateOffset
        '
        Me.MnuTranslateOffset.Image = CType(resources.GetObject("MnuTranslateOffset.Image"), System.Drawing.Image)
        Me.MnuTranslateOffset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateOffset.Name = "MnuTranslateOffset"
        Me.MnuTranslateOffset.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateOffset.Tag = "Create an offset copy of the selected entities"
        Me.MnuTranslateOffset.Text = "Offset"
        '
        'MnuTranslateMirror
        '
        Me.MnuTranslateMirror.Image = CType(resources.GetObject("MnuTranslateMirror.Image"), System.Drawing.Image)
        Me.MnuTranslateMirror.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateMirror.Name = "MnuTranslateMirror"
        Me.MnuTranslateMirror.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateMirror.Tag = "Mirror the selected entities"
        Me.MnuTranslateMirror.Text = "Mirror"
        '
        'MnuTranslateRotate
        '
        Me.MnuTranslateRotate.Image = CType(resources.GetObject("MnuTranslateRotate.Image"), System.Drawing.Image)
        Me.MnuTranslateRotate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateRotate.Name = "MnuTranslateRotate"
        Me.MnuTranslateRotate.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateRotate.Tag = "Rotate the selected entities"
        Me.MnuTranslateRotate.Text = "Rotate"
        '
        'MnuTranslateScale
        '
        Me.MnuTranslateScale.Image = CType(resources.GetObject("MnuTranslateScale.Image"), System.Drawing.Image)
        Me.MnuTranslateScale.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateScale.Name = "MnuTranslateScale"
        Me.MnuTranslateScale.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateScale.Tag = "Scale the selected entities"
        Me.MnuTranslateScale.Text = "Scale"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(164, 6)
        '
        'MnuTranslateSetWorkZero
        '
        Me.MnuTranslateSetWorkZero.Image = CType(resources.GetObject("MnuTranslateSetWorkZero.Image"), System.Drawing.Image)
        Me.MnuTranslateSetWorkZero.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuTranslateSetWorkZero.Name = "MnuTranslateSetWorkZero"
        Me.MnuTranslateSetWorkZero.Size = New System.Drawing.Size(167, 30)
        Me.MnuTranslateSetWorkZero.Tag = "Specify a point on the drawing to be the work zero point for G-Code output"
        Me.MnuTranslateSetWorkZero.Text = "Set Work Zero"
        '
        'MnuTools
        '
        Me.MnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuToolsChainSelected, Me.MnuToolsReverseChain, Me.MnuToolsUnifyChainDirections, Me.MnuToolsMoveChainStart, Me.ToolStripSeparator33, Me.MnuToolsBooleanUnion, Me.MnuToolsBooleanDifference, Me.MnuToolsBooleanIntersection, Me.ToolStripSeparator32, Me.MnuToolsSplitEntity, Me.MnuToolsSplitAtMidpoint, Me.MnuToolsTrimEntity, Me.MnuToolsSplitChain, Me.ToolStripSeparator17, Me.MnuToolsJoinEntities, Me.MnuToolsExtendEntity, Me.MnuToolsCreateDogbone, Me.MnuToolsFilletEntities, Me.MnuToolsChamferEntities, Me.MnuToolsAdjustRadius, Me.MnuToolsBreakArcs, Me.MnuToolsMovePoint, Me.ToolStripSeparator36, Me.MnuToolsMeasurePoints, Me.MnuToolsMeasureAngle})
        Me.MnuTools.Name = "MnuTools"
        Me.MnuTools.Size = New System.Drawing.Size(51, 21)
        Me.MnuTools.Text = "Tools"
        '
        'MnuToolsChainSelected
        '
        Me.MnuToolsChainSelected.Image = CType(resources.GetObject("MnuToolsChainSelected.Image"), System.Drawing.Image)
        Me.MnuToolsChainSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsChainSelected.Name = "MnuToolsChainSelected"
        Me.MnuToolsChainSelected.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsChainSelected.Tag = "Chain the selected set of entities"
        Me.MnuToolsChainSelected.Text = "Chain Selected"
        '
        'MnuToolsReverseChain
        '
        Me.MnuToolsReverseChain.Image = CType(resources.GetObject("MnuToolsReverseChain.Image"), System.Drawing.Image)
        Me.MnuToolsReverseChain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsReverseChain.Name = "MnuToolsReverseChain"
        Me.MnuToolsReverseChain.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsReverseChain.Tag = "Reverse the direction of selected chains"
        Me.MnuToolsReverseChain.Text = "Reverse Chain"
        '
        'MnuToolsUnifyChainDirections
        '
        Me.MnuToolsUnifyChainDirections.Image = CType(resources.GetObject("MnuToolsUnifyChainDirections.Image"), System.Drawing.Image)
        Me.MnuToolsUnifyChainDirections.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsUnifyChainDirections.Name = "MnuToolsUnifyChainDirections"
        Me.MnuToolsUnifyChainDirections.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsUnifyChainDirections.Tag = "Make all selected chains the same direction"
        Me.MnuToolsUnifyChainDirections.Text = "Unify Chain Directions"
        '
        'MnuToolsMoveChainStart
        '
        Me.MnuToolsMoveChainStart.Image = CType(resources.GetObject("MnuToolsMoveChainStart.Image"), System.Drawing.Image)
        Me.MnuToolsMoveChainStart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsMoveChainStart.Name = "MnuToolsMoveChainStart"
        Me.MnuToolsMoveChainStart.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsMoveChainStart.Tag = "Move the start point of a closed chain"
        Me.MnuToolsMoveChainStart.Text = "Move Chain Start"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(224, 6)
        '
        'MnuToolsBooleanUnion
        '
        Me.MnuToolsBooleanUnion.Image = CType(resources.GetObject("MnuToolsBooleanUnion.Image"), System.Drawing.Image)
        Me.MnuToolsBooleanUnion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsBooleanUnion.Name = "MnuToolsBooleanUnion"
        Me.MnuToolsBooleanUnion.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsBooleanUnion.Tag = "Boolean Union"
        Me.MnuToolsBooleanUnion.Text = "Boolean Union"
        '
        'MnuToolsBooleanDifference
        '
        Me.MnuToolsBooleanDifference.Image = CType(resources.GetObject("MnuToolsBooleanDifference.Image"), System.Drawing.Image)
        Me.MnuToolsBooleanDifference.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsBooleanDifference.Name = "MnuToolsBooleanDifference"
        Me.MnuToolsBooleanDifference.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsBooleanDifference.Tag = "Boolean Difference"
        Me.MnuToolsBooleanDifference.Text = "Boolean Difference"
        '
        'MnuToolsBooleanIntersection
        '
        Me.MnuToolsBooleanIntersection.Image = CType(resources.GetObject("MnuToolsBooleanIntersection.Image"), System.Drawing.Image)
        Me.MnuToolsBooleanIntersection.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsBooleanIntersection.Name = "MnuToolsBooleanIntersection"
        Me.MnuToolsBooleanIntersection.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsBooleanIntersection.Tag = "Boolean Intersection"
        Me.MnuToolsBooleanIntersection.Text = "Boolean Intersection"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(224, 6)
        '
        'MnuToolsSplitEntity
        '
        Me.MnuToolsSplitEntity.Image = CType(resources.GetObject("MnuToolsSplitEntity.Image"), System.Drawing.Image)
        Me.MnuToolsSplitEntity.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsSplitEntity.Name = "MnuToolsSplitEntity"
        Me.MnuToolsSplitEntity.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsSplitEntity.Tag = "Split an entity into two entities at a selected point"
        Me.MnuToolsSplitEntity.Text = "Split Entity"
        '
        'MnuToolsSplitAtMidpoint
        '
        Me.MnuToolsSplitAtMidpoint.Image = CType(resources.GetObject("MnuToolsSplitAtMidpoint.Image"), System.Drawing.Image)
        Me.MnuToolsSplitAtMidpoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsSplitAtMidpoint.Name = "MnuToolsSplitAtMidpoint"
        Me.MnuToolsSplitAtMidpoint.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsSplitAtMidpoint.Tag = "Split an entity into two entities at its midpoint"
        Me.MnuToolsSplitAtMidpoint.Text = "Split At Midpoint"
        '
        'MnuToolsTrimEntity
        '
        Me.MnuToolsTrimEntity.Image = CType(resources.GetObject("MnuToolsTrimEntity.Image"), System.Drawing.Image)
        Me.MnuToolsTrimEntity.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsTrimEntity.Name = "MnuToolsTrimEntity"
        Me.MnuToolsTrimEntity.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsTrimEntity.Tag = "Cut off an entity where it intersects another entity"
        Me.MnuToolsTrimEntity.Text = "Trim Entity"
        '
        'MnuToolsSplitChain
        '
        Me.MnuToolsSplitChain.Image = CType(resources.GetObject("MnuToolsSplitChain.Image"), System.Drawing.Image)
        Me.MnuToolsSplitChain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsSplitChain.Name = "MnuToolsSplitChain"
        Me.MnuToolsSplitChain.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsSplitChain.Tag = "Split entities at any points of intersection"
        Me.MnuToolsSplitChain.Text = "Split Geometry"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(224, 6)
        '
        'MnuToolsJoinEntities
        '
        Me.MnuToolsJoinEntities.Image = CType(resources.GetObject("MnuToolsJoinEntities.Image"), System.Drawing.Image)
        Me.MnuToolsJoinEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsJoinEntities.Name = "MnuToolsJoinEntities"
        Me.MnuToolsJoinEntities.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsJoinEntities.Tag = "Adjust the endpoint of two entities where they intersect"
        Me.MnuToolsJoinEntities.Text = "Join Entities"
        '
        'MnuToolsExtendEntity
        '
        Me.MnuToolsExtendEntity.Image = CType(resources.GetObject("MnuToolsExtendEntity.Image"), System.Drawing.Image)
        Me.MnuToolsExtendEntity.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsExtendEntity.Name = "MnuToolsExtendEntity"
        Me.MnuToolsExtendEntity.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsExtendEntity.Tag = "Extend the endpoint of a line or arc"
        Me.MnuToolsExtendEntity.Text = "Extend Entity"
        '
        'MnuToolsCreateDogbone
        '
        Me.MnuToolsCreateDogbone.Image = CType(resources.GetObject("MnuToolsCreateDogbone.Image"), System.Drawing.Image)
        Me.MnuToolsCreateDogbone.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsCreateDogbone.Name = "MnuToolsCreateDogbone"
        Me.MnuToolsCreateDogbone.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsCreateDogbone.Tag = "Creates a radius overcut on an inside corner"
        Me.MnuToolsCreateDogbone.Text = "Create Interior Dogbone"
        '
        'MnuToolsFilletEntities
        '
        Me.MnuToolsFilletEntities.Image = CType(resources.GetObject("MnuToolsFilletEntities.Image"), System.Drawing.Image)
        Me.MnuToolsFilletEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsFilletEntities.Name = "MnuToolsFilletEntities"
        Me.MnuToolsFilletEntities.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsFilletEntities.Tag = "Create a radius where two entities intersect"
        Me.MnuToolsFilletEntities.Text = "Fillet Entities"
        '
        'MnuToolsChamferEntities
        '
        Me.MnuToolsChamferEntities.Image = CType(resources.GetObject("MnuToolsChamferEntities.Image"), System.Drawing.Image)
        Me.MnuToolsChamferEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsChamferEntities.Name = "MnuToolsChamferEntities"
        Me.MnuToolsChamferEntities.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsChamferEntities.Tag = "Create a chamfer where two entities intersect"
        Me.MnuToolsChamferEntities.Text = "Chamfer Entities"
        '
        'MnuToolsAdjustRadius
        '
        Me.MnuToolsAdjustRadius.Image = CType(resources.GetObject("MnuToolsAdjustRadius.Image"), System.Drawing.Image)
        Me.MnuToolsAdjustRadius.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsAdjustRadius.Name = "MnuToolsAdjustRadius"
        Me.MnuToolsAdjustRadius.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsAdjustRadius.Tag = "Adjust the radius of an arc"
        Me.MnuToolsAdjustRadius.Text = "Adjust Radius"
        '
        'MnuToolsBreakArcs
        '
        Me.MnuToolsBreakArcs.Image = CType(resources.GetObject("MnuToolsBreakArcs.Image"), System.Drawing.Image)
        Me.MnuToolsBreakArcs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsBreakArcs.Name = "MnuToolsBreakArcs"
        Me.MnuToolsBreakArcs.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsBreakArcs.Tag = "Convert selected arcs into a series of line segments"
        Me.MnuToolsBreakArcs.Text = "Break Arcs"
        '
        'MnuToolsMovePoint
        '
        Me.MnuToolsMovePoint.Image = CType(resources.GetObject("MnuToolsMovePoint.Image"), System.Drawing.Image)
        Me.MnuToolsMovePoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsMovePoint.Name = "MnuToolsMovePoint"
        Me.MnuToolsMovePoint.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsMovePoint.Tag = "Move an entity endpoint"
        Me.MnuToolsMovePoint.Text = "Move Point"
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        Me.ToolStripSeparator36.Size = New System.Drawing.Size(224, 6)
        '
        'MnuToolsMeasurePoints
        '
        Me.MnuToolsMeasurePoints.Image = CType(resources.GetObject("MnuToolsMeasurePoints.Image"), System.Drawing.Image)
        Me.MnuToolsMeasurePoints.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsMeasurePoints.Name = "MnuToolsMeasurePoints"
        Me.MnuToolsMeasurePoints.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsMeasurePoints.Tag = "Measure the distance between two selected points"
        Me.MnuToolsMeasurePoints.Text = "Measure Points"
        '
        'MnuToolsMeasureAngle
        '
        Me.MnuToolsMeasureAngle.Image = CType(resources.GetObject("MnuToolsMeasureAngle.Image"), System.Drawing.Image)
        Me.MnuToolsMeasureAngle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuToolsMeasureAngle.Name = "MnuToolsMeasureAngle"
        Me.MnuToolsMeasureAngle.Size = New System.Drawing.Size(227, 30)
        Me.MnuToolsMeasureAngle.Tag = "Measure an angle"
        Me.MnuToolsMeasureAngle.Text = "Measure Angle"
        '
        'MnuView
        '
        Me.MnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuViewZoomWindow, Me.MnuViewZoomExtents, Me.MnuViewZoomSelected, Me.MnuViewZoomIn, Me.MnuViewZoomOut, Me.MnuViewPan, Me.ToolStripSeparator18, Me.MnuViewDrawingProperties, Me.MnuViewSelectedProperties, Me.ToolStripSeparator31, Me.MnuViewShowNCProgram, Me.MnuViewWindowSnap, Me.ToolStripSeparator30, Me.MnuViewShowGrid, Me.MnuViewShowArcCentersWhenSelected, Me.MnuViewShowStartPointsWhenSelected, Me.MnuViewShowAllPointsWhenSelected})
        Me.MnuView.Name = "MnuView"
        Me.MnuView.Size = New System.Drawing.Size(47, 21)
        Me.MnuView.Text = "View"
        '
        'MnuViewZoomWindow
        '
        Me.MnuViewZoomWindow.Image = CType(resources.GetObject("MnuViewZoomWindow.Image"), System.Drawing.Image)
        Me.MnuViewZoomWindow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewZoomWindow.Name = "MnuViewZoomWindow"
        Me.MnuViewZoomWindow.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewZoomWindow.Tag = "Draw a rectangle around the area to zoom in to"
        Me.MnuViewZoomWindow.Text = "Zoom Window"
        '
        'MnuViewZoomExtents
        '
        Me.MnuViewZoomExtents.Image = CType(resources.GetObject("MnuViewZoomExtents.Image"), System.Drawing.Image)
        Me.MnuViewZoomExtents.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewZoomExtents.Name = "MnuViewZoomExtents"
        Me.MnuViewZoomExtents.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewZoomExtents.Tag = "Fit the entire drawing on the viewport"
        Me.MnuViewZoomExtents.Text = "Zoom Extents"
        '
        'MnuViewZoomSelected
        '
        Me.MnuViewZoomSelected.Image = CType(resources.GetObject("MnuViewZoomSelected.Image"), System.Drawing.Image)
        Me.MnuViewZoomSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewZoomSelected.Name = "MnuViewZoomSelected"
        Me.MnuViewZoomSelected.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewZoomSelected.Tag = "Zoom to fit the selected entities on the viewport"
        Me.MnuViewZoomSelected.Text = "Zoom Selected"
        '
        'MnuViewZoomIn
        '
        Me.MnuViewZoomIn.Image = CType(resources.GetObject("MnuViewZoomIn.Image"), System.Drawing.Image)
        Me.MnuViewZoomIn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewZoomIn.Name = "MnuViewZoomIn"
        Me.MnuViewZoomIn.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewZoomIn.Tag = "Enlarge the zoom magnification"
        Me.MnuViewZoomIn.Text = "Zoom In"
        '
        'MnuViewZoomOut
        '
        Me.MnuViewZoomOut.Image = CType(resources.GetObject("MnuViewZoomOut.Image"), System.Drawing.Image)
        Me.MnuViewZoomOut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewZoomOut.Name = "MnuViewZoomOut"
        Me.MnuViewZoomOut.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewZoomOut.Tag = "Reduce the zoom magnification"
        Me.MnuViewZoomOut.Text = "Zoom Out"
        '
        'MnuViewPan
        '
        Me.MnuViewPan.Image = CType(resources.GetObject("MnuViewPan.Image"), System.Drawing.Image)
        Me.MnuViewPan.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewPan.Name = "MnuViewPan"
        Me.MnuViewPan.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewPan.Tag = "Move the viewport"
        Me.MnuViewPan.Text = "Pan"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(273, 6)
        '
        'MnuViewDrawingProperties
        '
        Me.MnuViewDrawingProperties.Image = CType(resources.GetObject("MnuViewDrawingProperties.Image"), System.Drawing.Image)
        Me.MnuViewDrawingProperties.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewDrawingProperties.Name = "MnuViewDrawingProperties"
        Me.MnuViewDrawingProperties.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewDrawingProperties.Tag = "Displays information about the drawing"
        Me.MnuViewDrawingProperties.Text = "Drawing Properties"
        '
        'MnuViewSelectedProperties
        '
        Me.MnuViewSelectedProperties.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewSelectedProperties.Name = "MnuViewSelectedProperties"
        Me.MnuViewSelectedProperties.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewSelectedProperties.Tag = "Displays information about the selected entities"
        Me.MnuViewSelectedProperties.Text = "Selected Entity Properties"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(273, 6)
        '
        'MnuViewShowNCProgram
        '
        Me.MnuViewShowNCProgram.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewShowNCProgram.Name = "MnuViewShowNCProgram"
        Me.MnuViewShowNCProgram.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.MnuViewShowNCProgram.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewShowNCProgram.Tag = "Show or hide the NC program window"
        Me.MnuViewShowNCProgram.Text = "Show NC Program Window"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(273, 6)
        '
        'MnuViewShowGrid
        '
        Me.MnuViewShowGrid.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewShowGrid.Name = "MnuViewShowGrid"
        Me.MnuViewShowGrid.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewShowGrid.Tag = "Toggle displaying the snap grid"
        Me.MnuViewShowGrid.Text = "Show Grid"
        '
        'MnuViewShowArcCentersWhenSelected
        '
        Me.MnuViewShowArcCentersWhenSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewShowArcCentersWhenSelected.Name = "MnuViewShowArcCentersWhenSelected"
        Me.MnuViewShowArcCentersWhenSelected.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewShowArcCentersWhenSelected.Tag = "Toggle displaying a point at the center of selected arc entities"
        Me.MnuViewShowArcCentersWhenSelected.Text = "Show Arc Centers When Selected"
        '
        'MnuViewShowStartPointsWhenSelected
        '
        Me.MnuViewShowStartPointsWhenSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewShowStartPointsWhenSelected.Name = "MnuViewShowStartPointsWhenSelected"
        Me.MnuViewShowStartPointsWhenSelected.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewShowStartPointsWhenSelected.Tag = "Toggle displaying the start point and direction of the first entity in each select" &
    "ed chain"
        Me.MnuViewShowStartPointsWhenSelected.Text = "Show Start Points When Selected"
        '
        'MnuViewShowAllPointsWhenSelected
        '
        Me.MnuViewShowAllPointsWhenSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuViewShowAllPointsWhenSelected.Name = "MnuViewShowAllPointsWhenSelected"
        Me.MnuViewShowAllPointsWhenSelected.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewShowAllPointsWhenSelected.Tag = "Toggle displaying the start point and direction of all selected entities"
        Me.MnuViewShowAllPointsWhenSelected.Text = "Show All Points When Selected"
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelpSketchNCHelp, Me.MnuHelpReleaseNotes, Me.MnuHelpAboutSketchNC})
        Me.MnuHelp.Name = "MnuHelp"
        Me.MnuHelp.Size = New System.Drawing.Size(47, 21)
        Me.MnuHelp.Text = "Help"
        '
        'MnuHelpSketchNCHelp
        '
        Me.MnuHelpSketchNCHelp.Image = CType(resources.GetObject("MnuHelpSketchNCHelp.Image"), System.Drawing.Image)
        Me.MnuHelpSketchNCHelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuHelpSketchNCHelp.Name = "MnuHelpSketchNCHelp"
        Me.MnuHelpSketchNCHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.MnuHelpSketchNCHelp.Size = New System.Drawing.Size(191, 30)
        Me.MnuHelpSketchNCHelp.Tag = "Open the SketchNC help document"
        Me.MnuHelpSketchNCHelp.Text = "SketchNC Help"
        '
        'MnuHelpReleaseNotes
        '
        Me.MnuHelpReleaseNotes.Image = CType(resources.GetObject("MnuHelpReleaseNotes.Image"), System.Drawing.Image)
        Me.MnuHelpReleaseNotes.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuHelpReleaseNotes.Name = "MnuHelpReleaseNotes"
        Me.MnuHelpReleaseNotes.Size = New System.Drawing.Size(191, 30)
        Me.MnuHelpReleaseNotes.Tag = "Open the SketchNC release notes document"
        Me.MnuHelpReleaseNotes.Text = "Release Notes"
        '
        'MnuHelpAboutSketchNC
        '
        Me.MnuHelpAboutSketchNC.Image = CType(resources.GetObject("MnuHelpAboutSketchNC.Image"), System.Drawing.Image)
        Me.MnuHelpAboutSketchNC.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuHelpAboutSketchNC.Name = "MnuHelpAboutSketchNC"
        Me.MnuHelpAboutSketchNC.Size = New System.Drawing.Size(191, 30)
        Me.MnuHelpAboutSketchNC.Tag = "Show the SketchNC information and registration dialog window"
        Me.MnuHelpAboutSketchNC.Text = "About SketchNC"
        '
        'tbFile
        '
        Me.tbFile.Dock = System.Windows.Forms.DockStyle.None
        Me.tbFile.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tbFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbFileNew, Me.tbFileOpen, Me.tbFileSave, Me.tbFileSaveAs})
        Me.tbFile.Location = New System.Drawing.Point(3, 310)
        Me.tbFile.Name = "tbFile"
        Me.tbFile.Size = New System.Drawing.Size(136, 31)
        Me.tbFile.TabIndex = 7
        Me.tbFile.Text = "ToolStrip1"
        '
        'tbFileNew
        '
        Me.tbFileNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileNew.Image = CType(resources.GetObject("tbFileNew.Image"), System.Drawing.Image)
        Me.tbFileNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileNew.Name = "tbFileNew"
        Me.tbFileNew.Size = New System.Drawing.Size(28, 28)
        Me.tbFileNew.Tag = "Start a new drawing"
        Me.tbFileNew.Text = "New File"
        '
        'tbFileOpen
        '
        Me.tbFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileOpen.Image = CType(resources.GetObject("tbFileOpen.Image"), System.Drawing.Image)
        Me.tbFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileOpen.Name = "tbFileOpen"
        Me.tbFileOpen.Size = New System.Drawing.Size(40, 28)
        Me.tbFileOpen.Tag = "Open an existing drawing"
        Me.tbFileOpen.Text = "Open File"
        '
        'tbFileSave
        '
        Me.tbFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileSave.Image = CType(resources.GetObject("tbFileSave.Image"), System.Drawing.Image)
        Me.tbFileSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileSave.Name = "tbFileSave"
        Me.tbFileSave.Size = New System.Drawing.Size(28, 28)
        Me.tbFileSave.Tag = "Save the current drawing"
        Me.tbFileSave.Text = "Save File"
        '
        'tbFileSaveAs
        '
        Me.tbFileSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFileSaveAs.Image = CType(resources.GetObject("tbFileSaveAs.Image"), System.Drawing.Image)
        Me.tbFileSaveAs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbFileSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFileSaveAs.Name = "tbFileSaveAs"
        Me.tbFileSaveAs.Size = New System.Drawing.Size(28, 28)
        Me.tbFileSaveAs.Tag = "Save the current drawing with a new name"
        Me.tbFileSaveAs.Text = "Save File As"
        '
        'tbEdit
        '
        Me.tbEdit.Dock = System.Windows.Forms.DockStyle.None
        Me.tbEdit.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tbEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbEditUndo, Me.tbEditRedo, Me.ToolStripSeparator20, Me.tbEditCut, Me.tbEditCopy, Me.tbEditPaste, Me.tbEditDelete, Me.ToolStripSeparator21, Me.tbEditSelectAll, Me.tbEditSelectChain})
        Me.tbEdit.Location = New System.Drawing.Point(3, 93)
        Me.tbEdit.Name = "tbEdit"
        Me.tbEdit.Size = New System.Drawing.Size(248, 31)
        Me.tbEdit.TabIndex = 8
        Me.tbEdit.Text = "ToolStrip1"
        '
        'tbEditUndo
        '
        Me.tbEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditUndo.Image = CType(resources.GetObject("tbEditUndo.Image"), System.Drawing.Image)
        Me.tbEditUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditUndo.Name = "tbEditUndo"
        Me.tbEditUndo.Size = New System.Drawing.Size(28, 28)
        Me.tbEditUndo.Tag = "Undo the previous operation"
        Me.tbEditUndo.Text = "Undo"
        '
        'tbEditRedo
        '
        Me.tbEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditRedo.Image = CType(resources.GetObject("tbEditRedo.Image"), System.Drawing.Image)
        Me.tbEditRedo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditRedo.Name = "tbEditRedo"
        Me.tbEditRedo.Size = New System.Drawing.Size(28, 28)
        Me.tbEditRedo.Tag = "Redo the last undone operation"
        Me.tbEditRedo.Text = "Redo"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(6, 31)
        '
        'tbEditCut
        '
        Me.tbEditCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditCut.Image = CType(resources.GetObject("tbEditCut.Image"), System.Drawing.Image)
        Me.tbEditCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditCut.Name = "tbEditCut"
        Me.tbEditCut.Size = New System.Drawing.Size(28, 28)
        Me.tbEditCut.Tag = "Cut the selected entities to the clipboard"
        Me.tbEditCut.Text = "Cut"
        '
        'tbEditCopy
        '
        Me.tbEditCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditCopy.Image = CType(resources.GetObject("tbEditCopy.Image"), System.Drawing.Image)
        Me.tbEditCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditCopy.Name = "tbEditCopy"
        Me.tbEditCopy.Size = New System.Drawing.Size(28, 28)
        Me.tbEditCopy.Tag = "Copy the selected entities to the clipboard"
        Me.tbEditCopy.Text = "Copy"
        '
        'tbEditPaste
        '
        Me.tbEditPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditPaste.Image = CType(resources.GetObject("tbEditPaste.Image"), System.Drawing.Image)
        Me.tbEditPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditPaste.Name = "tbEditPaste"
        Me.tbEditPaste.Size = New System.Drawing.Size(28, 28)
        Me.tbEditPaste.Tag = "Paste the contents of the clipboard onto the drawing"
        Me.tbEditPaste.Text = "Paste"
        '
        'tbEditDelete
        '
        Me.tbEditDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditDelete.Image = CType(resources.GetObject("tbEditDelete.Image"), System.Drawing.Image)
        Me.tbEditDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditDelete.Name = "tbEditDelete"
        Me.tbEditDelete.Size = New System.Drawing.Size(28, 28)
        Me.tbEditDelete.Tag = "Delete the selected entities"
        Me.tbEditDelete.Text = "Delete"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(6, 31)
        '
        'tbEditSelectAll
        '
        Me.tbEditSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditSelectAll.Image = CType(resources.GetObject("tbEditSelectAll.Image"), System.Drawing.Image)
        Me.tbEditSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditSelectAll.Name = "tbEditSelectAll"
        Me.tbEditSelectAll.Size = New System.Drawing.Size(28, 28)
        Me.tbEditSelectAll.Tag = "Selects all the entities on the drawing"
        Me.tbEditSelectAll.Text = "Select All"
        '
        'tbEditSelectChain
        '
        Me.tbEditSelectChain.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbEditSelectChain.Image = CType(resources.GetObject("tbEditSelectChain.Image"), System.Drawing.Image)
        Me.tbEditSelectChain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbEditSelectChain.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbEditSelectChain.Name = "tbEditSelectChain"
        Me.tbEditSelectChain.Size = New System.Drawing.Size(28, 28)
        Me.tbEditSelectChain.Tag = "Pick an entity, it and all connected entities will be selected"
        Me.tbEditSelectChain.Text = "Select Chain"
        '
        'tbView
        '
        Me.tbView.Dock = System.Windows.Forms.DockStyle.None
        Me.tbView.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tbView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbViewZoomWindow, Me.tbViewZoomExtents, Me.tbViewZoomSelected, Me.tbViewZoomIn, Me.tbViewZoomOut, Me.tbViewPan})
        Me.tbView.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbView.Location = New System.Drawing.Point(3, 0)
        Me.tbView.Name = "tbView"
        Me.tbView.Size = New System.Drawing.Size(180, 31)
        Me.tbView.TabIndex = 9
        Me.tbView.Text = "ToolStrip2"
        '
        'tbViewZoomWindow
        '
        Me.tbViewZoomWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomWindow.Image = CType(resources.GetObject("tbViewZoomWindow.Image"), System.Drawing.Image)
        Me.tbViewZoomWindow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomWindow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomWindow.Name = "tbViewZoomWindow"
        Me.tbViewZoomWindow.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomWindow.Tag = "Draw a rectangle around the area to zoom in to"
        Me.tbViewZoomWindow.Text = "Zoom Window"
        '
        'tbViewZoomExtents
        '
        Me.tbViewZoomExtents.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomExtents.Image = CType(resources.GetObject("tbViewZoomExtents.Image"), System.Drawing.Image)
        Me.tbViewZoomExtents.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomExtents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomExtents.Name = "tbViewZoomExtents"
        Me.tbViewZoomExtents.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomExtents.Tag = "Fit the entire drawing on the viewport"
        Me.tbViewZoomExtents.Text = "Zoom Extents"
        '
        'tbViewZoomSelected
        '
        Me.tbViewZoomSelected.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomSelected.Image = CType(resources.GetObject("tbViewZoomSelected.Image"), System.Drawing.Image)
        Me.tbViewZoomSelected.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomSelected.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomSelected.Name = "tbViewZoomSelected"
        Me.tbViewZoomSelected.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomSelected.Tag = "Zoom to fit the selected entities on the viewport"
        Me.tbViewZoomSelected.Text = "Zoom Selected"
        '
        'tbViewZoomIn
        '
        Me.tbViewZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomIn.Image = CType(resources.GetObject("tbViewZoomIn.Image"), System.Drawing.Image)
        Me.tbViewZoomIn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomIn.Name = "tbViewZoomIn"
        Me.tbViewZoomIn.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomIn.Tag = "Enlarge the zoom magnification"
        Me.tbViewZoomIn.Text = "Zoom In"
        '
        'tbViewZoomOut
        '
        Me.tbViewZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewZoomOut.Image = CType(resources.GetObject("tbViewZoomOut.Image"), System.Drawing.Image)
        Me.tbViewZoomOut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewZoomOut.Name = "tbViewZoomOut"
        Me.tbViewZoomOut.Size = New System.Drawing.Size(28, 28)
        Me.tbViewZoomOut.Tag = "Reduce the zoom magnification"
        Me.tbViewZoomOut.Text = "Zoom Out"
        '
        'tbViewPan
        '
        Me.tbViewPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbViewPan.Image = CType(resources.GetObject("tbViewPan.Image"), System.Drawing.Image)
        Me.tbViewPan.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbViewPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbViewPan.Name = "tbViewPan"
        Me.tbViewPan.Size = New System.Drawing.Size(28, 28)
        Me.tbViewPan.Tag = "Move the viewport"
        Me.tbViewPan.Text = "Pan"
        '
        'tbTranslate
        '
        Me.tbTranslate.Dock = System.Windows.Forms.DockStyle.None
        Me.tbTranslate.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tbTranslate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbTranslateMove, Me.tbTranslateCopy, Me.tbTranslateOffset, Me.tbTranslateMirror, Me.tbTranslateRotate, Me.tbTranslateScale})
        Me.tbTranslate.Location = New System.Drawing.Point(3, 62)
        Me.tbTranslate.Name = "tbTranslate"
        Me.tbTranslate.Size = New System.Drawing.Size(180, 31)
        Me.tbTranslate.TabIndex = 10
        Me.tbTranslate.Text = "ToolStrip3"
        '
        'tbTranslateMove
        '
        Me.tbTranslateMove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateMove.Image = CType(resources.GetObject("tbTranslateMove.Image"), System.Drawing.Image)
        Me.tbTranslateMove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateMove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateMove.Name = "tbTranslateMove"
        Me.tbTranslateMove.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateMove.Tag = "Move the selected entities"
        Me.tbTranslateMove.Text = "Move"
        '
        'tbTranslateCopy
        '
        Me.tbTranslateCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateCopy.Image = CType(resources.GetObject("tbTranslateCopy.Image"), System.Drawing.Image)
        Me.tbTranslateCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateCopy.Name = "tbTranslateCopy"
        Me.tbTranslateCopy.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateCopy.Tag = "Copy the selected entities"
        Me.tbTranslateCopy.Text = "Copy"
        '
        'tbTranslateOffset
        '
        Me.tbTranslateOffset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateOffset.Image = CType(resources.GetObject("tbTranslateOffset.Image"), System.Drawing.Image)
        Me.tbTranslateOffset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateOffset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateOffset.Name = "tbTranslateOffset"
        Me.tbTranslateOffset.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateOffset.Tag = "Create an offset copy of the selected entities"
        Me.tbTranslateOffset.Text = "Offset"
        '
        'tbTranslateMirror
        '
        Me.tbTranslateMirror.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateMirror.Image = CType(resources.GetObject("tbTranslateMirror.Image"), System.Drawing.Image)
        Me.tbTranslateMirror.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateMirror.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateMirror.Name = "tbTranslateMirror"
        Me.tbTranslateMirror.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateMirror.Tag = "Mirror the selected entities"
        Me.tbTranslateMirror.Text = "Mirror"
        '
        'tbTranslateRotate
        '
        Me.tbTranslateRotate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateRotate.Image = CType(resources.GetObject("tbTranslateRotate.Image"), System.Drawing.Image)
        Me.tbTranslateRotate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateRotate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateRotate.Name = "tbTranslateRotate"
        Me.tbTranslateRotate.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateRotate.Tag = "Rotate the selected entities"
        Me.tbTranslateRotate.Text = "Rotate"
        '
        'tbTranslateScale
        '
        Me.tbTranslateScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbTranslateScale.Image = CType(resources.GetObject("tbTranslateScale.Image"), System.Drawing.Image)
        Me.tbTranslateScale.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTranslateScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTranslateScale.Name = "tbTranslateScale"
        Me.tbTranslateScale.Size = New System.Drawing.Size(28, 28)
        Me.tbTranslateScale.Tag = "Scale the selected entities"
        Me.tbTranslateScale.Text = "Scale"
        '
        'tsDrawMisc
        '
        Me.tsDrawMisc.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawMisc.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tsDrawMisc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawPolygon, Me.tbDrawStraightSlot, Me.tbDrawCircularSlot, Me.tbDrawRasterFill, Me.tbDrawPocket, Me.tbDrawText, Me.tbDrawVCarve, Me.tbDrawSketch})
        Me.tsDrawMisc.Location = New System.Drawing.Point(3, 31)
        Me.tsDrawMisc.Name = "tsDrawMisc"
        Me.tsDrawMisc.Size = New System.Drawing.Size(236, 31)
        Me.tsDrawMisc.TabIndex = 11
        Me.tsDrawMisc.Text = "ToolStrip4"
        '
        'tbDrawPolygon
        '
        Me.tbDrawPolygon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPolygon.Image = CType(resources.GetObject("tbDrawPolygon.Image"), System.Drawing.Image)
        Me.tbDrawPolygon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPolygon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPolygon.Name = "tbDrawPolygon"
        Me.tbDrawPolygon.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPolygon.Tag = "Draw a polygon"
        Me.tbDrawPolygon.Text = "Draw Polygon"
        '
        'tbDrawStraightSlot
        '
        Me.tbDrawStraightSlot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawStraightSlot.Image = CType(resources.GetObject("tbDrawStraightSlot.Image"), System.Drawing.Image)
        Me.tbDrawStraightSlot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawStraightSlot.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawStraightSlot.Name = "tbDrawStraightSlot"
        Me.tbDrawStraightSlot.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawStraightSlot.Tag = "Draw a straight slot"
        Me.tbDrawStraightSlot.Text = "Draw Straight Slot"
        '
        'tbDrawCircularSlot
        '
        Me.tbDrawCircularSlot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawCircularSlot.Image = CType(resources.GetObject("tbDrawCircularSlot.Image"), System.Drawing.Image)
        Me.tbDrawCircularSlot.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawCircularSlot.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawCircularSlot.Name = "tbDrawCircularSlot"
        Me.tbDrawCircularSlot.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawCircularSlot.Tag = "Draw a circular slot"
        Me.tbDrawCircularSlot.Text = "Draw Circular Slot"
        '
        'tbDrawRasterFill
        '
        Me.tbDrawRasterFill.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawRasterFill.Image = CType(resources.GetObject("tbDrawRasterFill.Image"), System.Drawing.Image)
        Me.tbDrawRasterFill.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawRasterFill.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawRasterFill.Name = "tbDrawRasterFill"
        Me.tbDrawRasterFill.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawRasterFill.Tag = "Fill a closed chain with a series of lines"
        Me.tbDrawRasterFill.Text = "Raster Fill"
        '
        'tbDrawPocket
        '
        Me.tbDrawPocket.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPocket.Image = CType(resources.GetObject("tbDrawPocket.Image"), System.Drawing.Image)
        Me.tbDrawPocket.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPocket.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPocket.Name = "tbDrawPocket"
        Me.tbDrawPocket.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPocket.Tag = "Creates a pocketing toolpath inside the selected outline and island paths"
        Me.tbDrawPocket.Text = "Draw Pocket Toolpath"
        '
        'tbDrawText
        '
        Me.tbDrawText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawText.Image = CType(resources.GetObject("tbDrawText.Image"), System.Drawing.Image)
        Me.tbDrawText.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawText.Name = "tbDrawText"
        Me.tbDrawText.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawText.Tag = "Draw text"
        Me.tbDrawText.Text = "Draw Text"
        '
        'tbDrawVCarve
        '
        Me.tbDrawVCarve.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawVCarve.Image = CType(resources.GetObject("tbDrawVCarve.Image"), System.Drawing.Image)
        Me.tbDrawVCarve.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawVCarve.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawVCarve.Name = "tbDrawVCarve"
        Me.tbDrawVCarve.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawVCarve.Text = "Draw V-Carve Toolpath"
        '
        'tbDrawSketch
        '
        Me.tbDrawSketch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawSketch.Image = CType(resources.GetObject("tbDrawSketch.Image"), System.Drawing.Image)
        Me.tbDrawSketch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawSketch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawSketch.Name = "tbDrawSketch"
        Me.tbDrawSketch.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawSketch.Tag = "Use the mouse to sketch on the viewport"
        Me.tbDrawSketch.Text = "Sketch"
        '
        'tbTools
        '
        Me.tbTools.BackColor = System.Drawing.Color.White
        Me.tbTools.Dock = System.Windows.Forms.DockStyle.None
        Me.tbTools.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tbTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbToolsReverseChain, Me.tbToolsUnifyChains, Me.tbToolsChainStartPt, Me.ToolStripSeparator9, Me.tbToolsBooleanUnion, Me.tbToolsBooleanDifference, Me.tbToolsBooleanIntersection, Me.ToolStripSeparator28, Me.tbToolsSplit, Me.tbToolsSplitMid, Me.tbToolsSplitGeometry, Me.tbToolsTrim, Me.ToolStripSeparator34, Me.tbToolsJoin, Me.tbToolsExtend, Me.tbToolsFillet, Me.tbToolsChamfer, Me.tbToolsAdjustRadius, Me.tbToolsBreakArcs, Me.tbToolsMovePoint, Me.ToolStripSeparator35, Me.tbToolsMeasure, Me.tbToolsMeasureAngle, Me.ToolStripSeparator29, Me.tbToolsCleanup})
        Me.tbTools.Location = New System.Drawing.Point(3, 155)
        Me.tbTools.Name = "tbTools"
        Me.tbTools.Size = New System.Drawing.Size(614, 31)
        Me.tbTools.TabIndex = 12
        Me.tbTools.Text = "ToolStrip5"
        '
        'tbToolsReverseChain
        '
        Me.tbToolsReverseChain.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsReverseChain.Image = CType(resources.GetObject("tbToolsReverseChain.Image"), System.Drawing.Image)
        Me.tbToolsReverseChain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsReverseChain.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsReverseChain.Name = "tbToolsReverseChain"
        Me.tbToolsReverseChain.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsReverseChain.Tag = "Reverse the direction of selected chains"
        Me.tbToolsReverseChain.Text = "Reverse Chain Direction"
        '
        'tbToolsUnifyChains
        '
        Me.tbToolsUnifyChains.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsUnifyChains.Image = CType(resources.GetObject("tbToolsUnifyChains.Image"), System.Drawing.Image)
        Me.tbToolsUnifyChains.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsUnifyChains.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsUnifyChains.Name = "tbToolsUnifyChains"
        Me.tbToolsUnifyChains.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsUnifyChains.Tag = "Unify the direction of the selected chains"
        Me.tbToolsUnifyChains.Text = "Unify Chain Directions"
        '
        'tbToolsChainStartPt
        '
        Me.tbToolsChainStartPt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsChainStartPt.Image = CType(resources.GetObject("tbToolsChainStartPt.Image"), System.Drawing.Image)
        Me.tbToolsChainStartPt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsChainStartPt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsChainStartPt.Name = "tbToolsChainStartPt"
        Me.tbToolsChainStartPt.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsChainStartPt.Tag = "Move the start point of a closed chain"
        Me.tbToolsChainStartPt.Text = "Select Chain Start Point"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 31)
        '
        'tbToolsBooleanUnion
        '
        Me.tbToolsBooleanUnion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsBooleanUnion.Image = CType(resources.GetObject("tbToolsBooleanUnion.Image"), System.Drawing.Image)
        Me.tbToolsBooleanUnion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsBooleanUnion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsBooleanUnion.Name = "tbToolsBooleanUnion"
        Me.tbToolsBooleanUnion.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsBooleanUnion.Tag = "Boolean Union"
        Me.tbToolsBooleanUnion.Text = "Boolean Union"
        '
        'tbToolsBooleanDifference
        '
        Me.tbToolsBooleanDifference.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsBooleanDifference.Image = CType(resources.GetObject("tbToolsBooleanDifference.Image"), System.Drawing.Image)
        Me.tbToolsBooleanDifference.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsBooleanDifference.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsBooleanDifference.Name = "tbToolsBooleanDifference"
        Me.tbToolsBooleanDifference.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsBooleanDifference.Tag = "Boolean Difference"
        Me.tbToolsBooleanDifference.Text = "Boolean Difference"
        '
        'tbToolsBooleanIntersection
        '
        Me.tbToolsBooleanIntersection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsBooleanIntersection.Image = CType(resources.GetObject("tbToolsBooleanIntersection.Image"), System.Drawing.Image)
        Me.tbToolsBooleanIntersection.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsBooleanIntersection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsBooleanIntersection.Name = "tbToolsBooleanIntersection"
        Me.tbToolsBooleanIntersection.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsBooleanIntersection.Tag = "Boolean Intersection"
        Me.tbToolsBooleanIntersection.Text = "Boolean Intersection"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(6, 31)
        '
        'tbToolsSplit
        '
        Me.tbToolsSplit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsSplit.Image = CType(resources.GetObject("tbToolsSplit.Image"), System.Drawing.Image)
        Me.tbToolsSplit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsSplit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsSplit.Name = "tbToolsSplit"
        Me.tbToolsSplit.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsSplit.Tag = "Split an entity into two entities at a selected point"
        Me.tbToolsSplit.Text = "Split Entity"
        '
        'tbToolsSplitMid
        '
        Me.tbToolsSplitMid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsSplitMid.Image = CType(resources.GetObject("tbToolsSplitMid.Image"), System.Drawing.Image)
        Me.tbToolsSplitMid.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsSplitMid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsSplitMid.Name = "tbToolsSplitMid"
        Me.tbToolsSplitMid.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsSplitMid.Tag = "Split an entity into two entities at its midpoint"
        Me.tbToolsSplitMid.Text = "Split Entity at Midpoint"
        '
        'tbToolsSplitGeometry
        '
        Me.tbToolsSplitGeometry.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsSplitGeometry.Image = CType(resources.GetObject("tbToolsSplitGeometry.Image"), System.Drawing.Image)
        Me.tbToolsSplitGeometry.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsSplitGeometry.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsSplitGeometry.Name = "tbToolsSplitGeometry"
        Me.tbToolsSplitGeometry.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsSplitGeometry.Tag = "Split entities at any points of intersection"
        Me.tbToolsSplitGeometry.Text = "Split Geometry"
        '
        'tbToolsTrim
        '
        Me.tbToolsTrim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsTrim.Image = CType(resources.GetObject("tbToolsTrim.Image"), System.Drawing.Image)
        Me.tbToolsTrim.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsTrim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsTrim.Name = "tbToolsTrim"
        Me.tbToolsTrim.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsTrim.Tag = "Cut off an entity where it intersects another entity"
        Me.tbToolsTrim.Text = "Trim Entity"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(6, 31)
        '
        'tbToolsJoin
        '
        Me.tbToolsJoin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsJoin.Image = CType(resources.GetObject("tbToolsJoin.Image"), System.Drawing.Image)
        Me.tbToolsJoin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsJoin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsJoin.Name = "tbToolsJoin"
        Me.tbToolsJoin.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsJoin.Tag = "Adjust the endpoint of two entities where they intersect"
        Me.tbToolsJoin.Text = "Join Entities"
        '
        'tbToolsExtend
        '
        Me.tbToolsExtend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsExtend.Image = CType(resources.GetObject("tbToolsExtend.Image"), System.Drawing.Image)
        Me.tbToolsExtend.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsExtend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsExtend.Name = "tbToolsExtend"
        Me.tbToolsExtend.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsExtend.Tag = "Extend the endpoint of a line or arc"
        Me.tbToolsExtend.Text = "Extend Entity"
        '
        'tbToolsFillet
        '
        Me.tbToolsFillet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsFillet.Image = CType(resources.GetObject("tbToolsFillet.Image"), System.Drawing.Image)
        Me.tbToolsFillet.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsFillet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsFillet.Name = "tbToolsFillet"
        Me.tbToolsFillet.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsFillet.Tag = "Create a radius where two entities intersect"
        Me.tbToolsFillet.Text = "Fillet Entities"
        '
        'tbToolsChamfer
        '
        Me.tbToolsChamfer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsChamfer.Image = CType(resources.GetObject("tbToolsChamfer.Image"), System.Drawing.Image)
        Me.tbToolsChamfer.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsChamfer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsChamfer.Name = "tbToolsChamfer"
        Me.tbToolsChamfer.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsChamfer.Tag = "Create a chamfer where to entities intersect"
        Me.tbToolsChamfer.Text = "Chamfer Entities"
        '
        'tbToolsAdjustRadius
        '
        Me.tbToolsAdjustRadius.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsAdjustRadius.Image = CType(resources.GetObject("tbToolsAdjustRadius.Image"), System.Drawing.Image)
        Me.tbToolsAdjustRadius.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsAdjustRadius.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsAdjustRadius.Name = "tbToolsAdjustRadius"
        Me.tbToolsAdjustRadius.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsAdjustRadius.Tag = "Adjust the radius of an arc"
        Me.tbToolsAdjustRadius.Text = "Adjust Arc Radius"
        '
        'tbToolsBreakArcs
        '
        Me.tbToolsBreakArcs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsBreakArcs.Image = CType(resources.GetObject("tbToolsBreakArcs.Image"), System.Drawing.Image)
        Me.tbToolsBreakArcs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsBreakArcs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsBreakArcs.Name = "tbToolsBreakArcs"
        Me.tbToolsBreakArcs.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsBreakArcs.Tag = "Convert selected arcs into a series of line segments"
        Me.tbToolsBreakArcs.Text = "Break Arcs Into Lines"
        '
        'tbToolsMovePoint
        '
        Me.tbToolsMovePoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsMovePoint.Image = CType(resources.GetObject("tbToolsMovePoint.Image"), System.Drawing.Image)
        Me.tbToolsMovePoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsMovePoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsMovePoint.Name = "tbToolsMovePoint"
        Me.tbToolsMovePoint.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsMovePoint.Tag = "Move an entity endpoint"
        Me.tbToolsMovePoint.Text = "Move Point"
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        Me.ToolStripSeparator35.Size = New System.Drawing.Size(6, 31)
        '
        'tbToolsMeasure
        '
        Me.tbToolsMeasure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsMeasure.Image = CType(resources.GetObject("tbToolsMeasure.Image"), System.Drawing.Image)
        Me.tbToolsMeasure.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsMeasure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsMeasure.Name = "tbToolsMeasure"
        Me.tbToolsMeasure.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsMeasure.Tag = "Measure the distance between two selected points"
        Me.tbToolsMeasure.Text = "Measure Points"
        '
        'tbToolsMeasureAngle
        '
        Me.tbToolsMeasureAngle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsMeasureAngle.Image = CType(resources.GetObject("tbToolsMeasureAngle.Image"), System.Drawing.Image)
        Me.tbToolsMeasureAngle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsMeasureAngle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsMeasureAngle.Name = "tbToolsMeasureAngle"
        Me.tbToolsMeasureAngle.Size = New System.Drawing.Size(28, 28)
        Me.tbToolsMeasureAngle.Tag = "Measure an angle"
        Me.tbToolsMeasureAngle.Text = "Measure Angle"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(6, 31)
        '
        'tbToolsCleanup
        '
        Me.tbToolsCleanup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbToolsCleanup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCleanupHealGaps, Me.MnuCleanupJoinColinear, Me.MnuCleanupRemoveZeroLengthEntities, Me.MnuCleanupRemoveDuplicateEntities, Me.MnuCleanupChainTheDrawing})
        Me.tbToolsCleanup.Image = CType(resources.GetObject("tbToolsCleanup.Image"), System.Drawing.Image)
        Me.tbToolsCleanup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbToolsCleanup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbToolsCleanup.Name = "tbToolsCleanup"
        Me.tbToolsCleanup.Size = New System.Drawing.Size(40, 28)
        Me.tbToolsCleanup.Text = "Cleanup Tools"
        '
        'MnuCleanupHealGaps
        '
        Me.MnuCleanupHealGaps.Name = "MnuCleanupHealGaps"
        Me.MnuCleanupHealGaps.Size = New System.Drawing.Size(261, 26)
        Me.MnuCleanupHealGaps.Tag = "The 'Heal gaps' tool will connect endpoints that are within the maximum gap distan" &
    "ce of each other"
        Me.MnuCleanupHealGaps.Text = "Heal Gaps"
        '
        'MnuCleanupJoinColinear
        '
        Me.MnuCleanupJoinColinear.Name = "MnuCleanupJoinColinear"
        Me.MnuCleanupJoinColinear.Size = New System.Drawing.Size(261, 26)
        Me.MnuCleanupJoinColinear.Tag = "The 'Join colinear, cocirular segments' tool will merge together entities that can" &
    " be represented by a single entity"
        Me.MnuCleanupJoinColinear.Text = "Join Colinear, Cocircular Segments"
        '
        'MnuCleanupRemoveZeroLengthEntities
        '
        Me.MnuCleanupRemoveZeroLengthEntities.Name = "MnuCleanupRemoveZeroLengthEntities"
        Me.MnuCleanupRemoveZeroLengthEntities.Size = New System.Drawing.Size(261, 26)
        Me.MnuCleanupRemoveZeroLengthEntities.Tag = "The 'Remove zero length entities' tool will remove any line or arc entities that h" &
    "ave a length of zero"
        Me.MnuCleanupRemoveZeroLengthEntities.Text = "Remove Zero Length Entities"
        '
        'MnuCleanupRemoveDuplicateEntities
        '
        Me.MnuCleanupRemoveDuplicateEntities.Name = "MnuCleanupRemoveDuplicateEntities"
        Me.MnuCleanupRemoveDuplicateEntities.Size = New System.Drawing.Size(261, 26)
        Me.MnuCleanupRemoveDuplicateEntities.Tag = "The 'Remove duplicate entities' tool will remove entities that appear to be the s" &
    "ame"
        Me.MnuCleanupRemoveDuplicateEntities.Text = "Remove Duplicate Entities"
        '
        'MnuCleanupChainTheDrawing
        '
        Me.MnuCleanupChainTheDrawing.Image = CType(resources.GetObject("MnuCleanupChainTheDrawing.Image"), System.Drawing.Image)
        Me.MnuCleanupChainTheDrawing.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MnuCleanupChainTheDrawing.Name = "MnuCleanupChainTheDrawing"
        Me.MnuCleanupChainTheDrawing.Size = New System.Drawing.Size(261, 26)
        Me.MnuCleanupChainTheDrawing.Tag = "The 'Chain the drawing' tool will sort the drawing entities into connected paths"
        Me.MnuCleanupChainTheDrawing.Text = "Chain the Drawing"
        '
        'tbContainer
        '
        Me.tbContainer.ContentPanel.Controls.Add(Me.Split1)
        Me.tbContainer.ContentPanel.Size = New System.Drawing.Size(1162, 312)
        Me.tbContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbContainer.Location = New System.Drawing.Point(0, 25)
        Me.tbContainer.Name = "tbContainer"
        Me.tbContainer.Size = New System.Drawing.Size(1162, 653)
        Me.tbContainer.TabIndex = 13
        Me.tbContainer.Text = "ToolStripContainer1"
        '
        'tbContainer.TopToolStripPanel
        '
        Me.tbContainer.TopToolStripPanel.BackColor = System.Drawing.SystemColors.Control
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbView)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawMisc)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbTranslate)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbEdit)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawRectangle)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbTools)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawArc)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawDimension)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawLines)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawCircle)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tbFile)
        Me.tbContainer.TopToolStripPanel.Controls.Add(Me.tsDrawPoints)
        '
        'Split1
        '
        Me.Split1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.Split1.Location = New System.Drawing.Point(0, 0)
        Me.Split1.Name = "Split1"
        Me.Split1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Split1.Panel1
        '
        Me.Split1.Panel1.Controls.Add(Me.txtCMD)
        Me.Split1.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Split1.Panel1MinSize = 50
        '
        'Split1.Panel2
        '
        Me.Split1.Panel2.Controls.Add(Me.Pic1)
        Me.Split1.Panel2MinSize = 150
        Me.Split1.Size = New System.Drawing.Size(1162, 312)
        Me.Split1.SplitterDistance = 75
        Me.Split1.SplitterWidth = 8
        Me.Split1.TabIndex = 10
        '
        'txtCMD
        '
        Me.txtCMD.BackColor = System.Drawing.Color.LightGray
        Me.txtCMD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCMD.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCMD.Location = New System.Drawing.Point(3, 3)
        Me.txtCMD.Multiline = True
        Me.txtCMD.Name = "txtCMD"
        Me.txtCMD.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCMD.Size = New System.Drawing.Size(1156, 69)
        Me.txtCMD.TabIndex = 11
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.Color.White
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic1.Location = New System.Drawing.Point(0, 0)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(1162, 229)
        Me.Pic1.TabIndex = 12
        Me.Pic1.TabStop = False
        '
        'tsDrawRectangle
        '
        Me.tsDrawRectangle.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawRectangle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawRectangle, Me.tbDrawRectangle3Point, Me.tbDrawRectangleFromCenter, Me.tbDrawRectangleFromEnd, Me.tbDrawBoundingRectangle})
        Me.tsDrawRectangle.Location = New System.Drawing.Point(3, 124)
        Me.tsDrawRectangle.Name = "tsDrawRectangle"
        Me.tsDrawRectangle.Size = New System.Drawing.Size(152, 31)
        Me.tsDrawRectangle.TabIndex = 15
        '
        'tbDrawRectangle
        '
        Me.tbDrawRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawRectangle.Image = CType(resources.GetObject("tbDrawRectangle.Image"), System.Drawing.Image)
        Me.tbDrawRectangle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawRectangle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawRectangle.Name = "tbDrawRectangle"
        Me.tbDrawRectangle.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawRectangle.Tag = "Draw a rectangle"
        Me.tbDrawRectangle.Text = "Draw Rectangle"
        '
        'tbDrawRectangle3Point
        '
        Me.tbDrawRectangle3Point.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawRectangle3Point.Image = CType(resources.GetObject("tbDrawRectangle3Point.Image"), System.Drawing.Image)
        Me.tbDrawRectangle3Point.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawRectangle3Point.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawRectangle3Point.Name = "tbDrawRectangle3Point"
        Me.tbDrawRectangle3Point.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawRectangle3Point.Tag = "Draw a rectangle from 3 points"
        Me.tbDrawRectangle3Point.Text = "Draw Rectangle From 3 Points"
        '
        'tbDrawRectangleFromCenter
        '
        Me.tbDrawRectangleFromCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawRectangleFromCenter.Image = CType(resources.GetObject("tbDrawRectangleFromCenter.Image"), System.Drawing.Image)
        Me.tbDrawRectangleFromCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawRectangleFromCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawRectangleFromCenter.Name = "tbDrawRectangleFromCenter"
        Me.tbDrawRectangleFromCenter.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawRectangleFromCenter.Tag = "Draw a rectangle from its center point"
        Me.tbDrawRectangleFromCenter.Text = "Draw Rectangle From Center"
        '
        'tbDrawRectangleFromEnd
        '
        Me.tbDrawRectangleFromEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawRectangleFromEnd.Image = CType(resources.GetObject("tbDrawRectangleFromEnd.Image"), System.Drawing.Image)
        Me.tbDrawRectangleFromEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawRectangleFromEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawRectangleFromEnd.Name = "tbDrawRectangleFromEnd"
        Me.tbDrawRectangleFromEnd.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawRectangleFromEnd.Tag = "Draw a rectangle from 2 end points"
        Me.tbDrawRectangleFromEnd.Text = "Draw Rectangle From Ends"
        '
        'tbDrawBoundingRectangle
        '
        Me.tbDrawBoundingRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawBoundingRectangle.Image = CType(resources.GetObject("tbDrawBoundingRectangle.Image"), System.Drawing.Image)
        Me.tbDrawBoundingRectangle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawBoundingRectangle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawBoundingRectangle.Name = "tbDrawBoundingRectangle"
        Me.tbDrawBoundingRectangle.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawBoundingRectangle.Tag = "Draw a rectangle that bounds a selected group of entities"
        Me.tbDrawBoundingRectangle.Text = "Draw Bounding Rectangle"
        '
        'tsDrawArc
        '
        Me.tsDrawArc.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawArc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawArcCW, Me.tbDrawArcCWFrom3Points, Me.tbDrawArcCCW, Me.tbDrawArcCCWFrom3Points, Me.tbDrawArcThroughPoints})
        Me.tsDrawArc.Location = New System.Drawing.Point(3, 186)
        Me.tsDrawArc.Name = "tsDrawArc"
        Me.tsDrawArc.Size = New System.Drawing.Size(152, 31)
        Me.tsDrawArc.TabIndex = 17
        '
        'tbDrawArcCW
        '
        Me.tbDrawArcCW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawArcCW.Image = CType(resources.GetObject("tbDrawArcCW.Image"), System.Drawing.Image)
        Me.tbDrawArcCW.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArcCW.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArcCW.Name = "tbDrawArcCW"
        Me.tbDrawArcCW.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawArcCW.Tag = "Draw a clockwise arc"
        Me.tbDrawArcCW.Text = "Draw Clockwise Arc"
        '
        'tbDrawArcCWFrom3Points
        '
        Me.tbDrawArcCWFrom3Points.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawArcCWFrom3Points.Image = CType(resources.GetObject("tbDrawArcCWFrom3Points.Image"), System.Drawing.Image)
        Me.tbDrawArcCWFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArcCWFrom3Points.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArcCWFrom3Points.Name = "tbDrawArcCWFrom3Points"
        Me.tbDrawArcCWFrom3Points.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawArcCWFrom3Points.Tag = "Draw a clockwise arc that passes through 3 points"
        Me.tbDrawArcCWFrom3Points.Text = "Draw Clockwise Arc From 3 Points"
        '
        'tbDrawArcCCW
        '
        Me.tbDrawArcCCW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawArcCCW.Image = CType(resources.GetObject("tbDrawArcCCW.Image"), System.Drawing.Image)
        Me.tbDrawArcCCW.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArcCCW.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArcCCW.Name = "tbDrawArcCCW"
        Me.tbDrawArcCCW.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawArcCCW.Tag = "Draw a counter-clockwise arc"
        Me.tbDrawArcCCW.Text = "Draw Counter-Clockwise Arc"
        '
        'tbDrawArcCCWFrom3Points
        '
        Me.tbDrawArcCCWFrom3Points.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawArcCCWFrom3Points.Image = CType(resources.GetObject("tbDrawArcCCWFrom3Points.Image"), System.Drawing.Image)
        Me.tbDrawArcCCWFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArcCCWFrom3Points.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArcCCWFrom3Points.Name = "tbDrawArcCCWFrom3Points"
        Me.tbDrawArcCCWFrom3Points.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawArcCCWFrom3Points.Tag = "Draw a counter-clockwise arc that passes through 3 points"
        Me.tbDrawArcCCWFrom3Points.Text = "Draw Counter-Clockwise Arc From 3 Points"
        '
        'tbDrawArcThroughPoints
        '
        Me.tbDrawArcThroughPoints.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawArcThroughPoints.Image = CType(resources.GetObject("tbDrawArcThroughPoints.Image"), System.Drawing.Image)
        Me.tbDrawArcThroughPoints.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArcThroughPoints.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArcThroughPoints.Name = "tbDrawArcThroughPoints"
        Me.tbDrawArcThroughPoints.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawArcThroughPoints.Tag = "Draw a series of arcs that pass through a series of points"
        Me.tbDrawArcThroughPoints.Text = "Draw Arcs Through Points"
        '
        'tsDrawDimension
        '
        Me.tsDrawDimension.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawDimension.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawLeaderArrow, Me.tbDrawDimensionHorizontal, Me.tbDrawDimensionVertical, Me.tbDrawDimensionParallel, Me.tbDrawDimensionRadius, Me.tbDrawDimensionDiameter, Me.tbDrawDimensionAngle})
        Me.tsDrawDimension.Location = New System.Drawing.Point(3, 217)
        Me.tsDrawDimension.Name = "tsDrawDimension"
        Me.tsDrawDimension.Size = New System.Drawing.Size(208, 31)
        Me.tsDrawDimension.TabIndex = 18
        '
        'tbDrawLeaderArrow
        '
        Me.tbDrawLeaderArrow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawLeaderArrow.Image = CType(resources.GetObject("tbDrawLeaderArrow.Image"), System.Drawing.Image)
        Me.tbDrawLeaderArrow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawLeaderArrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLeaderArrow.Name = "tbDrawLeaderArrow"
        Me.tbDrawLeaderArrow.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawLeaderArrow.Tag = "Draw a dimension leader arrow"
        Me.tbDrawLeaderArrow.Text = "Draw Dimension Leader"
        '
        'tbDrawDimensionHorizontal
        '
        Me.tbDrawDimensionHorizontal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionHorizontal.Image = CType(resources.GetObject("tbDrawDimensionHorizontal.Image"), System.Drawing.Image)
        Me.tbDrawDimensionHorizontal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionHorizontal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionHorizontal.Name = "tbDrawDimensionHorizontal"
        Me.tbDrawDimensionHorizontal.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionHorizontal.Tag = "Draw a horizontal dimension"
        Me.tbDrawDimensionHorizontal.Text = "Draw Horizontal Dimension"
        '
        'tbDrawDimensionVertical
        '
        Me.tbDrawDimensionVertical.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionVertical.Image = CType(resources.GetObject("tbDrawDimensionVertical.Image"), System.Drawing.Image)
        Me.tbDrawDimensionVertical.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionVertical.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionVertical.Name = "tbDrawDimensionVertical"
        Me.tbDrawDimensionVertical.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionVertical.Tag = "Draw a vertical dimension"
        Me.tbDrawDimensionVertical.Text = "Draw Vertical Dimension"
        '
        'tbDrawDimensionParallel
        '
        Me.tbDrawDimensionParallel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionParallel.Image = CType(resources.GetObject("tbDrawDimensionParallel.Image"), System.Drawing.Image)
        Me.tbDrawDimensionParallel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionParallel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionParallel.Name = "tbDrawDimensionParallel"
        Me.tbDrawDimensionParallel.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionParallel.Tag = "Draw a parallel dimension"
        Me.tbDrawDimensionParallel.Text = "Draw Parallel Dimension"
        '
        'tbDrawDimensionRadius
        '
        Me.tbDrawDimensionRadius.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionRadius.Image = CType(resources.GetObject("tbDrawDimensionRadius.Image"), System.Drawing.Image)
        Me.tbDrawDimensionRadius.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionRadius.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionRadius.Name = "tbDrawDimensionRadius"
        Me.tbDrawDimensionRadius.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionRadius.Tag = "Draw a radius dimension"
        Me.tbDrawDimensionRadius.Text = "Draw Radius Dimension"
        '
        'tbDrawDimensionDiameter
        '
        Me.tbDrawDimensionDiameter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionDiameter.Image = CType(resources.GetObject("tbDrawDimensionDiameter.Image"), System.Drawing.Image)
        Me.tbDrawDimensionDiameter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionDiameter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionDiameter.Name = "tbDrawDimensionDiameter"
        Me.tbDrawDimensionDiameter.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionDiameter.Tag = "Draw a diameter dimension"
        Me.tbDrawDimensionDiameter.Text = "Draw Diameter Dimension"
        '
        'tbDrawDimensionAngle
        '
        Me.tbDrawDimensionAngle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawDimensionAngle.Image = CType(resources.GetObject("tbDrawDimensionAngle.Image"), System.Drawing.Image)
        Me.tbDrawDimensionAngle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawDimensionAngle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDimensionAngle.Name = "tbDrawDimensionAngle"
        Me.tbDrawDimensionAngle.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawDimensionAngle.Tag = "Draw an angle dimension"
        Me.tbDrawDimensionAngle.Text = "Draw Angle Dimension"
        '
        'tsDrawLines
        '
        Me.tsDrawLines.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawLines.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawLine, Me.tbDrawLinePerpendicular, Me.tbDrawLineTangent, Me.tbDrawBisectorLine, Me.tbDrawLineBestFit})
        Me.tsDrawLines.Location = New System.Drawing.Point(3, 248)
        Me.tsDrawLines.Name = "tsDrawLines"
        Me.tsDrawLines.Size = New System.Drawing.Size(152, 31)
        Me.tsDrawLines.TabIndex = 14
        '
        'tbDrawLine
        '
        Me.tbDrawLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawLine.Image = CType(resources.GetObject("tbDrawLine.Image"), System.Drawing.Image)
        Me.tbDrawLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLine.Name = "tbDrawLine"
        Me.tbDrawLine.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawLine.Tag = "Draw a line"
        Me.tbDrawLine.Text = "Draw Line"
        '
        'tbDrawLinePerpendicular
        '
        Me.tbDrawLinePerpendicular.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawLinePerpendicular.Image = CType(resources.GetObject("tbDrawLinePerpendicular.Image"), System.Drawing.Image)
        Me.tbDrawLinePerpendicular.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawLinePerpendicular.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLinePerpendicular.Name = "tbDrawLinePerpendicular"
        Me.tbDrawLinePerpendicular.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawLinePerpendicular.Tag = "Draw a line perpendicular to another line"
        Me.tbDrawLinePerpendicular.Text = "Draw Line Perpendicular"
        '
        'tbDrawLineTangent
        '
        Me.tbDrawLineTangent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawLineTangent.Image = CType(resources.GetObject("tbDrawLineTangent.Image"), System.Drawing.Image)
        Me.tbDrawLineTangent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawLineTangent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLineTangent.Name = "tbDrawLineTangent"
        Me.tbDrawLineTangent.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawLineTangent.Tag = "Draw a line tangent from an arc"
        Me.tbDrawLineTangent.Text = "Draw Line Tangent"
        '
        'tbDrawBisectorLine
        '
        Me.tbDrawBisectorLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawBisectorLine.Image = CType(resources.GetObject("tbDrawBisectorLine.Image"), System.Drawing.Image)
        Me.tbDrawBisectorLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawBisectorLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawBisectorLine.Name = "tbDrawBisectorLine"
        Me.tbDrawBisectorLine.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawBisectorLine.Tag = "Draw a line that bisects two lines"
        Me.tbDrawBisectorLine.Text = "Draw Bisector Line"
        '
        'tbDrawLineBestFit
        '
        Me.tbDrawLineBestFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawLineBestFit.Image = CType(resources.GetObject("tbDrawLineBestFit.Image"), System.Drawing.Image)
        Me.tbDrawLineBestFit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawLineBestFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLineBestFit.Name = "tbDrawLineBestFit"
        Me.tbDrawLineBestFit.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawLineBestFit.Tag = "Draw a line that best fits a selected group of points"
        Me.tbDrawLineBestFit.Text = "Draw Best Fit Line Through Points"
        '
        'tsDrawCircle
        '
        Me.tsDrawCircle.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawCircle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawCircle, Me.tbDrawCircleFromDiameter, Me.tbDrawCircleFrom3Points, Me.tbDrawCircleTangentToTwoEntities, Me.tbDrawEllipseFromCenter, Me.tbDrawEllipseFromCorner})
        Me.tsDrawCircle.Location = New System.Drawing.Point(3, 279)
        Me.tsDrawCircle.Name = "tsDrawCircle"
        Me.tsDrawCircle.Size = New System.Drawing.Size(180, 31)
        Me.tsDrawCircle.TabIndex = 16
        '
        'tbDrawCircle
        '
        Me.tbDrawCircle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawCircle.Image = CType(resources.GetObject("tbDrawCircle.Image"), System.Drawing.Image)
        Me.tbDrawCircle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawCircle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawCircle.Name = "tbDrawCircle"
        Me.tbDrawCircle.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawCircle.Tag = "Draw a circle from its center point"
        Me.tbDrawCircle.Text = "Draw Circle From Center"
        '
        'tbDrawCircleFromDiameter
        '
        Me.tbDrawCircleFromDiameter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawCircleFromDiameter.Image = CType(resources.GetObject("tbDrawCircleFromDiameter.Image"), System.Drawing.Image)
        Me.tbDrawCircleFromDiameter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawCircleFromDiameter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawCircleFromDiameter.Name = "tbDrawCircleFromDiameter"
        Me.tbDrawCircleFromDiameter.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawCircleFromDiameter.Tag = "Draw a circle from 2 points that represent its diameter"
        Me.tbDrawCircleFromDiameter.Text = "Draw Circle From Diameter"
        '
        'tbDrawCircleFrom3Points
        '
        Me.tbDrawCircleFrom3Points.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawCircleFrom3Points.Image = CType(resources.GetObject("tbDrawCircleFrom3Points.Image"), System.Drawing.Image)
        Me.tbDrawCircleFrom3Points.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawCircleFrom3Points.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawCircleFrom3Points.Name = "tbDrawCircleFrom3Points"
        Me.tbDrawCircleFrom3Points.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawCircleFrom3Points.Tag = "Draw a circle that passes through 3 points"
        Me.tbDrawCircleFrom3Points.Text = "Draw Circle From 3 Points"
        '
        'tbDrawCircleTangentToTwoEntities
        '
        Me.tbDrawCircleTangentToTwoEntities.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawCircleTangentToTwoEntities.Image = CType(resources.GetObject("tbDrawCircleTangentToTwoEntities.Image"), System.Drawing.Image)
        Me.tbDrawCircleTangentToTwoEntities.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawCircleTangentToTwoEntities.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawCircleTangentToTwoEntities.Name = "tbDrawCircleTangentToTwoEntities"
        Me.tbDrawCircleTangentToTwoEntities.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawCircleTangentToTwoEntities.Tag = "Draw a circle that is tangent to 2 entities"
        Me.tbDrawCircleTangentToTwoEntities.Text = "Draw Circle Tangent To 2 Entities"
        '
        'tbDrawEllipseFromCenter
        '
        Me.tbDrawEllipseFromCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawEllipseFromCenter.Image = CType(resources.GetObject("tbDrawEllipseFromCenter.Image"), System.Drawing.Image)
        Me.tbDrawEllipseFromCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawEllipseFromCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawEllipseFromCenter.Name = "tbDrawEllipseFromCenter"
        Me.tbDrawEllipseFromCenter.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawEllipseFromCenter.Tag = "Draw an ellipse from its center point"
        Me.tbDrawEllipseFromCenter.Text = "Draw Ellipse From Center"
        '
        'tbDrawEllipseFromCorner
        '
        Me.tbDrawEllipseFromCorner.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawEllipseFromCorner.Image = CType(resources.GetObject("tbDrawEllipseFromCorner.Image"), System.Drawing.Image)
        Me.tbDrawEllipseFromCorner.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawEllipseFromCorner.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawEllipseFromCorner.Name = "tbDrawEllipseFromCorner"
        Me.tbDrawEllipseFromCorner.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawEllipseFromCorner.Tag = "Draw an ellipse from 2 corner points"
        Me.tbDrawEllipseFromCorner.Text = "Draw Ellipse From Corner"
        '
        'tsDrawPoints
        '
        Me.tsDrawPoints.Dock = System.Windows.Forms.DockStyle.None
        Me.tsDrawPoints.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawPoint, Me.tbDrawPointAtCenter, Me.tbDrawPointAtEnd, Me.tbDrawPointsOnLineOrArc})
        Me.tsDrawPoints.Location = New System.Drawing.Point(139, 310)
        Me.tsDrawPoints.Name = "tsDrawPoints"
        Me.tsDrawPoints.Size = New System.Drawing.Size(124, 31)
        Me.tsDrawPoints.TabIndex = 13
        '
        'tbDrawPoint
        '
        Me.tbDrawPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPoint.Image = CType(resources.GetObject("tbDrawPoint.Image"), System.Drawing.Image)
        Me.tbDrawPoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPoint.Name = "tbDrawPoint"
        Me.tbDrawPoint.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPoint.Tag = "Draw a point"
        Me.tbDrawPoint.Text = "Draw Point"
        '
        'tbDrawPointAtCenter
        '
        Me.tbDrawPointAtCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPointAtCenter.Image = CType(resources.GetObject("tbDrawPointAtCenter.Image"), System.Drawing.Image)
        Me.tbDrawPointAtCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPointAtCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPointAtCenter.Name = "tbDrawPointAtCenter"
        Me.tbDrawPointAtCenter.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPointAtCenter.Tag = "Draw point at the center of an arc or the midpoint of a line"
        Me.tbDrawPointAtCenter.Text = "Draw Point at Center"
        '
        'tbDrawPointAtEnd
        '
        Me.tbDrawPointAtEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPointAtEnd.Image = CType(resources.GetObject("tbDrawPointAtEnd.Image"), System.Drawing.Image)
        Me.tbDrawPointAtEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPointAtEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPointAtEnd.Name = "tbDrawPointAtEnd"
        Me.tbDrawPointAtEnd.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPointAtEnd.Tag = "Draw point at the end point of a line or arc"
        Me.tbDrawPointAtEnd.Text = "Draw Point at End"
        '
        'tbDrawPointsOnLineOrArc
        '
        Me.tbDrawPointsOnLineOrArc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDrawPointsOnLineOrArc.Image = CType(resources.GetObject("tbDrawPointsOnLineOrArc.Image"), System.Drawing.Image)
        Me.tbDrawPointsOnLineOrArc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawPointsOnLineOrArc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawPointsOnLineOrArc.Name = "tbDrawPointsOnLineOrArc"
        Me.tbDrawPointsOnLineOrArc.Size = New System.Drawing.Size(28, 28)
        Me.tbDrawPointsOnLineOrArc.Tag = "Draw points along a line or arc at specified intervals"
        Me.tbDrawPointsOnLineOrArc.Text = "Draw Points Along Entity"
        '
        'tmrAction
        '
        '
        'tmrToolbarClickHold
        '
        '
        'tmrFormsTopmost
        '
        '
        'tmrUpdate
        '
        '
        'MnuViewWindowSnap
        '
        Me.MnuViewWindowSnap.Name = "MnuViewWindowSnap"
        Me.MnuViewWindowSnap.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.MnuViewWindowSnap.Size = New System.Drawing.Size(276, 30)
        Me.MnuViewWindowSnap.Tag = "Toggle the snap method for the layer and entity properties windows"
        Me.MnuViewWindowSnap.Text = "Toggle Window Snap"
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(1162, 706)
        Me.Controls.Add(Me.tbContainer)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.MainMenu)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "frmMain"
        Me.Text = "SketchNC"
        Me.sBar.ResumeLayout(False)
        Me.sBar.PerformLayout()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.tbFile.ResumeLayout(False)
        Me.tbFile.PerformLayout()
        Me.tbEdit.ResumeLayout(False)
        Me.tbEdit.PerformLayout()
        Me.tbView.ResumeLayout(False)
        Me.tbView.PerformLayout()
        Me.tbTranslate.ResumeLayout(False)
        Me.tbTranslate.PerformLayout()
        Me.tsDrawMisc.ResumeLayout(False)
        Me.tsDrawMisc.PerformLayout()
        Me.tbTools.ResumeLayout(False)
        Me.tbTools.PerformLayout()
        Me.tbContainer.ContentPanel.ResumeLayout(False)
        Me.tbContainer.TopToolStripPanel.ResumeLayout(False)
        Me.tbContainer.TopToolStripPanel.PerformLayout()
        Me.tbContainer.ResumeLayout(False)
        Me.tbContainer.PerformLayout()
        Me.Split1.Panel1.ResumeLayout(False)
        Me.Split1.Panel1.PerformLayout()
        Me.Split1.Panel2.ResumeLayout(False)
        CType(Me.Split1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Split1.ResumeLayout(False)
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsDrawRectangle.ResumeLayout(False)
        Me.tsDrawRectangle.PerformLayout()
        Me.tsDrawArc.ResumeLayout(False)
        Me.tsDrawArc.PerformLayout()
        Me.tsDrawDimension.ResumeLayout(False)
        Me.tsDrawDimension.PerformLayout()
        Me.tsDrawLines.ResumeLayout(False)
        Me.tsDrawLines.PerformLayout()
        Me.tsDrawCircle.ResumeLayout(False)
        Me.tsDrawCircle.PerformLayout()
        Me.tsDrawPoints.ResumeLayout(False)
        Me.tsDrawPoints.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
