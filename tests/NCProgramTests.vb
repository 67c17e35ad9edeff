''' <summary>
''' The NC program window (FrmEdit): G-code from the drawing through its G-Code menu, read back as a
''' drawing, the G-code settings, and the Edit and Format items on the program text. The forms the
''' window shows modelessly (frmGCodeSettings, frmFind, frmRenumber) are driven through their
''' buttons; message boxes they raise are closed by a timer. File dialogs can't be driven here, so
''' a test calls what the handler calls once the dialog has given a file name.
''' </summary>
Public Class NCProgramTests

    ''' <summary>
    ''' Every test gets the same default FrmEdit instance, so its text and its modeless forms carry
    ''' over between tests.
    ''' </summary>
    Private Shared ReadOnly Property Ed As SketchNC.FrmEdit
        Get
            Return SketchNC.My.MyProject.Forms.FrmEdit
        End Get
    End Property

    ''' <summary>An empty drawing on one enabled default layer, the window open and empty, and plain
    ''' absolute three-axis output without block numbers, spaces or header.</summary>
    Private Shared Sub Fresh()
        DrawingArea.Fresh()
        ' NumFirstBlock 10 and NumBlockInc 10 only show once numbering is turned on. The numbering
        ' test then expects N10 followed by N20.
        PosT = New POST_SETTINGS With {.Decimals = 4, .ThreeAxisOutput = True, .RapidAsG00 = True, .FastFeedRate = 100,
            .NumFirstBlock = 10, .NumBlockInc = 10, .NumMaxDigits = 4, .GHeader = "", .GFooter = "", .ToolChangeCode = "",
            .CutStartCode = "", .CutEndCode = ""}
        ShowForm(Ed)
        ' File > New empties the program text left in the shared window by an earlier test.
        Ed.MnuFileNew.PerformClick()
    End Sub

    ''' <summary>A 4 x 2 rectangle at the origin and a circle of radius 1 about (7, 1), drawn from
    ''' the command line.</summary>
    Private Shared Sub RectangleAndCircle()
        App.Main.MnuDrawRectangle.PerformClick()
        ' The corner 0,0 with W4 and H2 gives four sides, and the circle adds a fifth entity. Cuts
        ' counts five from these.
        Typed("0,0", "W4", "H2")
        App.Main.MnuDrawCircle.PerformClick()
        Typed("7,1", "R1")
    End Sub

    Private Shared Function Lines() As String()
        ' Splitting on both CR and LF with empty entries removed gives the same lines for CRLF or
        ' LF text and drops blank lines.
        Return Ed.rtPgm.Text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The entities that cut across the plane: no rapids, no plunges or retracts.</summary>
    Private Shared Function Cuts() As GeometryEntity()
        ' A non-arc feed whose start and end share X and Y moves only in Z, so it is dropped. Arcs
        ' stay even when they start and end at the same point, as a full circle does.
        Return gFile.Skip(1).Where(Function(g) g.Type <> entType.Rapid And (g.IsArc Or g.StartPt.X <> g.EndPt.X Or g.StartPt.Y <> g.EndPt.Y)).ToArray
    End Function

    <Fact>
    Public Sub ConvertAllTracesTheDrawingAndOpensBackAsTheSameShapes()
        Fresh()
        RectangleAndCircle()
        Dim drawn = Cuts()
        vF = "0.00"
        Ed.MnuGCodeConvertAll.PerformClick()
        ' Conversion must leave vF at the value set before it.
        Assert.Equal("0.00", vF)
        ' Decimals is 4, but whole numbers are written with a single decimal place. X4.0Y2.0 is
        ' the rectangle's far corner.
        Assert.Contains("X4.0Y2.0", Ed.rtPgm.Text)
        Dim p = App.TempFile("rect and circle.nc")
        ' The program is saved as plain text, so the NC reader gets G-code rather than rich-text
        ' markup.
        Ed.rtPgm.SaveFile(p, RichTextBoxStreamType.PlainText)

        App.Main.LoadProject(p, "NC", False)

        Dim read = Cuts()
        Assert.Equal(5, read.Length)
        For i = 0 To 4
            Assert.Equal(drawn(i).Type, read(i).Type)
            Near(drawn(i).StartPt.X, read(i).StartPt.X) : Near(drawn(i).StartPt.Y, read(i).StartPt.Y)
            Near(drawn(i).EndPt.X, read(i).EndPt.X) : Near(drawn(i).EndPt.Y, read(i).EndPt.Y)
        Next
        Near(7, read(4).Center.X) : Near(1, read(4).Center.Y)
    End Sub

    <Fact>
    Public Sub EmptyDrawingConvertsToHeaderAndFooterWithNoMoves()
        Fresh()
        PosT.GHeader = "%^MG90" : PosT.GFooter = "M30"
        Ed.rtPgm.Text = "G01X1Y1"
        Ed.MnuGCodeConvertAll.PerformClick()
        ' The ^M in the header becomes a line break, splitting "%" from "G90". The program text
        ' before conversion is replaced entirely, and an empty drawing adds no lines between
        ' header and footer.
        Assert.Equal({"%", "G90", "M30"}, Lines())
    End Sub

    <Fact>
    Public Sub ActiveLayerAndSelectedConvertOnlyTheirEntitiesAfterTheToolChange()
        Fresh()
        RectangleAndCircle()
        ' Preserve keeps layer 0. gFile(5) is the circle, since the rectangle's four sides come
        ' first, so only the circle is on the active layer.
        ReDim Preserve DXFLayers(1)
        DXFLayers(1).Name = "Holes" : DXFLayers(1).Enable = True : DXFLayers(1).GSettings = defLayer
        gFile(5).Layer = 1
        ActiveLayer = 1
        PosT.ToolChangeCode = "M6T2"
        Ed.MnuGCodeConvertActiveLayer.PerformClick()
        ' The tool change code opens the program for the layer.
        Assert.Equal("M6T2", Lines()(0))
        Assert.Contains("G02", Ed.rtPgm.Text)
        Assert.DoesNotContain("X4.0Y2.0", Ed.rtPgm.Text)
        ' gFile(2) is a rectangle side that reaches the corner (4, 2). Converting the selection
        ' gives that move and no arc.
        gFile(2).Selected = True
        Ed.MnuGCodeConvertSelected.PerformClick()
        Assert.DoesNotContain("G02", Ed.rtPgm.Text)
        Assert.Contains("X4.0Y2.0", Ed.rtPgm.Text)
    End Sub

    <Fact>
    Public Sub ZStepLayerCutsEachDepthAndDepthLinesGoToTheVCarvePath()
        Fresh()
        RectangleAndCircle()
        DXFLayers(0).GSettings.EnableZStep = True
        DXFLayers(0).GSettings.ZTop = 0 : DXFLayers(0).GSettings.ZStep = 0.1 : DXFLayers(0).GSettings.ZDepth = -0.3
        Ed.MnuGCodeConvertAll.PerformClick()
        ' From ZTop 0 down to ZDepth -0.3 in steps of 0.1, each of the three depths gets a pass.
        For Each z In {"Z-0.1", "Z-0.2", "Z-0.3"}
            Assert.Contains(z, Ed.rtPgm.Text)
        Next
        ' level by level with no approach height, each shape is plunged into after the retract before it
        DXFLayers(0).GSettings.ZStep = 0.3 : DXFLayers(0).GSettings.ZApproach = DXFLayers(0).GSettings.ZRetract
        DXFLayers(0).GSettings.ZLevelOutput = True
        Ed.MnuGCodeConvertAll.PerformClick()
        ' A step of 0.3 reaches -0.3 in a single level. Each of the two shapes is plunged into
        ' once, which gives two G01Z-0.3 lines.
        Assert.Equal(2, Lines().Count(Function(l) l.StartsWith("G01Z-0.3")))
        ' a step of 0, refused with a warning, still ends at the final depth
        GLayer = DXFLayers(0).GSettings
        GLayer.ZStep = 0
        ' The routine runs on a task with a 5 s limit, so a step that never reaches the depth
        ' fails the test instead of hanging it.
        Dim zeroStep = Threading.Tasks.Task.Run(Function() GeometryToGCodeMultipleZStep(gFile))
        Assert.True(zeroStep.Wait(5000))
        Assert.Contains("Z-0.3", zeroStep.Result)
        App.NewDrawing()
        AddEntity(New GeometryEntity(entType.Feed, New dPoint(0, 0, -0.5), New dPoint(3, 0, -0.25)))
        Ed.MnuGCodeConvertAll.PerformClick()
        ' A line with its own Z values is output with its end Z, -0.25, on the same block as its X
        ' and Y.
        Assert.Contains("X3.0Y0Z-0.25", Ed.rtPgm.Text)
    End Sub

    <Fact>
    Public Sub BlockNumbersChosenInGCodeSettingsNumberTheOutput()
        Fresh()
        RectangleAndCircle()
        Ed.MnuGCodeConvertAll.PerformClick()
        Dim plain = Lines()
        Assert.DoesNotContain(plain, Function(l) l.StartsWith("N"))
        Ed.MnuGCodeSettings.PerformClick()
        Dim s = SketchNC.My.MyProject.Forms.frmGCodeSettings
        s.optNumAuto.Checked = True
        s.BtnOk.PerformClick()
        ' Checking optNumAuto and pressing OK stores numbering style 1 in PosT.
        Assert.Equal(1, PosT.NumStyle)
        Ed.MnuGCodeConvertAll.PerformClick()
        ' Numbering starts at NumFirstBlock 10 and goes up by 10. The first block is the rapid to
        ' Z1.0.
        Assert.StartsWith("N10G00Z1.0", Lines()(0))
        Assert.StartsWith("N20X0", Lines()(1))
        ' Removing the leading N number from each line gives back the unnumbered program, so
        ' numbering adds only the prefix.
        Assert.Equal(plain, Lines().Select(Function(l) Text.RegularExpressions.Regex.Replace(l, "^N\d+", "")))
    End Sub

    <Fact>
    Public Sub GCodeSettingsShowThoseOfALoadedProjectAndGoThroughExportAndImport()
        Fresh()
        PosT.GHeader = "G21 G90" : PosT.NumStyle = 1
        Dim p = App.TempFile("settings.snc")
        Assert.True(App.Main.WriteProject(p))
        Dim ini = App.TempFile("post.ini")
        ' The ini is exported while PosT still holds G21 G90 and style 1. PosT is then changed so
        ' that both the load and the import have something to restore.
        ExportGCodeSettings(ini, PosT)
        PosT.GHeader = "G20" : PosT.NumStyle = 0
        Ed.MnuGCodeSettings.PerformClick()
        Dim s = SketchNC.My.MyProject.Forms.frmGCodeSettings
        Assert.Equal("G20", s.txtHeader.Text)
        App.Main.LoadProject(p, "SNC", False)
        ' The settings form is already open, and loading the project refreshes its fields to the
        ' file's values.
        Assert.Equal("G21 G90", s.txtHeader.Text)
        Assert.True(s.optNumAuto.Checked)
        ' Cancel closes the form without applying what it shows to PosT.
        s.BtnCancel.PerformClick()
        Dim imported As POST_SETTINGS
        ImportGCodeSettings(ini, imported)
        Assert.Equal("G21 G90", imported.GHeader)
        Assert.Equal(1, imported.NumStyle)
    End Sub

    <Fact>
    Public Sub FindFindNextAndReplaceChangeTheText()
        Fresh()
        Ed.rtPgm.Text = "G00X1Y1" & vbLf & "G01X2Y1" & vbLf & "G01X2Y2" & vbLf & "G01X1Y2" & vbLf
        Ed.MnuEditFind.PerformClick()
        Dim f = SketchNC.My.MyProject.Forms.frmFind
        f.txtFind.Text = "G01"
        f.txtReplace.Text = "G1"
        ' LastFind set to 0 starts the search at the top of the text.
        LastFind = 0
        f.btnFindNext.PerformClick()
        ' Each line is 7 characters plus LF, so the second line starts at 8 and the third at 16.
        Assert.Equal(8, Ed.rtPgm.SelectionStart)
        Ed.MnuEditFindNext.PerformClick()
        Assert.Equal(16, Ed.rtPgm.SelectionStart)
        Assert.Equal("G01", Ed.rtPgm.SelectedText)
        ' Replace changes the G01 selected at 16 to G1 and raises no message box.
        Assert.Empty(Boxes(Sub() f.btnReplace.PerformClick()))
        Assert.Equal("G00X1Y1" & vbLf & "G01X2Y1" & vbLf & "G1X2Y2" & vbLf & "G01X1Y2" & vbLf, Ed.rtPgm.Text)
        ' selected text that is not the search text is left as it is
        Ed.rtPgm.Select(3, 4)
        Boxes(Sub() f.btnReplace.PerformClick())
        Assert.StartsWith("G00X1Y1", Ed.rtPgm.Text)
        ' Replace All reports Finished in a message box.
        Assert.Equal({"Finished"}, Boxes(Sub() f.btnReplaceAll.PerformClick()))
        Assert.DoesNotContain("G01", Ed.rtPgm.Text)
        ' a whole word leaves the longer words that begin with it
        Ed.rtPgm.Text = "G1 X1 Y1" & vbLf & "G1 X10 Y1" & vbLf
        f.txtFind.Text = "X1"
        f.txtReplace.Text = "X2"
        f.chkWholeWord.Checked = True
        Assert.Equal({"Finished"}, Boxes(Sub() f.btnReplaceAll.PerformClick()))
        ' Whole word is cleared again so later searches on the shared form start without it.
        f.chkWholeWord.Checked = False
        Assert.Equal({"G1 X2 Y1", "G1 X10 Y1"}, Lines())
        ' with no find text, Replace All, like Find Next, does nothing
        Dim replaced = Ed.rtPgm.Text
        f.txtFind.Text = ""
        Assert.Empty(Boxes(Sub() f.btnReplaceAll.PerformClick()))
        Assert.Equal(replaced, Ed.rtPgm.Text)
        f.btnCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub ReplaceAllTurnsCaretMIntoALineBreak()
        Fresh()
        Ed.rtPgm.Text = "G00X1Y1 M3" & vbLf & "G01X2Y1 M3" & vbLf
        Ed.MnuEditReplace.PerformClick()
        Dim f = SketchNC.My.MyProject.Forms.frmFind
        f.txtFind.Text = " M3"
        ' The leading space in " M3" is consumed, so each M8 starts a line of its own.
        f.txtReplace.Text = "^MM8"
        Assert.Equal({"Finished"}, Boxes(Sub() f.btnReplaceAll.PerformClick()))
        Assert.Equal({"G00X1Y1", "M8", "G01X2Y1", "M8"}, Lines())
        f.btnCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub CutCopyAndPasteMoveTextThroughTheClipboard()
        Fresh()
        Ed.rtPgm.Text = "G00X1Y1" & vbLf & "M30" & vbLf
        ' The first 8 characters are G00X1Y1 and its LF.
        Ed.rtPgm.Select(0, 8)
        Ed.MnuEditCut.PerformClick()
        Assert.Equal("M30" & vbLf, Ed.rtPgm.Text)
        Ed.rtPgm.Select(Ed.rtPgm.TextLength, 0)
        Ed.MnuEditPaste.PerformClick()
        Ed.rtPgm.Select(0, 3)
        Ed.MnuEditCopy.PerformClick()
        ' Pasting M30 over the selected M30 leaves the text as it was, so only the earlier cut and
        ' paste show in the result.
        Ed.MnuEditPaste.PerformClick()
        Assert.Equal("M30" & vbLf & "G00X1Y1" & vbLf, Ed.rtPgm.Text)
    End Sub

    <Fact>
    Public Sub RenumberNumbersEveryBlock()
        Fresh()
        Ed.rtPgm.Text = "G00X1Y1" & vbLf & "G01X2Y1" & vbLf
        Ed.MnuFormatRenumber.PerformClick()
        Dim r = SketchNC.My.MyProject.Forms.frmRenumber
        r.optRenumberAll.Checked = True
        r.txtStartBlock.Text = "100" : r.txtIncrement.Text = "5" : r.txtMaxDigits.Text = "4" : r.chkAddSpc.Checked = False
        r.btnRenumber.PerformClick()
        r.btnCancel.PerformClick()
        Assert.Equal({"N100G00X1Y1", "N105G01X2Y1"}, Lines())
        ' The start block is kept in CurCFG, and the form's fields stay as set for the second run.
        Assert.Equal(100, CurCFG.Renumber_StartBlockNumber)
        ' a jump keeps its digits: GOTO020 goes to the new number of N020
        Ed.rtPgm.Text = "N020G01X2Y1" & vbLf & "GOTO020" & vbLf
        Ed.MnuFormatRenumber.PerformClick()
        r.btnRenumber.PerformClick()
        r.btnCancel.PerformClick()
        ' The GOTO line gets N105 of its own, and its target 020 becomes 100, the new number of
        ' the N020 block.
        Assert.Equal({"N100G01X2Y1", "N105GOTO100"}, Lines())
    End Sub

    <Fact>
    Public Sub FormatItemsCapitaliseSpaceUnspaceAndDropComments()
        Fresh()
        Ed.rtPgm.Text = "g01x2y1(cut)" & vbLf
        Ed.MnuFormatAllCaps.PerformClick()
        ' All Caps leaves the text inside parentheses as it was.
        Assert.Equal("G01X2Y1(cut)", Ed.rtPgm.Text.TrimEnd)
        Ed.MnuFormatAddSpaces.PerformClick()
        Assert.Equal("G01 X2 Y1 (cut)", Ed.rtPgm.Text.TrimEnd)
        Ed.MnuFormatRemoveSpaces.PerformClick()
        Assert.Equal("G01X2Y1(cut)", Ed.rtPgm.Text.TrimEnd)
        Ed.MnuFormatRemoveComments.PerformClick()
        Assert.Equal("G01X2Y1", Ed.rtPgm.Text.TrimEnd)
        ' coloured text keeps backslashes and braces in comments
        CurCFG.Editor_ColorizeEnable = True
        Ed.rtPgm.Text = "g01x2(c:\cut {a})" & vbLf
        Ed.MnuFormatAllCaps.PerformClick()
        Assert.Equal("G01X2(c:\cut {a})", Ed.rtPgm.Text.TrimEnd)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClearsTheViewMenuCheck()
        Fresh()
        Assert.True(IsFormLoaded(Ed))
        App.Main.MnuViewShowNCProgram.Checked = True
        Ed.Close()
        ' Closing the window clears the View menu's check.
        Assert.False(App.Main.MnuViewShowNCProgram.Checked)
        ' Clicking the item again loads and shows the window and sets the check.
        App.Main.MnuViewShowNCProgram.PerformClick()
        Assert.True(IsFormLoaded(Ed))
        Assert.True(App.Main.MnuViewShowNCProgram.Checked)
    End Sub

End Class
