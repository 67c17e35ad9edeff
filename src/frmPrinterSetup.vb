Imports System.Drawing.Printing

''' <summary>
''' Printer setup for FrmPrintPreview: printer, page size, copies, colour and orientation go into
''' AppPrintSettings on OK. Any other close leaves AppPrintSettings alone and sets
''' CancelOperation, which FrmPrintPreview reads. PageSize is in inches, X the paper width and Y
''' its height; the preview and printing swap them for landscape.
''' </summary>
Public Class frmPrinterSetup

    Private Sub FrmPrinterSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplyThemeColors()
    End Sub

    ' ShowDialog reuses this form, so the controls are filled from AppPrintSettings each time.
    Private Sub FrmPrinterSetup_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        cboPrinter.Items.Clear()
        For Each sPrinter As String In PrinterSettings.InstalledPrinters
            cboPrinter.Items.Add(sPrinter)
        Next
        cboPrinter.SelectedItem = AppPrintSettings.PrinterName
        nudCopies.Value = Math.Max(1, AppPrintSettings.numCopies)
        chkColor.Checked = AppPrintSettings.Color
        optLandscape.Checked = (AppPrintSettings.Orientation = 2)
        optPortrait.Checked = Not optLandscape.Checked
    End Sub

    ' Lists the chosen printer's paper sizes and selects the one in use, or else the printer's
    ' default.
    Private Sub CboPrinter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPrinter.SelectedIndexChanged
        Dim ps As New PrinterSettings

        ps.PrinterName = cboPrinter.Text
        cboPaperSize.Items.Clear()
        With AppPrintSettings
            For Each pSize As PaperSize In ps.PaperSizes
                cboPaperSize.Items.Add(pSize)
                If (pSize.Width / 100 = .PageSize.X And pSize.Height / 100 = .PageSize.Y) Or
                   (pSize.Height / 100 = .PageSize.X And pSize.Width / 100 = .PageSize.Y) Then cboPaperSize.SelectedItem = pSize
            Next
        End With
        If cboPaperSize.SelectedIndex < 0 Then cboPaperSize.SelectedIndex = cboPaperSize.FindStringExact(ps.DefaultPageSettings.PaperSize.PaperName)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim pSize As PaperSize = CType(cboPaperSize.SelectedItem, PaperSize)

        With AppPrintSettings
            .PrinterName = cboPrinter.Text
            .numCopies = CInt(nudCopies.Value)
            .Color = chkColor.Checked
            If optLandscape.Checked Then .Orientation = 2 Else .Orientation = 1
            If pSize IsNot Nothing Then
                .PageSize.X = pSize.Width / 100
                .PageSize.Y = pSize.Height / 100
            End If
        End With
    End Sub

    Private Sub FrmPrinterSetup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> DialogResult.OK Then CancelOperation = True
    End Sub

End Class
