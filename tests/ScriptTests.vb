''' <summary>
''' Drives the scripting layer through ExecuteVBScript and the windows around it, then checks the
''' shared state a run leaves behind: the entity array gFile, the undo pointer, the edit flag, the
''' viewport VP and values stored in the Script Variables section of the settings store. Most tests
''' begin with App.NewDrawing, so entity counts start from an empty drawing. Every test that writes
''' an SV_ variable deletes it at the end, so the settings store ends as it began. Run passes a
''' script through Boxes, so a test can assert that no message box appeared, or that exactly one
''' did.
''' </summary>
Public Class ScriptTests

    <Fact>
    Public Sub ScriptFileDrawsLineCircleAndRectangleAsOneUndoStep()
        App.NewDrawing()
        Dim p = App.TempFile("shapes.vbs")
        ' The script mixes a whole-line comment, spaces after commas and a trailing comment, so
        ' the asserts below also show that the runner skips comments.
        File.WriteAllText(p, "' three shapes" & vbCrLf & "Draw_Line 0,0,10,10" & vbCrLf & "Draw_Circle 5, 5, 2" & vbCrLf & "Draw_Rectangle 0,0,20,10  ' outline" & vbCrLf)
        ' Taken before the run, so the pointer check below can show that the whole script went in
        ' as one undo entry.
        Dim iUndo As Integer = UndoTablePointer
        ' Cleared first, so the later ProjectEditFlag assert proves the script set it.
        App.Main.SetEditFlag(False)

        ' what File > Run Script File runs once the file is picked
        ExecuteVBScript(File.ReadAllText(p))

        ' UBound equals the entity count because entities start at index 1 (an empty drawing has
        ' UBound 0). The arc starting at X 7 is centre 5 plus radius 2, and gFile(4) ends at X 20,
        ' the rectangle's far side.
        Assert.Equal(6, UBound(gFile))
        Assert.Equal(entType.Feed, gFile(1).Type)
        Assert.Equal(10.0, gFile(1).EndPt.Y, 6)
        Assert.Equal(entType.CWArc, gFile(2).Type)
        Assert.Equal(7.0, gFile(2).StartPt.X, 6)
        Assert.Equal(20.0, gFile(4).EndPt.X, 6)
        ' One step for the whole script, and the step is recorded as CMD_INSERT_DRAWING rather
        ' than one step per shape.
        Assert.Equal(iUndo + 1, UndoTablePointer)
        Assert.Equal(cmdType.CMD_INSERT_DRAWING, CanUndo())
        Assert.True(ProjectEditFlag)
    End Sub

    <Fact>
    Public Sub EditorRunDrawsItsScript()
        App.NewDrawing()
        Dim f = App.Main
        ' This is the default form instance, which TimersWindowStartsAndStopsTheClickedTimer also
        ' uses.
        Dim ed = SketchNC.My.MyProject.Forms.FrmScriptEditor
        ed.Show()
        ed.rtScript.Text = "Draw_Line 1,2,3,4"
        ed.MnuScriptRun.PerformClick()
        ' Draw_Line 1,2,3,4 gives one entity ending at Y 4, so the arguments read start X, start
        ' Y, end X, end Y.
        Assert.Equal(1, UBound(gFile))
        Assert.Equal(4.0, gFile(1).EndPt.Y, 6)
        ' The Run item must still be enabled once the run returns.
        Assert.True(ed.MnuScriptRun.Enabled)
    End Sub

    <Fact>
    Public Sub SavedVariableShowsInVariablesWindow()
        Dim f = App.Main
        ' A name prefixed SV_ is stored under the rest of the name, here ScriptTestDepth, which
        ' the window and DeleteSavedVariable then use.
        ExecuteVBScript("SV_ScriptTestDepth = 2.5")
        Dim w = SketchNC.My.MyProject.Forms.frmScriptVariables
        w.Show()
        w.RefreshVarList()
        ' Each line reads the name, then "=  " and the value.
        Assert.Contains(w.rtVars.Lines, Function(s) s.StartsWith("ScriptTestDepth") AndAlso s.EndsWith("=  2.5"))
        DeleteSavedVariable("ScriptTestDepth")
    End Sub

    <Fact>
    Public Sub StringLiteralReachesTheEngineAsWritten()
        App.NewDrawing()
        ' The script holds a VBScript literal with doubled quotes, so the stored value must keep
        ' the backslashes, the comma and single quotes around x. The Draw_Line after it shows that
        ' the next statement still runs.
        ExecuteVBScript("SV_ScriptTestPath = ""C:\temp\a1.snc, """"x"""""" " & vbCrLf & "Draw_Line 0,0,1,1")
        Assert.Equal("C:\temp\a1.snc, ""x""", GetSetting("SketchNC.v1", "Script Variables", "ScriptTestPath", ""))
        Assert.Equal(1, UBound(gFile))
        DeleteSavedVariable("ScriptTestPath")
    End Sub

    ''' <summary>Runs script as ExecuteVBScript does; returns the titles of the message boxes it showed.</summary>
    Private Shared Function Run(script As String) As List(Of String)
        Return Boxes(Sub() ExecuteVBScript(script))
    End Function

    <Fact>
    Public Sub UnknownStatementReportsScriptErrorWithItsLine()
        App.NewDrawing()
        ' The failing run leaves its error report in this file.
        Dim errFile As String = myDataFolder & "\script_error.txt"
        Assert.Equal({"SketchNC"}, Run("Draw_Line 0,0,1,1" & vbCrLf & "Frobnicate 3"))
        Assert.Contains("Line 2", File.ReadAllText(errFile))
    End Sub

    <Fact>
    Public Sub EmptyScriptDoesNothing()
        App.NewDrawing()
        ExecuteVBScript("Draw_Line 0,0,1,1")
        Dim iUndo As Integer = UndoTablePointer
        ' A line was drawn first, so the drawing and the undo pointer are not at their start; the
        ' flag is cleared so any change the empty script made would show.
        App.Main.SetEditFlag(False)
        ExecuteVBScript("' only a comment" & vbCrLf & "   " & vbCrLf)
        Assert.Equal(1, UBound(gFile))
        Assert.Equal(iUndo, UndoTablePointer)
        Assert.False(ProjectEditFlag)
    End Sub

    <Fact>
    Public Sub SelectionMembersRunAtOnce()
        App.NewDrawing()
        ' Preserve keeps layer 0 as NewDrawing left it and adds Cut at index 1.
        ReDim Preserve DXFLayers(1)
        DXFLayers(1).Name = "Cut" : DXFLayers(1).Enable = True : DXFLayers(1).GSettings = defLayer
        ExecuteVBScript("Draw_Line 0,0,1,1")
        ' A new entity takes ActiveLayer, so the first line lands on layer 0 and the second on
        ' layer 1.
        ActiveLayer = 1
        ExecuteVBScript("Draw_Line 1,1,2,0")
        ActiveLayer = 0
        ' The name is given as "default" while a new drawing's layer is Default, so the match
        ' ignores case; the delete then removes only the layer 0 line.
        ExecuteVBScript("Edit_SelectLayer ""default""" & vbCrLf & "Edit_Delete")
        Assert.Equal(1, UBound(gFile))
        Assert.Equal(1, gFile(1).Layer)
        ExecuteVBScript("Edit_SelectAll" & vbCrLf & "Edit_Delete")
        Assert.Equal(0, UBound(gFile))
    End Sub

    <Fact>
    Public Sub ViewMembersZoomAndPanAsTheViewMenuDoes()
        App.NewDrawing()
        ExecuteVBScript("Draw_Line 0,0,100,0" & vbCrLf & "Draw_Line 0,0,1,1")
        ' Selecting only the 1 by 1 line makes ZoomSelected fit that extent rather than the
        ' 100-wide one.
        gFile(2).Selected = True
        ExecuteVBScript("View_ZoomSelected")
        Assert.True(VP.Width < 5, CStr(VP.Width))
        ' the zoom limits follow the extents taken last: those of the whole drawing from here on
        ExecuteVBScript("View_ZoomExtents")
        Dim w As Single = VP.Width
        ' Zoom about 0,0 is checked only by direction: the width shrinks, then grows.
        ExecuteVBScript("View_ZoomIn 0,0")
        Assert.True(VP.Width < w, w & " -> " & VP.Width)
        w = VP.Width
        ExecuteVBScript("View_ZoomOut 0,0")
        Assert.True(VP.Width > w, w & " -> " & VP.Width)
        ' the pan moves the view as it is now
        Dim cx As Single = VP.CP.X
        ' The centre moves by the pixel distance from PanStart over VP.Scale; for example, with
        ' PanStart.X 0 and scale 10, a pan to 5 moves CP.X by 0.5.
        Dim shift As Double = (5 - PanStart.X) / VP.Scale
        ' Empty means the pan showed no message box.
        Assert.Empty(Run("View_Pan 5,0"))
        Assert.Equal(cx - shift, VP.CP.X, 3)
    End Sub

    <Fact>
    Public Sub MembersThatAnswerReadThisMachinesPathsDiskAndVariables()
        Dim f = App.Main
        Dim p = App.TempFile("part.snc")
        ' SaveVar reads back ScriptTestMixed, set by the first statement of the same run, so
        ' ScriptTestCopy must equal the folder path.
        ExecuteVBScript("SV_ScriptTestMixed = File_GetPath(""" & p & """)" & vbCrLf & "SV_ScriptTestName = File_GetName(""" & p & """)" & vbCrLf &
                        "SV_ScriptTestFree = HDDFreeSpace" & vbCrLf & "SV_ScriptTestCopy = SaveVar(""ScriptTestMixed"")")
        ' a file list is sorted from its first entry
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(p), "a.nc"), "")
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(p), "b.nc"), "")
        ' If a.nc and b.nc are the only .nc files, the list holds them at 0 and 1; writing z.nc to
        ' entry 0 and sorting gives b.nc, z.nc, which puts z.nc at index 1.
        ExecuteVBScript("SV_ScriptTestCount = File_GetList(""" & Path.GetDirectoryName(p) & """, ""*.nc"")" & vbCrLf & "File_List(0) = ""z.nc""" & vbCrLf &
                        "File_SortList" & vbCrLf & "SV_ScriptTestSorted = File_List(1)")
        Assert.Equal("z.nc", GetSetting("SketchNC.v1", "Script Variables", "ScriptTestSorted", ""))
        ' the version as the editor's function list names it
        Dim versionName As String = SketchNCFunctionList().First(Function(s) s IsNot Nothing AndAlso s.EndsWith("Version"))
        Assert.Empty(Run("SV_ScriptTestVersion = " & versionName))
        ' The member must return myAppVersion.
        Assert.Equal(myAppVersion, GetSetting("SketchNC.v1", "Script Variables", "ScriptTestVersion", "?"))
        Assert.Equal(Path.GetDirectoryName(p), GetSetting("SketchNC.v1", "Script Variables", "ScriptTestCopy", ""))
        Assert.Equal("part.snc", GetSetting("SketchNC.v1", "Script Variables", "ScriptTestName", ""))
        Assert.True(CDbl(GetSetting("SketchNC.v1", "Script Variables", "ScriptTestFree", "0")) > 0)
        ' ScriptTestCount is deleted too, though nothing asserts it.
        For Each v In {"ScriptTestMixed", "ScriptTestName", "ScriptTestFree", "ScriptTestCopy", "ScriptTestVersion", "ScriptTestSorted", "ScriptTestCount"}
            DeleteSavedVariable(v)
        Next
    End Sub

    <Fact>
    Public Sub NCMembersRunTheNCProgramWindowsMenu()
        App.NewDrawing()
        Dim ed = SketchNC.My.MyProject.Forms.FrmEdit
        ' The window is shown first because NC_GCodeConvertAll writes into its program text.
        ShowForm(ed)
        Assert.Empty(Run("Draw_Line 0,0,4,2" & vbCrLf & "NC_GCodeConvertAll"))
        ' The line ending at X 4 must appear as X4.
        Assert.Contains("X4", ed.rtPgm.Text)
        Assert.Empty(Run("NC_FileNew"))
        Assert.Equal("", ed.rtPgm.Text)
    End Sub

    <Fact>
    Public Sub InteractiveMemberStartsItsCommand()
        App.NewDrawing()
        ExecuteVBScript("Draw_Line 0,0,1,1" & vbCrLf & "Edit_SelectAll" & vbCrLf & "Translate_Move")
        ' Translate_Move leaves CMD_SHIFT active after ExecuteVBScript returns, so the test ends
        ' it with TerminateCommand to keep it out of later tests.
        Assert.True(CMDActive)
        Assert.Equal(cmdType.CMD_SHIFT, ActiveCommand)
        TerminateCommand(True)
    End Sub

    <Fact>
    Public Sub TimersWindowStartsAndStopsTheClickedTimer()
        Dim f = App.Main
        Dim ed = SketchNC.My.MyProject.Forms.FrmScriptEditor
        ed.Show()
        ed.MnuScriptTimers.PerformClick()
        Dim w = SketchNC.My.MyProject.Forms.frmScriptTimers
        ' a click on the line of Timer 03, which takes the focus
        w.rtTimers.Focus()
        ' Line index 2 is the third line, Timer 03; the offset of 5 by 3 pixels puts the click
        ' inside its first character.
        Dim pt As Point = w.rtTimers.GetPositionFromCharIndex(w.rtTimers.GetFirstCharIndexFromLine(2)) + New Size(5, 3)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)
        For Each m In {"OnMouseDown", "OnMouseClick", "OnMouseUp"}
            Raise(w.rtTimers, m, e)
        Next
        ' Start acts on the timer picked by the click, number 3.
        w.tbStart.PerformClick()
        Dim sw = Stopwatch.StartNew()
        ' Pumping messages for half a second lets the timer tick and the window redraw, so its
        ' line no longer reads zero.
        Do While sw.ElapsedMilliseconds < 500
            Application.DoEvents()
        Loop
        Assert.True(MyTimerIsRunning(3))
        Assert.NotEqual("Timer 03 =     0.000", w.rtTimers.Lines(2))
        w.tbStop.PerformClick()
        Application.DoEvents()
        Assert.False(MyTimerIsRunning(3))
        ' Both the timers window and the main form must still be showing.
        Assert.True(w.Visible And f.Visible)
        w.Close()
    End Sub

End Class
