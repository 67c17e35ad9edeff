' Shows the current viewport as a page preview in picPreview and prints it or saves it as a
' bitmap. On load, the default printer's page settings fill the shared AppPrintSettings. The Shown
' and Resize events then size picPreview to the page's shape, recreate PrintBMP, rescale a copy of
' the viewport and draw it. Printer setup updates AppPrintSettings and reapplies it to
' myPrinterSettings and myPageSettings. Print builds a PrintDocument whose PrintPage handler
' redraws the viewport at paper size onto the printer graphics and then restores the on-screen
' layout.
Imports System.Drawing.Printing

Public Class FrmPrintPreview

    ' viewport
    Private pVP As dViewport
    ''' <summary>
    ''' WithEvents lets myDoc_PrintPage handle each new document that BtnPrint_Click assigns here.
    ''' </summary>
    Private WithEvents myDoc As System.Drawing.Printing.PrintDocument
    Private myPageSettings As System.Drawing.Printing.PageSettings
    Private myPrinterSettings As System.Drawing.Printing.PrinterSettings
    ''' <summary>
    ''' Holds the default printer's page size in inches, captured once on load.
    ''' </summary>
    Private DefaultPaperSize As dPoint
    '=========================================================================

    Private Sub FrmPrintPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error during load skips the remaining setup, including the first draw, and exits
        ' quietly.
        On Error GoTo ErrHandler

        RestoreFormPosition(Me)
        ApplyThemeColors()

        'get default printer
        myPageSettings = New System.Drawing.Printing.PageSettings
        myPrinterSettings = New System.Drawing.Printing.PrinterSettings
        ' The default printer is found by setting each installed name on myPrinterSettings and
        ' testing IsDefaultPrinter; the first match wins. With no match, AppPrintSettings keeps
        ' its earlier values.
        If PrinterSettings.InstalledPrinters.Count > 0 Then
            Dim listPrinter As String
            For Each listPrinter In PrinterSettings.InstalledPrinters
                myPrinterSettings.PrinterName = listPrinter
                If myPrinterSettings.IsDefaultPrinter = True Then
                    myPageSettings = myPrinterSettings.DefaultPageSettings
                    With AppPrintSettings
                        .PrinterName = listPrinter
                        .Color = myPageSettings.Color
                        .numCopies = 1
                        If myPageSettings.Landscape = True Then ' orientation = 2
                            .Orientation = 2
                            ' PaperSize is in hundredths of an inch, so PageSize ends up in
                            ' inches. Letter at 850 x 1100 becomes 8.5 x 11; X stays the paper
                            ' width, as the printer setup stores it: the preview and the print
                            ' swap X and Y for landscape.
                            .PageSize.X = myPageSettings.PaperSize.Width / 100
                            .PageSize.Y = myPageSettings.PaperSize.Height / 100
                        Else ' orientation = 1
                            .Orientation = 1
                            .PageSize.X = myPageSettings.PaperSize.Width / 100
                            .PageSize.Y = myPageSettings.PaperSize.Height / 100
                        End If
                    End With
                    DefaultPaperSize = AppPrintSettings.PageSize
                    Exit For
                End If
            Next listPrinter
        End If

        'clear viewport
        pVP = New dViewport
        'preview VP on screen like user would see it
        pVP = VP
        ' Fits pVP to picPreview before the first draw.
        SetScale(pVP, picPreview)

        DrawViewport(pVP, picPreview, Nothing)

Cleanup:
        Exit Sub

ErrHandler:
        Resume Cleanup
    End Sub

    Private Sub FrmPrintPreview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
        ' Load drew the preview into the main view's bitmap; the main view is drawn again.
        DrawViewport(VP, frmMain.Pic1)
    End Sub

    Private Sub FrmPrintPreview_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown fires once the form is visible, so Form_Resize's Visible check passes here; resize
        ' events raised before that are ignored.
        Form_Resize()
    End Sub

    Private Sub FrmPrintPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Form_Resize()
    End Sub

    Private Sub Form_Resize()
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim dPageRatio As Double

        ' forget if minimized
        If WindowState = FormWindowState.Minimized Then Exit Sub
        ' or form not visible yet
        If Me.Visible = False Then Exit Sub

        ' size picPreview based on current page setup
        ' get ratio
        If AppPrintSettings.PageSize.X = 0.0# Or AppPrintSettings.PageSize.Y = 0.0# Then Exit Sub

        ' dPageRatio is the width over the height of the page as it appears. Portrait Letter gives
        ' 8.5 / 11 ≈ 0.773, and landscape gives 11 / 8.5 ≈ 1.294.
        If AppPrintSettings.Orientation = 1 Then ' printing portrait
            dPageRatio = AppPrintSettings.PageSize.X / AppPrintSettings.PageSize.Y
        ElseIf AppPrintSettings.Orientation = 2 Then ' landscape
            dPageRatio = AppPrintSettings.PageSize.Y / AppPrintSettings.PageSize.X
        End If
        ' set up size which will look like preview page
        iWidth = Me.Width - 40
        iHeight = CInt(iWidth / dPageRatio)
        If iHeight > sBar.Top - 45 Then
            iHeight = sBar.Top - 45
            iWidth = CInt(iHeight * dPageRatio)
        End If
        ' A page limited by width sits at left 5 and is centred vertically above the status bar. A
        ' page limited by height is centred horizontally at top 45.
        If iWidth = Me.Width - 40 Then
            iLeft = 5
            iTop = CInt(((sBar.Top + 40) / 2) - (iHeight / 2))
        Else
            iLeft = CInt((Me.Width / 2) - (iWidth / 2 + 7))
            iTop = 45
        End If
        ' Heights of 100 px or less keep picPreview's previous bounds, and the buffer and drawing
        ' below use those bounds.
        If iHeight > 100 Then
            picPreview.Left = iLeft
            picPreview.Width = iWidth
            picPreview.Top = iTop
            picPreview.Height = iHeight
        End If
        picPreview.Refresh()
        ' reset print buffer to larger size
        PrintBMP = New Bitmap(picPreview.Width, picPreview.Height)
        'preview VP on screen like it will appear
        SetPreviewScale()
        PrintViewport(pVP, picPreview, Nothing)

    End Sub

    ''' <summary>
    ''' Widens the viewport's world window to picPreview's aspect around the same centre CP, so the
    ''' original window stays fully visible. It then derives the scales: a 100 x 50 window in a 400
    ''' x 400 picture becomes 100 x 100, with Scale 4 and PixelScale 0.25.
    ''' </summary>
    Private Sub SetPreviewScale()
        Dim dPageScreenRatio As Double
        Dim fWidth As Single
        Dim fHeight As Single

        On Error GoTo ErrHandler
        pVP = VP
        pVP.pxWidth = picPreview.Width
        pVP.pxHeight = picPreview.Height

        ' scale to fit pbuffer
        fWidth = pVP.Width : fHeight = pVP.Height
        ' A window narrower than the picture keeps its height and gains width; otherwise it keeps
        ' its width and gains height.
        If fWidth / fHeight < pVP.pxWidth / pVP.pxHeight Then
            dPageScreenRatio = picPreview.Width / picPreview.Height
            pVP.Height = fHeight
            pVP.Width = CSng(fHeight * dPageScreenRatio)
        Else
            dPageScreenRatio = picPreview.Height / picPreview.Width
            pVP.Width = fWidth
            pVP.Height = CSng(fWidth * dPageScreenRatio)
        End If
        ' The edges are rebuilt around the unchanged centre CP.
        pVP.Left = CSng(pVP.CP.X - pVP.Width * 0.5)
        pVP.Top = CSng(pVP.CP.Y - pVP.Height * 0.5)
        pVP.Right = pVP.Left + pVP.Width
        pVP.Bottom = pVP.Top + pVP.Height
        pVP.pxWidth = picPreview.Width
        pVP.pxHeight = picPreview.Height
        pVP.Scale = CDbl(picPreview.Width / pVP.Width)
        pVP.PixelScale = pVP.Width / pVP.pxWidth
        ' The VP point is the pixel centre of picPreview.
        pVP.VP.X = CSng(picPreview.Width * 0.5)
        pVP.VP.Y = CSng(picPreview.Height * 0.5)

Cleanup:
        Exit Sub
ErrHandler:
        ' On error, pVP is reset to picPreview and the error is logged.
        ResetViewport(pVP, picPreview)
        Dim sMessage As String = "Error in frmPrintPreview::SetPreviewScale!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(sMessage)
        GoTo Cleanup

    End Sub

    Private Sub BtnPrinterSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrinterSetup.Click
        ' CancelOperation is cleared first so that a cancel in the setup dialog can set it and
        ' leave the settings untouched.
        CancelOperation = False
        frmPrinterSetup.ShowDialog()
        If CancelOperation Then Exit Sub
        With myPrinterSettings
            .PrinterName = AppPrintSettings.PrinterName
            .Copies = CShort(AppPrintSettings.numCopies)
        End With
        With myPageSettings
            .Color = AppPrintSettings.Color
            ' Margins are in hundredths of an inch, so each side is half an inch.
            .Margins = New Margins(50, 50, 50, 50)
            If AppPrintSettings.Orientation = 2 Then
                .Landscape = True
            Else
                .Landscape = False
            End If
        End With
        ' Redraws the preview so it shows the new orientation and page size.
        Form_Resize()

    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Each print uses a new document, while the page and printer settings objects are reused.
        myDoc = New System.Drawing.Printing.PrintDocument

        With myPrinterSettings
            .PrinterName = AppPrintSettings.PrinterName
            .Copies = CShort(AppPrintSettings.numCopies)
        End With
        With myPageSettings
            .Color = AppPrintSettings.Color
            If AppPrintSettings.Orientation = 2 Then
                .Landscape = True
            Else
                .Landscape = False
            End If
            .Margins = New Margins(50, 50, 50, 50)
            ' The page chosen in Setup, in hundredths of an inch.
            .PaperSize = New PaperSize("Custom", CInt(AppPrintSettings.PageSize.X * 100), CInt(AppPrintSettings.PageSize.Y * 100))
        End With
        myDoc.DefaultPageSettings = myPageSettings
        myDoc.PrinterSettings = myPrinterSettings
        ' Print raises PrintPage on myDoc. HasMorePages is never set, so each job is one page.
        myDoc.Print()

    End Sub

    ''' <summary>
    ''' picPreview is resized to the page in hundredths of an inch, with X and Y swapped for
    ''' landscape; landscape Letter gives 1100 x 850. The viewport is thus scaled to the whole page
    ''' before it is drawn onto e.Graphics. Form_Resize then restores the on-screen size and
    ''' preview.
    ''' </summary>
    Private Sub myDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles myDoc.PrintPage
        ' redraw page in print buffer
        If AppPrintSettings.Orientation = 1 Then ' portrait
            picPreview.Width = CInt(AppPrintSettings.PageSize.X * 100)
            picPreview.Height = CInt(AppPrintSettings.PageSize.Y * 100)
        Else
            picPreview.Width = CInt(AppPrintSettings.PageSize.Y * 100)
            picPreview.Height = CInt(AppPrintSettings.PageSize.X * 100)
        End If
        picPreview.Refresh()
        ' reset print buffer to larger size
        PrintBMP = New Bitmap(picPreview.Width, picPreview.Height)
        SetPreviewScale()
        PrintViewport(pVP, picPreview, e.Graphics)
        Form_Resize()

    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sFilter As String
        Dim sFileName As String
        Dim fd As New SaveFileDialog

        On Error GoTo ErrHandler

        ' Each filter entry is a description and a pattern separated by |.
        sFilter = "Bitmap Image File (*.bmp)|*.bmp|"
        sFilter = sFilter & "All Files (*.*)|*.*"
        fd.Filter = sFilter
        fd.FileName = ""
        fd.Title = "Save As"
        ' A cancelled dialog exits without saving.
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        sFileName = fd.FileName
        ' Written as a bitmap, the type the dialog offers. Errors, including no image in
        ' picPreview, are logged and the dialog stays open.
        picPreview.Image.Save(sFileName, Imaging.ImageFormat.Bmp)

Cleanup:
        Exit Sub
ErrHandler:
        ' Resume Cleanup clears the error and leaves the method after logging.
        Dim sMessage As String = "Error in frmPrintPreview::btnSave_Click!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(sMessage)
        Resume Cleanup

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing raises FormClosing, which saves the form position and redraws the main view.
        Me.Close()
    End Sub
End Class
