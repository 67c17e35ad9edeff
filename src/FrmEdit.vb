Imports System.IO

Public Class FrmEdit

    ''' <summary>
    ''' The .nc file the program was last opened from or saved to; empty for a new program.
    ''' </summary>
    Private NCFileName As String = ""

    ''' <summary>
    ''' The editor font is rebuilt from the saved settings each time the form loads, and ForeColor
    ''' is set after ApplyThemeColors.
    ''' </summary>
    Private Sub FrmEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fStyle As FontStyle = FontStyle.Regular

        RestoreFormPosition(Me)
        ApplyThemeColors()

        ' FontStyle.Regular is zero, so each flag is ORed in separately: with both set the font is
        ' Bold Or Italic, and with neither it stays Regular.
        If CurCFG.Editor_FontBold Then fStyle = fStyle Or FontStyle.Bold
        If CurCFG.Editor_FontItalic Then fStyle = fStyle Or FontStyle.Italic
        rtPgm.Font = New Font(CurCFG.Editor_FontName, CurCFG.Editor_FontSize, fStyle)
        rtPgm.ForeColor = LongToColor(CurCFG.Editor_FontColor)
    End Sub

    ''' <summary>
    ''' The main form's "show NC program" menu tick is cleared here, so it stays in step with this
    ''' window.
    ''' </summary>
    Private Sub FrmEdit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
        frmMain.MnuViewShowNCProgram.Checked = False
    End Sub

#Region "File"

    ''' <summary>
    ''' Clearing NCFileName makes the next Save go through Save As and ask for a name.
    ''' </summary>
    Private Sub MnuFileNew_Click(sender As Object, e As EventArgs) Handles MnuFileNew.Click, tbFileNew.Click
        rtPgm.Clear()
        NCFileName = ""
        Me.Text = "NC Program"
    End Sub

    Private Sub MnuFileOpen_Click(sender As Object, e As EventArgs) Handles MnuFileOpen.Click, tbFileOpen.Click
        Dim dlg As New OpenFileDialog With {
            .Filter = "NC Files (*.nc)|*.nc|All Files (*.*)|*.*",
            .Title = "Open NC Program"
        }
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The file is read as plain text, so its content is taken literally and never parsed as
        ' RTF; colouring is then added only inside the control.
        rtPgm.LoadFile(dlg.FileName, RichTextBoxStreamType.PlainText)
        ColorizeProgram(rtPgm)
        NCFileName = dlg.FileName
        Me.Text = "NC Program - " & GetFileName(NCFileName)
    End Sub

    ''' <summary>
    ''' A program that has never been saved has no name yet, so Save passes its own sender and
    ''' arguments on to Save As.
    ''' </summary>
    Private Sub MnuFileSave_Click(sender As Object, e As EventArgs) Handles MnuFileSave.Click, tbFileSave.Click
        If NCFileName = "" Then
            MnuFileSaveAs_Click(sender, e)
        Else
            ' PlainText saving writes only the characters, so the colours set by ColorizeProgram
            ' never reach the .nc file.
            rtPgm.SaveFile(NCFileName, RichTextBoxStreamType.PlainText)
        End If
    End Sub

    Private Sub MnuFileSaveAs_Click(sender As Object, e As EventArgs) Handles MnuFileSaveAs.Click
        Dim dlg As New SaveFileDialog With {
            .Filter = "NC Files (*.nc)|*.nc|All Files (*.*)|*.*",
            .Title = "Save NC Program",
            .FileName = NCFileName
        }
        ' On cancel, NCFileName and the window title are left as they were.
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The name is stored before the write, so it holds the new path even if SaveFile throws.
        NCFileName = dlg.FileName
        rtPgm.SaveFile(NCFileName, RichTextBoxStreamType.PlainText)
        Me.Text = "NC Program - " & GetFileName(NCFileName)
    End Sub

#End Region

#Region "Edit"

    Private Sub MnuEditCut_Click(sender As Object, e As EventArgs) Handles MnuEditCut.Click
        rtPgm.Cut()
    End Sub

    Private Sub MnuEditCopy_Click(sender As Object, e As EventArgs) Handles MnuEditCopy.Click
        rtPgm.Copy()
    End Sub

    Private Sub MnuEditPaste_Click(sender As Object, e As EventArgs) Handles MnuEditPaste.Click
        rtPgm.Paste()
    End Sub

    ''' <summary>
    ''' frmFind holds both the find and the replace text, so Find and Replace open the same form.
    ''' </summary>
    Private Sub MnuEditFind_Click(sender As Object, e As EventArgs) Handles MnuEditFind.Click, MnuEditReplace.Click, tbEditFind.Click
        ShowForm(frmFind)
    End Sub

    Private Sub MnuEditFindNext_Click(sender As Object, e As EventArgs) Handles MnuEditFindNext.Click
        ' Find Next needs the search text that frmFind holds; if that form is not loaded there is
        ' nothing to search for, so it is opened instead.
        If IsFormLoaded(frmFind) Then
            frmFind.FindNext(rtPgm)
        Else
            ShowForm(frmFind)
        End If
    End Sub

#End Region

#Region "Format"

    Private Sub MnuFormatRenumber_Click(sender As Object, e As EventArgs) Handles MnuFormatRenumber.Click
        ShowForm(frmRenumber)
    End Sub

    ''' <summary>
    ''' Each Format command rewrites rtPgm in place through a shared helper; this form keeps no copy
    ''' of the text.
    ''' </summary>
    Private Sub MnuFormatAddSpaces_Click(sender As Object, e As EventArgs) Handles MnuFormatAddSpaces.Click
        Format_AddSpaces(rtPgm)
    End Sub

    Private Sub MnuFormatRemoveSpaces_Click(sender As Object, e As EventArgs) Handles MnuFormatRemoveSpaces.Click
        Format_RemovesSpaces(rtPgm)
    End Sub

    Private Sub MnuFormatAllCaps_Click(sender As Object, e As EventArgs) Handles MnuFormatAllCaps.Click
        Format_AllCaps(rtPgm)
    End Sub

    Private Sub MnuFormatRemoveComments_Click(sender As Object, e As EventArgs) Handles MnuFormatRemoveComments.Click
        Format_RemoveComments(rtPgm)
    End Sub

#End Region

#Region "G-Code"

    Private Sub MnuGCodeSettings_Click(sender As Object, e As EventArgs) Handles MnuGCodeSettings.Click
        ShowForm(frmGCodeSettings)
    End Sub

    ''' <summary>
    ''' ConvertToGCode(False, False) converts every entity on every enabled layer.
    ''' </summary>
    Private Sub MnuGCodeConvertAll_Click(sender As Object, e As EventArgs) Handles MnuGCodeConvertAll.Click, tbGCodeConvertAll.Click
        ConvertToGCode(False, False)
    End Sub

    ''' <summary>
    ''' With bActiveLayer set, only the active layer is converted, whether or not it is enabled.
    ''' </summary>
    Private Sub MnuGCodeConvertActiveLayer_Click(sender As Object, e As EventArgs) Handles MnuGCodeConvertActiveLayer.Click
        ConvertToGCode(True, False)
    End Sub

    ''' <summary>
    ''' With bSelected set, only the selected entities are taken, and only from enabled layers.
    ''' </summary>
    Private Sub MnuGCodeConvertSelected_Click(sender As Object, e As EventArgs) Handles MnuGCodeConvertSelected.Click
        ConvertToGCode(False, True)
    End Sub

    ''' <summary>
    ''' Writes the header, then for each enabled layer (or the active layer only) the tool change
    ''' code and its entities (or its selected entities only) as G-code, then the footer. Lines
    ''' with a depth (V-carve paths) go to VCarveGeometryToGCode, the rest to GeometryToGCode, or
    ''' to GeometryToGCodeZStep when the layer steps down in three-axis output. Block numbers run
    ''' on through the whole program. A ^M in the header, footer or tool change code is a line
    ''' break.
    ''' </summary>
    Private Sub ConvertToGCode(bActiveLayer As Boolean, bSelected As Boolean)
        ' sOut collects the whole program, which replaces the editor text only at the end.
        Dim sOut As String = ""
        Dim lFile() As GeometryEntity
        Dim nFile() As GeometryEntity
        Dim vFile() As GeometryEntity
        Dim iLayer As Integer
        Dim iObj As Integer
        ' The generators set the shared number format vF to the G-code decimals.
        Dim sVF As String = vF

        ' Block numbering is reset once for the whole conversion, not once per layer.
        BlockNumInit()

        ' Each ^M becomes a CRLF and the block gets one more CRLF of its own; for example
        ' "G21^MG90" gives the two lines "G21" and "G90".
        If PosT.GHeader <> "" Then sOut &= Replace(PosT.GHeader, "^M", vbCrLf) & vbCrLf

        For iLayer = 0 To UBound(DXFLayers)
            ' When bActiveLayer is False, the Enable flag decides; when it is True, Enable is
            ' ignored and only the index is compared.
            If (bActiveLayer And iLayer = ActiveLayer) Or (Not bActiveLayer And DXFLayers(iLayer).Enable) Then
                ' Slot 0 is a placeholder and the copy helpers add entities from index 1 up, so
                ' UBound(lFile) > 0 means the layer has at least one entity to convert.
                ReDim lFile(0)
                If bSelected Then
                    CopySelected(gFile, lFile, iLayer)
                Else
                    CopyGeometry(gFile, lFile, iLayer)
                End If

                ' A layer with nothing to convert writes no tool change code.
                If UBound(lFile) > 0 Then
                    ReDim nFile(0)
                    ReDim vFile(0)
                    For iObj = 1 To UBound(lFile)
                        ' A line with Z from 0 to -0.1 goes to vFile, and a line with Z 0 at both
                        ' ends goes to nFile; arcs and all other entity types go to nFile whatever
                        ' their Z.
                        If lFile(iObj).IsLine And (lFile(iObj).StartPt.Z <> 0 Or lFile(iObj).EndPt.Z <> 0) Then
                            ReDim Preserve vFile(UBound(vFile) + 1)
                            vFile(UBound(vFile)) = lFile(iObj)
                        Else
                            ReDim Preserve nFile(UBound(nFile) + 1)
                            nFile(UBound(nFile)) = lFile(iObj)
                        End If
                    Next

                    ' GLayer must hold this layer's settings before the Z-step test below.
                    GLayer = DXFLayers(iLayer).GSettings
                    ValidateGCodeSettings(iLayer)

                    ' The tool change code comes once per layer, before both its normal and its
                    ' V-carve output.
                    If PosT.ToolChangeCode <> "" Then sOut &= Replace(PosT.ToolChangeCode, "^M", vbCrLf) & vbCrLf

                    If UBound(nFile) > 0 Then
                        ' Z stepping needs both the layer's EnableZStep and three-axis output; if
                        ' either is off, the plain generator is used.
                        If GLayer.EnableZStep And PosT.ThreeAxisOutput Then
                            sOut &= GeometryToGCodeZStep(nFile)
                        Else
                            sOut &= GeometryToGCode(nFile)
                        End If
                    End If
                    ' A layer's V-carve paths always come after its other paths.
                    If UBound(vFile) > 0 Then sOut &= VCarveGeometryToGCode(vFile)
                End If
            End If
        Next

        If PosT.GFooter <> "" Then sOut &= Replace(PosT.GFooter, "^M", vbCrLf) & vbCrLf

        ' vF goes back to the format it had on entry, so number display elsewhere is unaffected by
        ' the G-code decimals.
        vF = sVF

        ' The generated program replaces whatever the editor held, and NCFileName is not changed,
        ' so Save writes it to the last file used.
        rtPgm.Text = sOut
        ColorizeProgram(rtPgm)
    End Sub

#End Region

End Class
