Module modGeometryManagement
    ''' <summary>
    ''' Removes object from gFile then shift remaining objects
    ''' </summary>
    ''' <param name="StartIndex">Object to remove</param>
    ''' <param name="EndIndex">Object to remove</param>
    Public Sub DeleteGeometry(ByVal StartIndex As Integer, ByVal EndIndex As Integer)
        Dim iObj As Integer
        Dim tmrObj As Integer = 0
        ' Entities after EndIndex move down to start at StartIndex, keeping their order.
        For iObj = EndIndex + 1 To UBound(gFile)
            gFile(StartIndex + tmrObj) = gFile(iObj)
            tmrObj += 1
        Next iObj


        ' The range is inclusive. With UBound 10, StartIndex 3 and EndIndex 5, three entities go
        ' and the new UBound is 7.
        ReDim Preserve gFile(UBound(gFile) - (EndIndex - StartIndex) - 1)

    End Sub
    ''' <summary>
    ''' Provides counts and lengths for gFile
    ''' </summary>
    ''' <param name="iFile">Geometry to iterate</param>
    ''' <param name="arcCount">Count of all arcs</param>
    ''' <param name="arcLength">Total length of all arcs</param>
    ''' <param name="lineCount">Count of all lines</param>
    ''' <param name="lineLength">Total length of all lines</param>
    ''' <param name="pointCount">Count of all points</param>
    ''' <returns>Sum of arcLength and lineLength</returns>
    Public Function GetTotalLength(ByRef iFile() As GeometryEntity, ByRef arcCount As Integer, ByRef arcLength As Double, ByRef lineCount As Integer, ByRef lineLength As Double, ByRef pointCount As Integer) As Double
        Dim iObj As Integer

        arcLength = 0
        lineLength = 0
        arcCount = 0
        lineCount = 0
        pointCount = 0


        ' Only selected entities on enabled layers are counted and summed.
        For iObj = 1 To UBound(iFile)
            If DXFLayers(iFile(iObj).Layer).Enable And iFile(iObj).Selected Then
                Select Case iFile(iObj).Type
                    Case entType.Rapid, entType.Feed
                        lineCount += 1
                        lineLength += iFile(iObj).Length


                    Case entType.CWArc, entType.CCWArc
                        arcCount += 1
                        arcLength += iFile(iObj).Length


                    Case entType.Point
                        pointCount += 1

                End Select
            End If
        Next iObj

        Return arcLength + lineLength

    End Function

    Public Function GetTotalLength(ByRef iFile() As GeometryEntity) As Double
        Dim iObj As Integer
        Dim tmrLen As Double = 0
        ' Every entity is summed, whatever its layer or selection state.
        For iObj = 1 To UBound(iFile)
            tmrLen += iFile(iObj).Length
        Next
        Return tmrLen
    End Function

    ''' <summary>
    ''' Select all entities on file
    ''' </summary>
    ''' <param name="iFile">Geometry array to select entities in</param>
    Public Sub SelectAll(ByRef iFile() As GeometryEntity)
        Dim iObj As Integer

        For iObj = 1 To UBound(iFile)
            ' Entities on hidden layers are left as they are.
            If DXFLayers(iFile(iObj).Layer).Enable Then iFile(iObj).Selected = True

        Next iObj
    End Sub
    ''' <summary>
    ''' Returns array of positive integers representing index of selected entities allows enumeration vs iterating over entire range 
    ''' and testing every index.
    ''' </summary>
    Public Function GetSelectionIndexes(ByRef iFile() As GeometryEntity) As Integer()

        ' The bound equals the selection count. Entries 1 to count hold ascending entity indexes,
        ' and slot 0 stays 0. The loop below uses the same filter as GetSelectionCount, so it
        ' never writes past the bound.
        Dim tmrSelectList(GetSelectionCount(iFile)) As Integer
        Dim tmrListIndex As Integer = 0

        Dim iObj As Integer

        For iObj = 1 To UBound(iFile)
            If DXFLayers(iFile(iObj).Layer).Enable Then
                If iFile(iObj).Selected Then
                    tmrListIndex += 1
                    tmrSelectList(tmrListIndex) = iObj
                End If
            End If
        Next iObj

        Return tmrSelectList

    End Function
    ''' <summary>
    ''' Returns true if integer is within range of currently defined geometry
    ''' </summary>
    ''' <param name="iIndex">Index to validate</param>
    Public Function IsValidIndex(ByVal iIndex As Integer) As Boolean
        ' Index 0 is not valid because slot 0 never holds an entity.
        Return (iIndex > 0 And iIndex <= UBound(gFile))
    End Function
    ''' <summary>
    ''' Selects entities on iFile at indexes within iSelectionList
    ''' </summary>
    ''' <param name="iFile">Geometry array containing object</param>
    ''' <param name="iSelectionList">Contains indexes to set on iFile at state selState</param>
    ''' <param name="selState">True/False</param>
    Public Sub SelectList(ByRef iFile() As GeometryEntity, ByVal iSelectionList() As Integer, ByVal selState As Boolean)

        Dim i As Integer
        Dim tmrIndex As Integer

        ' Slot 0 of the list is skipped, as in the list GetSelectionIndexes returns.
        For i = 1 To UBound(iSelectionList)
            tmrIndex = iSelectionList(i)

            ' Indexes past the end of iFile are ignored, and entities on hidden layers keep their
            ' state.
            If tmrIndex <= UBound(iFile) Then
                If DXFLayers(iFile(tmrIndex).Layer).Enable Then iFile(tmrIndex).Selected = selState
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Returns true if iSelectionList contains iIndex value
    ''' </summary>
    Public Function IsIndexInList(ByVal iSelectionList() As Integer, ByVal iIndex As Integer) As Boolean
        Dim i As Integer

        For i = 1 To UBound(iSelectionList)
            If iSelectionList(i) = iIndex Then Return True
        Next i

        Return False
    End Function
    ''' <summary>
    ''' Unselects all objects on iFile
    ''' </summary>
    ''' <param name="iFile">Geometry array containing objects to unselect</param>
    Public Sub UnselectAll(ByRef iFile() As GeometryEntity)
        Dim iObj As Integer

        ' All entities are cleared, including those on hidden layers that SelectAll leaves alone.
        For iObj = 1 To UBound(iFile)
            iFile(iObj).Selected = False
        Next iObj

    End Sub
    ''' <summary>
    ''' Inserts gObj into the to iFile at index in Index
    ''' </summary>
    ''' <param name="iFile">Array to redefine and insert into</param>
    ''' <param name="gObj">GeometryEntity object to insert</param>
    ''' <param name="Index">Location to insert object at</param>
    Public Sub InsertEntity(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByVal Index As Integer)
        Dim iObj As Integer
        Dim tmpEnd As Integer

        tmpEnd = UBound(iFile)

        ReDim Preserve iFile(tmpEnd + 1)
        'If the index is past the end of array then just append to end

        If Index = tmpEnd Then
            iFile(tmpEnd + 1) = gObj
            Return
        End If

        ' The loop runs from the end downward so that each entity is copied up before its slot is
        ' overwritten. With UBound 5 and Index 2, entities 3 to 5 move to 4 to 6 and gObj lands at
        ' 3.
        For iObj = tmpEnd To Index Step -1
            iFile(iObj + 1) = iFile(iObj)
        Next iObj

        iFile(Index + 1) = gObj

    End Sub

    ''' <summary>
    ''' Total number of objects that are selected in Geometry stream
    ''' </summary>
    ''' <param name="iFile">Geometry stream to check</param>
    Public Function GetSelectionCount(ByRef iFile() As GeometryEntity) As Integer
        Dim iObj As Integer
        Dim cnt As Integer = 0

        For iObj = 1 To UBound(iFile)
            ' The same filter as GetSelectionIndexes and GetTotalLength: selected and on an
            ' enabled layer.
            If DXFLayers(iFile(iObj).Layer).Enable And iFile(iObj).Selected Then
                cnt += 1
            End If
        Next iObj
        Return cnt
    End Function
    ''' <summary>
    ''' Returns cnt of unselected geometry between sIndex (start index) to eIndex (end index)
    ''' </summary>
    ''' <param name="iFile">Geometry file to test</param>
    ''' <param name="sIndex">Start index</param>
    ''' <param name="eIndex">End index</param>
    Public Function GetUnSelectedCount(ByRef iFile() As GeometryEntity, ByVal sIndex As Integer, ByVal eIndex As Integer) As Integer
        Dim iObj As Integer

        ' Both ends are clamped into 1 to UBound. If sIndex is still above eIndex, the loop does
        ' not run and 0 is returned.
        If sIndex < 1 Then sIndex = 1
        If sIndex > UBound(iFile) Then sIndex = UBound(iFile)
        If eIndex < 1 Then eIndex = 1
        If eIndex > UBound(iFile) Then eIndex = UBound(iFile)

        Dim cnt As Integer = 0
        For iObj = sIndex To eIndex
            ' Layer Enable is not checked here.
            If Not iFile(iObj).Selected Then cnt += 1
        Next iObj
        Return cnt

    End Function
    ''' <summary>
    ''' Removes geometry from gFile starting at sIndex and ending at eIndex then shifts geometry and redefines gFile
    ''' </summary>
    ''' <param name="sIndex">When removing, shift geometry from from here</param>
    ''' <param name="eIndex">After removal start shifting geometry into here</param>
    Public Sub DeleteRange(ByVal sIndex As Integer, ByVal eIndex As Integer)

        Dim tmrObj As Integer = 0
        ' When the range runs to the last entity, truncating is enough and nothing has to move.
        If eIndex = UBound(gFile) Then
            ReDim Preserve gFile(sIndex - 1)
        Else
            ' The range is inclusive. With UBound 10, sIndex 3 and eIndex 5, entities 6 to 10 move
            ' to 3 to 7 and the new UBound is 7.
            For iObj As Integer = eIndex + 1 To UBound(gFile)
                gFile(sIndex + tmrObj) = gFile(eIndex + tmrObj + 1)
                tmrObj += 1
            Next iObj
            ReDim Preserve gFile(UBound(gFile) - (eIndex - sIndex + 1))
        End If

    End Sub


    ''' <summary>
    ''' Removes selected geometry from gFile and redefines gFile
    ''' </summary>
    ''' <param name="iFile">Geometry file to cleanse</param>
    Public Sub DeleteSelected(ByRef iFile() As GeometryEntity)
        Dim iObj As Integer
        Dim tmrObj As Integer = 1

        ' tmrObj is the next free slot. Kept entities slide down in order, and selection is tested
        ' regardless of layer Enable.
        For iObj = 1 To UBound(iFile)
            If Not iFile(iObj).Selected Then
                If iObj <> tmrObj Then
                    iFile(tmrObj) = iFile(iObj)
                End If
                tmrObj += 1
            End If
        Next iObj

        ' The new UBound is the number of kept entities, which is 0 when everything was selected.
        ReDim Preserve iFile(tmrObj - 1)
    End Sub
    ''' <summary>
    ''' Selected objects within indice range
    ''' </summary>
    ''' <param name="sIndex">Start index</param>
    ''' <param name="eIndex">End index</param>
    Public Sub DeleteSelectedInRange(ByVal sIndex As Integer, ByVal eIndex As Integer)
        Dim iObj As Integer
        Dim tmrIndex As Integer
        Dim tmrObj As Integer = 0

        If sIndex < 1 Then sIndex = 1
        ' eIndex is checked before clamping. A range starting past the end leaves the loops empty
        ' and nothing is removed.
        If eIndex < sIndex Then Exit Sub
        If eIndex > UBound(gFile) Then eIndex = UBound(gFile)


        tmrIndex = sIndex

        ' The first pass compacts unselected entities inside the range. tmrObj counts the removed
        ' ones.
        For iObj = sIndex To eIndex
            If Not gFile(iObj).Selected Then
                If iObj <> tmrIndex Then
                    gFile(tmrIndex) = gFile(iObj)
                End If
                tmrIndex += 1
            Else
                tmrObj += 1
            End If
        Next iObj

        ' The second pass shifts the entities after the range down behind the compacted part.
        For iObj = eIndex + 1 To UBound(gFile)
            If iObj <> tmrIndex Then
                gFile(tmrIndex) = gFile(iObj)
            End If
            tmrIndex += 1
        Next iObj


        ' The array shrinks by the number of selected entities removed from the range.
        ReDim Preserve gFile(UBound(gFile) - tmrObj)


    End Sub
    ''' <summary>
    ''' Reverses direction of selected entities
    ''' </summary>
    Public Sub ReverseSelectedEntities()

        Dim iObj As Integer
        Dim iGFile As GeometryEntity

        For iObj = 1 To UBound(gFile)
            iGFile = gFile(iObj)
            If DXFLayers(iGFile.Layer).Enable Then
                ' The reversed copy is written back into gFile.
                If iGFile.Selected = True Then gFile(iObj) = ReverseObjDir(iGFile)
            End If
        Next iObj


    End Sub
    ''' <summary>
    ''' Reverses endpts and directions of all entities
    ''' </summary>
    Public Function ReverseObjDir(ByVal iObj As GeometryEntity) As GeometryEntity


        Dim tmrObj As GeometryEntity
        Dim tmrDPoint As dPoint

        tmrObj = iObj
        tmrDPoint = tmrObj.StartPt

        tmrObj.StartPt = tmrObj.EndPt
        tmrObj.EndPt = tmrDPoint

        ' Swapping the endpoints alone would describe the other arc around the same centre.
        ' Flipping CW/CCW keeps the same path, traced the other way. Lines and points keep their
        ' type.
        If tmrObj.Type = entType.CWArc Then
            tmrObj.Type = entType.CCWArc
        ElseIf tmrObj.Type = entType.CCWArc Then
            tmrObj.Type = entType.CWArc
        End If

        Return tmrObj
    End Function

    ''' <summary>
    ''' Iterates gFile from iIndex returning next visible object on gFile
    ''' </summary>
    ''' <param name="iIndex">Start index to begin iterating</param>
    ''' <returns>Next entity on gFile object with layer visible</returns>
    Public Function GetNextVisibleEntity(ByVal iIndex As Integer) As Integer
        Dim iObj As Integer

        ' The search includes iIndex itself.
        For iObj = iIndex To UBound(gFile)
            If DXFLayers(gFile(iObj).Layer).Enable Then Return iObj
        Next iObj
        ' 0 means nothing was found. It cannot clash with a real entity because slot 0 is unused.
        Return 0

    End Function
    ''' <summary>
    ''' Get next visible AND selected object on gFile
    ''' </summary>
    ''' <param name="iIndex">Start index to iterate from</param>
    Public Function GetNextSelectedEntity(ByVal iIndex As Integer) As Integer
        Dim iObj As Integer

        For iObj = iIndex To UBound(gFile)
            If DXFLayers(gFile(iObj).Layer).Enable And gFile(iObj).Selected Then Return iObj
        Next iObj
        Return 0

    End Function
    ''' <summary>
    ''' Get the next visible and selected object on specified gFile
    ''' </summary>
    ''' <param name="iFile">Geometry object containing geometry to test</param>
    ''' <param name="iIndex">Start index for iteration</param>
    Public Function GetNextSelectedEntity(ByRef iFile() As GeometryEntity, ByVal iIndex As Integer) As Integer
        Dim iObj As Integer

        For iObj = iIndex To UBound(iFile)
            If DXFLayers(iFile(iObj).Layer).Enable And iFile(iObj).Selected Then Return iObj
        Next iObj
        Return 0
    End Function
    ''' <summary>
    ''' Appends geometry in sFile to dFile
    ''' </summary>
    ''' <param name="sFile">Source file</param>
    ''' <param name="dFile">Destination file to be appended with geometry</param>
    Public Sub CopyGeometry(ByRef sFile() As GeometryEntity, ByRef dFile() As GeometryEntity)
        Dim iObj As Integer
        Dim tmrIndex As Integer

        tmrIndex = UBound(dFile)
        For iObj = 1 To UBound(sFile)
            tmrIndex += 1
            ' The array grows in steps of 200 so that it is not resized for every entity. The
            ' ReDim after the loop trims the spare slots.
            If tmrIndex > UBound(dFile) Then ReDim Preserve dFile(tmrIndex + 200)

            dFile(tmrIndex) = sFile(iObj)
        Next iObj
        ReDim Preserve dFile(tmrIndex)
    End Sub
    ''' <summary>
    ''' Appends geometry on sFile that matches iLayer to dFile
    ''' </summary>
    ''' <param name="sFile">Source file</param>
    ''' <param name="dFile">Destination file to be appended with geometry on specified layer</param>
    ''' <param name="iLayer">Index of layer containing geometry to be copied</param>
    Public Sub CopyGeometry(ByRef sFile() As GeometryEntity, ByRef dFile() As GeometryEntity, ByVal iLayer As Integer)
        Dim iObj As Integer
        Dim tmrIndex As Integer

        tmrIndex = UBound(dFile)
        For iObj = 1 To UBound(sFile)
            If sFile(iObj).Layer = iLayer Then
                tmrIndex += 1
                If tmrIndex > UBound(dFile) Then ReDim Preserve dFile(tmrIndex + 200)

                dFile(tmrIndex) = sFile(iObj)
            End If
        Next iObj
        ReDim Preserve dFile(tmrIndex)
    End Sub
    ''' <summary>
    ''' Appends geometry object from sFile within range specified
    ''' </summary>
    ''' <param name="sFile">Geometry with objects to append</param>
    ''' <param name="dFile">Geometry to be appended to</param>
    ''' <param name="iStart">Start index of objects to copy</param>
    ''' <param name="iEnd">End index of objects to copy</param>
    Public Sub CopyGeometry(ByRef sFile() As GeometryEntity, ByRef dFile() As GeometryEntity, ByVal iStart As Integer, ByVal iEnd As Integer)
        Dim iObj As Integer
        Dim tmrIndex As Integer

        tmrIndex = UBound(dFile)

        ' Ranges out of order or past the end of sFile are ignored, and dFile is left unchanged.
        If iStart > iEnd Then Exit Sub
        If iStart > UBound(sFile) Then Exit Sub
        If iEnd > UBound(sFile) Then Exit Sub

        For iObj = iStart To iEnd
            tmrIndex += 1
            If tmrIndex > UBound(dFile) Then ReDim Preserve dFile(tmrIndex + 200)

            dFile(tmrIndex) = sFile(iObj)
        Next iObj
        ReDim Preserve dFile(tmrIndex)

    End Sub
    ''' <summary>
    ''' Copies selected geometry from SFile to dFile and returns result
    ''' </summary>
    ''' <param name="SFile">File geometry to be copied from</param>
    ''' <param name="dFile">New geometry file created with selected geometry</param>
    Public Sub CopySelected(ByRef SFile() As GeometryEntity, ByRef dFile() As GeometryEntity)
        Dim iObj As Integer
        Dim i As Integer = 0

        ' ReDim without Preserve drops any previous contents of dFile.
        ReDim dFile(GetSelectionCount(SFile))
        For iObj = 1 To UBound(SFile)
            If SFile(iObj).Selected Then
                i += 1
                ' GetSelectionCount counts only entities on enabled layers, while this copies
                ' selected entities on any layer. The array therefore grows one slot at a time
                ' past that count.
                If i > UBound(dFile) Then ReDim Preserve dFile(i)
                dFile(i) = SFile(iObj)
            End If
        Next iObj

    End Sub
    ''' <summary>
    ''' Copies selection only objects on layer to dFile 
    ''' </summary>
    ''' <param name="SFile">Geometry to copy from</param>
    ''' <param name="dFile">Geometry to copy to</param>
    ''' <param name="iLayer">Level of layer to apply this to</param>
    Public Sub CopySelected(ByRef SFile() As GeometryEntity, ByRef dFile() As GeometryEntity, ByVal iLayer As Integer)
        Dim iObj As Integer
        Dim i As Integer = 0

        ' dFile is replaced, not appended to as in CopyGeometry.
        ReDim dFile(0)
        For iObj = 1 To UBound(SFile)
            If SFile(iObj).Selected = True And SFile(iObj).Layer = iLayer Then
                i += 1
                If i > UBound(dFile) Then ReDim Preserve dFile(i + 200)
                dFile(i) = SFile(iObj)
            End If
        Next iObj

        ReDim Preserve dFile(i)
    End Sub

    ''' <summary>
    ''' Returns array of selected objects
    ''' </summary>
    ''' <param name="iFile">Geometry file to select from</param>
    Public Function GetSelection(ByRef iFile() As GeometryEntity) As GeometryEntity()
        Dim iObj As Integer
        Dim RetVal(0) As GeometryEntity
        Dim RetIndex As Integer = 0

        For iObj = 1 To UBound(iFile)
            ' Layer Enable is not checked, so selected entities on hidden layers are returned too.
            If iFile(iObj).Selected Then
                RetIndex += 1
                If RetIndex > UBound(RetVal) Then ReDim Preserve RetVal(RetIndex + 200)
                RetVal(RetIndex) = iFile(iObj)
            End If
        Next iObj

        ' The result holds only slot 0 when nothing is selected.
        ReDim Preserve RetVal(RetIndex)
        Return RetVal

    End Function
    ''' <summary>
    ''' Returns array of selected objects only containing objects on layer iLayer
    ''' </summary>
    ''' <param name="iFile">Geometry to select from</param>
    ''' <param name="iLayer">Layer level to test</param>
    Public Function GetSelection(ByRef iFile() As GeometryEntity, ByVal iLayer As Integer) As GeometryEntity()
        Dim iObj As Integer
        Dim RetVal(0) As GeometryEntity
        Dim RetIndex As Integer = 0

        For iObj = 1 To UBound(iFile)
            If iFile(iObj).Selected = True And iFile(iObj).Layer = iLayer Then
                RetIndex += 1
                If RetIndex > UBound(RetVal) Then ReDim Preserve RetVal(RetIndex + 200)
                RetVal(RetIndex) = iFile(iObj)
            End If
        Next iObj

        ReDim Preserve RetVal(RetIndex)
        Return RetVal

    End Function
End Module
