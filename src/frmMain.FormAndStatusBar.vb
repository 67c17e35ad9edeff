' Runs the main drawing window's startup, shutdown, resizing, docking of the object-properties and
' layers windows beside it, and the status bar panels. Load restores the window and toolbar
' layouts, then Shown sets up the viewport, the undo stack, the status panels and any projects
' named on the command line. It also starts the update timer, which autosaves edited, named
' projects. Most state lives in shared variables such as CurCFG, ProjectEditFlag, UpdateInhibit
' and ChangeInhibit. The status-bar click handlers change a CurCFG value and then call the
' matching Set…Status routine, which recolours the panel and refreshes sBar.
Option Compare Text

Imports System.Drawing.Printing
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private TestFlag As Boolean = False
    ''' <summary>
    ''' Time from which the autosave interval is counted; TmrUpdate_Tick compares it with Now and
    ''' resets it whenever there is nothing to save.
    ''' </summary>
    Private TMRAutoSave As Date = Now
    Private CallBackParameter As String = ""

#Region " Space Navigator (3DxWare) Variables "

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to the sensor; it is only assigned in FrmMain_Shown
    ''' when a Space Navigator is detected.
    ''' </summary>
    Private WithEvents Sensor As TDxInput.Sensor

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Startup & Shutdown Code"

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer

        ' AppPath is filled before Main() and the layout restores run.
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)

        Main()

        RestoreFormPosition(Me)

        ' The layout array is emptied before the twelve toolbars are loaded, and
        ' RestoreToolbarLayout runs only after all of them are loaded.
        ReDim ToolbarLayout(0)

        LoadToolbarLayout(tbFile)
        LoadToolbarLayout(tbEdit)
        LoadToolbarLayout(tbView)
        LoadToolbarLayout(tbTranslate)
        LoadToolbarLayout(tsDrawDimension)
        LoadToolbarLayout(tsDrawMisc)
        LoadToolbarLayout(tsDrawPoints)
        LoadToolbarLayout(tsDrawLines)
        LoadToolbarLayout(tsDrawRectangle)
        LoadToolbarLayout(tsDrawCircle)
        LoadToolbarLayout(tsDrawArc)
        LoadToolbarLayout(tbTools)

        RestoreToolbarLayout()

        ' CommandTextHeight is copied back from the splitter on closing, so the command area keeps
        ' its height between sessions.
        Split1.SplitterDistance = CommandTextHeight

        Me.Show()

        ' ReDim to 50 gives indices 0 to 50, but only 1 to 50 receive a Stopwatch, so index 0
        ' stays Nothing.
        ReDim scriptTimer(50)

        For i = 1 To 50
            scriptTimer(i) = New Stopwatch
        Next i

        ApplyThemeColors()

    End Sub

    Private Sub FrmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'Program startup routines

        On Error Resume Next

        ZeroPt.X = 0
        ZeroPt.Y = 0

        ReDim TObjects(0)

        ResetViewport(VP, Pic1)

        ShowForm(FrmObjectProperties)
        ShowForm(FrmLayers)

        'Show drawing area code window (Edit window)
        MnuViewShowNCProgram.Checked = Not Val(GetSetting("SketchNC.v1", "Display", "Show NC Program Window", "-1")) = 0
        If MnuViewShowNCProgram.Checked = True Then
            FrmEdit.Show()
        End If

        ShowEntityInfo(eiObj, True)

        SetCaption()

        ' Device, Sensor and Keyboard are only set up here, and SpaceNavigatorEnabled stays
        ' unchanged when no device is found.
        If SpaceNavigatorPluggedIn() Then
            Device = New TDxInput.Device
            Sensor = Device.Sensor
            Keyboard = Device.Keyboard
            Device.Connect()
            SpaceNavigatorEnabled = True
        End If

        ' After clearing, a CMD_NONE entry is pushed as the base state of the undo stack before
        ' the buttons are updated.
        UndoStackDepth = 101
        ClearUndoStack()
        PushToUndoStack(cmdType.CMD_NONE)

        SetEditFlag(False)

        UpdateButtonStates()

        'Populate Recent drawing lists
        GetRecentFiles()

        StartupCompl = True

        ' Every panel is reset to black on white, then the setters below recolour the panels whose
        ' settings are on.
        sbarEdit.BackColor = Color.White
        sbarEdit.ForeColor = Color.Black

        stWindowSnap.BackColor = Color.White
        stWindowSnap.ForeColor = Color.Black

        sbarPos.BackColor = Color.White
        sbarPos.ForeColor = Color.Black

        sbarGSnap.BackColor = Color.White
        sbarGSnap.ForeColor = Color.Black

        sbarOSnap.BackColor = Color.White
        sbarOSnap.ForeColor = Color.Black

        sbarPoints.BackColor = Color.White
        sbarPoints.ForeColor = Color.Black

        stMessage.BackColor = Color.White
        stMessage.ForeColor = Color.Black

        SetGridSnapStatus(CurCFG.SnapOn)
        SetObjectSnapStatus(CurCFG.OSnapOn)
        SetShowPointsStatus(CurCFG.ShowWhichPoints)
        SetWindowSnapStatus(CurCFG.WindowSnap)
        SetStatusBarMessage("")
        SetCommand("", "")

        If IsFormLoaded(FrmLayers) Then FrmLayers.DisplayLayers()

        ' Printing is disabled when no printer is installed.
        If PrinterSettings.InstalledPrinters.Count = 0 Then MnuPrint.Enabled = False

        'Load a project from the command line if supplied
        For Each arg As String In My.Application.CommandLineArgs
            ' Quotes around a path are stripped before the path and its extension are passed to
            ' LoadProject; each argument is loaded in turn.
            arg = Replace(arg, """", "")
            LoadProject(arg, GetFileExtension(arg), False)
        Next

        SetCallbackAction(CallbackActionType.Resize, "", 100)

        TimerEnable(tmrUpdate, 200)

    End Sub

    ''' <summary>
    ''' If a command is active it is ended first, then the user may save. Only after that are the
    ''' window, settings and toolbars stored and the remaining forms closed.
    ''' </summary>
    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Check for command active
        If CMDActive Then TerminateCommand(False)

        If ProjectEditFlag = True Then
            MsgM = "The drawing has changed!" & vbNewLine
            MsgM = MsgM & "Do you want to save the drawing?"
            MsgR = MsgBox(MsgM, vbYesNoCancel + vbExclamation + vbMsgBoxSetForeground, "SketchNC")
            If MsgR = vbYes Then
                SaveProject()
            End If
            ' Cancel stops shutdown before any settings are saved; No falls through and closes
            ' without saving.
            If MsgR = vbCancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' From here the other forms close instead of hiding (the colour picker checks this).
        AppClosing = True

        SaveFormPosition(Me)

        SaveProgramSettings()

        SaveSetting("SketchNC.v1", "Display", "Show NC Program Window", CLng(MnuViewShowNCProgram.Checked))
        CommandTextHeight = Split1.SplitterDistance

        SaveToolbarLayout(tbFile)
        SaveToolbarLayout(tbEdit)
        SaveToolbarLayout(tbView)
        SaveToolbarLayout(tsDrawMisc)
        SaveToolbarLayout(tsDrawPoints)
        SaveToolbarLayout(tsDrawLines)
        SaveToolbarLayout(tsDrawRectangle)
        SaveToolbarLayout(tsDrawCircle)
        SaveToolbarLayout(tsDrawArc)
        SaveToolbarLayout(tsDrawDimension)
        SaveToolbarLayout(tbTranslate)
        SaveToolbarLayout(tbTools)

' Closing a form changes Application.OpenForms, so each pass closes one loaded child form and
' leaves the For Each before enumerating further. The GoTo repeats until only this form remains.
TryClosingDB:
        'There is probably a dialog box up so close that on the next loop
        For Each frmChildForm As Form In Application.OpenForms
            Select Case frmChildForm.Name
                ' With Option Compare Text this match ignores case.
                Case "frmMain"
                Case Else
                    If IsFormLoaded(frmChildForm) = True Then
                        frmChildForm.Close()
                        Exit For
                    End If
            End Select
        Next frmChildForm

        If Application.OpenForms.Count = 1 Then Exit Sub
        GoTo TryClosingDB

    End Sub

    Private Sub FrmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Esc that ends a command stops here, so the drawing area's Esc keeps the selection.
            e.Handled = CMDActive
            ' CancelOperation is set on every Esc, whether or not a command was active.
            CancelOperation = True
            TerminateCommand(False)
        End If
    End Sub

    Private Sub FrmMain_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted, and they are shown as a copy.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FrmMain_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim FileList As String()

        FileList = e.Data.GetData(DataFormats.FileDrop)

        ' Only the first non-empty path is opened; any further dropped files are ignored.
        For Each sFile As String In FileList
            If sFile <> "" Then
                OpenRecentDrawing(sFile)
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "Form Resize Code"

    Private Sub FrmMain_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ' Stores the position before the user's drag changes it.
        SaveFormPosition(Me)
    End Sub

    Private Sub FrmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Form_Resize()
    End Sub

    Private Sub Split1_SizeChanged(sender As Object, e As EventArgs) Handles Split1.SizeChanged
        ' Form_Resize sets UpdateInhibit while it redraws, so splitter size changes caused by the
        ' redraw queue no further resize.
        If UpdateInhibit = True Then Exit Sub
        SetCallbackAction(CallbackActionType.Resize, "", 50)
    End Sub

    Private Sub Split1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles Split1.SplitterMoved
        If UpdateInhibit = True Then Exit Sub
        SetCallbackAction(CallbackActionType.Resize, "", 50)
    End Sub

    Private Sub TmrUpdate_Tick(sender As Object, e As EventArgs) Handles tmrUpdate.Tick
        ' sbarEdit shows "EDIT" only while there are unsaved changes, so autosave needs both
        ' changes and a project name. With AutoSaveInterval 5 and an edit marked at 10:00, a tick
        ' at 10:05 or later saves. DateDiff counts minute boundaries crossed, so 10:00:59 to
        ' 10:01:00 already counts as 1.
        If sbarEdit.Text <> "" Then
            If ProjectName <> "" Then
                If DateDiff(DateInterval.Minute, TMRAutoSave, Now) >= PREFS.AutoSaveInterval Then
                    SaveProject()
                    stMessage.Text = "Auto saving was successful"
                    sBar.Refresh()
                    TMRAutoSave = Now
                End If
            Else
                TMRAutoSave = Now
            End If
        Else
            TMRAutoSave = Now
        End If
    End Sub

    Public Sub Form_Resize()
        ' A minimized window can leave Pic1 with zero size, and New Bitmap with a zero width
        ' throws, so nothing is redrawn here.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        'Save the form position to the registry if not minimized
        If Me.WindowState = FormWindowState.Maximized Then SaveFormPosition(Me)

        ' Blocks the splitter handlers while the viewport bitmap is rebuilt.
        UpdateInhibit = True

        Dim oldViewBMP As Image = ViewBMP
        ViewBMP = New Bitmap(Pic1.Width, Pic1.Height)

        SetScale(VP, Pic1)
        DrawViewport(VP, Pic1, Nothing)
        ' The old bitmap is disposed only when neither Pic1 nor savedBMP still refers to it, since
        ' painting a disposed image fails.
        If oldViewBMP IsNot Nothing AndAlso oldViewBMP IsNot Pic1.Image AndAlso oldViewBMP IsNot savedBMP Then oldViewBMP.Dispose()

        SnapFormsToMain()

        UpdateInhibit = False
    End Sub

#Region "Window Snap Code"

    Private Sub StWindowSnap_Click(sender As Object, e As EventArgs) Handles stWindowSnap.Click
        ' Each click cycles Left, Float, Right, then back to Left; any other value becomes Float.
        Select Case CurCFG.WindowSnap
            Case WindowSnapEnum.Left
                CurCFG.WindowSnap = WindowSnapEnum.Float
            Case WindowSnapEnum.Float
                CurCFG.WindowSnap = WindowSnapEnum.Right
            Case WindowSnapEnum.Right
                CurCFG.WindowSnap = WindowSnapEnum.Left
            Case Else
                CurCFG.WindowSnap = WindowSnapEnum.Float
        End Select

        SetWindowSnapStatus(CurCFG.WindowSnap)

    End Sub

    ''' <summary>
    ''' Docks the object-properties and layers windows along one side of this form; in Float mode
    ''' nothing is moved. Both windows must be loaded, because each one's placement depends on the
    ''' other's.
    ''' </summary>
    Private Sub SnapFormsToMain()
        Dim formHeight As Integer

        If IsFormLoaded(FrmObjectProperties) = False Then Exit Sub
        If IsFormLoaded(FrmLayers) = False Then Exit Sub

        Select Case CurCFG.WindowSnap
            Case WindowSnapEnum.Left
                With FrmObjectProperties
                    .Top = Me.Top
                    ' Places the properties window left of this form, overlapping its edge by 14
                    ' pixels.
                    .Left = Me.Left - .Width + 14
                End With

                With FrmLayers
                    ' Layers sits under the properties window, overlapping it by 7 pixels, and
                    ' takes the same width.
                    .Top = FrmObjectProperties.Top + FrmObjectProperties.Height - 7
                    .Left = FrmObjectProperties.Left
                    .Width = FrmObjectProperties.Width
                    'Adjust the height so the bottom of the forms align with the bottom of the Project form
                    formHeight = Me.Height - FrmObjectProperties.Height + 7
                    If formHeight >= 350 Then
                        .Height = formHeight
                    End If
                End With
            Case WindowSnapEnum.Right
                With FrmObjectProperties
                    .Top = Me.Top
                    ' Places the properties window at this form's right edge, overlapping it by 14
                    ' pixels.
                    .Left = Me.Left + Me.Width - 14
                End With

                With FrmLayers
                    .Top = FrmObjectProperties.Top + FrmObjectProperties.Height - 7
                    .Left = Me.Left + Me.Width - 14
                    .Width = FrmObjectProperties.Width
                    'Adjust the height so the bottom of the forms align with the bottom of the Project form
                    formHeight = Me.Height - FrmObjectProperties.Height + 7
                    If formHeight >= 350 Then
                        .Height = formHeight
                    End If
                End With

            Case Else

        End Select
    End Sub

    Private Sub FrmMain_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        ' Moves during load, before the form is visible, are ignored.
        If Me.Visible = False Then Exit Sub
        SnapFormsToMain()
        ' The two windows are brought to the front again 500 later, after the moves settle.
        TimerEnable(tmrFormsTopmost, 500)
    End Sub

    Private Sub FrmMain_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus, Me.Activated
        ' TmrFormsTopmost calls Focus(), which raises this event again. ChangeInhibit stops that
        ' from restarting the timer in an endless loop.
        If ChangeInhibit = True Then Exit Sub
        If Me.Visible = False Then Exit Sub
        SnapFormsToMain()
        TimerEnable(tmrFormsTopmost, 5)
    End Sub

    Private Sub TmrFormsTopmost_Tick(sender As Object, e As EventArgs) Handles tmrFormsTopmost.Tick
        'Bring the form to the top
        tmrFormsTopmost.Enabled = False
        ChangeInhibit = True
        FrmObjectProperties.BringToFront()
        FrmLayers.BringToFront()
        Focus()
        ChangeInhibit = False
    End Sub

#End Region

#End Region

#Region "Status Bar Code"

    Private Sub SetCaption()
        Dim sCaption As String
        Dim sVer As String
        Dim vInfo As Version

        vInfo = My.Application.Info.Version

        sCaption = "SketchNC "
        ' Minor is padded to two digits; version 2.5 gives "v2.05", and a beta with build 3 adds "
        ' BETA 03".
        sVer = "v" & vInfo.Major & "." & Format(vInfo.Minor, "00")

        sCaption = sCaption & sVer

        If BetaVersion = True Then sCaption = sCaption & " BETA " & Format(vInfo.Build, "00")

        ' AppVer keeps the caption without the project name, and myAppVersion keeps only the
        ' version text.
        AppVer = sCaption
        myAppVersion = sVer

        If ProjectName = "" Then
            sCaption = sCaption & " - Untitled"
        Else
            sCaption = sCaption & " - " & ProjectName
        End If

        Me.Text = sCaption

    End Sub

    Public Sub SetStatusBarMessage(strMsg As String)

        stMessage.Text = strMsg
        sBar.Refresh()

    End Sub

    Public Sub UpdateButtonStates()
        Dim UndoCmd As cmdType
        Dim RedoCmd As cmdType

        UndoCmd = CanUndo()
        RedoCmd = CanRedo()

        ' CanUndo returns a command type; any nonzero value converts to True and enables undo, and
        ' its name is shown in the caption.
        MnuEditUndo.Enabled = UndoCmd
        tbEditUndo.Enabled = UndoCmd

        If UndoCmd Then
            MnuEditUndo.Text = "Undo " & CommandTypeString(UndoCmd)
            tbEditUndo.Text = "Undo " & CommandTypeString(UndoCmd)
        Else
            MnuEditUndo.Text = "Can't Undo"
            tbEditUndo.Text = "Can't Undo"
        End If

        MnuEditRedo.Enabled = RedoCmd
        tbEditRedo.Enabled = RedoCmd

        If CanRedo() Then
            MnuEditRedo.Text = "Redo " & CommandTypeString(RedoCmd)
            tbEditRedo.Text = "Redo " & CommandTypeString(RedoCmd)
        Else
            MnuEditRedo.Text = "Can't Redo"
            tbEditRedo.Text = "Can't Redo"
        End If

        MnuViewShowGrid.Checked = CurCFG.GridON
        MnuViewShowArcCentersWhenSelected.Checked = CurCFG.ViewArcCenters
        MnuViewShowStartPointsWhenSelected.Checked = CurCFG.ViewStartPointsWhenSelected
        MnuViewShowAllPointsWhenSelected.Checked = CurCFG.ViewAllPointsWhenSelected

    End Sub

    ''' <summary>
    ''' Sets the unsaved-changes flag and the "EDIT" panel, which TmrUpdate_Tick uses to decide
    ''' whether to autosave.
    ''' </summary>
    Public Sub SetEditFlag(newVal As Boolean)
        Dim pnlD As ToolStripStatusLabel

        ProjectEditFlag = newVal

        'Set edit status display
        pnlD = sbarEdit
        If newVal = True Then
            pnlD.Text = "EDIT"
            pnlD.BackColor = Color.Yellow
            pnlD.ForeColor = Color.Black
            ' Marking an edit restarts the autosave interval from this moment.
            TMRAutoSave = Now
        Else
            pnlD.Text = ""
            pnlD.BackColor = Color.White
            pnlD.ForeColor = Color.Black
        End If

        sBar.Refresh()

    End Sub

    Public Sub SetGridSnapStatus(bStatus As Boolean)
        Dim pnlD As ToolStripStatusLabel

        pnlD = sbarGSnap
        If bStatus = True Then
            pnlD.Text = "Grid Snap ON"
            pnlD.BackColor = Color.LimeGreen
            pnlD.ForeColor = Color.White
        Else
            pnlD.Text = "Grid Snap OFF"
            pnlD.BackColor = Color.White
            pnlD.ForeColor = Color.Black
        End If

        sBar.Refresh()
    End Sub

    Public Sub SetObjectSnapStatus(bStatus As Boolean)
        Dim pnlD As ToolStripStatusLabel

        pnlD = sbarOSnap
        If bStatus = True Then
            pnlD.Text = "Object Snap ON"
            pnlD.BackColor = Color.LimeGreen
            pnlD.ForeColor = Color.White
        Else
            pnlD.Text = "Object Snap OFF"
            pnlD.BackColor = Color.White
            pnlD.ForeColor = Color.Black
        End If

        sBar.Refresh()

    End Sub

    Public Sub SetShowPointsStatus(iStatus As Integer)

        ' Values above 2 wrap to 0, so SBarPoints_Click cycles 0, 1, 2, 0.
        If iStatus > 2 Then iStatus = 0

        Dim pnlD As ToolStripStatusLabel

        pnlD = sbarPoints
        Select Case iStatus
            Case 0
                pnlD.Text = "Show Points OFF"
                pnlD.BackColor = Color.White
                pnlD.ForeColor = Color.Black
            Case 1
                pnlD.Text = "Show Start Points"
                pnlD.BackColor = Color.LightYellow
                pnlD.ForeColor = Color.Black
            Case 2
                pnlD.Text = "Show All Points"
                pnlD.BackColor = Color.LimeGreen
                pnlD.ForeColor = Color.White
        End Select

        ' The setting is stored after wrapping, so CurCFG never keeps the value 3.
        CurCFG.ShowWhichPoints = iStatus

        sBar.Refresh()

    End Sub

    Friend Sub SetWindowSnapStatus(bStatus As WindowSnapEnum)
        Select Case bStatus
            Case WindowSnapEnum.Left
                stWindowSnap.Text = "Left"
            Case WindowSnapEnum.Right
                stWindowSnap.Text = "Right"
            Case Else
                stWindowSnap.Text = "Float"
        End Select

        sBar.Refresh()

        ' Redocking here applies a new snap mode at once, without waiting for the form to move.
        SnapFormsToMain()

    End Sub

    Private Sub SBarGSnap_Click(sender As Object, e As EventArgs) Handles sbarGSnap.Click
        ' Toggles grid snap and updates the panel to match.
        If CurCFG.SnapOn = True Then
            CurCFG.SnapOn = False
        Else
            CurCFG.SnapOn = True
        End If

        SetGridSnapStatus(CurCFG.SnapOn)

    End Sub

    Private Sub SBarOSnap_Click(sender As Object, e As EventArgs) Handles sbarOSnap.Click
        ' Toggles object snap and updates the panel to match.
        If CurCFG.OSnapOn = True Then
            CurCFG.OSnapOn = False
        Else
            CurCFG.OSnapOn = True
        End If

        SetObjectSnapStatus(CurCFG.OSnapOn)

    End Sub

    Private Sub SBarPoints_Click(sender As Object, e As EventArgs) Handles sbarPoints.Click
        SetShowPointsStatus(CurCFG.ShowWhichPoints + 1)
        ' The viewport is redrawn so the new point display takes effect at once.
        DrawViewport(VP, Pic1, Nothing)
    End Sub

#End Region

End Class
