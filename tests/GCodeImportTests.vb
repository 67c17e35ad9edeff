Public Class GCodeImportTests

    <Fact>
    Public Sub FeedAndArcMovesBecomeEntities()
        App.NewDrawing()
        Dim p = App.TempFile("t.nc")
        File.WriteAllText(p, "G90" & vbCrLf & "G0 X0 Y0" & vbCrLf & "G1 X10 Y0" & vbCrLf & "G2 X20 Y0 I5 J0" & vbCrLf & "G0 X0 Y0" & vbCrLf & "M30" & vbCrLf)
        Dim g(0) As GeometryEntity
        GCodeToGeometry(g, p)
        Assert.Equal(2, UBound(g))
        Assert.Equal(entType.Feed, g(1).Type)
        Assert.Equal(10.0, g(1).EndPt.X, 4)
        Assert.Equal(entType.CWArc, g(2).Type)
        Assert.Equal(15.0, g(2).Center.X, 4)
    End Sub

End Class
