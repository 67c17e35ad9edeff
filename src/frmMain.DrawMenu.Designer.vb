Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuDrawPointsOnLineOrArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawLineMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawLinePerpendicular As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawLineTangent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawBisectorLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawLineBestFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawRectangleMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawRectangle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawRectangle3Point As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawRectangleFromCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawRectangleFromEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawBoundingRectangle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleFromDiameter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleFrom3Points As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleTangentToTwoEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleTangentToThreeEntities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawCircleFitInsideProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolsUnifyChainDirections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrToolbarClickHold As System.Windows.Forms.Timer
    Friend WithEvents tbDrawStraightSlot As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawCircularSlot As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuDrawDimensionMenu As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionHorizontal As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionVertical As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionParallel As ToolStripMenuItem
    Friend WithEvents MnuDrawLeaderArrow As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionRadius As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionDiameter As ToolStripMenuItem
    Friend WithEvents MnuDrawDimensionAngle As ToolStripMenuItem
    Friend WithEvents MnuDrawArcMenu As ToolStripMenuItem
    Friend WithEvents MnuDrawArcCW As ToolStripMenuItem
    Friend WithEvents MnuDrawArcCWFrom3Points As ToolStripMenuItem
    Friend WithEvents MnuDrawArcCCW As ToolStripMenuItem
End Class
