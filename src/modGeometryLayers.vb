Module modGeometryLayers
    ''' <summary>
    ''' Sorts array by layer order
    ''' </summary>
    Public Sub SortGeometryByLayer(ByRef iFile() As GeometryEntity)
        Dim iObj As Integer
        Dim i As Integer
        Dim tmpFile() As GeometryEntity
        Dim cnt As Integer = 1
       
        ' tmpFile keeps the input's upper bound, so the array length is unchanged; slot 0 stays
        ' unused as in every geometry array here.
        ReDim tmpFile(UBound(iFile))

        For i = 0 To UBound(DXFLayers)
            ' Entities are visited in index order, so entities on the same layer keep their
            ' relative order after sorting.
            For iObj = 1 To UBound(iFile)
                If iFile(iObj).Layer = i Then
                    tmpFile(cnt) = iFile(iObj)
                    cnt += 1
                End If
            Next iObj
        Next i
        

        ' The caller's array is replaced by the sorted one.
        iFile = tmpFile
        
    End Sub
    ''' <summary>
    ''' Check if layer contains geometry
    ''' </summary>
    ''' <param name="iLayer">Layer to check</param>
    Public Function IsLayerEmpty(ByVal iLayer As Integer) As Boolean
        Dim iObj As Integer


        ' Returns True when gFile holds no entities at all.
        For iObj = 1 To UBound(gFile)
            If gFile(iObj).Layer = iLayer Then Return False
        Next iObj
        Return True

    End Function
    ''' <summary>
    ''' Changes all objects of from layer to layer "toIndex"
    ''' </summary>
    ''' <param name="fromIndex">Layer number contains geometry to be differed</param>
    ''' <param name="toIndex">Layer number to move geometry to</param>
    Public Sub ChangeLayer(ByVal fromIndex As Integer, ByVal toIndex As Integer)
        Dim iObj As Integer

        For iObj = 1 To UBound(gFile)
            If gFile(iObj).Layer = fromIndex Then
                gFile(iObj).Layer = toIndex
            End If
        Next
    End Sub
    ''' <summary>
    ''' Selects all geometry on that layer
    ''' </summary>
    ''' <param name="lyrNumber">Layer to select</param>
    Public Sub SelectLayer(ByVal lyrNumber As Integer)
        Dim iObj As Integer

        ' Layer Enable is not checked, so entities on hidden layers are selected too.
        For iObj = 1 To UBound(gFile)
            If gFile(iObj).Layer = lyrNumber Then
                gFile(iObj).Selected = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unselects al geometry on this layer
    ''' </summary>
    Public Sub UnselectLayer(ByVal iLayerNum As Integer)
        Dim iObj As Integer

        For iObj = 1 To UBound(gFile)
            If gFile(iObj).Layer = iLayerNum Then
                gFile(iObj).Selected = False
            End If
        Next

    End Sub
End Module
