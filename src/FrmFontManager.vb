Imports System.IO

''' <summary>
''' Lists the font folders (CurCFG.FontFolders) and the .chr fonts in the selected one; folders can
''' be added and removed.
''' </summary>
Public Class FrmFontManager

    Private Sub FrmFontManager_Load(sender As Object, e As EventArgs) Handles Me.Load
        DisplayFolders()
    End Sub

    Private Sub DisplayFolders()
        Dim I As Integer

        ' GetFontList runs first because the status count below is read from FontFiles.
        GetFontList()
        lbFolders.Items.Clear()
        ' Entry 0 of the folder list is not used.
        For I = 1 To UBound(CurCFG.FontFolders)
            lbFolders.Items.Add(CurCFG.FontFolders(I))
        Next I
        lbFonts.Items.Clear()
        lblStatus.Text = UBound(FontFiles) & " fonts"
        ' Selecting the first folder raises SelectedIndexChanged, which fills the font list for
        ' it.
        If lbFolders.Items.Count > 0 Then lbFolders.SelectedIndex = 0
    End Sub

    Private Sub LbFolders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbFolders.SelectedIndexChanged
        lbFonts.Items.Clear()
        If lbFolders.SelectedIndex < 0 Then Exit Sub
        ' Directory.GetFiles throws if the listed folder no longer exists.
        For Each aFile As String In Directory.GetFiles(lbFolders.SelectedItem.ToString, "*.chr")
            ' A file "arial.chr" becomes "ARIAL" once upper-cased and stripped of ".CHR", and
            ' ProperCase then formats it for display.
            lbFonts.Items.Add(ProperCase(Replace(GetFileName(aFile).ToUpper, ".CHR", "")))
        Next
    End Sub

    Private Sub MnuAddFolder_Click(sender As Object, e As EventArgs) Handles MnuAddFolder.Click
        Dim NewFolder As String = BrowseForFolder("Select a font folder")
        If NewFolder = "" Then Exit Sub
        ' The duplicate check ignores case, so a folder already listed is not added again, though
        ' the list is still redrawn.
        If Not CurCFG.FontFolders.Contains(NewFolder, StringComparer.OrdinalIgnoreCase) Then
            ReDim Preserve CurCFG.FontFolders(UBound(CurCFG.FontFolders) + 1)
            CurCFG.FontFolders(UBound(CurCFG.FontFolders)) = NewFolder
        End If
        DisplayFolders()
    End Sub

    Private Sub MnuRemoveFolder_Click(sender As Object, e As EventArgs) Handles MnuRemoveFolder.Click
        If lbFolders.SelectedIndex < 0 Then Exit Sub
        ' List index 0 shows FontFolders(1), so one is added to get the array index.
        RemoveArrayItem(CurCFG.FontFolders, lbFolders.SelectedIndex + 1)
        DisplayFolders()
    End Sub

    Private Sub MnuClose_Click(sender As Object, e As EventArgs) Handles MnuClose.Click
        Me.Close()
    End Sub

End Class
