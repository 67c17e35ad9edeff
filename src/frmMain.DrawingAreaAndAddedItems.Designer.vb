Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuCleanupChainTheDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtCMD As System.Windows.Forms.TextBox
    Friend WithEvents tmrAction As System.Windows.Forms.Timer
    Friend WithEvents MnuViewDrawingProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuDrawRasterFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbDrawRasterFill As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuViewShowNCProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbToolsBooleanUnion As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsBooleanDifference As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbToolsBooleanIntersection As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuToolsBooleanUnion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsBooleanDifference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsBooleanIntersection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuViewSelectedProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawVCarveToolpath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsMeasureAngle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbToolsSplitGeometry As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbDrawVCarve As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuFontManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuClearRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawStraightSlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircularSlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSaveSelectedAsSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuInsertSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawPointsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawPointAtEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawPointAtCenter As System.Windows.Forms.ToolStripMenuItem
End Class
