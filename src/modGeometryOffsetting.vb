Option Strict Off
Option Explicit On

Module modGeometryOffsetting

    ''' <summary>
    ''' All four angles are in radians around PI (a straight continuation). With a left (positive)
    ''' offset, a join arc is used below 160 degrees and an inside corner is assumed above 195
    ''' degrees. A right offset mirrors this.
    ''' </summary>
    Private Const ArcJoinThresholdLeft = Math.PI - 0.3490658503988659 '20 degrees
    Private Const ArcJoinThresholdRight = Math.PI + 0.3490658503988659 '20 degrees
    
    Private Const InsideThresholdLeft As Double = 3.4033920413889427 'PI + 15 degrees
    Private Const InsideThresholdRight As Double = 2.8797932657906435 'PI - 15 degrees

    Private dProgressVal As Single = 0

    ''' <summary>
    ''' Shared results of OffsetPair. Every call overwrites them, so only one offset can be computed
    ''' at a time.
    ''' </summary>
    Public OffsObj1 As GeometryEntity
    Public OffsObj2 As GeometryEntity
    Public bisectorLine As GeometryEntity
    Public bisectorPoint1 As dPoint
    Public bisectorPoint2 As dPoint
    Public JArc As GeometryEntity
    Public ArcJoin As Boolean
    Public IsInsideOffset As Boolean
    ''' <summary>
    ''' 1 stops trimming right after splitting. 2 or more keeps flagged pieces instead of deleting
    ''' them. 3 skips trimming altogether. 4 adds the bisector of each inside corner to the output.
    ''' </summary>
    Public OffsetDebug As Integer = 0
    Public OffsetInProgress As Boolean

    Private offDist As Double
    Private inputFile() As GeometryEntity
    Private offsetResults() As GeometryEntity

   
    Public Function OffsetPath(ByVal iFile() As GeometryEntity, ByVal myOffsetDist As Double, ByVal beQuiet As Boolean, Optional ByVal AutoChain As Boolean = False) As GeometryEntity()

        'Offset a profile, connected or manual chain

        Dim selCount As Integer
        Dim thr As Threading.Thread
        Dim resCopy() As GeometryEntity
        Const ProgressThresh As Integer = 100
        Dim SWatch As New Stopwatch


        OffsetInProgress = True

        'Dimension the result file, the result of the offset will be attached to
        'At the end of each chain offset

        ReDim offsetResults(0)

        'Get the number of selected items
        selCount = GetSelectionCount(iFile)
        If selCount = 0 Then
            OffsetInProgress = False
            Return offsetResults
        End If

        'Save the Offsetting Distance as an accessible variable
        offDist = myOffsetDist

        If selCount = 1 Then

            'if only one object is selected, offset by that object and
            'return the results

            Dim arrSelected As GeometryEntity = iFile(GetNextSelectedEntity(iFile, 1))

            Dim offsetted As GeometryEntity = OffsetEntity(arrSelected, offDist)
            offsetted.SetDefaultProperties()

            Select Case arrSelected.Type
                Case entType.CWArc
                    ' Uses the same radius change as OffsetEntity. Example: a CCW arc of radius
                    ' 0.5 offset by 0.5 reaches zero and is dropped.
                    If (Math.Abs(arrSelected.StartRadius()) + offDist) > 0 Then
                        AddEntity(offsetResults, offsetted)
                    End If
                Case entType.CCWArc
                    If (Math.Abs(arrSelected.StartRadius()) - offDist) > 0 Then
                        AddEntity(offsetResults, offsetted)
                    End If
                Case Else
                    'always add lines
                    AddEntity(offsetResults, offsetted)
            End Select

            'return result
            OffsetInProgress = False
            Return offsetResults
        Else

            'if there are multiple selected objects, begin processing a connected chain
            'run the offset in another thread, querying for cancel every 100ms

            'Copy the selected geometry to another geometry file. Offset entities that are
            'selected and connected in chains
            Call CopySelected(iFile, inputFile)

            'unless quiet, show progress form
            If beQuiet = False Then
                frmProgress.Message = "Offsetting... %"
                ShowForm(frmProgress)
            End If

            'start thread offsetting the selected geometry
            dProgressVal = 0
            ' Reset before starting the thread so an earlier cancel does not stop this run at
            ' once.
            CancelOperation = False
            thr = New System.Threading.Thread(AddressOf OffsetPath_Thread)
            thr.IsBackground = True
            thr.Start()
            SWatch.Start()

            'Wait for the offset thread
            Do
                ' The form is refreshed at most every 100 ms. In quiet mode the loop only waits.
                If SWatch.ElapsedMilliseconds > ProgressThresh Then
                   
                    If beQuiet = False Then
                        System.Windows.Forms.Application.DoEvents()
                        frmProgress.Value = dProgressVal
                    End If

                    SWatch.Restart()
                End If

                If CancelOperation Then Exit Do
            Loop While thr.IsAlive

            ' Wait for the offset thread to stop writing the shared results before copying them.
            thr.Join()

            'CLOSE FORM
            If IsFormLoaded(frmProgress) Then
                frmProgress.Value = 100
                frmProgress.Close()
            End If

            ' Copy the results out and reset the module array so the next call starts empty.
            resCopy = CType(offsetResults.Clone, GeometryEntity())
            ReDim offsetResults(0)

            If AutoChain Then Call ChainGeometry(resCopy)

            OffsetInProgress = False

            Return resCopy

        End If

    End Function

    Public Sub OffsetPath_Thread()

        Dim i As Integer
        Dim k As Integer
        Dim curPt As dPoint
        Dim firstPt As dPoint
        Dim NeedFirst As Boolean
        Dim ChainCount As Integer
        Dim TempChain() As GeometryEntity
        Dim TempChainLen As Integer
        Dim ChainArray(0) As ChainArrayStruct
        Dim bIsClosed As Boolean

        ReDim TempChain(0)

        'Loop through all selected entities
        ChainCount = 0
        TempChainLen = 0
        NeedFirst = False
        For i = 1 To UBound(inputFile)
            If CancelOperation Then Exit Sub

            If i > 1 Then
                ' A new chain starts whenever an entity does not begin where the previous one
                ' ended.
                If inputFile(i).StartPt <> curPt Then
                    'End of chain, there are entities
                    If TempChainLen > 0 Then
                        ' Trims to exactly TempChainLen entries, because OffsetChain takes the
                        ' chain length from UBound.
                        ReDim Preserve TempChain(TempChainLen)

                        ' A chain is closed when its last end coincides with its first start.
                        bIsClosed = TempChain(TempChainLen).EndPt = firstPt

                        ChainCount = ChainCount + 1
                        ReDim Preserve ChainArray(ChainCount)
                        ReDim ChainArray(ChainCount).gFile(0)
                        Call OffsetChain(TempChain, ChainArray(ChainCount).gFile, offDist, bIsClosed)

                        ReDim TempChain(0)
                        TempChainLen = 0
                        NeedFirst = False
                    End If
                End If
            End If

            curPt = inputFile(i).EndPt
            If NeedFirst = False Then
                firstPt = inputFile(i).StartPt
                NeedFirst = True
            End If

            'Add the entity to the temp file
            Call AddEntity(TempChain, inputFile(i), TempChainLen)
        Next i

        'Handle the last chain
        If TempChainLen > 0 Then
            ReDim Preserve TempChain(TempChainLen)
            bIsClosed = TempChain(TempChainLen).EndPt = firstPt
            ChainCount = ChainCount + 1
            ReDim Preserve ChainArray(ChainCount)
            ReDim ChainArray(ChainCount).gFile(0)
            Call OffsetChain(TempChain, ChainArray(ChainCount).gFile, offDist, bIsClosed)
        End If

        ' All chains are joined before trimming, and trimming tests against the whole input. A
        ' piece that cuts into another chain's original geometry is removed too.
        For k = 1 To UBound(ChainArray)
            CopyGeometry(ChainArray(k).gFile, offsetResults)
        Next

        'Perform the chain softening procedure
        If OffsetDebug <> 3 Then TrimOffsetChain(inputFile, offsetResults, offDist)

    End Sub

    ''' <summary>
    ''' Appends the offset of one chain after the current end of oFile and trims oFile to the new
    ''' count. Each OffsetPair call starts from a fresh, untrimmed OffsetEntity copy. startPt
    ''' therefore carries the join point found by the previous pair into the current entity.
    ''' </summary>
    Public Sub OffsetChain(ByRef iFile() As GeometryEntity, ByRef oFile() As GeometryEntity, ByVal thisDist As Double, bClosed As Boolean)

        'Offset a connected chain of entities file by the given distance. 
        'Handles line and arc entities
        'If cutting on the left of the direction of travel, a positive value
        'should be specified for distance

        Dim i As Integer
        Dim j As Integer
        Dim startPt As dPoint
        Dim contX As Boolean
        Dim OffsType As Integer
        Dim stwatch As New Stopwatch

        Dim lastEnt As Integer = UBound(oFile)
        Dim thisEnt As Integer = lastEnt + 1

        If UBound(iFile) = 1 Then
            'only one entity, simply offset it
            'this is the special case of a single line or arc
            OffsObj1 = OffsetEntity(iFile(1), thisDist)
            OffsObj1.SetDefaultProperties()
            If OffsObj1.IsInvalid = False Then AddEntity(oFile, OffsObj1, lastEnt)

            ReDim Preserve oFile(lastEnt)
            Exit Sub
        End If

        ' When contX is False, the previous pair left a join point in startPt, and the next output
        ' starts there. When it is True (types 2, 3, 4), no join point exists and the entity keeps
        ' its own offset start.
        contX = False

        'start timer
        stwatch.Start()

        For i = 1 To UBound(iFile)

            'update progress
            dProgressVal = (i / UBound(iFile)) * 100.0

            If i = 1 Then

                'First is special, we need to jump the gun and calculate the FIRST TWO 
                'entity offsets here

                'In offsetting the first line away from the first intersection, it may become 
                'past one of the subsequent lines, prior to the 2nd line. If this occurs, the 
                'second line needs to be trimmed before the extra line is output.

                For j = 1 To UBound(iFile) - 1

                    ' Leading entities are skipped while their offset is invalid or their pair
                    ' with the next gives 2 or 4.
                    OffsObj1 = OffsetEntity(iFile(j), thisDist)
                    If OffsObj1.IsInvalid = False Then

                        OffsType = OffsetPair(iFile(j), iFile(j + 1), thisDist)

                        Select Case OffsType
                            Case 0, 1, 3
                                Exit For
                        End Select

                    End If
                Next j

                contX = False
                ' OffsetPair never moves OffsObj1's start, so this is the plain offset start of
                ' the first accepted entity.
                startPt = OffsObj1.StartPt
                ' If no pair was accepted, the For loop leaves j at the last entity.
                i = j

                'if only 1 entity, exit
                If OffsObj1.IsInvalid Then Exit Sub
            End If

            'Now get the offset pair for all other entity pairs
            If i < UBound(iFile) Then
                ' This recomputes the pair for i = j as well. The output below depends only on the
                ' globals set by this call.
                OffsType = OffsetPair(iFile(i), iFile(i + 1), thisDist)
            Else
                ' For types 2 and 4 on the closing pair nothing is added, so the last entity is
                ' dropped.
                If bClosed Then
                    OffsType = OffsetPair(iFile(i), iFile(1), thisDist)
                    Select Case OffsType
                        Case 0
                            If contX = False Then OffsObj1.StartPt = startPt
                            OffsObj1.SetDefaultProperties() 'small change
                            AddEntity(oFile, OffsObj1, lastEnt)
                            ' Closes the loop by moving the first output entity's start onto the
                            ' last one's end. This is only valid when oFile held nothing before
                            ' this chain, which OffsetPath_Thread arranges.
                            oFile(1).StartPt = OffsObj1.EndPt
                        Case 1
                            If contX = False Then OffsObj1.StartPt = startPt
                            OffsObj1.SetDefaultProperties()
                            AddEntity(oFile, OffsObj1, lastEnt)
                            JArc.SetDefaultProperties()
                            AddEntity(oFile, JArc, lastEnt)
                        Case 3
                            If contX = False Then OffsObj1.StartPt = startPt
                            OffsObj1.SetDefaultProperties()
                            AddEntity(oFile, OffsObj1, lastEnt)
                    End Select
                Else
                    'Simple offset single
                    OffsObj1 = OffsetEntity(iFile(i), thisDist)
                    If contX = False Then OffsObj1.StartPt = startPt
                    AddEntity(oFile, OffsObj1, lastEnt)
                End If

                ReDim Preserve oFile(lastEnt)

                'stop timer
                stwatch.Stop()

                Exit Sub

            End If

            'Load geometry file with debug geometry
            If OffsetDebug = 4 Then
                If IsInsideOffset = True Then
                    bisectorLine.SetDefaultProperties()
                    AddEntity(oFile, bisectorLine, lastEnt)
                End If
            End If

            Select Case OffsType

                Case 0
                    'if offset pair are extended lines, add the first line to the file
                    'set new start point or save it for the next entity
                    If contX = False Then OffsObj1.StartPt = startPt
                    'add line to output file
                    OffsObj1.SetDefaultProperties()
                    AddEntity(oFile, OffsObj1, lastEnt)
                    'save the new start or continuation point
                    startPt = OffsObj1.EndPt
                    contX = False

                Case 1
                    'if offset pair are arc-to-arc with small radial difference,
                    'add a joining arc
                    If contX = False Then OffsObj1.StartPt = startPt
                    OffsObj1.SetDefaultProperties()
                    AddEntity(oFile, OffsObj1, lastEnt)
                    JArc.SetDefaultProperties()
                    AddEntity(oFile, JArc, lastEnt)
                    startPt = JArc.EndPt
                    contX = False

                Case 2
                    'If the curves cross paths, ignore this entity
                    contX = True

                Case 3
                    'If the curves do not cross paths, but are close, add the first line,
                    'move on to the bisector point for the first point of the next line, and 
                    'calculate an arc to join the bisector point with the second line
                    If contX = False Then OffsObj1.StartPt = startPt
                    OffsObj1.SetDefaultProperties()
                    AddEntity(oFile, OffsObj1, lastEnt)
                    startPt = OffsObj1.EndPt
                    contX = True

                Case 4
                    'The offset entities do not meet, skip this entity
                    contX = True

            End Select

        Next i

    End Sub

    ''' <summary>
    ''' Returns how the offsets of iObj1 and iObj2 should be joined. 0 means they were trimmed or
    ''' extended to a common point. 1 means a join arc was built in JArc. 2 means the first offset
    ''' does not reach the intersection, so it should be skipped. 3 means the second does not reach
    ''' it, so the first is kept untrimmed. 4 means the offsets do not meet. Results are left in the
    ''' module fields OffsObj1, OffsObj2, JArc and bisectorLine, and callers read them from there
    ''' after the call.
    ''' </summary>
    Public Function OffsetPair(ByRef iObj1 As GeometryEntity, ByRef iObj2 As GeometryEntity, ByVal thisDist As Double) As Integer

        ArcJoin = False
        IsInsideOffset = False

        'Offset the pair of objects separately,
        OffsObj1 = OffsetEntity(iObj1, thisDist)
        OffsObj2 = OffsetEntity(iObj2, thisDist)
        'find the intersection point or bisector & join arc
        'Check for an intersection between the 2 lines

        'Handle the special offset join case
        Dim dAngle1 As Double
        Dim dAngle2 As Double
        Dim dAngleDiff As Double

        Dim IntPt As dPoint
        Dim IntPt2 As dPoint
        Dim Icnt As Integer

        ' Entities that do not share an endpoint must actually cross once offset; otherwise there
        ' is nothing to join.
        If iObj1.EndPt <> iObj2.StartPt Then

            'find intersection between two entities
            If iObj1.IsLine Then
                If iObj2.IsLine Then
                    If Not LineIntersect(OffsObj1, OffsObj2, IntPt) Then
                        'Non-intersecting lines
                        Return 4
                    End If
                Else
                    If GetLAIntersect(OffsObj1, OffsObj2, IntPt, IntPt2) = 0 Then
                        'Non-tangent line and arc
                        Return 4
                    End If
                End If
            ElseIf iObj1.IsArc Then
                If iObj2.IsArc Then
                    If GetAAIntersect(OffsObj1, OffsObj2, IntPt, IntPt2) = 0 Then
                        'Non-tangent radial difference between arcs in a chain
                        Return 4
                    End If
                Else
                    If GetLAIntersect(OffsObj2, OffsObj1, IntPt, IntPt2) = 0 Then
                        'Non-tangent arc and line
                        Return 4
                    End If
                End If
            End If
        End If

        ' These are the directions of travel at the shared corner: the end of the first entity and
        ' the start of the second.
        If OffsObj1.IsLine Then
            dAngle1 = iObj1.LineAngle
        Else
            dAngle1 = GetArcDirectionAtEnd(iObj1)
        End If

        If OffsObj2.IsLine Then
            dAngle2 = iObj2.LineAngle
        Else
            dAngle2 = GetArcDirectionAtStart(iObj2)
        End If

        ' Example with positive thisDist: a difference of PI (straight) sets neither flag, 2.5 rad
        ' sets ArcJoin, and 3.5 rad sets IsInsideOffset.
        dAngleDiff = GetAngleDiff(dAngle1, dAngle2)
        If thisDist > 0 Then

            If dAngleDiff < ArcJoinThresholdLeft Then ArcJoin = True
            If dAngleDiff > InsideThresholdLeft Then IsInsideOffset = True

        Else
            If dAngleDiff > ArcJoinThresholdRight Then ArcJoin = True
            If dAngleDiff < InsideThresholdRight Then IsInsideOffset = True
        End If

        'First check if an ArcJoin is necessary.
        If ArcJoin Then
            'An Arc Join is needed, the arc is concentric with side 1.
            'An Arc Join always extends the current offset radius to the next entity
            'in the chain.
            'Arc Join:

            JArc.Center = iObj1.EndPt
            ' A left offset only reaches ArcJoin below PI, so its join is CW. A right offset only
            ' reaches it above PI, so its join is CCW.
            If dAngleDiff < Math.PI Then
                JArc.Type = entType.CWArc
            Else
                JArc.Type = entType.CCWArc
            End If

            ' Both ends lie |thisDist| from the original corner, which is the arc's center, so the
            ' join arc has that radius.
            JArc.StartPt = OffsObj1.EndPt
            JArc.EndPt = OffsObj2.StartPt

            Return 1
        Else

            'Check if the new offset objects are still connected, if yes, no further work is needed.
            'This means the objects are concave (< ~179 degrees)
            'in the direction of travel, so perform a trim/extend operation. This is the primary use
            'Of the offsetIntertection. If the objects are convex, the offsets points will not
            'intersect, but will need a join arc to be fit. If the objects are tangent, then the ends
            'Should match

            Dim offDirection As Double

            If thisDist >= 0 Then
                offDirection = dAngle2 - dAngleDiff * 0.5 + Math.PI
            Else
                offDirection = dAngle2 - dAngleDiff * 0.5
            End If

            ' The bisector starts at the original corner and runs one unit past the offset
            ' distance. It picks between two candidate intersections and trims nearly parallel
            ' lines.
            bisectorLine = CreateLineAtAngle(iObj1.EndPt, offDirection, Math.Abs(thisDist) + 1)

            'If tangent, and both arcs/lines then check here
            If OffsObj1.IsLine And OffsObj2.IsLine Then
                'If two lines, then since they are always concave in this method, then they
                'Will always cross. The check is built into the LineIntersect function of the
                'offset geometry
                If LineIntersect(OffsObj1, OffsObj2, IntPt) Then
                    'If the lines are within 0.0002" of intersection, then allow the offset type 3

                    If IsInsideOffset Then
                        'If the line touches the intersection, but does not end there,
                        'then the lines cross 
                        If IsPointOnLine(OffsObj2, IntPt, 0.0002) = False Then
                            'the second line is off the intersection, do not trim the first line
                            Return 3
                        End If

                        If IsPointOnLine(OffsObj1, IntPt, 0.0002) = False Then
                            'the first line is off the intersection, do not trim the second line
                            Return 2
                        End If

                    End If

                    OffsObj1.EndPt = IntPt
                    OffsObj2.StartPt = IntPt
                    'lines cross
                    Return 0
                Else
                    'Check to see if the points are tangent, if so, the lines are parallel
                    If OffsObj1.EndPt = OffsObj2.StartPt Then
                        OffsObj1.EndPt = OffsObj2.StartPt
                        Return 0
                    End If

                    'There are more real world instances where the line must be intersected
                    'with the bisector because the lines are not truly parallel due to vertexes
                    'calculating in an unexpected way. So a line-line intersection to the bisector
                    'is used to find the point anyways.
                    Dim T1 As dPoint
                    If LineIntersect(OffsObj1, bisectorLine, T1) Then
                        OffsObj1.EndPt = T1
                    End If
                    If LineIntersect(OffsObj2, bisectorLine, T1) Then
                        OffsObj2.StartPt = T1
                    End If

                    Return 0
                End If
            Else
                'If lines and arcs, then they are tangent and they always cross
                If OffsObj1.IsArc And OffsObj2.IsArc Then
                    Icnt = GetAAIntersect(OffsObj1, OffsObj2, IntPt, IntPt2)
                Else
                    ' Anything other than a line or an arc cannot be intersected here, so the pair
                    ' is reported as not meeting.
                    If Not OffsObj1.IsLine And Not OffsObj1.IsArc Then
                        Return 4
                    End If
                    If Not OffsObj2.IsLine And Not OffsObj2.IsArc Then
                        Return 4
                    End If

                    If OffsObj1.IsLine Then
                        Icnt = GetLAIntersect(OffsObj1, OffsObj2, IntPt, IntPt2)
                    Else
                        Icnt = GetLAIntersect(OffsObj2, OffsObj1, IntPt, IntPt2)
                    End If
                End If

                ' With a count of 1, both returned points are compared against the bisector. With
                ' 2, IntPt is used directly. Any other count leaves both ends as offset and still
                ' returns 0.
                Select Case Icnt
                    Case 0
                        Return 3
                    Case 1
                        Dim IntPt3 As dPoint

                        ' Of the two crossings of a line or arc with an arc, the one nearer the
                        ' corner's bisector is the corner.
                        If GetClosestDistL(bisectorLine, IntPt) < GetClosestDistL(bisectorLine, IntPt2) Then
                            IntPt3 = IntPt
                        Else
                            IntPt3 = IntPt2
                        End If

                        If IsInsideOffset Then

                            If OffsObj1.IsLine Then
                                If IsPointOnLine(OffsObj1, IntPt3, 0.0002) = False Then
                                    Return 2
                                End If
                            Else
                                If IsPointOnArc(OffsObj1, IntPt3, 0.0002) = False Then
                                    Return 2
                                End If
                            End If

                            If OffsObj2.IsLine Then
                                If IsPointOnLine(OffsObj2, IntPt3, 0.0002) = False Then
                                    Return 3
                                End If
                            Else
                                If IsPointOnArc(OffsObj2, IntPt3, 0.0002) = False Then
                                    Return 3
                                End If
                            End If

                        End If

                        OffsObj1.EndPt = IntPt3
                        OffsObj2.StartPt = IntPt3
                    Case 2
                        OffsObj1.EndPt = IntPt
                        OffsObj2.StartPt = IntPt
                End Select

                Return 0

            End If

        End If

    End Function

    ''' <summary>
    ''' A positive thisDist moves the entity to the left of its direction of travel.
    ''' </summary>
    Public Function OffsetEntity(ByVal gObj As GeometryEntity, ByVal thisDist As Double) As GeometryEntity

        'Offset the single given entity by the distance specified and return new object
        'If cutting to the left of the direction of travel, give a positive thisDist

        'Make a copy of the object into working object
        Dim offsetObject As GeometryEntity = gObj

        'if the object is a line...
        If gObj.IsLine Then
            ' Example: a line at angle 0 offset by 0.1 moves up by 0.1 in Y, which is its left
            ' side.
            Dim dAngle As Double = offsetObject.LineAngle + Math.PI / 2
            Dim xAdj As Double = Math.Cos(dAngle) * thisDist
            Dim yAdj As Double = Math.Sin(dAngle) * thisDist

            offsetObject.StartPt.X += xAdj
            offsetObject.StartPt.Y += yAdj

            offsetObject.EndPt.X += xAdj
            offsetObject.EndPt.Y += yAdj

        ElseIf gObj.IsArc Then

            'Find the new radii of both the start and end points
            Dim curSRadius As Double = offsetObject.StartRadius
            Dim curERadius As Double = offsetObject.EndRadius

            If gObj.Type = entType.CWArc Then
                ' Left of travel on a CW arc is away from its center. Example: a CCW arc of radius
                ' 1 offset by 0.25 becomes radius 0.75.
                curSRadius += thisDist
                curERadius += thisDist
            Else
                curSRadius -= thisDist
                curERadius -= thisDist
            End If

            Dim curSAngle As Double = offsetObject.StartAngle
            offsetObject.StartPt.X = offsetObject.Center.X + Math.Cos(curSAngle) * curSRadius
            offsetObject.StartPt.Y = offsetObject.Center.Y + Math.Sin(curSAngle) * curSRadius

            Dim curEAngle As Double = offsetObject.EndAngle
            offsetObject.EndPt.X = offsetObject.Center.X + Math.Cos(curEAngle) * curERadius
            offsetObject.EndPt.Y = offsetObject.Center.Y + Math.Sin(curEAngle) * curERadius


            ' A radius at or below zero means the offset passed through the center. The type is
            ' shifted by 1000 to mark this.
            If curSRadius <= 0 Or curERadius <= 0 Then
                Dim OldType As entType = offsetObject.Type
                offsetObject.Type = CType(CInt(OldType) + 1000, entType)
            End If
        End If

        Return offsetObject

    End Function

    ''' <summary>
    ''' Pieces are only flagged in both steps and deleted once at the end, so indexes stay stable
    ''' while the loops run.
    ''' </summary>
    Public Sub TrimOffsetChain(ByVal iFile() As GeometryEntity, ByRef oFile() As GeometryEntity, ByVal thisDist As Double)

        'Support function to remove spurious material created by offsetting a chain within
        'the existing path by "thisDist". New geometry should be created using the Offsetting
        'functions prior to running this on a chain of entities.

        'Any entity location in the final chain that is further than the distance included
        'between the original path and the offset path are eliminated as spurious because they cross
        'into the existing path.

        Dim i As Integer
        Dim dist1 As Double
        Dim dist2 As Double

        Dim arcTestValue As GeometryEntity
        Dim stwatch As New Stopwatch


        stwatch.Start()

        Dim sw As New Stopwatch
        sw.Start()

        Dim ipts() As dPoint = SplitGeometry(oFile)

        'Debug file output here
        If OffsetDebug = 1 Then
            Exit Sub
        End If

        'Step 1: Find and remove pieces that are internal to the original entity path
        For i = 1 To UBound(oFile)
            If oFile(i).IsPoint = False Then
                ' A circle of radius thisDist around the piece's midpoint. If the original path
                ' comes inside it, the piece lies closer than the offset distance.
                arcTestValue = New GeometryEntity(entType.CWArc, oFile(i).MidPoint, thisDist, 0, 0, -1)

                If TestArc(iFile, arcTestValue) = False Then
                    oFile(i).Selected = True
                End If

            End If
        Next

        'Step 2: See if there are entities whose lengths are smaller than our distance for tolerance or chain softening
        '       The idea is that we don't want extremely small pieces on the bisector path. Sometimes the pieces exceed
        '       the tolerances and create unchainable situations, making the software crash.

        For i = 1 To UBound(oFile) - 1

            ' The last piece is never tested, because each step also reads the next one.
            dist1 = oFile(i).Length
            dist2 = oFile(i + 1).Length

            ' Lines under 0.0005 and arcs under 0.001 are removed. The neighbour is extended only
            ' when it is at least 0.0005 long.
            If oFile(i).IsLine Then
                'Minimum value
                If dist1 < 0.0005 Then

                    'If the next entity is much larger, then remove small ent and extend the big ent
                    oFile(i).Selected = True

                    If dist2 >= 0.0005 Then
                        'Move the next entity's end into the current entity's start
                        MovePoint(oFile, oFile(i).StartPt, oFile(i).EndPt)
                    Else
                        'Remove both small bits, and don't extend the other since they share an end point

                        'Move the small bit's start into the next small bit's end
                        MovePoint(oFile, oFile(i).EndPt, oFile(i).StartPt)
                    End If

                End If
            ElseIf oFile(i).IsArc Then
                'Minimum value
                If dist1 < 0.001 Then

                    'If the next entity is much larger, then remove small ent and extend the big ent
                    oFile(i).Selected = True

                    If dist2 >= 0.0005 Then
                        'Move the next entity's end into the current entity's start
                        MovePoint(oFile, oFile(i).StartPt, oFile(i).EndPt)
                    Else
                        'Remove both small bits, and don't extend the other since they share an end point

                        'Move the small bit's start into the next small bit's end
                        MovePoint(oFile, oFile(i).EndPt, oFile(i).StartPt)
                    End If

                End If
            End If
        Next


        'Remove the internal chain sections
        If OffsetDebug < 2 Then DeleteSelected(oFile)

        'Stop the timer
        stwatch.Stop()

    End Sub

    ''' <summary>
    ''' Travel runs 90 degrees behind the radius angle on a CW arc and 90 degrees ahead on a CCW
    ''' arc, wrapped into 0 to 2*PI. Example: a start angle of 0 gives 3*PI/2 for CW and PI/2 for
    ''' CCW.
    ''' </summary>
    Private Function GetArcDirectionAtStart(gObj As GeometryEntity) As Double

        'Get the direction of travel at the start of an arc

        Dim travA As Double

        If gObj.Type = entType.CWArc Then
            travA = gObj.StartAngle - Math.PI / 2
            If travA < 0 Then travA += 2 * Math.PI
        Else
            travA = gObj.StartAngle + Math.PI / 2
            If travA >= 2 * Math.PI Then travA -= 2 * Math.PI
        End If

        Return travA

    End Function

    Private Function GetArcDirectionAtEnd(gObj As GeometryEntity) As Double

        'Get the direction at the end of an arc

        Dim travA As Double

        If gObj.Type = entType.CWArc Then
            travA = gObj.EndAngle - Math.PI / 2
            If travA < 0 Then travA += 2 * Math.PI
        Else
            travA = gObj.EndAngle + Math.PI / 2
            If travA >= 2 * Math.PI Then travA -= 2 * Math.PI
        End If

        Return travA

    End Function

    ''' <summary>
    ''' Returns True only when no original entity end lies inside the circle and no original entity
    ''' crosses it.
    ''' </summary>
    Private Function TestArc(ByVal iFile() As GeometryEntity, ByVal iArc As GeometryEntity) As Boolean

        Dim j As Integer
        Dim Intpt As dPoint, Intpt2 As dPoint
        Dim Icount As Integer

        For j = 1 To UBound(iFile)
            ' An endpoint more than 0.00001 inside the radius fails at once.
            If iFile(j).EndPt.DistanceTo(iArc.Center) - iArc.StartRadius < -0.00001 Then Return False
        Next j

        For j = 1 To UBound(iFile)

            If iFile(j).IsLine Then
                'Do a line-arc intersection
                Icount = GetLAIntersect(iFile(j), iArc, Intpt, Intpt2)
                ' Both intersection points must lie on the original line and on the circle for it
                ' to count.
                If Icount = 1 Then
                    'If the point is inside the radius of the line/arc intersection point, the arc is not an arc to trash.
                    If IsPointOnLine(iFile(j), Intpt, 0.0002) And
                       IsPointOnArc(iArc, Intpt, 0.0002) And
                       IsPointOnLine(iFile(j), Intpt2, 0.0002) And
                       IsPointOnArc(iArc, Intpt2, 0.0002) Then Return False
                End If

            ElseIf iFile(j).IsArc Then
                'Do an arc-arc intersection
                If Math.Abs(iArc.Center.DistanceTo(iFile(j).Center) - (iFile(j).StartRadius + iArc.StartRadius)) > 0.0002 Then

                    ' Reached only when the circles are not externally tangent within 0.0002.
                    ' Touching from outside does not count as cutting in.
                    Icount = GetAAIntersect(iFile(j), iArc, Intpt, Intpt2)
                    If Icount = 1 Then

                        ' Crossings exactly at the original arc's endpoints are ignored here,
                        ' because those points were already checked against the radius above.
                        If Intpt <> iFile(j).StartPt And Intpt <> iFile(j).EndPt Then
                            'The intersection is not directly on a point
                            If IsPointOnArc(iFile(j), Intpt, 0.0002) And IsPointOnArc(iArc, Intpt, 0.0002) Then Return False
                        End If

                        If Intpt2 <> iFile(j).StartPt And Intpt2 <> iFile(j).EndPt Then
                            'The intersection is not directly on a point
                            If IsPointOnArc(iFile(j), Intpt2, 0.0002) And IsPointOnArc(iArc, Intpt2, 0.0002) Then Return False
                        End If

                    End If
                End If

            End If
        Next

        Return True

    End Function

End Module
