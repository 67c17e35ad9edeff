' Handles clicks for the V-carve command. Clicking a closed chain toggles its selection, and
' ALT-clicking a selected entity reverses its chain direction. Clicking empty space copies the
' selected geometry from gFile into prFile1, then breaks its arcs, checks it for self-intersection
' and generates V-carve points from it. Each branch that changes something redraws the viewport
' afterwards.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module modCommands_Draw

    ' ********************************************************************************************************
    ' DRAWING ASSIST COMMANDS
    ' ********************************************************************************************************
    Sub CMD_VCarve_Click(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
        myDebugString = CStr(X) & CStr(Y) & CStr(Shift) & CStr(NoSnap)
        HLPoint = New dPoint(X, Y, 0)
        HLIndex = FindPickEntity(HLPoint)
        ' Bit value 4 of Shift marks ALT, so Shift values such as 5 or 6 also take this branch.
        If (Shift And 4) Then
            'ALT key - reverse chain direction
            If HLIndex > 0 AndAlso gFile(HLIndex).Selected Then
                Call ReverseChainDirection(gFile, HLIndex, False)
                Call DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        Else
            ' An index of zero or less means the click hit no entity, which starts point
            ' generation instead.
            If HLIndex > 0 Then
                If gFile(HLIndex).Type = entType.Point Then Exit Sub

                'Only works on closed chains
                If IsChainClosed(HLIndex) Then

                    Call ChainSelect(HLIndex, Not gFile(HLIndex).Selected)
                    ' prFile1 is reset before copying so it holds only the current selection.
                    ReDim prFile1(0)
                    Call CopySelected(gFile, prFile1)
                    NObjs = 1

                    Call CMDMessage()
                    Call DrawViewport(VP, frmMain.Pic1, Nothing)

                Else
                    PopupMessage = "Not a closed chain!"
                    ShowForm(frmPopupMsg)
                End If

            Else
                ' copy selected geometry to prFile1
                modGeometryManagement.CopySelected(gFile, prFile1)
                modGeometryManagement.SelectAll(prFile1)

                ' Arcs are split using one twentieth of the configured step length, so a step of
                ' 0.1 passes 0.005.
                Call BreakArcs(prFile1, CurCFG.VCarveStepLength / 20)

                If (IsSelfIntersecting(prFile1)) Then
                    Dim msg As String
                    msg = "The selected geometry has points of self intersection!  This can cause undesired results."
                    Dim mx As MsgBoxResult
                    mx = MyMsgBox(msg, VB.MsgBoxStyle.OkCancel + VB.MsgBoxStyle.Exclamation, "SketchNC", FormStartPosition.CenterScreen, 60000)
                    ' Cancel stops before any points are generated, while OK continues despite the
                    ' warning.
                    If mx = VB.MsgBoxResult.Cancel Then Exit Sub
                End If

                Call GenerateVCarvePoints()

                'Cleanup and display
                TerminateCommand(False)
                Call DrawViewport(VP, frmMain.Pic1, Nothing)
            End If
        End If

    End Sub


End Module
