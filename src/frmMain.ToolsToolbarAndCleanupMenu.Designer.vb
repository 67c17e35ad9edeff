Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbTranslateRotate As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTranslateScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawMisc As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawPolygon As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawSketch As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawPocket As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawText As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTools As System.Windows.Forms.ToolStrip
    Friend WithEvents tbToolsReverseChain As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsChainStartPt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbToolsJoin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsFillet As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsExtend As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsAdjustRadius As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsTrim As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsSplit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsSplitMid As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsBreakArcs As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsMovePoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsMeasure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsMeasureAngle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents MnuEditHealGaps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditJoinColinearCocircularSegments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditRemoveZeroLengthEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditRemoveDuplicateEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditChainTheDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOpenRecentDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbFileOpen As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents Split1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tbToolsCleanup As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MnuCleanupHealGaps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCleanupJoinColinear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCleanupRemoveZeroLengthEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCleanupRemoveDuplicateEntities As System.Windows.Forms.ToolStripMenuItem
End Class
