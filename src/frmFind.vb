' Runs find, replace-next and replace-all over the program text in FrmEdit.rtPgm, with options for
' whole words and for staying inside a selection. Option Compare Text makes the = and <> tests on
' selected text ignore case. FindNext keeps its position between calls in LastFind, along with
' FindText and fOptions, so each search resumes after the last match. ReplaceNext swaps the
' selected match and then calls FindNext, while ReplaceAll resets LastFind to 0 before it works. A
' ^M typed in either box stands for a line break, and all searches go through FindSelect.
Option Compare Text

Public Class frmFind
    ''' <summary>
    ''' Public flag that FindNext and ReplaceAll's replace loop raise while they work.
    ''' </summary>
    Public ReplaceInProgress As Boolean = False
    Private NewFind As Integer
    ''' <summary>
    ''' Start and end offsets of the range searched under Within selection; both are -1 when that
    ''' option is off.
    ''' </summary>
    Private FindStart As Integer
    Private FindEnd As Integer
    ''' <summary>
    ''' Length of the previous search text, taken in FindNext before FindText is refreshed.
    ''' </summary>
    Private FLength As Integer


    Private Sub FrmFind_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
    End Sub

    Private Sub FrmFind_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub BtnFindNext_Click(sender As Object, e As EventArgs) Handles btnFindNext.Click
        ' Each button acts on the editor form's rtPgm box, reached through its default instance.
        FindNext(FrmEdit.rtPgm)
    End Sub

    Private Sub BtnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        ReplaceNext(FrmEdit.rtPgm)
    End Sub

    Private Sub BtnReplaceAll_Click(sender As Object, e As EventArgs) Handles btnReplaceAll.Click
        ReplaceAll(FrmEdit.rtPgm)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' RichTextBox.Find selects the match on .NET but not on Mono; this selects it on both, as
    ''' FindNext, ReplaceNext and ReplaceAll expect.
    ''' </summary>
    Private Function FindSelect(iRTB As RichTextBox, sFind As String, iStart As Integer, iOptions As RichTextBoxFinds) As Integer
        Dim i As Integer = iRTB.Find(sFind, iStart, iOptions)
        ' Selects exactly Len(sFind) characters at the match; with NoHighlight the selection is
        ' left alone, which ReplaceAll's counting pass relies on.
        If i >= 0 And (iOptions And RichTextBoxFinds.NoHighlight) = 0 Then iRTB.Select(i, Len(sFind))
        Return i
    End Function

    Public Sub FindNext(iRTB As RichTextBox)

        ReplaceInProgress = True
        ' FindText still holds the previous search here, so FLength can be used to reselect the
        ' previous match when a new match falls outside the range.
        FLength = Len(FindText)

        ' ^M, in either case, becomes a line feed, the break character in RichTextBox text.
        FindText = Replace(txtFind.Text, "^M", vbLf, , , vbTextCompare)
        If FindText = "" Then Exit Sub

        ' NoHighlight is not set, so FindSelect selects the match for the user.
        If chkWholeWord.Checked = True Then
            fOptions = RichTextBoxFinds.WholeWord
        Else
            fOptions = RichTextBoxFinds.None
        End If

        If chkWithinSelection.Checked = True Then
            If iRTB.SelectionLength > 0 Then
                ' A selection that is just the previous match or its replacement keeps the old
                ' range, so repeated Find next stays inside the range first chosen.
                If iRTB.SelectedText <> FindText And iRTB.SelectedText <> txtReplace.Text Then
                    FindStart = iRTB.SelectionStart
                    FindEnd = iRTB.SelectionStart + iRTB.SelectionLength
                End If
            End If
        Else
            FindStart = -1
            FindEnd = -1
        End If

        ' Searches from LastFind to the end of the text; -1 means no match.
        NewFind = FindSelect(iRTB, FindText, LastFind, fOptions)
        ' A match past the range end is rejected and the previous match, which ends at LastFind,
        ' is reselected; LastFind 20 with FLength 5 selects 15 to 20.
        If FindEnd > 0 And NewFind > FindEnd Then
            If LastFind >= 0 Then
                iRTB.SelectionStart = LastFind - FLength
                iRTB.SelectionLength = FLength
            End If
        End If
        ' Nothing was found, or the match lies beyond the range, so the user is offered a wrap to
        ' the range start, or to offset 0 when no range is set.
        If NewFind < 0 Or (FindEnd >= 0 And NewFind > FindEnd) Then
            MsgM = "Search text is not found, search again from the beginning?"
            MsgR = MsgBox(MsgM, vbYesNo + vbInformation, "SketchNC")
            If MsgR = vbYes Then
                If FindStart >= 0 Then
                    NewFind = FindSelect(iRTB, FindText, FindStart, fOptions)
                    If FindEnd > 0 And NewFind > FindEnd Then
                        If LastFind >= 0 Then
                            iRTB.SelectionStart = LastFind - Len(FindText)
                            iRTB.SelectionLength = Len(FindText)
                        End If
                    End If
                    If NewFind < 0 Or NewFind > FindEnd Then
                        MsgM = "Search text was not found"
                        MsgR = MsgBox(MsgM, vbInformation, "SketchNC")
                    Else
                        LastFind = NewFind + Len(FindText)
                    End If
                Else
                    LastFind = 0
                    NewFind = FindSelect(iRTB, FindText, LastFind, fOptions)
                    If NewFind < 0 Then
                        MsgM = "Search text was not found"
                        MsgR = MsgBox(MsgM, vbInformation, "SketchNC")
                    Else
                        LastFind = NewFind + Len(FindText)
                    End If
                End If
            End If
        Else
            ' The next search starts just after this match; a 4-character match at 10 gives 14.
            LastFind = NewFind + Len(FindText)
        End If

        ReplaceInProgress = False
    End Sub

    Public Sub ReplaceNext(iRTB As RichTextBox)
        Dim RepText As String
        Dim CurPosn As Long
        Dim WasCaseSensitive As Boolean

        ' Line breaks in the replacement become CR LF, unlike the LF used for the search text.
        RepText = Replace(txtReplace.Text, "^M", vbCrLf, , , vbTextCompare)
        ' Only a selected match is replaced; other selected text is left as it is.
        If iRTB.SelectionLength > 0 AndAlso iRTB.SelectedText = Replace(txtFind.Text, "^M", vbLf, , , vbTextCompare) Then
            CurPosn = iRTB.SelectionStart
            If WasCaseSensitive Then
            Else
                iRTB.SelectedText = RepText
            End If
            ' The search resumes after the inserted text so it is not matched again; a 3-character
            ' replacement at 30 gives 33, and FindNext then selects the next match.
            LastFind = CurPosn + Len(RepText)
        End If
        FindNext(iRTB)
    End Sub

    Public Sub ReplaceAll(iRTB As RichTextBox)
        Dim RepText As String
        Dim NoCaseMatch As Boolean
        Dim BinaryFlag As Boolean
        Dim RESELECT As Boolean
        Dim TempRTB As New RichTextBox
        Dim RepLen As Long
        Dim FindLen As Long
        Dim aCount As Long
        Dim rCount As Long
        Dim WasCaseSensitive As Boolean

        ' The counting pass uses NoHighlight so FindSelect leaves TempRTB's selection untouched.
        fOptions = RichTextBoxFinds.NoHighlight
        If chkWholeWord.Checked = True Then fOptions = fOptions + RichTextBoxFinds.WholeWord

        aCount = 0
        rCount = 0
        LastFind = 0
        ' All edits are made on an off-screen copy and written back to iRTB once at the end.
        TempRTB.Text = iRTB.Text
        FindText = txtFind.Text
        RepText = txtReplace.Text
        ' InStr returns a position, so any "^M" in either text makes this True, as does Whole word,
        ' which the string Replace cannot honour; the replace then goes through the RichTextBox's Find.
        BinaryFlag = InStr(1, FindText, "^M", vbTextCompare) Or InStr(1, RepText, "^M", vbTextCompare) Or WasCaseSensitive Or NoCaseMatch Or chkWholeWord.Checked

        FindText = Replace(FindText, "^M", vbLf, , , vbTextCompare)
        ' An empty search text ends the sub before anything is counted or changed.
        If FindText = "" Then Exit Sub
        RepText = Replace(RepText, "^M", vbCrLf, , , vbTextCompare)

        FindLen = Len(FindText)    'text length
        RepLen = Len(RepText)    'text length

        If chkWithinSelection.Checked = True Then
            If iRTB.SelectionLength > 0 Then
                ' Work is limited to the selected text only when the selection is neither the
                ' search text nor the replace text, ignoring case; RESELECT then puts the result
                ' back over the selection.
                If (Not WasCaseSensitive And iRTB.SelectedText <> FindText And iRTB.SelectedText <> txtReplace.Text) Or (WasCaseSensitive And iRTB.SelectionLength <> FLength) Then
                    TempRTB.Text = iRTB.SelectedText
                    RESELECT = True
                End If
            End If
        End If

        ' The first pass counts the matches in TempRTB into aCount, stepping past each one; the
        ' step of 1 would keep the loop moving if FindLen were 0.
        Do
            If WasCaseSensitive Then
            Else
                NewFind = FindSelect(TempRTB, FindText, LastFind, fOptions)
            End If
            If NewFind >= 0 Then
                aCount = aCount + 1
                If FindLen > 0 Then
                    LastFind = NewFind + FindLen
                Else
                    LastFind = NewFind + 1
                End If
            End If
        Loop Until NewFind < 0

        If BinaryFlag = True Then  'replace within the RTB
            ' Highlighting is back on, so each match found is selected and assigning SelectedText
            ' replaces it.
            If chkWholeWord.Checked = True Then fOptions = RichTextBoxFinds.WholeWord Else fOptions = RichTextBoxFinds.None
            ReplaceInProgress = True
            LastFind = 0
            Do
                If WasCaseSensitive Then
                Else
                    NewFind = FindSelect(TempRTB, FindText, LastFind, fOptions)
                End If
                If NewFind >= 0 Then
                    rCount = rCount + 1
                    If FindLen > 0 Then
                        ' Skipping RepLen characters steps over the inserted text, so a
                        ' replacement that contains the search text is not matched again.
                        LastFind = NewFind + RepLen
                    Else
                        LastFind = NewFind + 1
                    End If
                    ' Replacing stops once aCount matches are done; for x to xx in "xx" the count
                    ' is 2, the text becomes xxx and then xxxx, and the loop exits.
                    If rCount = aCount Then
                        ReplaceInProgress = False
                        If NoCaseMatch Then
                        Else
                            TempRTB.SelectedText = RepText
                        End If
                        Exit Do
                    Else
                        If NoCaseMatch Then
                        Else
                            TempRTB.SelectedText = RepText
                        End If
                    End If
                End If
            Loop Until NewFind < 0
        Else
            ' Without ^M or Whole word, a case-insensitive string Replace changes every occurrence
            ' at once.
            TempRTB.Text = Replace(TempRTB.Text, FindText, RepText, , , vbTextCompare)
        End If

        If RESELECT = True Then
            ' The result replaces only the selection that was copied into TempRTB.
            iRTB.SelectedText = TempRTB.Text
        Else
            iRTB.Text = TempRTB.Text
        End If
        TempRTB.Dispose()


        ReplaceInProgress = False
        ' Str puts a leading space before a non-negative count, giving "Replaced 3 matches"; the
        ' count comes from the first pass.
        MsgM = "Replaced" & Str(aCount) & " matches"
        MsgR = MsgBox(MsgM, vbInformation, "Finished")
    End Sub
End Class
