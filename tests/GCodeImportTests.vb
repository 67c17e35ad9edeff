''' <summary>
''' G-code read back as a drawing (File > Open on an .nc file): arcs keep the centre I and J give.
''' </summary>
Public Class GCodeImportTests

    <Fact>
    Public Sub ArcOverHalfATurnKeepsTheCentreOfItsIAndJ()
        App.NewDrawing()
        Dim p = App.TempFile("three quarters.nc")
        File.WriteAllLines(p, {"G90", "G0 X35 Y25", "G3 X45 Y15 I0 J-10", "M30"})

        App.Main.LoadProject(p, "NC", False)

        Assert.Equal(1, UBound(gFile))
        Assert.Equal(entType.CCWArc, gFile(1).Type)
        Assert.Equal({35.0, 25.0, 45.0, 15.0, 35.0, 15.0}, {gFile(1).StartPt.X, gFile(1).StartPt.Y, gFile(1).EndPt.X, gFile(1).EndPt.Y, gFile(1).Center.X, gFile(1).Center.Y})
    End Sub

End Class
