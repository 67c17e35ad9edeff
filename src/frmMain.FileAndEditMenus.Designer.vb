Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents sBar As StatusStrip
    Friend WithEvents stMessage As ToolStripStatusLabel
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuNewDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOpenDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuInsertDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSaveDrawing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSaveDrawingAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSaveSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditCleanupTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditGroupSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditUngroupSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditSelectChain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditSelectLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditSelectInsideProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditSelectByColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditSelectByIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEditInvertSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEdit3DconnexionSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDraw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuDrawPolygon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
End Class
