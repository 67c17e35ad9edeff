''' <summary>
''' Checks that startup has finished with the drawing picture, the command box and the shipped stick
''' font all in place.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormStartsWithItsDrawingAreaAndCommandLine()
        Dim f = App.Main
        Assert.True(f.Visible)
        Assert.True(StartupCompl)
        Assert.NotNull(f.Pic1.Image)
        Assert.True(f.txtCMD.Visible)
    End Sub

    <Fact>
    Public Sub ShippedStickFontDrawsLettersDigitsAndDimensionSigns()
        Dim f = App.Main
        Assert.True(File.Exists(Path.Combine(AppPath, "Fonts", "default.chr")), AppPath)
        ' @ is the diameter sign and ` the degree sign that dimensions write
        For Each s As String In {"A", "z", "7", ".", "@", "`"}
            ' UBound above 0 means the glyph produced at least one geometry entry.
            Assert.True(UBound(StringToGeometry(New TextObject With {.Text = s, .Height = 1})) > 0, s)
        Next
    End Sub

End Class
