' Handles the main form's file work, the typed command line and input from a 3D motion device.
' Opening, saving and "new" go through a shared save prompt, then through LoadProject or
' WriteProject, which dispatch on the upper-cased file extension and update the project name,
' caption, edit flag, undo stack and recent-file list. The form-level MsgR result doubles as a
' flag between calls: SaveProjectAs sets it to Cancel when nothing was saved, so the caller that
' asked "save first?" aborts. SetCommand and the key handlers share CMDLength, the length of the
' read-only prompt in txtCMD, and device events run SensorCheck to pan and zoom the viewport
' before redrawing.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties all thirty recent-file slots after confirmation, clears both menu drop-downs and
    ''' persists the empty list.
    ''' </summary>
    Private Sub ClearRecentFiles()

        MsgR = MsgBox("Are you sure you want to clear the list of recent files?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "SketchNC")
        If MsgR <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 1 To 30
            RecentFiles(i) = ""
        Next i

        MnuOpenRecentDrawing.DropDownItems.Clear()
        tbFileOpen.DropDownItems.Clear()

        SaveRecentFiles()

    End Sub

    ''' <summary>
    ''' Moves fPath to slot 1 of the 1-based list and keeps the other entries in their old order,
    ''' skipping any case-insensitive duplicate of fPath. For example [A, B, C] plus B gives [B, A,
    ''' C]. Only old slots 1 to UBound-1 are copied, so with a full list the oldest entry falls off.
    ''' </summary>
    Private Sub AddRecentFile(ByVal fPath As String)

        Dim NewList(30) As String
        Dim i As Integer
        For i = 1 To 30
            NewList(i) = ""
        Next i

        NewList(1) = fPath

        Dim NewIndex As Integer = 1
        For i = 1 To UBound(RecentFiles) - 1
            If RecentFiles(i).ToUpper() <> fPath.ToUpper() Then
                NewIndex = NewIndex + 1
                NewList(NewIndex) = RecentFiles(i)
            End If
        Next i

        RecentFiles = NewList

        UpdateRecentFiles()

    End Sub

    ''' <summary>
    ''' Deletes the first case-insensitive match and shifts later entries up one, blanking the last
    ''' slot; for example [A, B, C, ""] minus B gives [A, C, "", ""].
    ''' </summary>
    Private Sub RemoveRecentFile(ByVal fPath As String)

        Dim RemIdx As Integer
        ' If nothing matches, the loop ends with RemIdx one past UBound, which the next check uses
        ' to return early.
        For RemIdx = 1 To UBound(RecentFiles)
            If RecentFiles(RemIdx).ToUpper() = fPath.ToUpper() Then Exit For
        Next RemIdx
        If RemIdx > UBound(RecentFiles) Then Exit Sub

        If RemIdx < UBound(RecentFiles) Then
            Dim i As Integer
            For i = RemIdx To UBound(RecentFiles) - 1
                RecentFiles(i) = RecentFiles(i + 1)
            Next i
        End If

        RecentFiles(UBound(RecentFiles)) = ""

        UpdateRecentFiles()

    End Sub

    Public Sub MnuFileNewProject()

        If CMDActive Then TerminateCommand(False)

        ' Preset so that a drawing with no unsaved changes goes straight on to clearing.
        MsgR = MsgBoxResult.Ok
        If ProjectEditFlag Then
            MsgM = "The drawing has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the drawing?"
            MsgR = MsgBox(MsgM, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxSetForeground, "SketchNC")
            If MsgR = MsgBoxResult.Yes Then
                SaveProject()
            End If
            ' MsgR is also Cancel here when the user chose Yes but SaveProjectAs saved nothing, so
            ' the current drawing is kept.
            If MsgR = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        If MsgR <> MsgBoxResult.Cancel Then

            ' Wipes the drawing, then seeds the undo stack with a CMD_NONE baseline so undo has a
            ' starting state.
            ClearDrawing(VP, Pic1)
            ClearUndoStack()
            PushToUndoStack(cmdType.CMD_NONE)
            stMessage.Text = ""
            sBar.Refresh()

            ProjectName = ""
            SetCaption()
            SetEditFlag(False)

            UpdateButtonStates()

        End If

    End Sub

    Private Sub MnuOpenProject(ByVal bInsert As Boolean)

        If CMDActive Then TerminateCommand(False)

        ' Inserting adds to the current drawing rather than replacing it, so no save prompt is
        ' needed then.
        If ProjectEditFlag And bInsert = False Then

            MsgM = "The drawing has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the drawing?"
            MsgR = MsgBox(MsgM, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxSetForeground, "SketchNC")
            If MsgR = MsgBoxResult.Yes Then
                SaveProject()
            End If
            ' Also catches a Yes whose Save As was cancelled or failed, because SaveProjectAs
            ' leaves MsgR as Cancel in that case.
            If MsgR = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If

        OpenProject(bInsert)

    End Sub

    Private Sub OpenRecentDrawing(ByVal fPath As String)

        If modCommands.CMDActive Then modCommands.TerminateCommand(False)

        MsgR = MsgBoxResult.Ok
        If ProjectEditFlag Then
            MsgM = "The drawing has changed!" & vbCrLf
            MsgM = MsgM & "Do you want to save the drawing?"
            MsgR = MsgBox(MsgM, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxSetForeground, "SketchNC")
            If MsgR = MsgBoxResult.Yes Then
                SaveProject()
            End If
        End If
        If MsgR = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' A missing file is reported and dropped from the recent list, so the stale menu entry
        ' goes away.
        If Not System.IO.File.Exists(fPath) Then
            MsgM = "File does not exist:" & vbCrLf & fPath
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
            RemoveRecentFile(fPath)
            Exit Sub
        End If

        Dim ext As String = GetFileExtension(fPath).ToUpper()
        LoadProject(fPath, ext, False)

    End Sub

    ''' <summary>
    ''' With no project name, or when writing to the current name fails, falls back to the Save As
    ''' dialog. The auto-save timestamp is reset in each branch.
    ''' </summary>
    Private Sub SaveProject()

        ' save existing project or ask for name

        If ProjectName = "" Then
            SaveProjectAs()
            TMRAutoSave = Now
        Else
            If WriteProject(ProjectName) Then
                TMRAutoSave = Now
            Else
                SaveProjectAs()
                TMRAutoSave = Now
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes to a file picked in a dialog and returns with MsgR untouched on success. On dialog
    ''' cancel or a failed write it sets MsgR to Cancel, which the save prompts in the New and Open
    ''' paths read to abort.
    ''' </summary>
    Public Sub SaveProjectAs()

        ' save project under a new name

        Dim ofd As New System.Windows.Forms.SaveFileDialog

        ' filters
        Dim tStr As String
        tStr = "SketchNC Project File (*.snc)|*.snc|"
        tStr = tStr & "Drawing Files (*.dxf)|*.dxf|"
        tStr = tStr & "All Files (*.*)|*.*"
        ofd.Filter = tStr

        ofd.Title = "Save File"
        If ProjectName <> "" Then
            ' Pre-fills only the file-name part of the current project path.
            ofd.FileName = GetFileName(ProjectName)
        Else
            ofd.FileName = ""
        End If
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If Not WriteProject(ofd.FileName) Then
                MsgM = "Error writing file!"
                MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
            Else
                Exit Sub
            End If
        End If

        ' clear processing flag
        MsgR = MsgBoxResult.Cancel

    End Sub

    ''' <summary>
    ''' Writes just the selected entities to a chosen file. With bSelectedOnly True, WriteProject
    ''' keeps the current project name and edit flag but still adds the new file to the recent list.
    ''' </summary>
    Private Sub SaveSelectedAs()

        Dim ofd As New System.Windows.Forms.SaveFileDialog

        On Error GoTo ErrHandler

        If GetSelectionCount(gFile) = 0 Then
            MsgM = "No entities are selected!"
            MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
            Exit Sub
        End If

        Dim tStr As String
        tStr = "SketchNC Project File (*.snc)|*.snc|"
        tStr = tStr & "Drawing Files (*.dxf)|*.dxf|"
        tStr = tStr & "All Files (*.*)|*.*"
        ofd.Filter = tStr

        ofd.Title = "Save File"
        If ProjectName <> "" Then
            ofd.FileName = GetFileName(ProjectName)
        Else
            ofd.FileName = ""
        End If
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If Not WriteProject(ofd.FileName, True) Then
                MsgM = "Error writing file!"
                MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
                MsgR = MsgBoxResult.Cancel
                Exit Sub
            End If

        End If

        Exit Sub

ErrHandler:
        Dim errSt As String = "Error in frmMain::SaveSelectedAs!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Sub

    Private Sub SaveShortcutsAs()

        Dim ofd As New System.Windows.Forms.SaveFileDialog

        On Error GoTo ErrHandler

        Dim s As String
        s = "SketchNC Settings Files (*.ini)|*.ini|"
        s = s & "All Files (*.*)|*.*"
        ofd.Filter = s

        ofd.Title = "Save Keyboard Shortcuts"
        ofd.FileName = ""
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then


        End If

        Exit Sub

ErrHandler:
        Dim errSt As String = "Error in frmMain::SaveShortcutsAs!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Sub

    Private Sub OpenShortcuts()

        Dim ofd As New System.Windows.Forms.OpenFileDialog

        On Error GoTo ErrHandler

        Dim s As String
        s = "SketchNC Settings Files (*.ini)|*.ini|"
        s = s & "All Files (*.*)|*.*"
        ofd.Filter = s

        ofd.Title = "Open Keyboard Shortcuts"
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then


        End If

        Exit Sub

ErrHandler:
        Dim errSt As String = "Error in frmMain::OpenShortcuts!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Sub

    ''' <summary>
    ''' Picks the writer from the extension, so the dialog's filter choice has no effect; the typed
    ''' name decides. Any other extension shows a message and returns False. After a full save the
    ''' file becomes the current project and the edit flag is cleared. If an error is trapped, the
    ''' function ends without an assignment and returns the Boolean default False.
    ''' </summary>
    Public Function WriteProject(ByVal fPath As String, Optional ByVal bSelectedOnly As Boolean = False) As Boolean

        On Error GoTo ErrHandler

        ' save current drawing to a file
        Select Case UCase(GetFileExtension(fPath))
            Case "SNC"
                ' The .snc writer gets the path after ChangeFileExtension with "snc", while the
                ' name stored as ProjectName below is the path as given.
                WriteProjectFile(ChangeFileExtension(fPath, "snc"), bSelectedOnly)

            Case "DXF"
                SaveDXFFile(gFile, fPath, bSelectedOnly)

            Case Else
                MsgBox("The project cannot be written as the specified type," & vbCrLf & "please save it as another file type!", MsgBoxStyle.Exclamation, "SketchNC")
                Return False

        End Select

        If Not bSelectedOnly Then
            ProjectName = fPath
            SetCaption()
            SetEditFlag(False)
        End If

        AddRecentFile(fPath)

        Return True

ErrHandler:
        Dim errSt As String = "Error in frmMain::WriteProject!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Function

    ''' <summary>
    ''' Returns the chosen font path, or Nothing on cancel or a trapped error; the dialog starts in
    ''' the Fonts folder under myDataFolder.
    ''' </summary>
    Function BrowseForFont() As String

        Dim ofd As New System.Windows.Forms.OpenFileDialog

        On Error GoTo ErrHandler

        Dim tStr As String
        tStr = "StickFont Font Files (*.chr)|*.chr|"
        tStr = tStr & "All Files (*.*)|*.*"
        ofd.Filter = tStr

        ofd.Title = "Open A Font File"
        ofd.InitialDirectory = myDataFolder & "\Fonts"

        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return ofd.FileName
        Else
            Return Nothing
        End If

ErrHandler:
        Dim errSt As String = "Error in frmMain::BrowseForFont!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)
        Return Nothing

    End Function

    Private Sub OpenProject(ByVal bInsert As Boolean)

        Dim ofd As New System.Windows.Forms.OpenFileDialog

        On Error GoTo ErrHandler

        Dim tStr As String
        ' The first filter entry combines all four loadable extensions and is the dialog's
        ' default.
        tStr = "All drawing types (*.snc;*.dxf;*.svg;*.nc)|*.snc;*.dxf;*.svg;*.nc|"
        tStr &= "SketchNC Project File (*.snc)|*.snc|"
        tStr = tStr & "DXF Drawing Files (*.dxf)|*.dxf|"
        tStr = tStr & "SVG Drawing Files (*.svg)|*.svg|"
        tStr = tStr & "G-Code Files (*.nc)|*.nc|"
        tStr = tStr & "All Files (*.*)|*.*"
        ofd.Filter = tStr

        ofd.Title = "Open A Drawing File"

        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim fType As String = UCase(GetFileExtension(ofd.FileName))

            ' For an insert, any running command is ended and CMD_INSERT_DRAWING is made active
            ' for the duration of the load, then ended again.
            If bInsert Then
                ' insert drawing
                If CMDActive Then modCommands.TerminateCommand(False)
                modCommands.ActiveCommand = cmdType.CMD_INSERT_DRAWING
                CMDActive = True
                LoadProject(ofd.FileName, fType, bInsert)
                modCommands.TerminateCommand(False)
            Else
                ' load project as new
                LoadProject(ofd.FileName, fType, bInsert)
            End If

        End If

        Exit Sub

ErrHandler:
        Dim errSt As String = "Error in frmMain::OpenProject!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Sub

    ''' <summary>
    ''' Loads fPath as a new drawing, or merges it into the current one when bInsert is True. fType
    ''' is the extension without the dot. For a new drawing, each supported branch first resets the
    ''' geometry array to one element and resets and redraws the viewport. The SNC, SVG and NC
    ''' branches also reset the layers to a single enabled "Default" layer; for DXF the layers are
    ''' rebuilt inside LoadDXFFile. Afterwards it recomputes extents and zooms to fit, and for a new
    ''' drawing it resets undo, sets the project name and recent list, and clears the edit flag.
    ''' </summary>
    Public Sub LoadProject(ByVal fPath As String, ByVal fType As String, ByVal bInsert As Boolean)

        On Error GoTo ErrHandler

        If Not System.IO.File.Exists(fPath) Then
            MsgM = "Could not open drawing!" & vbCrLf & vbCrLf
            MsgBox(MsgM, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If Not bInsert Then
            SetShowPointsStatus(0)
        End If

        ' load the drawing
        Select Case fType.ToUpper()
            Case "SNC"
                If Not bInsert Then
                    ReDim gFile(0)
                    ResetViewport(VP, Pic1)
                    DrawViewport(VP, Pic1, Nothing)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                    ReDim DXFLayers(0)
                    DXFLayers(0).Enable = True
                    DXFLayers(0).Name = "Default"
                    DXFLayers(0).GSettings = defLayer
                End If
                ReadProjectFile(fPath, bInsert)

            Case "DXF"
                If Not bInsert Then
                    ReDim gFile(0)
                    ResetViewport(VP, Pic1)
                    DrawViewport(VP, Pic1, Nothing)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                End If
                LoadDXFFile(fPath, bInsert)

            Case "SVG"
                If Not bInsert Then
                    ReDim gFile(0)
                    ResetViewport(VP, Pic1)
                    DrawViewport(VP, Pic1, Nothing)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                    ReDim DXFLayers(0)
                    DXFLayers(0).Enable = True
                    DXFLayers(0).Name = "Default"
                    DXFLayers(0).GSettings = defLayer
                End If
                LoadSVGFile(fPath)

            Case "NC"
                If Not bInsert Then
                    ReDim gFile(0)
                    ResetViewport(VP, Pic1)
                    DrawViewport(VP, Pic1, Nothing)
                    ZoomWindowExtents(VP, Pic1, False)
                    stMessage.Text = ""
                    Me.Refresh()
                    ReDim DXFLayers(0)
                    DXFLayers(0).Enable = True
                    DXFLayers(0).Name = "Default"
                    DXFLayers(0).GSettings = defLayer
                End If
                modGCodeToGeometry.GCodeToGeometry(gFile, fPath)

            ' Unsupported types only get a status-bar message and return before extents, undo or
            ' project name change; for a non-insert, the points display has already been reset to
            ' 0.
            Case Else
                stMessage.Text = "File type ." & fType.ToUpper() & " is not supported"
                sBar.Refresh()

                Exit Sub
        End Select

        ' An insert keeps the user's active layer; a new drawing starts on layer 0.
        If Not bInsert Then
            ActiveLayer = 0
        End If

        If IsFormLoaded(frmLayers) Then
            frmLayers.DisplayLayers()
        End If

        GetExtents(False)

        ZoomWindowExtents(VP, Pic1, False)

        If IsFormLoaded(frmGCodeSettings) Then
            frmGCodeSettings.UpdateSettings()
        End If

        If Not bInsert Then

            ClearUndoStack()
            PushToUndoStack(cmdType.CMD_NONE)
            UpdateButtonStates()

            ProjectName = fPath
            SetCaption()

            AddRecentFile(fPath)
            SetEditFlag(False)

        End If

        Exit Sub

ErrHandler:
        Dim errSt As String = "Error in frmMain::LoadProject!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)

    End Sub


    ''' <summary>
    ''' Returns False for a binary DXF, a missing file, cancellation or a trapped error. The binary
    ''' test runs before the existence check. Reading takes three passes over the file: layer names,
    ''' then blocks only, then the drawing itself. CancelOperation is checked between passes, and a
    ''' cancel after blocks or after loading clears the drawing.
    ''' </summary>
    Public Function LoadDXFFile(ByVal fPath As String, Optional ByVal bInsert As Boolean = False) As Boolean

        On Error GoTo ErrHandler

        ' read and convert DXF to gCode
        If TestForBinaryDXF(fPath) Then
            MsgM = "The file """ & fPath & """" & vbCrLf
            MsgM = MsgM & "is a binary DXF file and cannot be loaded by SketchNC"
            MsgR = MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
            Return False
        End If

        If Not System.IO.File.Exists(fPath) Then Return False

        If Not bInsert Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
        End If

        ' get layer names
        Call GetLayerNames(fPath, Not bInsert)

        If CancelOperation Then Return False

        ' preload blocks
        Call LoadDXFLayer(fPath, "", Not bInsert, True)
        If CancelOperation Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
            Return False
        End If

        ' load drawing
        Call LoadDXFLayer(fPath, "", False, False)

        ' sort geometry
        Call SortGeometryByLayer(gFile)

        ' clear blocks
        ReDim DXFBlocks(0)
        ReDim DXFBlocks(0).BFile(0)

        ' check for error/cancel
        If CancelOperation Then
            ClearDrawing(VP, Pic1)
            stMessage.Text = ""
            Return False
        End If

        Return True

ErrHandler:
        Dim errSt As String = "Error in frmMain::LoadDXFFile!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)
        Return False

    End Function

    ''' <summary>
    ''' Runs the full text of a chosen .vbs file through modScripting.ExecuteVBScript, then redraws
    ''' so changes made by the script appear.
    ''' </summary>
    Private Sub ExecuteScriptFile()

        Dim ofd As New System.Windows.Forms.OpenFileDialog

        On Error GoTo ErrHandler

        Dim s As String
        s = "VBScript files (*.vbs)|*.vbs|"
        s = s & "All Files (*.*)|*.*"
        ofd.Filter = s

        ofd.Multiselect = False
        ofd.RestoreDirectory = True
        ofd.Title = "Open A VBScript File"
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' execute script
            modScripting.ExecuteVBScript(File.ReadAllText(ofd.FileName))

            ' redraw
            DrawViewport(VP, Pic1, Nothing)

        End If

        Exit Sub


' Any error opening or running the script is logged and shown to the user.
ErrHandler:
        Dim errSt As String = "Error in frmMain::ExecuteScriptFile!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errSt)
        MsgBox(errSt, MsgBoxStyle.Exclamation, "SketchNC")

    End Sub

    ''' <summary>
    ''' Shows cmdStr as a prompt followed by editable default text. CMDLength records the prompt
    ''' length so the key handler can protect it. For example, cmdStr "Radius: " with defString "5"
    ''' gives text "Radius: 5", CMDLength 8 and caret position 9. An empty prompt makes the box
    ''' read-only.
    ''' </summary>
    Public Sub SetCommand(ByVal cmdStr As String, Optional ByVal defString As String = "")

        ' write command to text box, set read-only status as appropriate and focus in on it

        txtCMD.Text = cmdStr & defString
        CMDLength = Len(cmdStr)

        txtCMD.SelectionStart = CMDLength + Len(defString)
        If cmdStr = "" Then
            txtCMD.ReadOnly = True
        Else
            txtCMD.ReadOnly = False
        End If
        txtCMD.Refresh()
        txtCMD.Focus()

    End Sub

    ''' <summary>
    ''' Passes the upper-cased key code by reference; a result of 0 marks the key handled, so the
    ''' text box discards it.
    ''' </summary>
    Private Sub TxtCMD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCMD.KeyPress
        Dim KeyAscii As Integer = AscW(UCase(e.KeyChar))
        TxtCMD_KeyPress(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reads and adjusts KeyAscii in place; setting it to 0 swallows the key.
    ''' </summary>
    Private Sub TxtCMD_KeyPress(ByRef KeyAscii As Integer)

        'called when text box has focus

        Dim PassOn As String = ""
        Dim cmdString As String
        Dim pX, pY As String

        ' block if highlighted
        If txtCMD.SelectionLength > 0 Then KeyAscii = 0

        ' block backspace
        If KeyAscii = Keys.Back Then
            ' Stops backspace from deleting into the prompt.
            If Len(txtCMD.Text) <= CMDLength Then
                KeyAscii = 0
            End If
        End If

        'capture data specially when text string being drawn
        'otherwise force text to uppercase and don't accept an 'x' command
        'before pressing enter

        If ActiveCommand = cmdType.CMD_TEXT And strDrawText = "" Then

            ' capture string when user enters text to be drawn
            If KeyAscii = 13 Then
                KeyAscii = 0
                cmdString = Mid(txtCMD.Text, CMDLength + 1)
                CMDOption(cmdString)
                Exit Sub

            End If

        Else

            'convert to upper case
            If KeyAscii >= 97 And KeyAscii <= 122 Then KeyAscii = KeyAscii - 32

            ' parse command line when user presses <Enter>
            If KeyAscii = 13 Then
                KeyAscii = 0
                If Len(txtCMD.Text) <= CMDLength Then Exit Sub
                cmdString = Mid(txtCMD.Text, CMDLength + 1)
                cmdString = cmdString.ToUpper.Trim
                If cmdString.Length = 0 Then Exit Sub
                ' An entry starting with A to Z is a command letter, optionally followed by an
                ' expression.
                If AscW(cmdString.Substring(0, 1)) >= 65 And AscW(cmdString.Substring(0, 1)) <= 90 Then

                    ' check for expression follows
                    If Len(cmdString) > 1 Then
                        ' The rest is evaluated by DoCalc, and a True result stops processing.
                        ' Otherwise the command becomes the letter plus DoCalc's output; for
                        ' example "R2*3" becomes "R" followed by the output for "2*3".
                        If DoCalc(Mid(cmdString, 2), PassOn) Then Exit Sub
                        cmdString = cmdString.Substring(0, 1) & PassOn
                    End If

                    ' strip and check first character (command)
                    CMDOption(cmdString)

                Else
                    ' first character is not alpha
                    Dim cPos As Integer = InStr(1, cmdString, ",")
                    If cPos > 0 Then
                        ' comma in string, must be X,Y point
                        If DoCalc(cmdString.Substring(0, cPos - 1).Trim, pX) Then Exit Sub
                        If DoCalc(Trim$(Mid$(cmdString, cPos + 1)), pY) Then Exit Sub
                        ' Val reads the leading number of each evaluated part and CSng converts
                        ' it, so the point is handled like a click at those coordinates.
                        CMDClick(CSng(Val(pX)), CSng(Val(pY)), 0, True)
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Each device event pans and zooms the viewport, redraws it and shows the current point in the
    ''' status bar.
    ''' </summary>
    Private Sub Sensor_Input() Handles Sensor.SensorInput

        ' process sensor command
        SensorCheck()
        DrawViewport(VP, Pic1, Nothing)

        ShowPosition(VP.CP.X, VP.CP.Y)

        sBar.Refresh()

    End Sub

    ''' <summary>
    ''' Shows a drawing position in the status bar.
    ''' </summary>
    Private Sub ShowPosition(X As Double, Y As Double)
        Dim hText, vText As String

        ' Both coordinates use four decimals; Y is left-padded to 10 characters so the pair keeps
        ' a steady width, e.g. "12.5000" gets three spaces.
        hText = RegionalFormat(X, "###0.0000")
        vText = RegionalFormat(Y, "###0.0000")

        If vText.Length > 10 Then
            sbarPos.Text = hText & ", " & vText
        Else
            sbarPos.Text = hText & ", " & Space(10 - vText.Length) & vText
        End If
    End Sub

    ''' <summary>
    ''' SPNConfig slots 1, 2 and 5 drive horizontal pan, vertical pan and zoom. Each picks a device
    ''' axis, a speed and a reversal flag. Pan is scaled by Speed / 250000 and the viewport's pixel
    ''' size; for example, reading 100, speed 500 and pxWidth 1000 give SX 200.
    ''' </summary>
    Public Sub SensorCheck()

        Dim SX, SY, SC As Single
        Dim Dvalue As Double

        ' Get location and rotation from sensor
        Dim pos As TDxInput.Vector3D = Sensor.Translation
        Dim ori As TDxInput.AngleAxis = Sensor.Rotation

        Dvalue = GetSensorValue(SPNConfig(1).Axis)
        SX = Dvalue * (SPNConfig(1).Speed / 250000) * VP.pxWidth
        If SPNConfig(1).Reversed Then SX = -SX

        Dvalue = GetSensorValue(SPNConfig(2).Axis)
        SY = Dvalue * (SPNConfig(2).Speed / 250000) * VP.pxHeight
        If SPNConfig(2).Reversed Then SY = -SY

        ' The viewport is copied to savedVP before it is moved.
        savedVP = VP
        ' A pan offset is taken from the device reading, negated and scaled by 0.1. For example,
        ' SX 20 gives -2.
        SX = -SX * 0.1
        SY = -SY * 0.1
        VP = MoveViewport(VP, SX, SY)

        Dvalue = GetSensorValue(SPNConfig(5).Axis)
        ' The zoom factor is 1 plus the scaled reading, so no deflection gives 1. For example,
        ' reading 50 and speed 1000 give 50 * 0.002 = 0.1, so SC is 1.1.
        SC = Dvalue * (SPNConfig(5).Speed / 500000)
        If SPNConfig(5).Reversed Then SC = -SC
        SC = 1 + SC

        CalcZoom(VP, Pic1, SC, 0, 0)

        ' Any rotation or translation marks the view as being dragged.
        If ori.Angle <> 0 Or pos.Length <> 0 Then
            MouseDragging = True
        End If

    End Sub


    ''' <summary>
    ''' Axes 0 to 2 return a rotation component multiplied by the rotation angle, 3 to 5 return
    ''' translation X, Y and Z, and any other index returns 0.
    ''' </summary>
    Private Function GetSensorValue(ByVal iAxis As Integer) As Double

        ' Get location and rotation from sensor
        Dim pos As TDxInput.Vector3D = Sensor.Translation
        Dim ori As TDxInput.AngleAxis = Sensor.Rotation

        Select Case iAxis

            Case 0
                Return ori.X * ori.Angle

            Case 1
                Return ori.Y * ori.Angle

            Case 2
                Return ori.Z * ori.Angle

            Case 3
                Return pos.X

            Case 4
                Return pos.Y

            Case 5
                Return pos.Z

        End Select

        Return 0

    End Function

End Class
