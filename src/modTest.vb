''' <summary>
''' Experimental drawing commands that work on the global gFile entity list. TestJOIN selects each
''' entity whose start does not meet the previous entity's end. TestSUB removes the selection from
''' the drawing, splits it into connected runs and replaces each run with segments joining the
''' midpoints of neighbouring entities.
''' </summary>
Module modTest

    Public Sub TestJOIN()

        ' An undo snapshot is pushed only when the drawing or the layers changed; from index 2 on,
        ' each entity whose StartPt differs from the previous EndPt is selected, marking where the
        ' chain breaks.
        If DrawingChanged() Or LayersChanged() Then PushToUndoStack(cmdType.CMD_JOIN)

        Dim i As Integer
        For i = 2 To UBound(gFile)
            If gFile(i).StartPt <> gFile(i - 1).EndPt Then gFile(i).Selected = True
        Next

    End Sub

    Public Sub TestSUB()

        Dim CurEntity As GeometryEntity
        Dim SubFile(0) As GeometryEntity
        Dim SStartIndex, SEndIndex As Integer
        Dim i As Integer

        ActiveCommand = cmdType.CMD_TEST
        CopySelected(gFile, SubFile)
        DeleteSelected(gFile)
        For i = 1 To UBound(SubFile)
            If i = 1 Then
                SStartIndex = 1
                CurEntity = SubFile(i)
            End If
            If i = UBound(SubFile) Then
                SmoothChain(SubFile, SStartIndex, i)
                Exit For
            End If
            ' A run ends where an entity's end does not meet the next entity's start; that run is
            ' smoothed and the next run begins at i+1.
            If SubFile(i).EndPt <> SubFile(i + 1).StartPt Then
                SEndIndex = i
                SmoothChain(SubFile, SStartIndex, SEndIndex)
                SStartIndex = i + 1
                SEndIndex = SStartIndex
            End If
        Next
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    ''' <summary>
    ''' Adds a segment from each entity's midpoint to the next one's, with the last wrapping back to
    ''' sIndex to close the loop; A, B, C give A–B, B–C and C–A, and a one-entity run gives a
    ''' zero-length segment.
    ''' </summary>
    Private Sub SmoothChain(ByRef iFile() As GeometryEntity, _
                            ByVal sIndex As Integer, _
                            ByVal eIndex As Integer)

        Dim i As Integer
        Dim NewEntity As GeometryEntity

        For i = sIndex To eIndex
            NewEntity.StartPt = iFile(i).MidPoint()
            If i = UBound(iFile) Then
                NewEntity.EndPt = iFile(sIndex).MidPoint()
            ElseIf i = eIndex Then
                NewEntity.EndPt = iFile(sIndex).MidPoint()
            Else
                NewEntity.EndPt = iFile(i + 1).MidPoint()
            End If
            AddEntity(NewEntity)
        Next

    End Sub

End Module
