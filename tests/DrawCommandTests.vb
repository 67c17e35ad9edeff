''' <summary>
''' Each Draw command family started from its menu item, fed with values typed into the command line
''' and with clicks on the drawing (helpers in DrawingAreaTests.vb).
''' </summary>
Public Class DrawCommandTests

    ''' <summary>
    ''' Compares both ends of e with Near, so each coordinate may be off by up to 0.06; for a point
    ''' entity the start and end are passed equal.
    ''' </summary>
    Private Shared Sub Ends(x1 As Double, y1 As Double, x2 As Double, y2 As Double, e As GeometryEntity)
        Near(x1, e.StartPt.X) : Near(y1, e.StartPt.Y) : Near(x2, e.EndPt.X) : Near(y2, e.EndPt.Y)
    End Sub

    <Fact>
    Public Sub PointsFromTypedAndClickedLocationsAndAtEntityEnds()
        Fresh()
        App.Main.MnuDrawPoint.PerformClick()
        Typed("1,2")
        Clicks(3, 4)
        ' gFile(0) holds no entity (Count skips it), so the typed point at (1,2) is gFile(1) and
        ' the clicked point at (3,4) is gFile(2).
        Ends(3, 4, 3, 4, gFile(2))
        AddLine(0, 8, 6, 8)
        App.Main.MnuDrawPointAtEnd.PerformClick()
        ' The click falls midway along the line added as gFile(3), yet the new point gFile(4)
        ' lands on its end (6,8).
        Clicks(3, 8)
        Assert.Equal(3, Count(entType.Point))
        Ends(6, 8, 6, 8, gFile(4))
        ' a sign after MOD or AND belongs to the operand
        App.Main.MnuDrawPoint.PerformClick()
        ' In VB, 7 MOD -3 keeps the sign of 7 and gives 1, and 6 AND -1 keeps every bit of 6 and
        ' gives 6, so the point is (1,6).
        Typed("7 MOD -3,6 AND -1")
        Ends(1, 6, 1, 6, gFile(5))
    End Sub

    <Fact>
    Public Sub LinesWithLengthAndAngleBestFitAndPerpendicular()
        Fresh()
        App.Main.MnuDrawLine.PerformClick()
        ' The second line starts at (4,0); a length of 3 at 90 degrees puts its end at (4,3).
        Typed("0,0", "4,0", "4,0", "L3", "A90")
        Ends(0, 0, 4, 0, gFile(1))
        Ends(4, 0, 4, 3, gFile(2))
        App.Main.MnuDrawLineBestFit.PerformClick()
        ' Best fit through (0,5), (5,6) and the typed (10,5) is the level line at their mean y,
        ' 16/3 = 5.33, spanning x 0 to 10; E ends the input.
        Clicks(0, 5, 5, 6)
        Typed("10,5", "E")
        Ends(0, 5.33, 10, 5.33, gFile(3))
        App.Main.MnuDrawLinePerpendicular.PerformClick()
        Clicks(2, 0, 2, 1, 2, 3)
        ' The best-fit line is gFile(3), so the perpendicular line is gFile(4).
        Ends(2, 0, 2, 3, gFile(4))
    End Sub

    <Fact>
    Public Sub RectanglesFromCornerCentreEndAndThreePoints()
        Fresh()
        App.Main.MnuDrawRectangle.PerformClick()
        Typed("0,0", "W4", "H2")
        ' The four sides are gFile(1) to gFile(4): the first runs up the left edge and the fourth
        ' closes along the bottom back to (0,0).
        Ends(0, 0, 0, 2, gFile(1))
        Ends(4, 0, 0, 0, gFile(4))
        App.Main.MnuDrawRectangleFromCenter.PerformClick()
        Clicks(5, 5, 7, 5, 7, 6)
        ' The centre (5,5) and the clicks (7,5) and (7,6) give a half width of 2 and a half height
        ' of 1, so the right side runs from y 6 down to y 4.
        Ends(7, 6, 7, 4, gFile(5))
        App.Main.MnuDrawRectangleFromEnd.PerformClick()
        Typed("W2", "0,8", "4,8")
        ' A width of 2 about the end line at y 8 puts a side at y 7; this rectangle is gFile(9) to
        ' gFile(12).
        Ends(0, 7, 4, 7, gFile(9))
        App.Main.MnuDrawRectangle3Point.PerformClick()
        Typed("6,0", "9,0", "L1")
        Ends(9, 1, 6, 1, gFile(15))
        ' Four rectangles of four lines each make 16 lines, and the last command ends on its own.
        Assert.Equal(16, Count(entType.Feed))
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub PolygonAndSlotsFromTypedOptionsAndClicks()
        Fresh()
        App.Main.MnuDrawPolygon.PerformClick()
        Typed("S6", "I", "0,0", "2,0")
        Assert.Equal(6, Count(entType.Feed))
        ' A regular hexagon has sides as long as the distance from its centre to a vertex, here 2.
        Near(2, gFile(1).StartPt.DistanceTo(gFile(1).EndPt))
        App.Main.MnuDrawStraightSlot.PerformClick()
        Typed("W2", "0,8", "6,8")
        ' The slot adds four entities after the six sides; gFile(7) lies at y 8 plus half the
        ' width of 2.
        Assert.Equal(10, UBound(gFile))
        Near(9, gFile(7).StartPt.Y)
        App.Main.MnuDrawCircularSlot.PerformClick()
        Clicks(5, 3, 7, 3, 5, 5)
        Assert.Equal(14, UBound(gFile))
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub CirclesByRadiusThreePointsAndTangentToTwoLines()
        Fresh()
        App.Main.MnuDrawCircle.PerformClick()
        ' a radius or diameter before the centre, or of zero, draws nothing and waits
        CMDOption("R3")
        Typed("2,2")
        CMDOption("R0")
        CMDOption("D0")
        Assert.Equal(0, UBound(gFile))
        Typed("R1")
        ' The centre typed before R1 is kept, and the R3, R0 and D0 entries have added nothing.
        Near(2, gFile(1).Center.X) : Near(1, gFile(1).StartRadius)
        App.Main.MnuDrawCircleFrom3Points.PerformClick()
        Clicks(4, 0, 8, 0, 6, 2)
        ' (4,0), (8,0) and (6,2) all lie 2 from (6,0).
        Near(6, gFile(2).Center.X) : Near(0, gFile(2).Center.Y) : Near(2, gFile(2).StartRadius)
        AddLine(0, 4, 10, 4)
        AddLine(0, 4, 0, 10)
        App.Main.MnuDrawCircleTangentToTwoEntities.PerformClick()
        Clicks(5, 4, 0, 7)
        ' Moving to (2,6) picks the corner between the two lines, so with R1 the centre is (1,5),
        ' one unit from y 4 and from x 0.
        Mouse("OnMouseMove", Px(2, 6), MouseButtons.None)
        Typed("R1")
        Near(1, gFile(5).Center.X) : Near(5, gFile(5).Center.Y)
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub EllipsesFromCentreAndCorner()
        Fresh()
        App.Main.MnuDrawEllipseFromCenter.PerformClick()
        Typed("3,3", "5,4")
        Dim n As Integer = UBound(gFile)
        Assert.True(n > 4)
        App.Main.MnuDrawEllipseFromCorner.PerformClick()
        Clicks(6, 6, 10, 8)
        Assert.True(UBound(gFile) > n + 4)
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub ArcsClockwiseThreePointAndThroughSelectedPoints()
        Fresh()
        App.Main.MnuDrawArcCW.PerformClick()
        Typed("0,0", "2,0", "0,2")
        Assert.Equal(entType.CWArc, gFile(1).Type)
        Ends(2, 0, 0, 2, gFile(1))
        App.Main.MnuDrawArcCCWFrom3Points.PerformClick()
        Clicks(4, 0, 8, 0)
        Typed("R2")
        Assert.Equal(entType.CCWArc, gFile(2).Type)
        ' (4,0) and (8,0) lie 4 apart, so a radius of 2 puts the centre midway at x 6.
        Near(6, gFile(2).Center.X)
        App.Main.MnuDrawPoint.PerformClick()
        Typed("0,5", "3,8", "6,5")
        TerminateCommand()
        ' A left-to-right window around the three points gFile(3) to gFile(5) selects them; (0,5),
        ' (3,8) and (6,5) all lie 3 from (3,5).
        Drag(-0.5, 9, 7, 4)
        App.Main.MnuDrawArcThroughPoints.PerformClick()
        Near(3, gFile(6).Center.X) : Near(5, gFile(6).Center.Y) : Near(3, gFile(6).StartRadius)
        ' three points in a row give no arc, and nothing is added
        Key(App.Main.Pic1, Keys.Escape)
        App.Main.MnuDrawPoint.PerformClick()
        Typed("0,10", "2,10", "4,10")
        TerminateCommand()
        Drag(-0.5, 10.5, 5, 9.5)
        Dim n As Integer = UBound(gFile)
        App.Main.MnuDrawArcThroughPoints.PerformClick()
        Assert.Equal(n, UBound(gFile))
    End Sub

    <Fact>
    Public Sub SketchDrawsWhileTheLeftButtonIsDragged()
        Fresh()
        App.Main.MnuDrawSketch.PerformClick()
        Dim p0 = Px(1, 1), p1 = Px(3, 1), p2 = Px(3, 4)
        ' Each move with the button down adds a line from the previous position, and the release
        ' ends the stroke.
        Mouse("OnMouseDown", p0)
        Mouse("OnMouseMove", p1)
        Mouse("OnMouseMove", p2)
        Mouse("OnMouseUp", p2)
        Assert.Equal(2, Count(entType.Feed))
        Ends(1, 1, 3, 1, gFile(1))
        Ends(3, 1, 3, 4, gFile(2))
    End Sub

    <Fact>
    Public Sub TextPlacedByClickAndAlongASelectedProfile()
        Fresh()
        App.Main.MnuDrawText.PerformClick()
        Typed("AB", "H2")
        Clicks(1, 1)
        Dim n As Integer = UBound(gFile)
        Assert.True(n > 4)
        Assert.True(gFile(1).Group > 0)
        Assert.Equal("AB", TObjects(UBound(TObjects)).Text)
        AddLine(0, 6, 10, 6)
        ' The line just added is gFile(n + 1); with it selected, the second text follows that
        ' profile.
        gFile(n + 1).Selected = True
        App.Main.MnuDrawText.PerformClick()
        Typed("CD")
        Clicks(1, 6)
        Assert.True(UBound(gFile) > n + 5)
        Assert.False(CMDActive)
    End Sub

    <Fact>
    Public Sub LeaderArrowAndDimensionsFromTypedPointsAndClicks()
        Fresh()
        App.Main.MnuDrawLeaderArrow.PerformClick()
        Clicks(0, 0, 3, 3)
        ' The arrow entity runs from the second click back to the first.
        Ends(3, 3, 0, 0, gFile(1))
        Dim n As Integer = UBound(gFile)
        App.Main.MnuDrawDimensionHorizontal.PerformClick()
        Typed("4,0", "8,0", "6,2")
        ' the text sits in the gap of the dimension line, about (6, 2)
        Assert.Contains(gFile.Skip(n + 1), Function(g) g.StartPt.DistanceTo(New dPoint(6, 2, 0)) < 0.5)
        n = UBound(gFile)
        App.Main.MnuDrawDimensionVertical.PerformClick()
        Typed("10,0", "10,4", "12,2")
        ' the text is turned to run along the dimension line at x 12
        Dim vText = gFile.Skip(n + 1).Where(Function(g) g.StartPt.DistanceTo(New dPoint(12, 2, 0)) < 0.6)
        Assert.True(vText.Count > 10 And vText.All(Function(g) Math.Abs(g.StartPt.X - 12) < 0.2))
        n = UBound(gFile)
        ' The arc is gFile(n + 1), so the text search below starts after it.
        AddEntity(New GeometryEntity(entType.CWArc, New dPoint(5, 7, 0), 2))
        App.Main.MnuDrawDimensionRadius.PerformClick()
        Clicks(7, 7)
        Typed("6,8", "9,10")
        ' the text follows the shoulder that ends at (9, 8)
        Assert.Contains(gFile.Skip(n + 2), Function(g) g.StartPt.DistanceTo(New dPoint(9.9, 8, 0)) < 0.3)
        Assert.False(CMDActive)
    End Sub

End Class
