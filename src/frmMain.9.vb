Option Compare Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "View zoom and pan"

    ''' <summary>
    ''' Zooms by zFactor (above 1 in, below 1 out) about the drawing point X, Y; 0, 0 zooms about the
    ''' centre of the view.
    ''' </summary>
    Public Sub ZoomIn(ByVal zFactor As Single, ByVal X As Single, ByVal Y As Single)
        CalcZoom(VP, Pic1, zFactor, X, Y)
        DrawViewport(VP, Pic1, Nothing)
        If CMDActive Then UpdatePreview()
    End Sub

    ''' <summary>
    ''' Fits the view to the window between two drawing points.
    ''' </summary>
    Public Sub ZoomWindow(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        SetScale(VP, Pic1, Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X2 - X1), Math.Abs(Y2 - Y1))
        DrawViewport(VP, Pic1, Nothing)
        If CMDActive Then UpdatePreview()
    End Sub

    ''' <summary>
    ''' Arms a left-button drag on the drawing that zooms to the window dragged.
    ''' </summary>
    Public Sub MnuZoomWindow()
        PanActive = False
        ZoomActive = True
        Pic1.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' Arms a left-button drag on the drawing that pans the view.
    ''' </summary>
    Public Sub MnuPan()
        ZoomActive = False
        PanActive = True
        Pic1.Cursor = Cursors.SizeAll
    End Sub

#End Region

End Class
