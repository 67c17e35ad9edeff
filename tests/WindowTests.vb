Imports SketchNC

''' <summary>
''' The windows that frmMain opens: layers, entity properties, preferences, view toggles, font
''' manager, printer setup and print preview, help. Modal boxes (input box, message box, colour
''' picker, file dialogs) are left out; the parts around them are driven as the program joins them.
''' Settings a test changes are put back, as the preferences test saves them to the settings store.
''' </summary>
Public Class WindowTests
    Implements IDisposable

    ''' <summary>Leaves an empty drawing with the one layer Default of a started program for the tests that follow.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the test instance after each test, so layers and entities a test added
        ' are gone before the next one starts.
        App.NewDrawing()
    End Sub

    Private Shared Function Forms() As SketchNC.My.MyProject.MyForms
        Return SketchNC.My.MyProject.Forms
    End Function

    ''' <summary>An empty drawing with the layers Default and Cut, Default active, and one line on Default.</summary>
    Private Shared Sub TwoLayersAndALine()
        App.NewDrawing()
        ' ReDim without Preserve clears both entries, so each layer's name, enable flag and
        ' settings are set here.
        ReDim DXFLayers(1)
        DXFLayers(0).Name = "Default" : DXFLayers(0).Enable = True : DXFLayers(0).GSettings = defLayer
        DXFLayers(1).Name = "Cut" : DXFLayers(1).Enable = True : DXFLayers(1).GSettings = defLayer
        ' The line from (0,0) to (3,4) is 5 long at atan(4/3) = 53.1301 degrees, the values the
        ' properties test reads.
        AddEntity(New GeometryEntity(entType.Feed, New dPoint(0, 0, 0), New dPoint(3, 4, 0)))
        ShowForm(Forms.FrmLayers)
        ' DisplayLayers fills the list from DXFLayers, so both layers show before any button is
        ' pressed.
        Forms.FrmLayers.DisplayLayers()
    End Sub

    <Fact>
    Public Sub LayerMovedDownTakesItsEntitiesAlong()
        TwoLayersAndALine()
        ' Default, layer 0, is active; moving it down swaps it with Cut, and the line on it,
        ' ActiveLayer and the list row all follow it to index 1.
        Forms.FrmLayers.btnMoveDown.PerformClick()
        Assert.Equal("Cut", DXFLayers(0).Name)
        Assert.Equal("Default", DXFLayers(1).Name)
        Assert.Equal(1, gFile(1).Layer)
        Assert.Equal(1, ActiveLayer)
        Assert.Equal("Default", Forms.FrmLayers.lvLayers.Items(1).Text)
    End Sub

    <Fact>
    Public Sub LayerSettingsAreTypedCopiedAndPasted()
        TwoLayersAndALine()
        ' A plain number typed into the box reaches the active layer's settings at once, with no
        ' Enter.
        Forms.FrmLayers.txtFeedRate.Text = "40"
        Assert.Equal(40.0, DXFLayers(0).GSettings.FeedR)
        Forms.FrmLayers.btnCopyLayer.PerformClick()
        ActiveLayer = 1
        ' Copy took layer 0's settings, and the paste writes them to Cut, now active, and shows
        ' them in the box.
        Forms.FrmLayers.btnPasteLayer.PerformClick()
        Assert.Equal(40.0, DXFLayers(1).GSettings.FeedR)
        Assert.Equal(40.0, Val(Forms.FrmLayers.txtFeedRate.Text))
        ' an expression is worked out on Enter; #100 and #[99+1] read variable 100
        ReDim modEvalExpression.XSysVarNum(0) : ReDim modEvalExpression.XSysVarVal(0)
        modEvalExpression.SetExtendedSysVar(100, "20")
        Forms.FrmLayers.txtZStep.Text = "#100*2+#[99+1]"
        ' Enter is raised as character 13. With variable 100 at 20 the expression is 20*2+20 = 60,
        ' and the result goes to layer 1, still active.
        Raise(Forms.FrmLayers.txtZStep, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal(60.0, DXFLayers(1).GSettings.ZStep)
        ' the expression class reads its own variables the same way
        Dim ev As New clsExpressionEvaluator
        ' The class holds its own arrays, apart from the module's, so they are reset and set here
        ' too.
        ReDim ev.XSysVarNum(0) : ReDim ev.XSysVarVal(0)
        ev.SetExtendedSysVar(100, "20")
        Dim r As String = ""
        Assert.Equal(clsExpressionEvaluator.ExpErrEnum.ERR_NONE, ev.DoCalc("#100*2+#[99+1]", r))
        ' DoCalc returns the value through r as text with one decimal.
        Assert.Equal("60.0", r)
        ' Clears the module's variables, so variable 100 does not reach later tests.
        modEvalExpression.XSysVarNum = Nothing
    End Sub

    <Fact>
    Public Sub UncheckedLayerIsHiddenAndLosesItsSelectionButTheActiveLayerStays()
        TwoLayersAndALine()
        ' Putting the selected line on Cut gives the uncheck something to hide and deselect.
        gFile(1).Layer = 1
        gFile(1).Selected = True
        Forms.FrmLayers.lvLayers.Items(1).Checked = False
        Assert.False(DXFLayers(1).Enable)
        Assert.False(gFile(1).Selected)
        ' Unchecking Default, the active layer, is refused, so its Enable stays True.
        Forms.FrmLayers.lvLayers.Items(0).Checked = False
        Assert.True(DXFLayers(0).Enable)
    End Sub

    <Fact>
    Public Sub SelectedEntityIsShownAndMovedToAnotherLayerWithItsColour()
        TwoLayersAndALine()
        ' Select Next picks the only entity and fills the properties window.
        App.Main.MnuEditSelectNext.PerformClick()
        Dim p = Forms.FrmObjectProperties
        Assert.Equal("Line", p.lblType.Text)
        ' Points show as X, Y with four decimals.
        Assert.Equal("0.0000, 0.0000", p.txtStart.Text)
        Assert.Equal("3.0000, 4.0000", p.txtEnd.Text)
        Assert.Equal("5.0000", p.txtLength.Text)
        Assert.Equal("53.1301", p.txtAngle.Text)
        ' Choosing index 1 moves the entity to Cut at once.
        p.cmbLayer.SelectedIndex = 1
        Assert.Equal(1, gFile(1).Layer)
        p.optColorByType.PerformClick()
        Assert.Equal(ColorByType, gFile(1).Color)
        ' a layer past the end of the list shows the first
        gFile(1).Layer = 2
        ' ShowEntityInfo refreshes the window straight from the entity, without selecting it.
        ShowEntityInfo(gFile(1))
        Assert.Equal(0, p.cmbLayer.SelectedIndex)
    End Sub

    <Fact>
    Public Sub PreferenceChangeIsSavedAndReadBack()
        App.NewDrawing()
        App.Main.MnuEditPreferences.PerformClick()
        Dim p = Forms.FrmPreferences
        Dim old As Integer = PREFS.PointMarkerSize
        ' The new value is 6 if the old one is 7 and 7 otherwise, so the slider always changes.
        p.sldPointMarkerSize.Value = If(old = 7, 6, 7)
        Dim chosen As Integer = p.sldPointMarkerSize.Value
        ' Moving the slider updates PREFS at once.
        Assert.Equal(chosen, PREFS.PointMarkerSize)
        SaveProgramSettings()
        ' The in-memory value is put back first, so only the saved value can bring chosen back.
        PREFS.PointMarkerSize = old
        LoadProgramSettings()
        Assert.Equal(chosen, PREFS.PointMarkerSize)
        ' Restores the old value and saves it, so the settings store ends as it began.
        p.sldPointMarkerSize.Value = old
        SaveProgramSettings()
        p.Close()
    End Sub

    <Fact>
    Public Sub ViewMenuAndStatusBarTogglesChangeTheirSettings()
        Dim f = App.Main
        Dim grid As Boolean = CurCFG.GridON
        ' Each toggle is clicked twice, so the grid ends as it was; the menu check must mirror the
        ' setting.
        f.MnuViewShowGrid.PerformClick()
        Assert.Equal(Not grid, CurCFG.GridON)
        Assert.Equal(CurCFG.GridON, f.MnuViewShowGrid.Checked)
        f.MnuViewShowGrid.PerformClick()

        ' Start points and all points exclude each other.
        Dim startPts As Boolean = CurCFG.ViewStartPointsWhenSelected, allPts As Boolean = CurCFG.ViewAllPointsWhenSelected
        ' Start points are switched on first, so turning on all points must be what turns them
        ' off.
        If Not CurCFG.ViewStartPointsWhenSelected Then f.MnuViewShowStartPointsWhenSelected.PerformClick()
        f.MnuViewShowAllPointsWhenSelected.PerformClick()
        Assert.True(CurCFG.ViewAllPointsWhenSelected)
        Assert.False(f.MnuViewShowStartPointsWhenSelected.Checked)
        CurCFG.ViewStartPointsWhenSelected = startPts : CurCFG.ViewAllPointsWhenSelected = allPts

        Dim snap As Boolean = CurCFG.SnapOn
        ' The status bar button toggles snap just as a menu item would.
        f.sbarGSnap.PerformClick()
        Assert.Equal(Not snap, CurCFG.SnapOn)
        f.sbarGSnap.PerformClick()

        Dim winSnap = CurCFG.WindowSnap
        CurCFG.WindowSnap = WindowSnapEnum.Left
        ' From Left, the item gives Float, and the status bar shows that name.
        f.MnuViewWindowSnap.PerformClick()
        Assert.Equal(WindowSnapEnum.Float, CurCFG.WindowSnap)
        Assert.Equal("Float", f.stWindowSnap.Text)
        CurCFG.WindowSnap = winSnap
    End Sub

    <Fact>
    Public Sub FontManagerListsEachFolderWithItsFontsAndRemovesOne()
        Dim f = App.Main
        Dim folders() As String = CurCFG.FontFolders
        Dim extra As String = Path.GetDirectoryName(App.TempFile("x"))
        ' An empty .chr file is enough to be listed; the list shows stencil.chr as Stencil, just
        ' as default.chr appears as Default.
        File.WriteAllText(Path.Combine(extra, "stencil.chr"), "")
        ' Entry 0 is empty, so only entries 1 and 2 are listed as folders.
        CurCFG.FontFolders = {"", AppPath & "\Fonts", extra}
        f.MnuFontManager.PerformClick()
        Dim m = Forms.FrmFontManager
        Assert.Equal(2, m.lbFolders.Items.Count)
        Assert.Contains("Default", m.lbFonts.Items.Cast(Of String)())
        m.lbFolders.SelectedIndex = 1
        Assert.Contains("Stencil", m.lbFonts.Items.Cast(Of String)())
        ' Removes the selected folder, extra, leaving entries 0 and 1 with the shipped Fonts
        ' folder at 1.
        m.MnuRemoveFolder.PerformClick()
        Assert.Equal(1, UBound(CurCFG.FontFolders))
        Assert.Equal(AppPath & "\Fonts", CurCFG.FontFolders(1))
        m.Close()
        CurCFG.FontFolders = folders
    End Sub

    ''' <summary>Needs a printer: where the machine has none, CUPS with the cups-pdf printer.</summary>
    <Fact>
    Public Sub PrinterSetupOkTurnsThePreviewLandscapeAndCancelKeepsIt()
        App.Main.Show()
        Dim pp = Forms.FrmPrintPreview
        pp.Show()
        ' The preview starts in portrait, narrower than tall.
        Assert.True(pp.picPreview.Width < pp.picPreview.Height, pp.picPreview.Width & "x" & pp.picPreview.Height)
        Dim s = Forms.frmPrinterSetup
        s.Show()
        s.optLandscape.Checked = True
        s.btnOk.PerformClick()
        s.Hide()
        ' Ok stores landscape as orientation 2.
        Assert.Equal(2, AppPrintSettings.Orientation)
        ' After the one-pixel resize, the preview picture must be wider than tall.
        pp.Width += 1
        Assert.True(pp.picPreview.Width > pp.picPreview.Height, pp.picPreview.Width & "x" & pp.picPreview.Height)

        ' Cleared so the assert shows that Cancel set it; the orientation stays 2 although
        ' Portrait was picked.
        CancelOperation = False
        s.Show()
        s.optPortrait.Checked = True
        s.btnCancel.PerformClick()
        s.Close()
        Assert.True(CancelOperation)
        Assert.Equal(2, AppPrintSettings.Orientation)
        pp.Close()
    End Sub

    <Fact>
    Public Sub HelpMenuOpensTheShippedFilesWithTheDesktopOpener()
        Dim f = App.Main
        Dim bin As String = Path.GetDirectoryName(App.TempFile("x"))
        Dim opened As String = Path.Combine(bin, "opened.txt")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            f.MnuHelpReleaseNotes.PerformClick()
            f.MnuHelpSketchNCHelp.PerformClick()
            Dim sw = Stopwatch.StartNew()
            ' Waits up to 5 seconds for two lines, one for each menu item.
            Do Until File.Exists(opened) AndAlso File.ReadAllLines(opened).Length = 2 OrElse sw.ElapsedMilliseconds > 5000
                Threading.Thread.Sleep(50)
            Loop
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        ' the two openers run side by side, so either may write first
        Dim files() As String = File.ReadAllLines(opened).OrderBy(Function(x) x).ToArray()
        Assert.Equal({Path.Combine(AppPath, "Manuals", "Release Notes.txt"), Path.Combine(AppPath, "Manuals", "SketchNC Help.chm")}, files)
        ' Both shipped files must exist at the paths the program opens.
        Assert.All(files, Sub(p) Assert.True(File.Exists(p), p))
    End Sub

End Class
