Imports System.Reflection

''' <summary>
''' The small dialogs, opened from the places that call them. A modal dialog is answered by a
''' timer on the test thread (the modal loop runs its Tick); a dialog still open after 10 s is
''' closed, so no test hangs.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Each test reaches the dialogs through the project's default form instances, which are the
    ''' same ones the program's menus and commands open.
    ''' </summary>
    Private Shared ReadOnly Forms As SketchNC.My.MyProject.MyForms = SketchNC.My.MyProject.Forms

    ''' <summary>Runs modal (which shows dlg modally) and answers dlg with answer once it is up.</summary>
    Private Shared Sub Answer(dlg As Form, answer As Action, modal As Action)
        ' answered makes the answer run only once. failure carries an exception thrown inside the
        ' Tick handler out to the test thread. ticks counts 100 ms ticks, so 100 ticks is the 10 s
        ' limit.
        Dim answered As Boolean
        Dim failure As Exception = Nothing
        Dim ticks As Integer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               ' The Tick runs inside the modal loop of modal(), so the answer
                               ' fires on the first tick after dlg has become visible.
                               If dlg.Visible And Not answered Then
                                   answered = True
                                   Try
                                       answer()
                                   Catch ex As Exception
                                       failure = ex
                                       dlg.Close()
                                   End Try
                               ElseIf ticks > 100 And dlg.Visible Then
                                   dlg.Close()
                               End If
                           End Sub
        t.Start()
        Try
            modal()
        Finally
            ' The timer is disposed in Finally so that it cannot tick into the next test's
            ' dialogs.
            t.Dispose()
        End Try
        If failure IsNot Nothing Then Throw failure
        ' If answered is still false, dlg never became visible while modal() ran.
        Assert.True(answered, dlg.Name & " was not shown")
    End Sub

    ''' <summary>
    ''' Index 0 of gFile is skipped: an empty drawing is gFile(0) alone, and pick indexes start at
    ''' 1. The result is the selected indexes separated by spaces, such as "1 3", or "" when nothing
    ''' is selected.
    ''' </summary>
    Private Shared Function SelectedIndexes() As String
        Dim s As String = ""
        For i = 1 To UBound(gFile)
            If gFile(i).Selected Then s &= i & " "
        Next
        Return s.Trim
    End Function

    <Fact>
    Public Sub SelectByIndexSelectsTheEntityTypedInTheInputBox()
        Dim f = App.Main
        App.NewDrawing()
        ' The three lines get indexes 1, 2 and 3, so typing "2" must select only the middle one.
        AddLine(0, 0, 1, 0) : AddLine(0, 1, 1, 1) : AddLine(0, 2, 1, 2)
        Dim box = Forms.frmInputBox
        Dim prompt As String = ""
        Answer(box, Sub()
                        prompt = box.lblPrompt.Text
                        box.txtInput.Text = "2"
                        box.btnOk.PerformClick()
                    End Sub, Sub() f.MnuEditSelectByIndex.PerformClick())
        Assert.Equal("Enter index number", prompt)
        Assert.Equal("2", SelectedIndexes())
        Assert.True(f.Enabled)
    End Sub

    <Fact>
    Public Sub SelectSpiralArcsTakesTheMinimumRadiusDifferenceTypedInTheInputBox()
        Dim f = App.Main
        App.NewDrawing()
        ' end radii 10.01 and 10.0003 against start radius 10
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(10, 0), New dPoint(0, 10.01), New dPoint(0, 0)))
        AddEntity(New GeometryEntity(entType.CCWArc, New dPoint(10, 0), New dPoint(0, 10.0003), New dPoint(0, 0)))
        Dim box = Forms.frmInputBox
        Answer(box, Sub()
                        box.txtInput.Text = "0.005"
                        box.btnOk.PerformClick()
                    End Sub, Sub() f.MnuEditSelectSpiralArcs.PerformClick())
        Assert.Equal("1", SelectedIndexes())
        Assert.Equal(10, gFile(1).EndRadius, 6)
        Assert.Equal(10.0003, gFile(2).EndRadius, 6)
    End Sub

    <Fact>
    Public Sub SelectByIndexChangesNothingOnCancelOrEmptyInput()
        Dim f = App.Main
        App.NewDrawing()
        AddLine(0, 0, 1, 0) : AddLine(0, 1, 1, 1) : AddLine(0, 2, 1, 2)
        Dim box = Forms.frmInputBox
        ' Cancel with "3" typed must select nothing. The second round shows that OK with empty
        ' input also selects nothing, though blnCancel stays False.
        Answer(box, Sub()
                        box.txtInput.Text = "3"
                        box.btnCancel.PerformClick()
                    End Sub, Sub() f.MnuEditSelectByIndex.PerformClick())
        Assert.True(box.blnCancel)
        Assert.Equal("", SelectedIndexes())
        Answer(box, Sub()
                        box.txtInput.Text = ""
                        box.btnOk.PerformClick()
                    End Sub, Sub() f.MnuEditSelectByIndex.PerformClick())
        Assert.False(box.blnCancel)
        Assert.Equal("", SelectedIndexes())
    End Sub

    <Fact>
    Public Sub MessageBoxCancelStopsVCarveOfSelfIntersectingGeometry()
        Dim f = App.Main
        App.NewDrawing()
        ' The two lines cross at (5, 2.5), so the selection is self-intersecting. The click at
        ' (50, 50) is far from both lines, so CMD_VCarve_Click takes the generation path and shows
        ' the OK/Cancel warning.
        AddLine(0, 0, 10, 5) : AddLine(0, 5, 10, 0)
        SelectAll(gFile)
        f.MnuDrawVCarveToolpath.PerformClick()
        Dim box = Forms.frmMsgBox
        Dim buttons As String = ""
        Answer(box, Sub()
                        buttons = If(box.btn1.Visible, box.btn1.Text, "") & "|" & box.btn2.Text & "|" & box.btn3.Text
                        box.btn3.PerformClick()
                    End Sub, Sub() CMDClick(50, 50, 0, True))
        ' btn1 is hidden for an OK/Cancel box, so only btn2 and btn3 carry text.
        Assert.Equal("|OK|Cancel", buttons)
        Assert.Equal(MsgBoxResult.Cancel, box.Response)
        ' Cancel leaves before any points are generated and before TerminateCommand, so only the
        ' two lines remain and the command is still active. The test ends the command itself.
        Assert.Equal(2, UBound(gFile))
        Assert.True(CMDActive)
        TerminateCommand(True)
    End Sub

    ''' <summary>Clicks the Layers window's colour swatch, which opens the colour picker.</summary>
    Private Shared Sub ClickLayerColor()
        ' The label's OnClick is called through Raise, as a user's click on the swatch would.
        Raise(Forms.frmLayers.lblLayerColor, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ColourPickedInLayersColoursTheLayer()
        Dim f = App.Main
        App.NewDrawing()
        ' The layer colour starts at 0, so the asserts can only pass if the picked colour is
        ' written to the layer.
        DXFLayers(0).Color = 0
        Dim picker = Forms.FrmColorPicker
        Answer(picker, Sub()
                           picker.txtR.Text = "0"
                           picker.txtG.Text = "128"
                           picker.txtB.Text = "255"
                           picker.btnOk.PerformClick()
                       End Sub, AddressOf ClickLayerColor)
        Assert.Equal(ColorToLong(Color.FromArgb(0, 128, 255)), PickedColor)
        Assert.Equal(PickedColor, DXFLayers(0).Color)
        Assert.Equal(Color.FromArgb(0, 128, 255).ToArgb, Forms.frmLayers.lblLayerColor.BackColor.ToArgb)
        ' the dialog has ended: the other windows take input again
        Assert.True(f.Enabled)
        Assert.True(Forms.frmLayers.Enabled)
    End Sub

    <Fact>
    Public Sub ColourPickerCancelLeavesTheLayerAlone()
        Dim f = App.Main
        App.NewDrawing()
        DXFLayers(0).Color = 255
        Dim picker = Forms.FrmColorPicker
        Answer(picker, Sub()
                           picker.txtR.Text = "200"
                           picker.btnCancel.PerformClick()
                       End Sub, AddressOf ClickLayerColor)
        ' After Cancel the picker leaves PickedColor at -1000, and the layer keeps its earlier
        ' colour of 255.
        Assert.Equal(-1000, PickedColor)
        Assert.Equal(255, DXFLayers(0).Color)
        Assert.True(f.Enabled)
    End Sub

    <Fact>
    Public Sub SavedColourIsPickedAgainFromItsSwatchAndRemoved()
        Dim f = App.Main
        App.NewDrawing()
        Dim picker = Forms.FrmColorPicker
        Dim saved As Color = Color.FromArgb(10, 20, 30)
        Answer(picker, Sub()
                           picker.txtR.Text = "10" : picker.txtG.Text = "20" : picker.txtB.Text = "30"
                           picker.btnSave.PerformClick()
                           ' swatches is the count before removal, so the assert below expects
                           ' exactly one swatch fewer.
                           Dim swatches As Integer = picker.gbSavedColors.Controls.Count
                           Dim swatch As Control = picker.gbSavedColors.Controls.Cast(Of Control).Single(Function(c) c.BackColor.ToArgb = saved.ToArgb)
                           ' Red is changed to 200 before the swatch is clicked. The final layer
                           ' colour of (10, 20, 30) then shows that clicking the swatch put its
                           ' colour back into the picker.
                           picker.txtR.Text = "200"
                           Raise(swatch, "OnClick", EventArgs.Empty)
                           picker.btnRemove.PerformClick()
                           Assert.Equal(swatches - 1, picker.gbSavedColors.Controls.Count)
                           picker.btnOk.PerformClick()
                       End Sub, AddressOf ClickLayerColor)
        Assert.Equal(ColorToLong(saved), DXFLayers(0).Color)
    End Sub

    <Fact>
    Public Sub PopupShowsTheNewMessageEachTime()
        Dim f = App.Main
        App.NewDrawing()
        ' The line at index 1 is an open chain, and the point at index 2 gives the point message,
        ' so the two clicks produce two different popups.
        AddLine(0, 0, 10, 0)
        AddEntity(New GeometryEntity(entType.Point, New dPoint(20, 0), New dPoint(20, 0)))
        f.MnuDrawPocketToolpath.PerformClick()
        Dim popup = Forms.frmPopupMsg
        CMDClick(5, 0, 0, True)
        Assert.Equal("Not a closed chain!", PopupText(popup))
        ' the popup is still open: ShowForm only brings it to the front
        CMDClick(20, 0, 0, True)
        Assert.Equal("Cannot select a point!", PopupText(popup))
        ' Once OK has hidden the popup, the third click must show it again with its message.
        popup.btnOk.PerformClick()
        Assert.False(popup.Visible)
        CMDClick(5, 0, 0, True)
        Assert.Equal("Not a closed chain!", PopupText(Forms.frmPopupMsg))
        Forms.frmPopupMsg.Close()
        TerminateCommand(True)
    End Sub

    ''' <summary>The popup's text once the program has gone idle, as its message loop does.</summary>
    Private Shared Function PopupText(popup As SketchNC.frmPopupMsg) As String
        ' DoEvents handles pending messages, and RaiseIdle fires Application.Idle as the message
        ' loop does when idle, so the label shows the newest message before it is read.
        Application.DoEvents()
        Application.RaiseIdle(EventArgs.Empty)
        Assert.True(popup.Visible)
        Return popup.lblMessage.Text
    End Function

    <Fact>
    Public Sub AboutShowsTheProgramVersion()
        Dim f = App.Main
        Dim about = Forms.frmSplash
        Dim shown As String = ""
        Answer(about, Sub()
                          shown = about.lblProgram.Text
                          about.btnOk.PerformClick()
                      End Sub, Sub() f.MnuHelpAboutSketchNC.PerformClick())
        ' The About box shows AppVer as it stands, and that value must start with "SketchNC v".
        Assert.Equal(AppVer, shown)
        Assert.StartsWith("SketchNC v", shown)
        Assert.True(f.Enabled)
    End Sub

    <Fact>
    Public Sub DeviceSettingsAreAppliedSavedAndReadBack()
        Dim f = App.Main
        ' The copy is put back in Finally and saved again, so the stored device settings end as
        ' they were before the test.
        Dim saved() As SpaceNavigatorType = CType(SPNConfig.Clone(), SpaceNavigatorType())
        Try
            f.MnuEdit3DconnexionSettings.PerformClick()
            Dim dlg = Forms.frm3DConnexionSetup
            Assert.True(dlg.Visible)
            Assert.Equal(SPNConfig(5).Axis, dlg.cboAxis5.SelectedIndex)
            ' Defaults only fills the rows; Cancel keeps SPNConfig
            dlg.btnDefaults.PerformClick()
            Assert.Equal(50, dlg.sldAxis1.Value)
            Assert.Equal(saved(1).Speed, SPNConfig(1).Speed)
            dlg.btnCancel.PerformClick()
            Assert.Equal(saved(1).Speed, SPNConfig(1).Speed)

            f.MnuEdit3DconnexionSettings.PerformClick()
            dlg = Forms.frm3DConnexionSetup
            dlg.cboAxis5.SelectedIndex = 4
            dlg.sldAxis5.Value = 70
            dlg.chkReversed5.Checked = Not saved(5).Reversed
            dlg.btnOk.PerformClick()
            Assert.False(dlg.Visible)
            Assert.Equal(4, SPNConfig(5).Axis)
            Assert.Equal(70, SPNConfig(5).Speed)
            Assert.Equal(Not saved(5).Reversed, SPNConfig(5).Reversed)

            ' stored when the program closes, read when it starts
            SaveProgramSettings()
            ' Slot 5 is cleared before the load, so the three asserts can only pass if the values
            ' come back from the stored settings.
            SPNConfig(5) = New SpaceNavigatorType
            LoadProgramSettings()
            Assert.Equal(4, SPNConfig(5).Axis)
            Assert.Equal(70, SPNConfig(5).Speed)
            Assert.Equal(Not saved(5).Reversed, SPNConfig(5).Reversed)
        Finally
            SPNConfig = saved
            SaveProgramSettings()
        End Try
    End Sub

    <Fact>
    Public Sub DeviceMotionPansAndZoomsTheView()
        Dim f = App.Main
        App.NewDrawing()
        Dim saved() As SpaceNavigatorType = CType(SPNConfig.Clone(), SpaceNavigatorType())
        Try
            ' With the defaults, X translation pans left and right and Y translation zooms.
            GetDefault3DconnexionSettings()  ' pan left/right on X, zoom on Y
            ' The form keeps its device in a non-public field named Device, read here through
            ' reflection to reach the sensor whose motion the form handles.
            Dim sensor As TDxInput.Sensor = CType(GetType(SketchNC.frmMain).GetField("Device", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), TDxInput.Device).Sensor
            Dim before As dViewport = VP
            ' A pure X motion of 500 must move the view centre and leave the width the same.
            sensor.ReportMotion(New TDxInput.Vector3D With {.X = 500}, New TDxInput.AngleAxis)
            Assert.NotEqual(before.CP.X, VP.CP.X)
            Assert.Equal(before.Width, VP.Width, 6)
            before = VP
            ' A Y motion of 1000 must zoom in, so the viewport width must get smaller.
            sensor.ReportMotion(New TDxInput.Vector3D With {.Y = 1000}, New TDxInput.AngleAxis)
            Assert.True(VP.Width < before.Width, before.Width & " -> " & VP.Width)
        Finally
            SPNConfig = saved
        End Try
    End Sub

End Class
