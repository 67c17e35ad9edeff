Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuDrawEllipseFromCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawEllipseFromCorner As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuDrawSketch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawPocketToolpath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateOffset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateMirror As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTranslateScale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuTranslateSetWorkZero As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsChainSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsReverseChain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsMoveChainStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsSplitChain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuToolsJoinEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsFilletEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsExtendEntity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsAdjustRadius As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsTrimEntity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsSplitEntity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsSplitAtMidpoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsBreakArcs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsMovePoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsMeasurePoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewZoomWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewZoomExtents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewZoomSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewPan As System.Windows.Forms.ToolStripMenuItem
End Class
