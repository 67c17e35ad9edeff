' Adds three menu commands and disposal to the main form. Straight slot takes the selected rapid,
' feed and arc entities on enabled layers and appends slot geometry for each to gFile. The two
' properties commands build a text report from gFile, DXFLayers, group counts and extents and show
' it in a message box.
Imports System.ComponentModel

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer

#Region "Commands"
  Private Sub CMDStraightSlot()
    ' Any command still running is ended before this one becomes the active command.
    If CMDActive Then TerminateCommand(False)
    ActiveCommand = cmdType.CMD_LINEAR_SLOT
    CMDActive = True

    ' With nothing selected, the object and point counters are reset and a prompt is shown, and
    ' CMDActive stays True.
    If GetSelectionCount(gFile) = 0 Then
      NObjs = 0 : NPoints = 0
      Form_Resize()
      CMDMessage()
      Exit Sub
    End If

    'Slotting a drill, slot with cutterwidth
    Dim tG As GeometryEntity
    ' The upper bound is evaluated once when the loop starts, so the slot entities appended inside
    ' the loop are not visited again.
    For i As Integer = 1 To UBound(gFile)
      tG = gFile(i)

      If DXFLayers(tG.Layer).Enable = False Then GoTo SkipEntity

      If Not tG.Selected Then GoTo SkipEntity

      Select Case tG.Type
        Case entType.Rapid, entType.Feed
          CopyGeometry(CreateStraightSlotGeometry(tG.StartPt, tG.EndPt), gFile)
        Case entType.CWArc
          CopyGeometry(CreateCircularSlotGeometry(tG), gFile)
        Case entType.CCWArc
          ' Counter-clockwise arcs are passed through ReverseObjDir first, so the circular slot
          ' builder receives the reversed arc.
          CopyGeometry(CreateCircularSlotGeometry(ReverseObjDir(tG)), gFile)
      End Select
SkipEntity:
    Next i

    TerminateCommand(False)
    DrawViewport(VP, Pic1, Nothing)
  End Sub

  Private Sub CMDDrawingProperties()
    Dim f As String = "##,###,##0"

    'Drawing properties
    MsgM = ""
    ' Entities start at index 1, so UBound is the entity count, while layers start at 0, hence the
    ' plus one.
    MsgM = MsgM & "Entity count:  " & RegionalFormat(UBound(gFile), f) & vbCrLf
    MsgM = MsgM & "Layer count:  " & RegionalFormat(UBound(DXFLayers) + 1, f) & vbCrLf
    MsgM = MsgM & "Chain count:  " & GetChainCount(gFile, False) & vbCrLf

    MsgM = MsgM & "Entity group count:  " & GetGroupCount(gFile) & vbCrLf
    ' Only group numbers 1 to 4096 with a positive count in uGroups are listed.
    For k As Integer = 1 To 4096
      If uGroups(k) > 0 Then MsgM = MsgM & "Entity group " & k & " contains " & RegionalFormat(uGroups(k), f) & " entities" & vbCrLf
    Next k
    Dim gU As Integer = 0
    For ent As Integer = 1 To UBound(gFile)
      If gFile(ent).Group = 0 Then gU = gU + 1
    Next ent
    MsgM = MsgM & "Total ungrouped entities:  " & RegionalFormat(gU, f) & vbCrLf

    ' GetExtents runs before gExtents is read for the extent lines below.
    Call GetExtents(False)

    MsgM = MsgM & vbCrLf

    MsgM = MsgM & "X minus extent:  " & RegionalFormat(gExtents.mP.X, vF) & vbCrLf
    MsgM = MsgM & "X plus extent:  " & RegionalFormat(gExtents.pP.X, vF) & vbCrLf
    ' Abs keeps the width positive whichever extent is larger, for example from -2 to 3 gives 5.
    MsgM = MsgM & "Width:  " & RegionalFormat(Math.Abs(gExtents.pP.X - gExtents.mP.X), vF) & vbCrLf

    MsgM = MsgM & "Y minus extent:  " & RegionalFormat(gExtents.mP.Y, vF) & vbCrLf
    MsgM = MsgM & "Y plus extent:  " & RegionalFormat(gExtents.pP.Y, vF) & vbCrLf
    MsgM = MsgM & "Height:  " & RegionalFormat(Math.Abs(gExtents.pP.Y - gExtents.mP.Y), vF) & vbCrLf

    MsgBox(MsgM, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Drawing properties")
  End Sub

  Private Sub CMDEntityProperties()
    If UBound(gFile) = 0 Then
      MsgBox("The drawing is empty!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Selected entity properties")
      Exit Sub
    End If

    If GetSelectionCount(gFile) = 0 Then
      MsgBox("No entities are selected!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Selected entity properties")
      Exit Sub
    End If

    Dim mT As String = ""
    Dim ArcCount, LineCount, PointCount As Integer, ArcLength, LineLength As Double
    Dim TotalLen As Double = GetTotalLength(gFile, ArcCount, ArcLength, LineCount, LineLength, PointCount)
    mT = mT & "Total chains = " & GetChainCount(gFile, True) & vbCrLf
    If LineCount > 0 Then mT = mT & "Total lines = " & LineCount & ", length = " & Format(LineLength, "###,###,##0.00000") & vbCrLf
    If ArcCount > 0 Then mT = mT & "Total arcs = " & ArcCount & ", length = " & Format(ArcLength, "###,###,##0.00000") & vbCrLf
    If PointCount > 0 Then mT = mT & "Total points = " & PointCount & vbCrLf
    ' And binds tighter than Or, so the total line appears when both lines and arcs exist, or when
    ' any points exist.
    If ArcCount > 0 And LineCount > 0 Or PointCount > 0 Then mT = mT & vbCrLf & "Total of " & LineCount + ArcCount + PointCount & " entites, length = " & Format(TotalLen, "###,###,##0.00000")

    MsgBox(mT, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Selected entity properties")
  End Sub

#End Region

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' The Finally block makes sure the base form is disposed even if disposing the components
    ' throws.
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
