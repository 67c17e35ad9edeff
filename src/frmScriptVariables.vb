' Shows the entries of the application's "Script Variables" registry section as one "name = value"
' line each in a rich text box, and lets the user select, edit, delete or clear them. A timer
' calls RefreshVarList, which rebuilds the text through DisplayVariables and restores the scroll
' position. Mouse-down and scrolling set VarRefreshInhibit, so a rebuild is skipped while the user
' interacts. The mouse-down point is kept in MouseXY and reused by the click, double-click and
' delete handlers to find the line under the cursor. They recover the variable name from that line
' as its first MaxVarLength characters.
Option Compare Text

Public Class frmScriptVariables

	''' <summary>
	''' Set by mouse-down or scrolling. RefreshVarList skips one rebuild and clears it, and mouse-up
	''' also clears it.
	''' </summary>
	Private VarRefreshInhibit As Boolean
	''' <summary>
	''' Client point of the last mouse-down in rtVars. Later handlers map it back to a text line.
	''' </summary>
	Private MouseXY As Point
	Private varCount As Integer				'number of saved variables

	Private Sub FrmSavedVariables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		chkTopMost.Checked = VariableDisplayStayOnTop
		TopMost = chkTopMost.Checked

		With CurCFG.ScriptEditorStyle
			rtVars.Font = GetFont(.FontName, .FontSize, .FontBold, .FontItalic)
		End With

		RestoreFormPosition(Me)

		DisplaySettings()

		stMsg.Text = ""
		' Each tick calls RefreshVarList, so registry changes made elsewhere appear without a
		' manual refresh.
		TimerEnable(tmrUpdate, 200)
	End Sub

	Private Sub FrmSavedVariables_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		With rtVars
			.Left = 5
			.Width = Me.Width - 25
			' Stretch the list to the form width and down to just above the status bar.
			.Height = sBar.Top - .Top - 5
		End With
	End Sub

	Private Sub FrmSavedVariables_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		SaveFormPosition(Me)
	End Sub

	Private Sub ChkTopMost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTopMost.CheckedChanged
		TopMost = chkTopMost.Checked
		VariableDisplayStayOnTop = TopMost
	End Sub

	Private Sub TmrUpdate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpdate.Tick
		RefreshVarList()
	End Sub

	Public Sub DisplaySettings()
		DisplayVariables()
		stMsg.Text = "There are " & varCount & " saved variables"
	End Sub

	Public Sub DisplayVariables()
		'  display the variables saved in the registry

		On Error GoTo L0
		Dim allkeys(,) As String
		Dim s As String
		Dim s1 As String
		Dim nlen As Integer
		Dim variableLine As Integer
		Dim count As Integer
		Dim vlist() As String
		Dim si As Integer       'start index for highlighting lines
		Dim sl As Integer       'length to highlight
		Const vartxt As String = "Script Variables"


		' Each row holds a name in column 0 and its value in column 1. When the section is empty
		' the result is Nothing, and count stays 0.
		allkeys = GetAllSettings("SketchNC.v1", vartxt)

		' Width of the name column. For example, names "X" and "Feed" give 4, so "X" with value 10
		' is shown as "X     =  10".
		nlen = MaxVarLength()
		variableLine = -1
		count = 0

		ReDim vlist(0)

		If IsNothing(SelectedVar) Then SelectedVar = ""

		If Not IsNothing(allkeys) Then
			ReDim vlist(UBound(allkeys))

			For i = 0 To UBound(allkeys)
				s = allkeys(i, 0)

				'track which line the selected variable is on
				If s.ToUpper = SelectedVar.ToUpper Then variableLine = i        'watch for the line number of the selected variable

				s1 = allkeys(i, 1)
				' Keeps a multi-line value on one display line, so text line i still matches key
				' row i.
				s1 = Replace(s1, vbCrLf, "^M")

				vlist(i) = PadStringAfter(s, nlen, " ") & "  =  " & s1
				count = count + 1
			Next
		End If

		If IsNothing(vlist) Then
			rtVars.Text = ""
			variableLine = 0
		Else
			ReDim Preserve vlist(UBound(vlist) + 1)
			vlist(UBound(vlist)) = ""
			rtVars.Lines = vlist
			' Clear any earlier highlight so that only the current selection ends up yellow.
			rtVars.SelectAll()
			rtVars.SelectionBackColor = SystemColors.Window          'un-highlight the entire textbox
			rtVars.Select(0, 0)
		End If

		varCount = count

		If variableLine >= 0 Then
			'highlight the selected variable line
			If variableLine > 0 Then
				' The line index equals the key row index because each entry produced exactly one
				' line.
				si = rtVars.GetFirstCharIndexFromLine(variableLine)
				sl = rtVars.Lines(variableLine).Length
			Else
				si = 0
				sl = rtVars.Lines(0).Length
			End If

			rtVars.SelectionStart = si
			rtVars.SelectionLength = sl
			rtVars.SelectionBackColor = Color.Yellow             'highlight the selected line
		End If

		Exit Sub

' Any error ends the method quietly, leaving the box and varCount as far as they were updated.
L0:
	End Sub

	Private Sub BtnClearVars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearVars.Click
		' Remove all saved variables 
		On Error GoTo L0
		Dim allkeys(,) As String
		Dim s As String
		Dim count As Integer
		Const vartxt As String = "Script Variables"

		allkeys = GetAllSettings("SketchNC.v1", vartxt)

		count = 0

		' The keys are read before asking. The view changes only on the next timer tick.
		If MyMsgBox("Clear all saved variables?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "SketchNC", FormStartPosition.CenterParent, 60000) <> MsgBoxResult.Yes Then Exit Sub

		If Not IsNothing(allkeys) Then
			For i = 0 To UBound(allkeys)
				s = allkeys(i, 0)
				DeleteSetting("SketchNC.v1", vartxt, s)
				count = count + 1
			Next
		End If

		Exit Sub

L0:
	End Sub

	Private Sub RtVars_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles rtVars.MouseDown
		VarRefreshInhibit = True
		MouseXY = New Point(e.X, e.Y)
	End Sub

	Private Sub RtVars_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles rtVars.MouseUp
		VarRefreshInhibit = False
	End Sub

	Private SelectedVar As String       'name of the selected variable

	Private Sub BtnDeleteVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteVar.Click
		'delete the variable clicked
		On Error GoTo L0
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim nlen As Integer
		Dim s As String

		' The line is found from the last mouse-down point in rtVars, not from the current cursor
		' position.
		i = rtVars.GetCharIndexFromPosition(MouseXY)
		j = rtVars.GetLineFromCharIndex(i)
		s = rtVars.Lines(j)
		nlen = MaxVarLength()
		'  Left(s, nlen).Trim is the line without the variable's value
		s = Strings.Left(s, nlen).Trim
		' A blank name, such as the trailing empty line, leaves nothing to delete.
		If s = "" Then Exit Sub
		k = MyMsgBox("Delete script variable """ & s & """  ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "SketchNC", FormStartPosition.CenterParent, 60000)
		If k = MsgBoxResult.Yes Then
			DeleteSetting("SketchNC.v1", "Script Variables", s)
		End If

L0:
		' Reached on delete, cancel or error, so the list redraws unless VarRefreshInhibit is
		' still set.
		RefreshVarList()
	End Sub

	Private Sub RtVars_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtVars.VScroll
		'inhibit a refresh of the screen contents if the user hits the scroll bar or arrows
		VarRefreshInhibit = True
	End Sub

	Public Sub RefreshVarList()
		Dim topLine As Integer

		' The flag is one-shot and suppresses only this rebuild.
		If VarRefreshInhibit Then
			VarRefreshInhibit = False
			Exit Sub
		End If

		Dim p As New Point         'Set the location of the point to the top left corner.
		p.X = 0
		p.Y = 1
		' Character index of the first visible line, sampled one pixel below the top edge.
		topLine = rtVars.GetCharIndexFromPosition(p)
		Dim s As Integer = rtVars.SelectionStart

		' Rebuilding moves the caret and selection, which is why the top line is restored
		' afterwards.
		DisplayVariables()
		rtVars.Select(rtVars.Text.Length, 0)          'force calculation of all the lines
		rtVars.SelectionStart = topLine                   'scroll to the top line selected
	End Sub

	Private Sub RtVars_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtVars.MouseClick
		On Error GoTo L0
		Dim curPos As Integer
		Dim lineNum As Integer
		Dim varName As String
		curPos = rtVars.GetCharIndexFromPosition(MouseXY)
		lineNum = rtVars.GetLineFromCharIndex(curPos)
		varName = rtVars.Lines(lineNum)
		varName = Strings.Left(varName, MaxVarLength).Trim
		' Stored so that every later rebuild highlights this name, matched case-insensitively.
		SelectedVar = varName
		stMsg.Text = "Selected variable name """ & SelectedVar & """"
		Exit Sub
L0:
	End Sub

	Private Sub RtVars_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtVars.MouseDoubleClick
		'change the value of a variable when it is double-clicked on
		On Error GoTo L0

		Dim curPos As Integer
		Dim lineNum As Integer
		Dim varName As String
		Dim varValue As String
		Dim newValue As String
		curPos = rtVars.GetCharIndexFromPosition(MouseXY)
		lineNum = rtVars.GetLineFromCharIndex(curPos)
		varName = rtVars.Lines(lineNum)
		varName = Strings.Left(varName, MaxVarLength).Trim
		If varName = "" Then Exit Sub
		' The current value is offered as the default in the input box.
		varValue = GetSetting("SketchNC.v1", "Script Variables", varName, "")
		newValue = MyInputBox("Enter a new value for variable """ & varName & """:", "SketchNC", varValue, FormStartPosition.CenterParent, 60000)
		' The input box's return value replaces the stored value.
		SaveSetting("SketchNC.v1", "Script Variables", varName, newValue)

L0:
		RefreshVarList()
	End Sub

	Private Function MaxVarLength() As Integer
		'figure out how long the longest variable name is 
		On Error GoTo L0
		Dim allkeys(,) As String
		Dim s As String
		Dim i As Integer
		Const vartxt As String = "Script Variables"

		' Stays 0 when the section is empty, and an error also returns 0. Left(line, 0) then
		' yields an empty name, so the delete and double-click handlers stop.
		MaxVarLength = 0
		allkeys = GetAllSettings("SketchNC.v1", vartxt)

		If Not IsNothing(allkeys) Then
			For i = 0 To UBound(allkeys)
				s = allkeys(i, 0)
				If s.Length > MaxVarLength Then MaxVarLength = s.Length
			Next
		End If

		Exit Function
L0:
		Return 0
	End Function

End Class
