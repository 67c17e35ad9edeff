Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuDrawArcCCWFrom3Points As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuDrawArcThroughPoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDrawPoints As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawPointAtCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawPointAtEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawPointsOnLineOrArc As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawLines As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawLinePerpendicular As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawLineTangent As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawBisectorLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawLineBestFit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawRectangle As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawRectangle3Point As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawRectangleFromCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawBoundingRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawCircle As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawCircle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawCircleFromDiameter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawCircleFrom3Points As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawCircleTangentToTwoEntities As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawEllipseFromCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawEllipseFromCorner As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawArc As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawArcCW As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawArcCWFrom3Points As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawArcCCW As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawArcCCWFrom3Points As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawArcThroughPoints As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDrawDimension As System.Windows.Forms.ToolStrip
    Friend WithEvents tbDrawLeaderArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawDimensionHorizontal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawDimensionVertical As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawDimensionParallel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDrawDimensionRadius As System.Windows.Forms.ToolStripButton
End Class
