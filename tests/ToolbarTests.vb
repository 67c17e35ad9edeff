Public Class ToolbarTests

    ''' <summary>
    ''' Every toolbar lies inside the top panel at start, and again when a restart reads back a
    ''' layout saved with one toolbar a row (as the designer has them) and restores it.
    ''' </summary>
    <Fact>
    Public Sub EveryToolbarShowsAtStartAndAfterARestart()
        Dim panel = App.Main.tbContainer.TopToolStripPanel
        Dim strips = panel.Controls.OfType(Of ToolStrip).ToList()
        For restart = 0 To 1
            If restart = 1 Then
                ReDim ToolbarLayout(0)
                For Each ts In strips
                    ts.Top = 31 * ts.TabIndex
                    SaveToolbarLayout(ts)
                    LoadToolbarLayout(ts)
                Next
                RestoreToolbarLayout()
            End If
            Assert.Equal(12, panel.Controls.Count)
            For Each ts In strips
                Assert.True(panel.ClientRectangle.Contains(ts.Bounds), ts.Name & " at " & ts.Bounds.ToString())
                SaveToolbarLayout(ts)
            Next
        Next
    End Sub

End Class
