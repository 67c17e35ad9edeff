' Lets the user pick a font file from a list and applies it to the shared configuration, then
' reloads the character shapes and refreshes the preview. On load it restores the window position
' and theme colors and records the current font name. The list is filled once the form is shown.
' Browsing for a file adds its folder to the configured folders if it is not already there,
' rebuilds the list and selects that font.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Public Class frmFontSelection
	Private SaveFontName As String ' Saves current font name while the form is open

    Private Sub FrmFontSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        SaveFontName = CurCFG.DrawTextFontName

    End Sub

    Private Sub FrmFontSelection_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        DisplayFonts()

    End Sub


    Private Sub FrmFontSelection_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        SaveFormPosition(Me)

    End Sub

    Private Sub FrmFontSelection_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Form_Resize()

    End Sub

    Private Sub Form_Resize()

        btnBrowse.Left = 5
        ' The button sits 95 pixels above the form's bottom edge and the list fills the space
        ' above it. For example, a form 400 high puts the button at 305 and gives the list a
        ' height of 295.
        btnBrowse.Top = Me.Height - 95

        With lbFonts
            .Left = 5
            .Width = Me.Width - 25
            .Top = 5
            .Height = btnBrowse.Top - 10
        End With

    End Sub

    Private Sub DisplayFonts()

        Dim I As Integer

        lbFonts.Items.Clear()

        ' The loop starts at 1, so FontFiles is read as a 1-based array and index 0 is skipped.
        For I = 1 To UBound(FontFiles)
            lbFonts.Items.Add(FontFiles(I))
        Next I

    End Sub

    Private Sub LbFonts_Click(sender As Object, e As EventArgs) Handles lbFonts.Click

        If lbFonts.SelectedIndex < 0 Then Exit Sub
        CurCFG.DrawTextFontName = lbFonts.GetItemText(lbFonts.SelectedItem)

        ' The preview shapes are cleared before loading so only the newly chosen font's characters
        ' remain.
        ReDim ActiveText.gFile(0) ' Forget any shapes loaded for preview
        LoadCharacters(CurCFG.DrawTextFontName)
		
		CMDMessage()

        UpdatePreview()

    End Sub

    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        Dim NewFont As String

        NewFont = frmMain.BrowseForFont()
        If NewFont = "" Then Exit Sub

        Dim NewFolder As String = GetFilePath(NewFont)
        Dim I As Integer

        ' Make sure the chosen folder is in the configured list
        For I = 1 To UBound(CurCFG.FontFolders)
            ' Case is ignored, so the same folder written in a different case is not added twice.
            If CurCFG.FontFolders(I).ToUpper = NewFolder.ToUpper Then Exit For
        Next I
        If I > UBound(CurCFG.FontFolders) Then ' folder not found
            ReDim Preserve CurCFG.FontFolders(I)
            CurCFG.FontFolders(I) = GetFilePath(NewFont)
        End If

        ' The font list is rebuilt after the folders may have changed, so the chosen font appears
        ' in it.
        GetFontList()
        DisplayFonts()

        ' Make sure we use that new (or old) font
        CurCFG.DrawTextFontName = GetFileName(NewFont)

        ReDim ActiveText.gFile(0) ' Forget any shapes loaded for preview
        LoadCharacters(CurCFG.DrawTextFontName)
		
		CMDMessage()

        UpdatePreview()

    End Sub

End Class
