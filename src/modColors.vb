' Converts colours between System.Drawing.Color values, packed RRGGBB Long values, hex strings and
' DXF colour codes, and applies the theme colours from PREFS to the main form and to each loaded
' dialog. Negative entity colours are resolved through the layer table, per-type preference
' colours or the DXFColors index table. Colour-dialog custom colours, the picker's last RGB values
' and named saved colours all persist through GetSetting and SaveSetting. Saved colours can be
' exported to and imported from JASC-PAL text files. The named-colour list must be filled by
' GetSystemColors before ColorName or IsSystemColor can find a match.
Option Compare Text

Module modColors
   ''' <summary>
   ''' Paints the UI in passes, one per theme preference: clThemeColor1 for form backgrounds, then
   ''' clThemeColor2 for menus, toolbars, buttons and status bars, then clThemeColor3 for tab pages,
   ''' then clThemeTextColor for ForeColor. A control set in more than one pass keeps the colour of
   ''' the later pass. frmMain is painted unconditionally; every other form is touched only when
   ''' IsFormLoaded reports it loaded.
   ''' </summary>
   Public Sub ApplyThemeColors()

      Dim tColor1 As Color = LongToColor(PREFS.clThemeColor1)
      Dim tColor4 As Color

      'Container Form
      frmMain.tbContainer.BackColor = tColor1
      frmMain.tbContainer.TopToolStripPanel.BackColor = tColor1
      frmMain.tbContainer.LeftToolStripPanel.BackColor = tColor1
      frmMain.tbContainer.RightToolStripPanel.BackColor = tColor1
      frmMain.tbContainer.BottomToolStripPanel.BackColor = tColor1

      'Drawing Form
      If IsFormLoaded(FrmEdit) Then
         FrmEdit.BackColor = tColor1
         ' Overwritten by the clThemeColor2 pass further down, so while FrmEdit is loaded it ends
         ' up with the second theme colour.
         FrmEdit.sBar.BackColor = SystemColors.Control
      End If

      If IsFormLoaded(FrmObjectProperties) Then FrmObjectProperties.BackColor = tColor1
      If IsFormLoaded(FrmColorPicker) Then FrmColorPicker.BackColor = tColor1
      If IsFormLoaded(frmSplash) Then frmSplash.BackColor = tColor1
      If IsFormLoaded(FrmPrintPreview) Then FrmPrintPreview.BackColor = tColor1
      If IsFormLoaded(frmPrinterSetup) Then frmPrinterSetup.BackColor = tColor1
      If IsFormLoaded(frmFind) Then frmFind.BackColor = tColor1
      If IsFormLoaded(frmGCodeSettings) Then frmGCodeSettings.BackColor = tColor1
      If IsFormLoaded(FrmLayers) Then FrmLayers.BackColor = tColor1
      If IsFormLoaded(frmRenumber) Then frmRenumber.BackColor = tColor1
      If IsFormLoaded(frmProgress) Then frmProgress.BackColor = tColor1
      If IsFormLoaded(FrmFontManager) Then FrmFontManager.BackColor = tColor1
      If IsFormLoaded(frmFontSelection) Then frmFontSelection.BackColor = tColor1
      If IsFormLoaded(frmPopupMsg) Then frmPopupMsg.BackColor = tColor1
      If IsFormLoaded(frm3DConnexionSetup) Then frm3DConnexionSetup.BackColor = tColor1
      If IsFormLoaded(FrmScriptEditor) Then FrmScriptEditor.BackColor = tColor1
      If IsFormLoaded(FrmPreferences) Then FrmPreferences.BackColor = tColor1

      tColor1 = LongToColor(PREFS.clThemeColor2)
      ' Lightened variant used for the sliders: the per-channel integer mean of white and
      ' clThemeColor2; for example, a theme colour of R32 G64 B96 gives R143 G159 B175.
      tColor4 = LongToColor(ColorAverage(ColorToLong(System.Drawing.Color.White), PREFS.clThemeColor2))

      'Mainmenu and toolbars
      With frmMain
         .MainMenu.BackColor = tColor1
         .tbFile.BackColor = tColor1
         .tbEdit.BackColor = tColor1
         .tsDrawMisc.BackColor = tColor1
         .tsDrawPoints.BackColor = tColor1
         .tsDrawLines.BackColor = tColor1
         .tsDrawRectangle.BackColor = tColor1
         .tsDrawCircle.BackColor = tColor1
         .tsDrawArc.BackColor = tColor1
         .tsDrawDimension.BackColor = tColor1
         .tbView.BackColor = tColor1
         .tbTools.BackColor = tColor1
         .tbTranslate.BackColor = tColor1
         .sBar.BackColor = tColor1
         ' Runs after the toolbar colours are set, so anything SetEditFlag changes on frmMain is
         ' applied on top of the new theme.
         .SetEditFlag(ProjectEditFlag)
      End With

      If IsFormLoaded(FrmPreferences) Then
         With FrmPreferences
            .MainMenuStrip.BackColor = tColor1
            .sldPointMarkerSize.BackColor = tColor4
            .sldPickDistance.BackColor = tColor4
            .sldZoomSpeed.BackColor = tColor4
            .sldArcResolution.BackColor = tColor4
            .sldArcFitTolerance.BackColor = tColor4
            .sldColinearTolerance.BackColor = tColor4
         End With
      End If

      'Child forms
      If IsFormLoaded(FrmEdit) Then
         With FrmEdit
            .MenuStrip1.BackColor = tColor1
            .ToolStrip1.BackColor = tColor1
            .sBar.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmGCodeSettings) Then
         With frmGCodeSettings
            .MainMenuStrip.BackColor = tColor1
            .BtnCancel.BackColor = tColor1
            .BtnOk.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmFind) Then
         With frmFind
            .btnCancel.BackColor = tColor1
            .btnFindNext.BackColor = tColor1
            .btnReplace.BackColor = tColor1
            .btnReplaceAll.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frm3DConnexionSetup) Then
         With frm3DConnexionSetup
            .sldAxis1.BackColor = tColor1
            .sldAxis2.BackColor = tColor1
            .sldAxis3.BackColor = tColor1
            .sldAxis4.BackColor = tColor1
            .sldAxis5.BackColor = tColor1
            .btnApply.BackColor = tColor1
            .btnCancel.BackColor = tColor1
            .btnDefaults.BackColor = tColor1
            .btnOk.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmLayers) Then
         With FrmLayers
            .ToolStrip1.BackColor = tColor1
            .tabMachiningSettings.BackColor = tColor1
            .tabDrillingSettings.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmFontManager) Then
         With FrmFontManager
            .MenuStrip1.BackColor = tColor1
            .StatusStrip1.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmFontSelection) Then
         With frmFontSelection
            .sBar.BackColor = tColor1
            .btnBrowse.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmColorPicker) Then
         With FrmColorPicker
            .btnCancel.BackColor = tColor1
            .btnCustomColor.BackColor = tColor1
            .btnOk.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmSplash) Then
         With frmSplash
            .btnOk.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmPrinterSetup) Then
         With frmPrinterSetup
            .btnOk.BackColor = tColor1
            .btnCancel.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmPrintPreview) Then
         With FrmPrintPreview
            .btnPrint.BackColor = tColor1
            .btnPrinterSetup.BackColor = tColor1
            .btnSave.BackColor = tColor1
            .btnCancel.BackColor = tColor1
            .sBar.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmProgress) Then
         With frmProgress
            .btnCancel.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(frmRenumber) Then
         With frmRenumber
            .btnCancel.BackColor = tColor1
            .btnRenumber.BackColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmScriptEditor) Then
         With FrmScriptEditor
            .tbScript.BackColor = tColor1
            .tbScript2.BackColor = tColor1
            .MenuStrip1.BackColor = tColor1
         End With
      End If

      tColor1 = LongToColor(PREFS.clThemeColor3)

      ' Assumes each tab control has at least four pages; indexes 0 to 3 are set one by one.
      If IsFormLoaded(FrmPreferences) Then
         FrmPreferences.SSTab1.TabPages(0).BackColor = tColor1
         FrmPreferences.SSTab1.TabPages(1).BackColor = tColor1
         FrmPreferences.SSTab1.TabPages(2).BackColor = tColor1
         FrmPreferences.SSTab1.TabPages(3).BackColor = tColor1
      End If
      If IsFormLoaded(frmGCodeSettings) Then
         frmGCodeSettings.ssTab1.TabPages(0).BackColor = tColor1
         frmGCodeSettings.ssTab1.TabPages(1).BackColor = tColor1
         frmGCodeSettings.ssTab1.TabPages(2).BackColor = tColor1
         frmGCodeSettings.ssTab1.TabPages(3).BackColor = tColor1
      End If

      ' From here on tColor1 holds the text colour, and only ForeColor properties are assigned.
      tColor1 = LongToColor(PREFS.clThemeTextColor)
      'Text colors
      With frmMain
         .MainMenu.ForeColor = tColor1
         .sBar.ForeColor = tColor1
      End With
      If IsFormLoaded(FrmEdit) Then
         With FrmEdit
            .ForeColor = tColor1
            .MainMenuStrip.ForeColor = tColor1
            .sBar.ForeColor = tColor1
         End With
      End If
      If IsFormLoaded(FrmFontManager) Then
         With FrmFontManager
            .ForeColor = tColor1
            .MainMenuStrip.ForeColor = tColor1
            .StatusStrip1.ForeColor = tColor1
         End With
      End If
      If IsFormLoaded(frmGCodeSettings) Then
         With frmGCodeSettings
            .ForeColor = tColor1
            .MainMenuStrip.ForeColor = tColor1
         End With
      End If
      If IsFormLoaded(FrmPreferences) Then
         With FrmPreferences
            .ForeColor = tColor1
            .MainMenuStrip.ForeColor = tColor1
         End With
      End If

      If IsFormLoaded(FrmObjectProperties) Then FrmObjectProperties.ForeColor = tColor1
      If IsFormLoaded(FrmLayers) Then FrmLayers.ForeColor = tColor1
      If IsFormLoaded(FrmColorPicker) Then FrmColorPicker.ForeColor = tColor1
      If IsFormLoaded(frmFind) Then frmFind.ForeColor = tColor1
      If IsFormLoaded(frmFontSelection) Then frmFontSelection.ForeColor = tColor1
      If IsFormLoaded(frmPopupMsg) Then frmPopupMsg.ForeColor = tColor1
      If IsFormLoaded(frmPrinterSetup) Then frmPrinterSetup.ForeColor = tColor1
      If IsFormLoaded(FrmPrintPreview) Then FrmPrintPreview.ForeColor = tColor1
      If IsFormLoaded(frmProgress) Then frmProgress.ForeColor = tColor1
      If IsFormLoaded(frmRenumber) Then frmRenumber.ForeColor = tColor1
      If IsFormLoaded(frmSplash) Then frmSplash.ForeColor = tColor1

   End Sub

   ''' <summary>
   ''' Builds "&amp;h" followed by two hex digits each for R, G and B, then a trailing "&amp;" (the
   ''' Long type suffix), so R10 G255 B0 gives "&amp;h0AFF00&amp;"; HexToColor reads this format
   ''' back. Alpha is dropped.
   ''' </summary>
   Public Function ColorToHex(iColor As Color) As String
      Dim tStr As String
      Dim tNewstr As String

      tNewstr = "&h"

      tStr = Hex(iColor.R)
      ' Hex of a byte is one or two digits, so a single digit gets a leading zero to keep each
      ' channel two characters wide.
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If
      tStr = Hex(iColor.G)
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If
      tStr = Hex(iColor.B)
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If
      tNewstr = tNewstr & "&"

      'Return the new string
      ColorToHex = tNewstr

   End Function

   ''' <summary>
   ''' Same padding as ColorToHex, but the channels are in B, G, R order after "&amp;H00" and there
   ''' is no suffix, so R10 G255 B0 gives "&amp;H0000FF0A". This matches the BGR integer layout of
   ''' ColorDialog.CustomColors, which is why GetCustomColors builds its defaults with it.
   ''' </summary>
   Public Function ColorToHexBGR(iColor As Color) As String
      Dim tStr As String
      Dim tNewstr As String

      tNewstr = "&H00"

      tStr = Hex(iColor.B)
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If
      tStr = Hex(iColor.G)
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If
      tStr = Hex(iColor.R)
      If tStr.Length = 2 Then
         tNewstr = tNewstr & tStr
      Else
         tNewstr = tNewstr & "0" & tStr
      End If

      'Return the new string
      ColorToHexBGR = tNewstr

   End Function

   ''' <summary>
   ''' Packs a colour as R*65536 + G*256 + B and ignores alpha; R1 G2 B3 gives 66051. This is the
   ''' Long layout every other routine here unpacks.
   ''' </summary>
   Public Function ColorToLong(iColor As Color) As Long
      Dim tNew As Long

      tNew = tNew + CLng(iColor.R) * 256& * 256&
      tNew = tNew + CLng(iColor.G) * 256&
      tNew = tNew + CLng(iColor.B)
      Return tNew

   End Function

   Public Sub ColorToRGB(iColor As Color, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)

      iR = iColor.R
      iG = iColor.G
      iB = iColor.B

   End Sub

   ''' <summary>
   ''' Unpacks a Long in the ColorToLong layout; the masked values are exact multiples of 65536 and
   ''' 256, so the division and CInt give whole channel values with no rounding.
   ''' </summary>
   Public Sub ColorToRGB(iColor As Long, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)

      iR = CInt((iColor And 16711680) / 65536)
      iG = CInt((iColor And 65280) / 256)
      iB = CInt(iColor And 255)

   End Sub

   ''' <summary>
   ''' Compares only the low 24 bits as three channels, so any bits above blue, green and red do not
   ''' affect the result.
   ''' </summary>
   Public Function SameColor(iColor1 As Long, iColor2 As Long) As Boolean
      Dim tR1 As Integer, tG1 As Integer, tB1 As Integer
      Dim tR2 As Integer, tG2 As Integer, tB2 As Integer

      ColorToRGB(iColor1, tR1, tG1, tB1)
      ColorToRGB(iColor2, tR2, tG2, tB2)
      If (tR1 = tR2 And tG1 = tG2 And tB1 = tB2) Then
         Return True
      Else
         Return False
      End If

   End Function

   ''' <summary>
   ''' CLng rounds the Double to the nearest whole number before the channels are extracted, so
   ''' fractional input does not fail.
   ''' </summary>
   Public Function DoubleToColor(iValue As Double) As Color
      Dim LiRed As Integer
      Dim LiGreen As Integer
      Dim LiBlue As Integer
      Dim tValue As Long

      tValue = CLng(iValue)

      'Extract the three colors from the number given
      LiRed = CInt(((tValue And 16711680) / 65536))
      LiGreen = CInt(((tValue And 65280) / 256&))
      LiBlue = CInt((tValue And 255))

      'Return a new color
      Return Color.FromArgb(LiRed, LiGreen, LiBlue)

   End Function

   ''' <summary>
   ''' Inverse of ColorToLong; 66051 gives R1 G2 B3. The result is always opaque, because FromArgb
   ''' with three arguments sets alpha to 255.
   ''' </summary>
   Public Function LongToColor(iValue As Long) As Color
      Dim LiRed As Integer
      Dim LiGreen As Integer
      Dim LiBlue As Integer

      'Extract the three colors from the number given
      LiRed = CInt(((iValue And 16711680) / 65536))
      LiGreen = CInt(((iValue And 65280) / 256&))
      LiBlue = CInt((iValue And 255))

      'Return a new color
      Return Color.FromArgb(LiRed, LiGreen, LiBlue)

   End Function

   ''' <summary>
   ''' The three channel helpers use the same masks as LongToColor, so Red(x), Green(x) and Blue(x)
   ''' together equal the channels of LongToColor(x).
   ''' </summary>
   Public Function Red(iValue As Long) As Integer
      Dim tRed As Integer

      tRed = CInt((iValue And 16711680) / 65536)
      Return tRed

   End Function

   Public Function Green(iValue As Long) As Integer
      Dim tGreen As Integer

      tGreen = CInt((iValue And 65280) / 256)
      Return tGreen

   End Function

   Public Function Blue(iValue As Long) As Integer
      Dim tBlue As Integer

      tBlue = CInt(iValue And 255)
      Return tBlue

   End Function

   ''' <summary>
   ''' Val reads "&amp;h" strings as hex, so "&amp;h0AFF00&amp;" from ColorToHex becomes 720640,
   ''' which unpacks to R10 G255 B0.
   ''' </summary>
   Public Function HexToColor(iString As String) As Color
      Dim LiRed As Integer
      Dim LiGreen As Integer
      Dim LiBlue As Integer
      Dim tValue As Double

      'Convert the string to a value
      tValue = Val(iString)

      'Extract the three colors from the number given
      LiRed = CInt(((CLng(tValue) And 16711680) / 65536))
      LiGreen = CInt(((CLng(tValue) And 65280) / 256&))
      LiBlue = CInt((CLng(tValue) And 255))

      'Return a new color
      Return Color.FromArgb(LiRed, LiGreen, LiBlue)

   End Function

   ''' <summary>
   ''' Fills cArray from index 1 with the distinct raw Color values of entities on enabled layers;
   ''' element 0 is unused. Values are stored as they appear on the entities, so negative BYLAYER,
   ''' BYBLOCK or index codes are kept as codes and are not resolved through GetColorValue.
   ''' </summary>
   Public Sub ExtractColors(ByRef cArray() As Long)
      Dim i As Long
      Dim j As Long
      Dim tColor As Long

      'Extracts a list of unique colors from the active drawing file

      ReDim cArray(0)

      ' gFile is walked from 1, so its element 0 is not read.
      For i = 1 To UBound(gFile)

         'If the layer is disabled, don't add the color to the list
         If DXFLayers(gFile(i).Layer).Enable Then
            tColor = gFile(i).Color
            ' Linear search of the colours found so far; when no match ends the loop early, j
            ' finishes at UBound + 1, which is exactly the next free slot used below.
            For j = 1 To UBound(cArray)
               If cArray(j) = tColor Then
                  Exit For
               End If
            Next
            If j > UBound(cArray) Then
               ReDim Preserve cArray(j)
               cArray(j) = tColor
            End If
         End If
      Next

   End Sub

   ''' <summary>
   ''' Resolves an entity's stored colour to a packed RGB Long. A negative value encodes -(code +
   ''' 1): -257 gives 256, which means BYLAYER; -258 gives 257, which means BYBLOCK; any other
   ''' negative value selects a DXFColors index, so -2 gives index 1. Non-negative values are
   ''' already packed RGB.
   ''' </summary>
   Public Function GetColorValue(gObj As GeometryEntity) As Long
      Dim tColor As Long

      If gObj.Color < 0 Then

         'Color is BYBLOCK OR BYLAYER
         tColor = Math.Abs(gObj.Color) - 1
         If tColor = 256 Then

            'Color is BYLAYER
            tColor = DXFLayers(gObj.Layer).Color
            ' A layer colour can itself be a negative index code; it is turned into a DXFColors
            ' index the same way, but is not checked again for BYLAYER or BYBLOCK.
            If tColor < 0 Then
               tColor = Math.Abs(tColor) - 1
               tColor = DXFColors(tColor)
            End If

         ElseIf tColor = 257 Then

            'Color is BYBLOCK
            Select Case gObj.Type
               Case entType.Rapid, entType.Feed
                  tColor = PREFS.clLineColor
               Case entType.CWArc
                  tColor = PREFS.clArcCWColor
               Case entType.CCWArc
                  tColor = PREFS.clArcCCWColor
               Case entType.Point
                  tColor = PREFS.clPointColor
            End Select

         Else

            'Color index used
            tColor = DXFColors(tColor)

         End If

      Else

         'Color value used
         tColor = gObj.Color

      End If

      'Return the color value
      Return tColor

   End Function

   ''' <summary>
   ''' Same decoding as GetColorValue, but for a bare colour and a numeric type (0 and 1 for lines,
   ''' 2 and 3 for arcs, 4 for points). BYLAYER uses the active layer instead of an entity's layer,
   ''' and the result is returned as a Color.
   ''' </summary>
   Public Function GetColorValue2(iColor As Long, iType As Integer) As Color
      Dim tColor As Long

      If iColor < 0 Then

         'Color is BYBLOCK OR BYLAYER
         tColor = Math.Abs(iColor) - 1
         If tColor = 256 Then

            'Color is BYLAYER
            tColor = DXFLayers(ActiveLayer).Color
            If tColor < 0 Then
               tColor = Math.Abs(tColor) - 1
               tColor = DXFColors(tColor)
            End If

         ElseIf tColor = 257 Then

            'Color is BYBLOCK
            Select Case iType
               Case 0, 1
                  tColor = PREFS.clLineColor
               Case 2
                  tColor = PREFS.clArcCWColor
               Case 3
                  tColor = PREFS.clArcCCWColor
               Case 4
                  tColor = PREFS.clPointColor
            End Select

         Else

            'Color index used
            tColor = DXFColors(tColor)

         End If

      Else

         'Color value used
         tColor = iColor

      End If

      'Return the color value
      Return LongToColor(tColor)

   End Function

   ''' <summary>
   ''' Returns the value given to new entities: the single preference colour, or the ColorByLayer or
   ''' ColorByType value. Any other DefaultColorType gives 0.
   ''' </summary>
   Public Function GetDefaultColor() As Long
      Dim tColor As Long

      Select Case PREFS.DefaultColorType
         Case 0 'Single Color
            tColor = PREFS.clDefaultColor
         Case 1 'ByLayer
            tColor = ColorByLayer
         Case 2 'ByBlock
            tColor = ColorByType
      End Select
      Return tColor

   End Function

   ''' <summary>
   ''' Returns the first index 0 to 255 whose DXFColors entry has the same RGB as iColor, or -1 when
   ''' none matches.
   ''' </summary>
   Public Function GetColorIndex(iColor As Long) As Long
      Dim tIndex As Long
      Dim tReturn As Long

      tReturn = 0

      For tIndex = 0 To 255
         If SameColor(iColor, DXFColors(tIndex)) Then
            tReturn = tIndex
            Exit For
         End If
      Next

      ' When the loop runs out without Exit For, tIndex is 256, which is how the no-match case is
      ' detected.
      If tIndex > 255 Then tReturn = -1

      'Return the new index
      Return tReturn

   End Function

   ''' <summary>
   ''' Averages each channel with integer division, so odd sums round down; white and R32 G64 B96
   ''' give R143 G159 B175.
   ''' </summary>
   Public Function ColorAverage(iColor1 As Long, iColor2 As Long) As Long
      Dim tRed1 As Integer, tRed2 As Integer
      Dim tGreen1 As Integer, tGreen2 As Integer
      Dim tBlue1 As Integer, tBlue2 As Integer
      Dim tColor As Long = 0

      'Extract Red Value
      tRed1 = CInt(((iColor1 And 16711680) / 65536))
      tRed2 = CInt(((iColor2 And 16711680) / 65536))
      tColor = tColor + CLng((tRed1 + tRed2) \ 2) * 65536

      'Extract Green Value
      tGreen1 = CInt((iColor1 And 65280) / 256&)
      tGreen2 = CInt((iColor2 And 65280) / 256&)
      tColor = tColor + ((tGreen1 + tGreen2) \ 2) * 256

      'Extract Blue Value
      tBlue1 = CInt(iColor1 And 255)
      tBlue2 = CInt(iColor2 And 255)
      tColor = tColor + (tBlue1 + tBlue2) \ 2

      'Return the new color
      Return tColor

   End Function

   ''' <summary>
   ''' Shows a colour dialog seeded with currentColor and the custom colours stored under strName,
   ''' and returns the chosen colour as a packed Long. On any result other than OK it returns 0,
   ''' which is also black, so callers must check bCancel. bCancel is set True only for Cancel; for
   ''' other non-OK results it keeps its previous value.
   ''' </summary>
   Public Function SelectColor(strName As String, currentColor As Long, ByRef bCancel As Boolean) As Long
      Dim cdlg As ColorDialog
      Dim tColor As Color

      'Get a new color

      Dim iResult As DialogResult

      cdlg = New ColorDialog

      tColor = LongToColor(currentColor)

      'Read the Custom Colors
      GetCustomColors(strName, cdlg)

      cdlg.Color = tColor

      iResult = cdlg.ShowDialog

      'Save the Custom Colors
      SaveCustomColors(strName, cdlg)

      If iResult = DialogResult.OK Then
         tColor = cdlg.Color
         bCancel = False
         Return ColorToLong(tColor)
      Else
         If iResult = DialogResult.Cancel Then bCancel = True
         Return 0
      End If

   End Function

   ''' <summary>
   ''' Reads a comma-separated list of hex custom colours for strName and puts it into the dialog.
   ''' When no setting exists, 16 defaults in ColorToHexBGR format are used. On any conversion
   ''' error, the error is logged and the dialog keeps its own custom colours, because the array is
   ''' assigned only after every entry has converted.
   ''' </summary>
   Public Sub GetCustomColors(strName As String, ByRef iCdlg As ColorDialog)
      On Error GoTo L0

      Dim tDefValue As String
      Dim tStr As String
      Dim tSplit() As String
      Dim i As Integer
      Dim tColors(0) As Integer

      'Get the custom colors as a string
      tDefValue = ""
      tDefValue = tDefValue & ColorToHexBGR(Color.SteelBlue) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Teal) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Tan) & ","
      tDefValue = tDefValue & "&H00F4E7DC,"
      tDefValue = tDefValue & "&H002C0802,"
      tDefValue = tDefValue & "&H00F2F2F2,"
      tDefValue = tDefValue & "&H00333333,"
      tDefValue = tDefValue & "&H00008B00,"
      tDefValue = tDefValue & ColorToHexBGR(Color.SteelBlue) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Yellow) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.AntiqueWhite) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Brown) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.DarkGreen) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Maroon) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.LimeGreen) & ","
      tDefValue = tDefValue & ColorToHexBGR(Color.Teal)

      ' Uses the same application, section and key as SaveCustomColors, so each strName keeps its
      ' own set of custom colours.
      tStr = GetSetting("SketchNC.v1", "Display", "Custom Colors_" & strName, tDefValue)

      'Copy the RGB values into an array
      tSplit = Split(tStr, ",")
      ' Sized to the number of comma-separated entries, so the list is not limited to 16 values.
      ReDim tColors(UBound(tSplit))
      For i = 0 To UBound(tSplit)
         tColors(i) = CInt(modEvalExpression.Base16To10(tSplit(i)))
      Next

      'If there are custom colors, Set the color dialog values to our custom colors
      If Not tStr = "" Then iCdlg.CustomColors = tColors

      Exit Sub
L0:
      AddToErrorLog("Error in modColors::GetCustomColors!  " & Err.Number & ", " & Err.Description)
   End Sub

   ''' <summary>
   ''' Writes the dialog's custom colours as comma-separated "&amp;H"-prefixed hex values under the
   ''' key that GetCustomColors reads, with no trailing comma. Errors are logged and nothing is
   ''' saved.
   ''' </summary>
   Public Sub SaveCustomColors(strName As String, iCdlg As ColorDialog)
      On Error GoTo L0

      Dim tColors() As Integer
      Dim tStr As String
      Dim i As Integer

      'Save the custom colors
      'The string of RGB values
      tColors = iCdlg.CustomColors
      tStr = ""
      For i = 0 To UBound(tColors)
         tStr = tStr & "&H" & modEvalExpression.Base10To16(tColors(i), -1)
         If Not i = UBound(tColors) Then
            tStr = tStr & ","
         End If
      Next
      SaveSetting("SketchNC.v1", "Display", "Custom Colors_" & strName, tStr)
      Exit Sub
L0:
      AddToErrorLog("Error in modColors::SaveCustomColors!  " & Err.Number & ", " & Err.Description)
   End Sub

   ''' <summary>
   ''' A named colour and its value, for the picker's list of system colours.
   ''' </summary>
   Public Structure SystemColorEntry
      Public Name As String
      Public Color As Color
   End Structure

   ' 1-based; filled by GetSystemColors.
   Public MySystemColors() As SystemColorEntry

   ' The last colour the picker showed, kept in the settings.
   Public Property RedValue() As Integer
      Get
         ' Val returns 0 for a missing or non-numeric setting, and its Double result is converted
         ' to Integer; every Get reads the setting again, with no caching.
         RedValue = Val(GetSetting(RegT, "Color Picker", "Red", "0"))
      End Get
      Set(value As Integer)
         SaveSetting(RegT, "Color Picker", "Red", CStr(value))
      End Set
   End Property

   Public Property GreenValue() As Integer
      Get
         GreenValue = Val(GetSetting(RegT, "Color Picker", "Green", "0"))
      End Get
      Set(value As Integer)
         SaveSetting(RegT, "Color Picker", "Green", CStr(value))
      End Set
   End Property

   Public Property BlueValue() As Integer
      Get
         BlueValue = Val(GetSetting(RegT, "Color Picker", "Blue", "0"))
      End Get
      Set(value As Integer)
         SaveSetting(RegT, "Color Picker", "Blue", CStr(value))
      End Set
   End Property

   Public ReadOnly Property strPaletteFolder() As String
      Get
         ' Built on each read from myDataFolder; whether the folder exists is not checked here.
         strPaletteFolder = myDataFolder & "\Palettes"
      End Get
   End Property

   ''' <summary>
   ''' Two hex digits for a channel value 0 to 255, 10 gives "0A".
   ''' </summary>
   Public Function AsHex(iValue As Integer) As String
      ' Right keeps only the last two hex digits, so a single digit gets a leading zero, and a
      ' value above 255 such as 300 ("12C") becomes "2C".
      Return Right("0" & Hex(iValue), 2)
   End Function

   ''' <summary>
   ''' Perceived brightness 0 to 255 of a packed RGB colour, weighting green most and blue least.
   ''' </summary>
   Public Function ColorBrightness(iColor As Long) As Integer
      ' Weights are in thousandths and sum to 1000, so the result stays within 0 to 255; pure
      ' green (0, 255, 0) gives 149685 \ 1000 = 149.
      Return (Red(iColor) * 299 + Green(iColor) * 587 + Blue(iColor) * 114) \ 1000
   End Function

   ''' <summary>
   ''' The name of the first system colour with the same R, G and B, else "RRGGBB" in hex.
   ''' </summary>
   Public Function ColorName(iColor As Color) As String
      ' Depends on GetSystemColors having filled MySystemColors first; an index of 0 means no
      ' named colour matched.
      Dim idx As Integer = IsSystemColor(iColor)
      If idx > 0 Then Return MySystemColors(idx).Name
      ' Example: R1 G2 B3 that matches no named colour gives "010203".
      Return AsHex(iColor.R) & AsHex(iColor.G) & AsHex(iColor.B)
   End Function

   ''' <summary>
   ''' Fills MySystemColors from 1 with the named opaque colours (AliceBlue to YellowGreen);
   ''' the desktop theme colours (Control, Window ...) are left out.
   ''' </summary>
   Public Sub GetSystemColors()
      Dim tColor As Color

      ' Element 0 is a placeholder, so names start at index 1 and 0 can mean "not found" in
      ' IsSystemColor.
      ReDim MySystemColors(0)
      For Each kc As KnownColor In [Enum].GetValues(GetType(KnownColor))
         tColor = Color.FromKnownColor(kc)
         ' A=255 excludes the transparent known colour, and IsSystemColor excludes the desktop
         ' theme colours.
         If Not tColor.IsSystemColor And tColor.A = 255 Then
            ReDim Preserve MySystemColors(UBound(MySystemColors) + 1)
            MySystemColors(UBound(MySystemColors)).Name = tColor.Name
            MySystemColors(UBound(MySystemColors)).Color = tColor
         End If
      Next
   End Sub

   ''' <summary>
   ''' Index in MySystemColors of the first entry with the same R, G and B, or 0 when none.
   ''' </summary>
   Public Function IsSystemColor(iColor As Color) As Integer
      ' Returns the first match in enumeration order; named colours with identical RGB, such as
      ' Aqua and Cyan, always resolve to the earlier one.
      For i As Integer = 1 To UBound(MySystemColors)
         With MySystemColors(i).Color
            If .R = iColor.R And .G = iColor.G And .B = iColor.B Then Return i
         End With
      Next
      Return 0
   End Function

   ''' <summary>
   ''' Names of the saved colours from index 1 (element 0 unused), or with IncludeValue their values
   ''' ("RR,GG,BB").
   ''' </summary>
   Public Function GetSavedColors(IncludeValue As Boolean) As String()
      Dim allsettings(,) As String
      Dim tList(0) As String

      ' GetAllSettings gives a two-column array (name in column 0, value in column 1), or Nothing
      ' when the section has no entries.
      allsettings = GetAllSettings(RegT, "Saved Colors")
      If Not IsNothing(allsettings) Then
         ' One extra slot so results start at index 1; with no saved colours, the single-element
         ' array has UBound 0 and callers' loops from 1 do nothing.
         ReDim tList(UBound(allsettings) + 1)
         For i As Integer = 0 To UBound(allsettings)
            tList(i + 1) = allsettings(i, If(IncludeValue, 1, 0))
         Next
      End If
      Return tList
   End Function

   ''' <summary>
   ''' Writing an existing name replaces its value, so two colours with the same name leave only the
   ''' later one.
   ''' </summary>
   Public Sub CreateSavedColor(strName As String, strValue As String)
      SaveSetting(RegT, "Saved Colors", strName, strValue)
   End Sub

   Public Sub DeleteSavedColor(strName As String)
      ' Checked first so that removing a name that is not saved does nothing instead of raising an
      ' error.
      If modMain.RegSettingExists(RegT, "Saved Colors", strName) Then DeleteSetting(RegT, "Saved Colors", strName)
   End Sub

   Public Sub DeleteAllSavedColors()
      ' The names are collected before any deletion, so the loop does not depend on the section
      ' changing as entries are removed.
      Dim tNames() As String = GetSavedColors(False)
      For i As Integer = 1 To UBound(tNames)
         DeleteSetting(RegT, "Saved Colors", tNames(i))
      Next
   End Sub

   ''' <summary>
   ''' Reads a JASC-PAL text palette (a "JASC-PAL" line, a version line, a count line, then one
   ''' "R G B" line per colour) into the saved colours, after removing the saved ones when
   ''' ReplaceSaved is True.
   ''' </summary>
   Public Sub LoadColorPalette(strFileName As String, ReplaceSaved As Boolean)
      On Error GoTo L0

      Dim tLines() As String
      Dim tRGB() As String
      Dim tColor As Color
      Dim i As Integer

      ' The whole file is read before ReplaceSaved clears anything, so a missing file leaves the
      ' saved colours untouched.
      tLines = System.IO.File.ReadAllLines(strFileName)
      If ReplaceSaved Then DeleteAllSavedColors()
      ' Starts at index 3 to skip the three header lines; the count line is not used, so every
      ' remaining line is read.
      For i = 3 To UBound(tLines)
         tRGB = Split(Trim(tLines(i)), " ")
         ' Lines with fewer than three space-separated fields, such as blank lines, are skipped.
         If UBound(tRGB) >= 2 Then
            ' A channel value outside 0 to 255 makes FromArgb raise an error, which goes to L0;
            ' colours saved before that line stay saved.
            tColor = Color.FromArgb(Val(tRGB(0)), Val(tRGB(1)), Val(tRGB(2)))
            ' The key is the named colour or the "RRGGBB" hex from ColorName, and the value is
            ' "RR,GG,BB"; for example, "1 2 3" stores "010203" as "01,02,03", unless a named
            ' colour has that RGB.
            CreateSavedColor(ColorName(tColor), AsHex(tColor.R) & "," & AsHex(tColor.G) & "," & AsHex(tColor.B))
         End If
      Next
      Exit Sub
L0:
      AddToErrorLog("Error in modColors::LoadColorPalette!  " & Err.Number & ", " & Err.Description)
   End Sub

   ''' <summary>
   ''' Writes the saved colours as a JASC-PAL text palette, the format LoadColorPalette reads.
   ''' </summary>
   Public Sub SaveColorPalette(strFileName As String)
      On Error GoTo L0

      Dim tValues() As String = GetSavedColors(True)
      Dim tStr As String
      Dim i As Integer

      ' The third header line is the number of saved colours, because GetSavedColors leaves
      ' element 0 empty.
      tStr = "JASC-PAL" & vbCrLf & "0100" & vbCrLf & UBound(tValues) & vbCrLf
      For i = 1 To UBound(tValues)
         ' Relies on the "RR,GG,BB" value layout, taking two characters at positions 1, 4 and 7;
         ' "0A,FF,00" is written as "10 255 0".
         tStr = tStr & Val("&H" & Mid(tValues(i), 1, 2)) & " " & Val("&H" & Mid(tValues(i), 4, 2)) & " " & Val("&H" & Mid(tValues(i), 7, 2)) & vbCrLf
      Next
      System.IO.File.WriteAllText(strFileName, tStr)
      Exit Sub
L0:
      AddToErrorLog("Error in modColors::SaveColorPalette!  " & Err.Number & ", " & Err.Description)
   End Sub

End Module
