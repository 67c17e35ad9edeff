Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuViewShowGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewShowArcCentersWhenSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewShowStartPointsWhenSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewShowAllPointsWhenSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelpSketchNCHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelpReleaseNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelpAboutSketchNC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sbarEdit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbarPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbarGSnap As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbarOSnap As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sbarPoints As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tbFile As System.Windows.Forms.ToolStrip
    Friend WithEvents tbFileNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileSaveAs As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEdit As System.Windows.Forms.ToolStrip
    Friend WithEvents tbEditUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbEditCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbEditSelectChain As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbEditSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbView As System.Windows.Forms.ToolStrip
    Friend WithEvents tbViewZoomWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbViewZoomExtents As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbViewZoomSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbViewZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbViewZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbViewPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTranslate As System.Windows.Forms.ToolStrip
    Friend WithEvents tbTranslateMove As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTranslateCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTranslateOffset As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTranslateMirror As System.Windows.Forms.ToolStripButton
End Class
