Option Compare Text

Imports System.IO

Public Class FrmScriptEditor

    ''' <summary>
    ''' The .vbs file the script was last opened from or saved to; empty for a new script.
    ''' </summary>
    Private ScriptFileName As String = ""
    ''' <summary>
    ''' True while code rewrites or colours the text, so that change is not pushed to the undo stack.
    ''' </summary>
    Private bSettingText As Boolean
    ''' <summary>
    ''' Both word lists are loaded once when the form loads, and ColorizeLine looks every word up in
    ''' them.
    ''' </summary>
    Private SNCWords() As String
    Private VBWords() As String

    Private Sub FrmScriptEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        With CurCFG.ScriptEditorStyle
            rtScript.Font = GetFont(.FontName, .FontSize, .FontBold, .FontItalic)
            rtScript.ForeColor = LongToColor(.FontColor)
            rtScript.BackColor = LongToColor(.BackColor)
        End With
        SNCWords = SketchNCKeywords()
        ' Language constants are merged into VBWords, so they get the same colour as VBScript
        ' keywords.
        VBWords = VBScriptKeywords().Concat(VBLanguageConstants()).ToArray

        ' The undo history starts from the text the control holds now.
        txtInitUndo(rtScript)
    End Sub

    Private Sub FrmScriptEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Undo and Redo follow the text undo stack; while a script runs, Run, Undo and Redo are off.
    ''' </summary>
    Public Sub UpdateButtonStates(ByVal bScriptRunning As Boolean)
        MnuEditUndo.Enabled = txtCanUndo() And Not bScriptRunning
        tbEditUndo.Enabled = MnuEditUndo.Enabled
        MnuEditRedo.Enabled = txtCanRedo() And Not bScriptRunning
        tbEditRedo.Enabled = MnuEditRedo.Enabled
        MnuScriptRun.Enabled = Not bScriptRunning
        tbScriptRun.Enabled = Not bScriptRunning
    End Sub

#Region "File"

    Private Sub MnuFileNew_Click(sender As Object, e As EventArgs) Handles MnuFileNew.Click, tbFileNew.Click
        ' With the flag set, clearing the text is neither coloured nor pushed to undo; the undo
        ' history is then started again for the empty script.
        bSettingText = True
        rtScript.Clear()
        bSettingText = False
        ScriptFileName = ""
        Me.Text = "Script Editor"
        txtInitUndo(rtScript)
    End Sub

    Private Sub MnuFileOpen_Click(sender As Object, e As EventArgs) Handles MnuFileOpen.Click, tbFileOpen.Click
        Dim dlg As New OpenFileDialog With {
            .Filter = "VBScript files (*.vbs)|*.vbs|All Files (*.*)|*.*",
            .Title = "Open A VBScript File"
        }
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        bSettingText = True
        ' The flag covers the load itself; ColorizeScript then guards each line on its own, and
        ' txtInitUndo comes last so neither step becomes an undo entry.
        rtScript.Text = File.ReadAllText(dlg.FileName)
        bSettingText = False
        ScriptFileName = dlg.FileName
        Me.Text = "Script Editor - " & GetFileName(ScriptFileName)
        ColorizeScript()
        txtInitUndo(rtScript)
    End Sub

    Private Sub MnuFileSave_Click(sender As Object, e As EventArgs) Handles MnuFileSave.Click, tbFileSave.Click
        If ScriptFileName = "" Then
            Dim dlg As New SaveFileDialog With {
                .Filter = "VBScript files (*.vbs)|*.vbs|All Files (*.*)|*.*",
                .Title = "Save VBScript File"
            }
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            ScriptFileName = dlg.FileName
            Me.Text = "Script Editor - " & GetFileName(ScriptFileName)
        End If
        ' The control's lines are joined with CRLF, so the saved file has CRLF line ends.
        File.WriteAllText(ScriptFileName, Join(rtScript.Lines, vbCrLf))
    End Sub

#End Region

#Region "Edit"

    Private Sub RtScript_TextChanged(sender As Object, e As EventArgs) Handles rtScript.TextChanged
        If bSettingText Then Exit Sub
        ' While typing, only the caret's line is recoloured; passing Nothing makes ColorizeLine
        ' read that line from the control.
        ColorizeLine(rtScript.GetLineFromCharIndex(rtScript.SelectionStart), Nothing)
        txtPushToUndoStack(EditAction.TYPING, rtScript)
    End Sub

    ''' <summary>
    ''' One handler serves Undo and Redo and chooses by sender; afterwards the whole script is
    ''' recoloured, because undo can change any line.
    ''' </summary>
    Private Sub MnuEditUndo_Click(sender As Object, e As EventArgs) Handles MnuEditUndo.Click, tbEditUndo.Click, MnuEditRedo.Click, tbEditRedo.Click
        bSettingText = True
        If sender Is MnuEditUndo Or sender Is tbEditUndo Then
            txtDoUndo(rtScript)
        Else
            txtDoRedo(rtScript)
        End If
        bSettingText = False
        ColorizeScript()
        UpdateButtonStates(False)
    End Sub

    ''' <summary>
    ''' The lines are read once and each line's text is handed over, so ColorizeLine does not fetch
    ''' it again.
    ''' </summary>
    Private Sub ColorizeScript()
        Dim sLines() As String = rtScript.Lines
        For i As Integer = 0 To UBound(sLines)
            ColorizeLine(i, sLines(i))
        Next
    End Sub

    ''' <summary>
    ''' Colours one line with CurCFG.ScriptColors: comments, string literals, numbers, SketchNC
    ''' keywords, VBScript keywords and saved (SV_) variables; the rest takes the NOTHING colour.
    ''' </summary>
    Private Sub ColorizeLine(ByVal iLine As Integer, ByVal s As String)
        ' A line index outside the control's lines, for example -1, is ignored.
        If Not CurCFG.EnableScriptColoring Or iLine < 0 Or iLine >= rtScript.Lines.Length Then Exit Sub
        If IsNothing(s) Then s = rtScript.Lines(iLine)
        If s = "" Then Exit Sub

        Dim iFirst As Integer = rtScript.GetFirstCharIndexFromLine(iLine)
        ' The user's selection is saved here, because colouring works by moving the selection, and
        ' is put back at the end.
        Dim selStart As Integer = rtScript.SelectionStart
        Dim selLength As Integer = rtScript.SelectionLength
        Dim ptr As Integer = 0
        Dim iEnd As Integer
        Dim elType As ElementType

        ' Any TextChanged raised while colouring is ignored, so colouring never adds an undo
        ' entry.
        bSettingText = True
        rtScript.Select(iFirst, s.Length)
        ' The whole line first returns to the NOTHING colour, which clears colours left over from
        ' earlier edits.
        rtScript.SelectionColor = LongToColor(CurCFG.ScriptColors(ElementType.NOTHING))
        Do While ptr < s.Length
            ' By default a token is one character long, so spaces and operators are stepped over
            ' one at a time.
            iEnd = ptr + 1
            elType = ElementType.NOTHING
            ' A string is read as a whole token, so an apostrophe inside quotes never starts a
            ' comment.
            If s(ptr) = "'"c Then
                iEnd = s.Length
                elType = ElementType.COMMENT
            ElseIf s(ptr) = """"c Then
                ' IndexOf gives -1 when there is no closing quote, which becomes 0 after the +1,
                ' so an unclosed string is coloured to the end of the line.
                iEnd = s.IndexOf(""""c, ptr + 1) + 1
                If iEnd = 0 Then iEnd = s.Length
                elType = ElementType.STRING_LITERAL
            ElseIf Char.IsDigit(s(ptr)) Then
                ' Digits and dots form a single number, so "3.14" is one token; in "2x" the digit
                ' branch takes only "2", and "x" is then read as a word.
                Do While iEnd < s.Length AndAlso (Char.IsDigit(s(iEnd)) Or s(iEnd) = "."c)
                    iEnd += 1
                Loop
                elType = ElementType.NUMBERS
            ElseIf Char.IsLetter(s(ptr)) Then
                Do While iEnd < s.Length AndAlso (Char.IsLetterOrDigit(s(iEnd)) Or s(iEnd) = "_"c)
                    iEnd += 1
                Loop
                Dim sWord As String = s.Substring(ptr, iEnd - ptr)
                ' Option Compare Text makes this test ignore case, so "sv_count" is a variable
                ' too; it is checked before both keyword lists, so it wins over them.
                If Strings.Left(sWord, 3) = "SV_" Then
                    elType = ElementType.VARIABLES
                ElseIf SNCWords.Contains(sWord, StringComparer.OrdinalIgnoreCase) Then
                    elType = ElementType.FUNCTION_NAME
                ElseIf VBWords.Contains(sWord, StringComparer.OrdinalIgnoreCase) Then
                    elType = ElementType.FUNCTION_KEYWORD
                End If
            End If
            ' NOTHING tokens are skipped, because the line already has that colour.
            If elType <> ElementType.NOTHING Then
                rtScript.Select(iFirst + ptr, iEnd - ptr)
                rtScript.SelectionColor = LongToColor(CurCFG.ScriptColors(elType))
            End If
            ptr = iEnd
        Loop
        rtScript.Select(selStart, selLength)
        bSettingText = False
    End Sub

#End Region

#Region "Script"

    Private Sub MnuScriptRun_Click(sender As Object, e As EventArgs) Handles MnuScriptRun.Click, tbScriptRun.Click
        ' Run, Undo and Redo stay off until ExecuteVBScript returns; the main viewport is then
        ' redrawn and the buttons are enabled again.
        UpdateButtonStates(True)
        ExecuteVBScript(Join(rtScript.Lines, vbCrLf))
        DrawViewport(VP, frmMain.Pic1, Nothing)
        UpdateButtonStates(False)
    End Sub

    Private Sub MnuScriptVariables_Click(sender As Object, e As EventArgs) Handles MnuScriptVariables.Click, tbScriptVariables.Click
        ShowForm(frmScriptVariables)
    End Sub

    Private Sub MnuScriptTimers_Click(sender As Object, e As EventArgs) Handles MnuScriptTimers.Click, tbScriptTimers.Click
        ShowForm(frmScriptTimers)
    End Sub

#End Region

End Class
