' Shows the properties of the geometry entity held in eiObj (type, layer, coordinates, radius,
' length, angle, colour and, for text objects, font, height, mirror, spacing and text) and writes
' the user's layer and colour changes back to every selected entry of gFile. After each such
' change it sets the edit flag, and the colour handlers also redraw the viewport. The shared
' UpdateInhibit flag is raised while code fills the controls, so the change and click handlers
' ignore those changes and touch no entities. The form can sit borderless inside frmMain's split
' panel or float as its own window after a double-click, and its position is saved and restored.
' Option Compare Text makes plain string comparisons in this file case-insensitive.
Option Compare Text

Public Class FrmObjectProperties

    ''' <summary>
    ''' True while the form fills its own controls; every handler that edits entities returns at
    ''' once when it is set.
    ''' </summary>
    Private UpdateInhibit As Boolean

    Private Sub FrmObjectProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        RestoreFormPosition(Me)

        ApplyThemeColors()

        ' Guarded so that selecting "Default" here does not run CmbLayer_SelectedIndexChanged and
        ' move the selected entities to layer 0.
        UpdateInhibit = True
        cmbLayer.Items.Clear()
        cmbLayer.Items.Add("Default")
        cmbLayer.SelectedIndex = 0
        UpdateInhibit = False
    End Sub

    Private Sub FrmObjectProperties_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me)
    End Sub

    Private Sub FrmObjectProperties_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim sDeltaX As Integer
        Dim sDeltaY As Integer
        Dim sWidth As Integer
        Dim sHeight As Integer
        Dim ErrMsg As String

        ' A hidden or minimized form reports sizes that would give tiny or negative control
        ' widths, so layout is skipped.
        If Not Me.Visible Then Exit Sub

        If WindowState = FormWindowState.Minimized Then Exit Sub

        On Error GoTo ERROR_HANDLER

        '*** background workspace ***
        If FormBorderStyle = System.Windows.Forms.FormBorderStyle.None Then
            ' The borderless, docked form keeps a 10 pixel right margin; a bordered window keeps
            ' 35 to allow for its frame.
            sWidth = Me.Width - 10
        Else
            sWidth = Me.Width - 35
        End If
        sHeight = Me.Height

        '*** entity info ***

        lblType.Width = sWidth - lblType.Left
        cmbLayer.Width = lblType.Width

        gbEntity.Width = sWidth - gbEntity.Left

        '*** text ***
        gbText.Width = gbEntity.Width

        '*** entity window ***
        sDeltaX = gbEntity.Width - txtStart.Left - 10
        ' All six coordinate boxes are sized from txtStart's left edge, so they share one width;
        ' e.g. gbEntity width 300 and txtStart.Left 80 give 210.
        txtStart.Width = sDeltaX
        txtEnd.Width = sDeltaX
        txtCenter.Width = sDeltaX
        txtDelta.Width = sDeltaX
        txtLength.Width = sDeltaX
        txtAngle.Width = sDeltaX

        '*** text window ***
        cmbFont.Width = gbText.Width - cmbFont.Left - 10
        txtHeight.Width = gbText.Width - txtHeight.Left - 10
        sldSpacing.Width = gbText.Width - sldSpacing.Left - 10
        txtText.Width = gbText.Width - txtText.Left - 10

        '*** color ***
        GroupBox1.Width = sWidth - (GroupBox1.Left)
        lblObjectColor.Width = GroupBox1.Width - lblObjectColor.Left - 10

        Exit Sub

' Any layout error is logged and ignored, which can leave some controls at their new widths and
' others at their old ones.
ERROR_HANDLER:
        ErrMsg = "Error in frmObjectProperties::FrmObjectProperties_Resize!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(ErrMsg)
        Exit Sub
    End Sub

    Private Sub FrmObjectProperties_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick

        ' The form leaves the panel before it becomes top-level. frmMain.Form_Resize then lays out
        ' the main window again without it.
        frmMain.Split1.Panel1.Controls.Remove(Me)
        Me.Icon = My.Resources.Logo
        Me.TopLevel = True
        Me.TopMost = True
        Me.WindowState = FormWindowState.Normal
        Me.FormBorderStyle = FormBorderStyle.Sizable

        RestoreFormPosition(Me)

        frmMain.Form_Resize()

    End Sub

    ''' <summary>
    ''' Rebuilds the layer list from DXFLayers and keeps the current choice when a layer of the same
    ''' name, ignoring case, still exists.
    ''' </summary>
    Public Sub UpdateLayerList()
        Dim i As Integer
        Dim CurrentLayer As String

        UpdateInhibit = True

        '*** save current layer ***
        CurrentLayer = cmbLayer.GetItemText(If(cmbLayer.SelectedItem, ""))

        '*** build layer list ***
        cmbLayer.Items.Clear()

        ' Combo index equals DXFLayers index, which is the value the layer handler stores in each
        ' entity's Layer.
        For i = 0 To UBound(DXFLayers)
            cmbLayer.Items.Add(DXFLayers(i).Name)
        Next i

        '*** try to reselect CurrentLayer ***
        For i = 0 To cmbLayer.Items.Count - 1
            If cmbLayer.GetItemText(cmbLayer.Items(i)).ToUpper = CurrentLayer.ToUpper Then
                cmbLayer.SelectedIndex = i
                Exit For
            End If
        Next i

        '*** catch if restored layer name could not be found ***
        If i > cmbLayer.Items.Count - 1 Then
            If cmbLayer.Items.Count = 0 Then
                ' An empty layer table still yields one "Default" entry, but nothing is selected.
                cmbLayer.Items.Add("Default")
            Else
                cmbLayer.SelectedIndex = 0
            End If
        End If

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Fills the panel from eiObj, or blanks it when clrInfo is True. Layer selection is done
    ''' before ShowObjectColor because that routine clears UpdateInhibit when it returns.
    ''' </summary>
    Public Sub UpdateEntityInfo(ByVal clrInfo As Boolean)

        Dim sT As String
        Dim s As String
        Dim s1 As String
        Dim s2 As String
        Dim sFmt As String
        Dim sR As Double
        Dim eR As Double
        Dim aa As Integer

        UpdateInhibit = True

        With eiObj

            If clrInfo Then

                lblType.Text = ""
                cmbLayer.SelectedIndex = -1
                txtStart.Text = ""
                txtEnd.Text = ""
                txtCenter.Text = ""
                txtDelta.Text = ""
                txtLength.Text = ""
                txtAngle.Text = ""
                ' Clearing also resets eiObj's own colour to the default, not only the display.
                .Color = GetDefaultColor()
                ShowObjectColor(eiObj)

                UpdateInhibit = False

            Else

                '*** handle group 10000 TEXT OBJECTS ***
                If .Group > 10000 Then
                    gbEntity.Visible = False
                    gbText.Left = 5
                    gbText.Top = 54
                    gbText.Visible = True
                Else
                    gbText.Visible = False
                    gbEntity.Left = 5
                    gbEntity.Top = 54
                    gbEntity.Visible = True
                End If

                '*** entity type ***
                Select Case .Type

                    Case entType.Rapid, entType.Feed
                        lblType.Text = "Line"

                    Case entType.CWArc
                        ' An arc that ends where it starts is shown as a full circle.
                        If .StartPt = .EndPt Then
                            lblType.Text = "Circle CW"
                        Else
                            lblType.Text = "Arc CW"
                        End If

                    Case entType.CCWArc
                        If .StartPt = .EndPt Then
                            lblType.Text = "Circle CCW"
                        Else
                            lblType.Text = "Arc CCW"
                        End If

                    Case entType.Point
                        lblType.Text = "Point"

                End Select

                '*** entity layer ***
                If .Layer >= cmbLayer.Items.Count Then
                    cmbLayer.SelectedIndex = 0
                Else
                    cmbLayer.SelectedIndex = .Layer
                End If

                '*** entity color ***
                ShowObjectColor(eiObj)

                '*** variable format ***
                sFmt = "###0.0000"

                '*** start point ****
                s1 = RegionalFormat(.StartPt.X, sFmt)
                s1 = s1 & ", " & RegionalFormat(.StartPt.Y, sFmt)
                txtStart.Text = s1

                '*** end point ***
                Select Case .Type

                    Case entType.Point
                        s1 = ""

                    Case Else
                        s1 = RegionalFormat(.EndPt.X, sFmt)
                        s1 = s1 & ", " & RegionalFormat(.EndPt.Y, sFmt)
                End Select
                txtEnd.Text = s1

                '*** center/radius ****
                Select Case .Type

                    Case entType.CWArc, entType.CCWArc
                        s1 = RegionalFormat(.Center.X, sFmt)
                        s1 = s1 & ", " & RegionalFormat(.Center.Y, sFmt)

                    Case Else
                        s1 = ""
                End Select
                txtCenter.Text = s1

                '*** delta ***
                Select Case .Type
                    Case entType.Rapid, entType.Feed
                        lblDelta.Text = "Delta"
                        s1 = RegionalFormat(.EndPt.X - .StartPt.X, sFmt)
                        s1 = s1 & ", " & RegionalFormat(.EndPt.Y - .StartPt.Y, sFmt)

                    Case entType.CWArc, entType.CCWArc
                        sR = .StartRadius
                        eR = .EndRadius
                        ' Radii within 0.0002 are treated as one circular radius, shown with its
                        ' diameter, e.g. 2.5 gives "2.5000, 5.0000". Otherwise both radii are
                        ' listed and the label changes to match.
                        If Math.Abs(eR - sR) < 0.0002 Then
                            lblDelta.Text = "Rad, Dia"
                            s1 = RegionalFormat(sR, sFmt)
                            s1 = s1 & ", " & RegionalFormat(sR * 2.0, sFmt)
                        Else
                            lblDelta.Text = "sR, eR"
                            s1 = RegionalFormat(sR, sFmt)
                            s1 = s1 & ", " & RegionalFormat(eR, sFmt)
                        End If

                    Case Else
                        s1 = ""
                End Select
                txtDelta.Text = s1

                '*** length ***
                Select Case .Type

                    Case entType.Rapid, entType.Feed, entType.CWArc, entType.CCWArc
                        s1 = RegionalFormat(.Length, sFmt)

                    Case Else
                        s1 = ""
                End Select
                txtLength.Text = s1

                '*** angle ***
                If ActiveCommand = cmdType.CMD_MEASURE_ANGLE And NPoints = 2 Then
                    SnapToEntity(MouseCurrentX, MouseCurrentY)
                    sT = RegionalFormat(GetRelAngle(PPoints(2), PPoints(1), New dPoint(MouseCurrentX, MouseCurrentY, 0)) / RadCnvt, sFmt)
                Else
                    Select Case .Type

                        Case entType.Rapid, entType.Feed
                            '*** show absolute angle for line
                            sT = RegionalFormat(GetAngle(.StartPt, .EndPt) / RadCnvt, sFmt)

                        Case entType.CWArc, entType.CCWArc
                            '*** show start, end for arc ****
                            s1 = RegionalFormat(GetAngle(.Center, .StartPt) / RadCnvt, sFmt)
                            s1 = s1 & ", " & RegionalFormat(GetAngle(.Center, .EndPt) / RadCnvt, sFmt)
                            sT = s1

                        Case Else
                            sT = ""

                    End Select
                End If
                txtAngle.Text = sT

                '*** check for TEXT Data ***
                If .Group > 10000 Then
                    aa = .Group - 10000

                    '*** get font ***
                    s = TObjects(aa).Font
                    ' The font list holds only the entity's own font, so it always has exactly one
                    ' entry, at index 0.
                    cmbFont.Items.Clear()
                    cmbFont.Items.Add(s)
                    cmbFont.SelectedIndex = 0

                    '*** get height ***
                    txtHeight.Text = Format(TObjects(aa).Height, vF)

                    '*** get mirror setting ***
                    Select Case TObjects(aa).Mirror
                        Case 0
                            rbMirror0.Checked = True
                        Case 1
                            rbMirror1.Checked = True
                        Case 2
                            rbMirror2.Checked = True
                    End Select

                    '*** get character spacing ***
                    sldSpacing.Value = CInt(Fix(TObjects(aa).Spacing * 100.0) - 50)

                    '*** get text ***
                    txtText.Text = TObjects(aa).Text

                End If

                '*** force repaint -- prevent screen trash ***
                gbEntity.Refresh()
                gbText.Refresh()

                UpdateInhibit = False

            End If

        End With

    End Sub

    ''' <summary>
    ''' Decodes the colour encoding. A value of zero or more is an explicit colour. A negative value
    ''' is -(index + 1), where index 256 means by layer, 257 means by type and any other index
    ''' points into DXFColors; e.g. -257 is by layer, -258 is by type and -2 is DXFColors(1).
    ''' </summary>
    Private Sub ShowObjectColor(ByVal gObj As GeometryEntity)

        UpdateInhibit = True

        Dim xC As Long
        Dim gClr As Long

        gClr = gObj.Color
        If gClr < 0 Then
            xC = Math.Abs(gClr) - 1
            If xC = 256 Then
                ' For by-layer colour the swatch is hidden and black is only a placeholder.
                xC = ColorToLong(Color.Black)
                lblObjectColor.Visible = False
                optColorByLayer.Checked = True
            ElseIf xC = 257 Then
                Select Case gObj.Type
                    Case entType.Rapid, entType.Feed
                        xC = PREFS.clLineColor
                    Case entType.CWArc
                        xC = PREFS.clArcCWColor
                    Case entType.CCWArc
                        xC = PREFS.clArcCCWColor
                    Case entType.Point
                        xC = PREFS.clPointColor
                End Select
                lblObjectColor.Visible = False
                optColorByType.Checked = True
            Else
                xC = DXFColors(xC)
                lblObjectColor.Visible = True
                optColorSelect.Checked = True
            End If
        Else
            xC = gClr
            lblObjectColor.Visible = True
            optColorSelect.Checked = True
        End If

        lblObjectColor.BackColor = LongToColor(xC)

        UpdateInhibit = False

    End Sub

    ''' <summary>
    ''' Stores the combo index as the layer number of every selected entity. gFile is scanned from
    ''' index 1, so element 0 is never changed. No redraw is done here.
    ''' </summary>
    Private Sub CmbLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLayer.SelectedIndexChanged
        Dim i As Integer

        If UpdateInhibit Then Exit Sub

        ' An index of -1 comes from clearing the panel in UpdateEntityInfo and changes nothing.
        If cmbLayer.SelectedIndex < 0 Then Exit Sub

        For i = 1 To UBound(gFile)
            If gFile(i).Selected Then
                gFile(i).Layer = cmbLayer.SelectedIndex
            End If
        Next i

        frmMain.SetEditFlag(True)
    End Sub

    Private Sub OptColorSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optColorSelect.Click

        If UpdateInhibit Then Exit Sub

        Dim i As Integer
        Dim gObj As GeometryEntity

        '*** set color to selected color ***
        If GetSelectionCount(gFile) = 0 Then
            lblObjectColor.Visible = True
            lblObjectColor.BackColor = LongToColor(PREFS.clDefaultColor)
        Else
            For i = 1 To UBound(gFile)
                If gFile(i).Selected Then
                    gFile(i).Color = PREFS.clDefaultColor
                    gObj = gFile(i)
                End If
            Next i
            ShowObjectColor(gObj)
            frmMain.SetEditFlag(True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If

    End Sub

    Private Sub OptColorByLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optColorByLayer.Click

        If UpdateInhibit Then Exit Sub

        Dim i As Integer
        Dim gObj As GeometryEntity

        '*** set color to layer color ***
        If GetSelectionCount(gFile) = 0 Then
            lblObjectColor.Visible = False
        Else
            For i = 1 To UBound(gFile)
                If gFile(i).Selected Then
                    ' -(256 + 1) is the by-layer code that ShowObjectColor decodes.
                    gFile(i).Color = -(256 + 1)
                    gObj = gFile(i)
                End If
            Next i
            ShowObjectColor(gObj)
            frmMain.SetEditFlag(True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If

    End Sub

    Private Sub OptColorByType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optColorByType.Click

        If UpdateInhibit Then Exit Sub

        Dim i As Integer
        Dim gObj As GeometryEntity

        '*** set color to default type color ***
        If GetSelectionCount(gFile) = 0 Then
            lblObjectColor.Visible = False
        Else
            For i = 1 To UBound(gFile)
                If gFile(i).Selected Then
                    ' -(257 + 1) is the by-type code, which ShowObjectColor resolves to the PREFS
                    ' colour for the entity's type.
                    gFile(i).Color = -(257 + 1)
                    gObj = gFile(i)
                End If
            Next i
            ShowObjectColor(gObj)
            frmMain.SetEditFlag(True)
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If

    End Sub

    Private Sub LblObjectColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblObjectColor.Click

        If UpdateInhibit Then Exit Sub

        Dim i As Integer
        Dim ErrMsg As String

        On Error GoTo ERROR_HANDLER

        '*** bail out if nothing selected ***
        If GetSelectionCount(gFile) = 0 Then Exit Sub

        ' PickedColor is shared with the picker. It is seeded with the current swatch colour, and
        ' -1000 on return means no colour was chosen.
        PickedColor = ColorToLong(lblObjectColor.BackColor)
        frmColorPicker.ShowDialog()
        If PickedColor = -1000 Then Exit Sub

        lblObjectColor.BackColor = LongToColor(PickedColor)

        ' The picked colour is stored as a non-negative explicit value, so ShowObjectColor will
        ' treat it as a selected colour.
        For i = 1 To UBound(gFile)
            If gFile(i).Selected Then
                gFile(i).Color = PickedColor
            End If
        Next i

        frmMain.SetEditFlag(True)
        DrawViewport(VP, frmMain.Pic1, Nothing)

        Exit Sub

' Errors are logged with the procedure name and then ignored, so entities coloured before the
' error keep their new colour.
ERROR_HANDLER:
        ErrMsg = "Error in frmObjectProperties::LblObjectColor_Click!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(ErrMsg)
        Exit Sub

    End Sub

End Class
