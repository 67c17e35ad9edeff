''' <summary>
''' The File menu's jobs. Dialogs can't be driven here, so each test calls the routine its handler
''' calls once the dialog has given a file name (WriteProject after Save As, LoadProject after Open).
''' </summary>
Public Class FileTests

    ''' <summary>Two layers, a line, an arc and a circle; the arc and circle form group 3.</summary>
    Private Shared Sub MakeDrawing()
        ' Clearing the drawing first means the three AddEntity calls fill gFile(1) to gFile(3),
        ' which is what AssertSameDrawing expects. The last three constructor arguments line up
        ' with the later checks on layer, group and colour: the line is layer 0, group 0, colour
        ' 100, and the arc and circle are layer 1, group 3, colour -257.
        App.NewDrawing()
        ReDim DXFLayers(1)
        DXFLayers(0).Name = "Default" : DXFLayers(0).Enable = True : DXFLayers(0).GSettings = defLayer
        DXFLayers(1).Name = "Holes" : DXFLayers(1).Enable = True : DXFLayers(1).Color = &HFF00 : DXFLayers(1).GSettings = defLayer
        ' The depth is set after GSettings takes defLayer, so the value -3.5 is not a default. The
        ' SNC round trip can only return it if the file carried it.
        DXFLayers(1).GSettings.ZDepth = -3.5
        AddEntity(New GeometryEntity(entType.Feed, New dPoint(0, 0), New dPoint(10, 0), Nothing, 0, 0, 100))
        ' This arc has radius 10 about (10, 0). It turns a quarter counter-clockwise from angle 0
        ' at (20, 0) to angle 90 at (10, 10).
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(20, 0), New dPoint(10, 10), New dPoint(10, 0), 1, 3, -257))
        ' This circle has centre (5, 5) and radius 2.5. AssertSameDrawing expects it to start and
        ' end at (7.5, 5), the point at angle 0.
        AddEntity(New GeometryEntity(entType.CWArc, New dPoint(5, 5), 2.5, 1, 3, -257))
    End Sub

    ''' <summary>
    ''' Each coordinate is compared to 4 decimal places, so small rounding from file text or from
    ''' DXF angle maths still passes.
    ''' </summary>
    Private Shared Sub AssertEntity(e As GeometryEntity, t As entType, sx As Double, sy As Double, ex As Double, ey As Double, cx As Double, cy As Double)
        Assert.Equal(t, e.Type)
        Assert.Equal(sx, e.StartPt.X, 4) : Assert.Equal(sy, e.StartPt.Y, 4)
        Assert.Equal(ex, e.EndPt.X, 4) : Assert.Equal(ey, e.EndPt.Y, 4)
        Assert.Equal(cx, e.Center.X, 4) : Assert.Equal(cy, e.Center.Y, 4)
    End Sub

    ''' <summary>
    ''' circleType is a parameter because DXF brings the clockwise circle back as CCW, while SNC
    ''' keeps it CW. The layer name of entity 3 is compared without regard to case.
    ''' </summary>
    Private Shared Sub AssertSameDrawing(circleType As entType)
        ' UBound 3 means exactly the three MakeDrawing entities, in slots 1 to 3.
        Assert.Equal(3, UBound(gFile))
        AssertEntity(gFile(1), entType.Feed, 0, 0, 10, 0, 0, 0)
        AssertEntity(gFile(2), entType.CCWArc, 20, 0, 10, 10, 10, 0)
        AssertEntity(gFile(3), circleType, 7.5, 5, 7.5, 5, 5, 5)
        Assert.Equal(2, DXFLayers.Length)
        Assert.Equal("Holes", DXFLayers(gFile(3).Layer).Name, ignoreCase:=True)
        Assert.Equal(0, gFile(1).Layer)
        Assert.Equal(1, gFile(2).Layer)
        Assert.Equal({0, 3, 3}, {gFile(1).Group, gFile(2).Group, gFile(3).Group})
    End Sub

    <Fact>
    Public Sub NewDrawingEmptiesTheDrawingAndItsName()
        Dim f = App.Main
        MakeDrawing()
        ProjectName = App.TempFile("old.snc")
        ' The edit flag is cleared first, so the drawing counts as unchanged when New is clicked.
        f.SetEditFlag(False)
        f.MnuNewDrawing.PerformClick()
        Assert.Equal(0, UBound(gFile))
        ' UBound 0 leaves a single layer, down from MakeDrawing's two.
        Assert.Equal(0, UBound(DXFLayers))
        Assert.Equal("", ProjectName)
        Assert.EndsWith("Untitled", f.Text)
    End Sub

    <Fact>
    Public Sub SavedSncOpensBackWithEntitiesLayersGroupsColoursAndGCodeSettings()
        Dim f = App.Main
        MakeDrawing()
        PosT.Decimals = 3 : PosT.CenterAsR = True : PosT.GHeader = "G21 G90" : PosT.ToolChangeCode = "M6 T1"
        Dim p = App.TempFile("two layers.snc")
        Assert.True(f.WriteProject(p))
        Assert.Equal(p, ProjectName)
        PosT = Nothing
        App.NewDrawing()

        ' The third argument False opens the file in place of the drawing. True inserts it, as the
        ' tests at 84 and 174 show.
        f.LoadProject(p, "SNC", False)

        AssertSameDrawing(entType.CWArc)
        Assert.Equal(100, gFile(1).Color)
        Assert.Equal(-257, gFile(2).Color)
        Assert.Equal(&HFF00, DXFLayers(1).Color)
        Assert.Equal(-3.5, DXFLayers(1).GSettings.ZDepth)
        Assert.Equal(3, PosT.Decimals)
        Assert.True(PosT.CenterAsR)
        Assert.Equal("G21 G90", PosT.GHeader)
        Assert.Equal("M6 T1", PosT.ToolChangeCode)
        Assert.Equal(p, ProjectName)
        Assert.False(ProjectEditFlag)
    End Sub

    <Fact>
    Public Sub SavedDxfInsertsIntoADrawingAndOpensBackWithTheSameGeometry()
        Dim f = App.Main
        MakeDrawing()
        Dim p = App.TempFile("two layers.dxf")
        Assert.True(f.WriteProject(p))
        ' Inserting the DXF into the open three-entity drawing gives UBound 6, so its three
        ' entities are appended after the existing ones.
        f.LoadProject(p, "DXF", True)
        Assert.Equal(6, UBound(gFile))
        App.NewDrawing()

        f.LoadProject(p, "DXF", False)

        ' Nothing of the import before is added. DXF has only counter-clockwise arcs, so the
        ' clockwise circle comes back as a CCW one.
        AssertSameDrawing(entType.CCWArc)
    End Sub

    <Fact>
    Public Sub HandMadeDxfArcSeenFromBelowAndScaledRotatedBlockOpenInPlace()
        Dim f = App.Main
        App.NewDrawing()
        Dim p = App.TempFile("extrusion and block.dxf")
        ' an arc and a circle whose extrusion is -Z, and a unit line block inserted with X scale 2
        ' and rotation 90
        File.WriteAllLines(p, {"0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "8", "0", "2", "UNIT", "0", "LINE", "8", "0",
                               "10", "0", "20", "0", "11", "1", "21", "0", "0", "ENDBLK", "0", "ENDSEC",
                               "0", "SECTION", "2", "ENTITIES", "0", "ARC", "8", "0", "10", "10", "20", "0", "40", "5",
                               "50", "0", "51", "90", "230", "-1", "0", "CIRCLE", "8", "0", "10", "3", "20", "4", "40", "1", "230", "-1", "0", "INSERT", "8", "0", "2", "UNIT", "10", "0", "20", "0",
                               "41", "2", "42", "1", "50", "90", "0", "ENDSEC", "0", "EOF"})

        ' DXF codes 8, 10/20, 40, 50/51 and 230 give layer, point, radius, start/end angle and
        ' extrusion Z; 41/42 and 50 on INSERT give the X/Y scale and rotation. Mirroring X for
        ' extrusion -Z: the arc centre (10, 0) with radius 5 goes to (-10, 0), the angle-0 point
        ' (15, 0) to (-15, 0), and the angle-90 point (10, 5) to (-10, 5).
        f.LoadProject(p, "DXF", False)

        ' seen from above, the arc runs clockwise about (-10, 0), and the circle is centred on (-3, 4)
        Assert.Equal(3, UBound(gFile))
        AssertEntity(gFile(1), entType.CWArc, -15, 0, -10, 5, -10, 0)
        AssertEntity(gFile(2), entType.CWArc, -4, 4, -4, 4, -3, 4)
        ' The block line (0,0)-(1,0) scaled by 2 in X becomes (0,0)-(2,0), and rotated 90 degrees
        ' it becomes (0,0)-(0,2).
        AssertEntity(gFile(3), entType.Feed, 0, 0, 0, 2, 0, 0)

        ' an elliptical arc from parameter 5.5 round through 0 to 0.8 passes the major axis end
        App.NewDrawing()
        ' The centre is (0,0) with major-axis end (10,0) and axis ratio 0.5. The start parameter
        ' 5.5 is larger than the end 0.8, so the arc wraps through parameter 0, whose point is
        ' centre plus major axis, (10, 0).
        File.WriteAllLines(p, {"0", "SECTION", "2", "ENTITIES", "0", "ELLIPSE", "8", "0", "10", "0", "20", "0", "11", "10", "21", "0",
                               "40", "0.5", "41", "5.5", "42", "0.8", "0", "ENDSEC", "0", "EOF"})
        f.LoadProject(p, "DXF", False)
        Assert.True(UBound(gFile) > 10, CStr(UBound(gFile)))
        ' Taking the largest end X among the pieces checks that the wrap did reach the (10, 0) end
        ' to 2 decimals.
        Assert.Equal(10.0, gFile.Skip(1).Max(Function(e) e.EndPt.X), 2)

        ' a spline over a symmetric control polygon comes out symmetric and ends without a jump
        App.NewDrawing()
        ' Codes 71, 72 and 73 give degree 3, 8 knots and 4 control points. The points (0,0),
        ' (0,10), (10,10), (10,0) are mirror images about x = 5.
        File.WriteAllLines(p, {"0", "SECTION", "2", "ENTITIES", "0", "SPLINE", "8", "0", "71", "3", "72", "8", "73", "4",
                               "10", "0", "20", "0", "10", "0", "20", "10", "10", "10", "20", "10", "10", "10", "20", "0",
                               "0", "ENDSEC", "0", "EOF"})
        f.LoadProject(p, "DXF", False)
        Assert.Equal(99, UBound(gFile))
        ' Suppose the 99 pieces chain through points 0 to 99. Then piece 10 starts at point 9 and
        ' piece 90 ends at point 90, the mirror of point 9, so their X values sum to 10.
        Assert.Equal(10.0, gFile(10).StartPt.X + gFile(90).EndPt.X, 3)
        Assert.True(gFile(99).Length < 1, CStr(gFile(99).Length))
    End Sub

    <Fact>
    Public Sub PointOpenedFromSncStaysOutOfTheChainItIsNotOn()
        Dim f = App.Main
        App.NewDrawing()
        AddEntity(New GeometryEntity(entType.Point, New dPoint(5, 5)))
        ' The point (5, 5) sits inside the closed 10 x 10 square but on none of its sides.
        AddLine(0, 0, 10, 0) : AddLine(10, 0, 10, 10) : AddLine(10, 10, 0, 10) : AddLine(0, 10, 0, 0)
        Dim p = App.TempFile("point.snc")
        f.WriteProject(p)
        App.NewDrawing()
        f.LoadProject(p, "SNC", False)

        f.MnuEditSelectChain.PerformClick()
        ' The pick 5,0 lies on the bottom side. The chain from it must take all four lines and
        ' leave the point, gFile(1), unselected.
        Typed("5,0")

        Assert.Equal({False, True, True, True, True}, gFile.Skip(1).Select(Function(g) g.Selected))
    End Sub

    <Fact>
    Public Sub SaveDrawingWritesUnderTheDrawingsName()
        Dim f = App.Main
        MakeDrawing()
        ' With a name already set, Save writes straight to it. The edit flag is set, so clearing
        ' it shows the save happened.
        ProjectName = App.TempFile("named.snc")
        f.SetEditFlag(True)
        f.MnuSaveDrawing.PerformClick()
        Assert.True(File.Exists(ProjectName))
        Assert.False(ProjectEditFlag)
        ' Finding *ARC_CW in the text shows the drawing, with its clockwise circle, was written
        ' out.
        Assert.Contains("*ARC_CW", File.ReadAllText(ProjectName))
    End Sub

    <Fact>
    Public Sub InsertDrawingAddsToTheOpenDrawingAndKeepsItsName()
        Dim f = App.Main
        MakeDrawing()
        Dim p = App.TempFile("part.snc")
        f.WriteProject(p)
        ' The open drawing gets a name different from the inserted file, to show that inserting
        ' does not rename it.
        ProjectName = "open.snc"
        ' the file's first layer, Default, is one the drawing lacks
        DXFLayers(0).Name = "Cut"

        f.LoadProject(p, "SNC", True)

        Assert.Equal(6, UBound(gFile))
        ' Holes in the file matches the drawing's layer 1 by name. Default is new, so it is
        ' appended as layer 2.
        Assert.Equal({"Cut", "Holes", "Default"}, DXFLayers.Select(Function(l) l.Name))
        ' The inserted line (gFile 4) was on Default and now points at layer 2. The inserted arc
        ' (gFile 5) maps to the existing Holes, layer 1.
        Assert.Equal({"Cut", "Holes", "Default", "Holes"}, {gFile(1).Layer, gFile(2).Layer, gFile(4).Layer, gFile(5).Layer}.Select(Function(i) DXFLayers(i).Name))
        AssertEntity(gFile(5), entType.CCWArc, 20, 0, 10, 10, 10, 0)
        Assert.Equal("open.snc", ProjectName)
    End Sub

    <Fact>
    Public Sub HandMadeSvgOpensAsLineAndArc()
        Dim f = App.Main
        App.NewDrawing()
        Dim p = App.TempFile("shapes.svg")
        ' The arc path goes from (10,80) to (30,80) with radius 10 and both flags 0. That is a
        ' half turn whose centre is the midpoint (20, 80).
        File.WriteAllLines(p, {"<svg xmlns=""http://www.w3.org/2000/svg"" width=""100"" height=""100"">",
                               "<line x1=""10"" y1=""10"" x2=""40"" y2=""30"" />",
                               "<path d=""M10,80 A10,10 0 0,0 30,80"" />",
                               "</svg>"})

        f.LoadProject(p, "SVG", False)

        ' SVG y grows downward, so y values come back negated.
        Assert.Equal(2, UBound(gFile))
        AssertEntity(gFile(1), entType.Feed, 10, -10, 40, -30, 0, 0)
        Assert.Equal(20.0, gFile(2).Center.X, 4)
        Assert.Equal(-80.0, gFile(2).Center.Y, 4)
        Assert.Equal(p, ProjectName)
    End Sub

    <Fact>
    Public Sub NcProgramOpensAsLinesAndArcs()
        Dim f = App.Main
        App.NewDrawing()
        Dim p = App.TempFile("moves.nc")
        File.WriteAllLines(p, {"G90", "G0 X0 Y0", "G1 X10 Y0", "G2 X20 Y0 I5 J0", "G3 X30 Y0 I5 J0", "M30"})

        f.LoadProject(p, "NC", False)

        Assert.Equal(3, UBound(gFile))
        AssertEntity(gFile(1), entType.Feed, 0, 0, 10, 0, 0, 0)
        AssertEntity(gFile(2), entType.CWArc, 10, 0, 20, 0, 15, 0)
        AssertEntity(gFile(3), entType.CCWArc, 20, 0, 30, 0, 25, 0)
    End Sub

    <Fact>
    Public Sub SymbolSavedFromTheSelectionIsInsertedIntoADrawing()
        Dim f = App.Main
        MakeDrawing()
        gFile(3).Selected = True
        ProjectName = "drawing.snc"
        Dim p = App.TempFile("hole.snc")
        ' Save Selected As Symbol: the selection only; the drawing keeps its name.
        Assert.True(f.WriteProject(p, True))
        Assert.Equal("drawing.snc", ProjectName)

        App.NewDrawing()
        AddEntity(New GeometryEntity(entType.Feed, New dPoint(0, 0), New dPoint(1, 1)))
        f.LoadProject(p, "SNC", True)

        ' The new drawing holds one line, so the inserted symbol adds exactly one entity at
        ' gFile(2).
        Assert.Equal(2, UBound(gFile))
        AssertEntity(gFile(2), entType.CWArc, 7.5, 5, 7.5, 5, 5, 5)
        ' The new drawing starts with a single layer, so Holes must have come in with the symbol.
        Assert.Equal("Holes", DXFLayers(gFile(2).Layer).Name)
    End Sub

    <Fact>
    Public Sub OpenedFilesAreListedAsRecentAndStoredForTheNextStart()
        Dim f = App.Main
        MakeDrawing()
        Dim p = App.TempFile("recent.snc")
        f.WriteProject(p)
        App.NewDrawing()
        f.SetEditFlag(False)

        Assert.Equal(p, f.MnuOpenRecentDrawing.DropDownItems(0).Text)
        Assert.Equal(p, f.tbFileOpen.DropDownItems(0).Text)
        ' GetSetting reads the value that WriteProject stored, so the list survives a restart.
        Assert.Equal(p, GetSetting("SketchNC.v1", "Recent Files", "File01"))

        ' Clicking the entry opens it once the menu has closed.
        f.MnuOpenRecentDrawing.DropDownItems(0).PerformClick()
        ' The open runs only after the menu closes, so messages are pumped for up to 3 s until
        ' gFile gains entities.
        Dim t = Stopwatch.StartNew()
        Do While UBound(gFile) = 0 And t.ElapsedMilliseconds < 3000
            Application.DoEvents()
        Loop
        Assert.Equal(3, UBound(gFile))
        Assert.Equal(p, ProjectName)
    End Sub

    <Fact>
    Public Sub FileDroppedOnTheMainWindowOpens()
        Dim f = App.Main
        MakeDrawing()
        Dim p = App.TempFile("dropped.snc")
        f.WriteProject(p)
        App.NewDrawing()
        f.SetEditFlag(False)

        ' The drop carries one file path in FileDrop format at client point (10, 10) with the Copy
        ' effect. The test calls the form's OnDragDrop with it directly.
        Dim data As New DataObject(DataFormats.FileDrop, New String() {p})
        Dim args As New DragEventArgs(data, 0, 10, 10, DragDropEffects.Copy, DragDropEffects.Copy)
        Raise(f, "OnDragDrop", args)

        Assert.Equal(3, UBound(gFile))
        Assert.Equal(p, ProjectName)
    End Sub

    ''' <summary>Needs a printer: where the machine has none, CUPS with the cups-pdf printer, whose
    ''' PDFs land in ~/PDF.</summary>
    <Fact>
    Public Sub PrintedPageIsThePageSizeChosenInSetup()
        MakeDrawing()
        Dim pdfs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' The folder's contents are listed before printing, so only PDFs that appear afterwards
        ' are examined.
        Dim before = If(Directory.Exists(pdfs), Directory.GetFiles(pdfs), {})
        Dim pp = SketchNC.My.MyProject.Forms.FrmPrintPreview
        pp.Show()
        Dim s = SketchNC.My.MyProject.Forms.frmPrinterSetup
        s.Show()
        ' PaperSize measures in hundredths of an inch, so 850 x 1100 is 8.5 x 11 inches, which is
        ' 612 x 792 at 72 points per inch.
        s.cboPaperSize.SelectedItem = s.cboPaperSize.Items.Cast(Of Drawing.Printing.PaperSize).First(Function(z) z.Width = 850 And z.Height = 1100)
        s.optPortrait.Checked = True
        s.btnOk.PerformClick()
        s.Hide()

        pp.btnPrint.PerformClick()
        pp.Close()

        ' Letter is 612 x 792 points. Other programs may print meanwhile, so any new page counts.
        Dim letter = Function() Directory.Exists(pdfs) AndAlso Directory.GetFiles(pdfs).Except(before).Any(Function(x) File.ReadAllText(x).Contains("/MediaBox [0 0 612 792]"))
        Dim t = Stopwatch.StartNew()
        ' The folder is polled every 200 ms for up to 20 s, since the printed PDF appears some
        ' time after the click.
        Do Until letter() Or t.ElapsedMilliseconds > 20000
            Threading.Thread.Sleep(200)
        Loop
        Assert.True(letter(), "no new Letter page in " & pdfs)
    End Sub

    <Fact>
    Public Sub UnsupportedFileTypeIsRefusedWithTheProgramsMessage()
        Dim f = App.Main
        MakeDrawing()
        ProjectName = "open.snc"
        Dim p = App.TempFile("notes.txt")
        File.WriteAllText(p, "text")

        f.LoadProject(p, "txt", False)

        ' The message upper-cases the extension, turning txt into .TXT. The refused file leaves
        ' both the three entities and the name untouched.
        Assert.Equal("File type .TXT is not supported", f.stMessage.Text)
        Assert.Equal(3, UBound(gFile))
        Assert.Equal("open.snc", ProjectName)
    End Sub

End Class
