Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbDrawDimensionDiameter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawDimensionAngle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawRectangleFromEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuEditSelectIntersecting As ToolStripMenuItem
    Friend WithEvents MnuEditSelectOpenEnded As ToolStripMenuItem
    Friend WithEvents tbToolsUnifyChains As ToolStripButton
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents MnuRunVBScript As ToolStripMenuItem
    Friend WithEvents MnuOpenScriptEditor As ToolStripMenuItem
    Friend WithEvents MnuEditSelectSpiralArcs As ToolStripMenuItem
    Friend WithEvents MnuToolsCreateDogbone As ToolStripMenuItem
    Friend WithEvents stWindowSnap As ToolStripStatusLabel
    Friend WithEvents tmrFormsTopmost As Timer
    Friend WithEvents tbToolsChamfer As ToolStripButton
    Friend WithEvents MnuToolsChamferEntities As ToolStripMenuItem
    Friend WithEvents MnuEditSelectNext As ToolStripMenuItem
    Friend WithEvents tmrUpdate As Timer
    Friend WithEvents MnuViewWindowSnap As ToolStripMenuItem
End Class
