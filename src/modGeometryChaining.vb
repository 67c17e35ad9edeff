Imports SketchNC.modGeometryDefinitions

Module modGeometryChaining
    ''' <summary>
    ''' State shared with ChainGeometry_Thread. The worker writes dProgressVal and clears
    ''' myThreadRunning, and the UI thread reads them.
    ''' </summary>
    Private myStartIndex As Integer
    Private myEndIndex As Integer
    Private mySelectState As Boolean
    Private dProgressVal As Single
    Private myThreadRunning As Boolean

    ''' <summary>
    ''' One chain. ChainDir uses GetChainDirection's codes: 0 open, 1 non-chain, 2 CW, 3 CCW. Slot 0
    ''' of gFile and of ContainerChains is unused. NestLevel counts containers, and NearestChain 0
    ''' means none.
    ''' </summary>
    Structure ChainArrayStruct
        Dim ChainDir As Integer
        Dim OutsideCarve As Boolean
        Dim NearestChain As Integer
        Dim NearestDist As Double
        Dim NestLevel As Integer
        Dim ContainerChains() As Integer
        Dim gFile() As GeometryEntity
        Dim TotalLength As Double
    End Structure

    Public PocketChains() As ChainArrayStruct

    Public Function GetChainCount(ByRef iFile() As GeometryEntity, Optional ByVal SelectedOnly As Boolean = False) As Integer
        ' =========================================================================================
        ' Return the number of chains in the supplied file
        ' Chains might contain pen lifts between the end of one and the start of another object
        ' =========================================================================================

        Dim I As Integer = 1
        Dim C As Integer = 0
        Dim oldPt As dPoint

        ' Handle no geometry case
        If UBound(iFile, 1) = 0 Then Return 0

        ' At left most trace this geometry should not have pen lifts.
        ' The start of next chain should therefore be the end of the last chain
        If SelectedOnly Then
            If GetSelectionCount(iFile) > 0 Then C = 1
            I = GetNextSelectedEntity(1)
            oldPt = iFile(I).StartPt

        Else
            C = 1
            oldPt = iFile(1).StartPt
        End If

        Do
            If DXFLayers(iFile(I).Layer).Enable Then
                If Not SelectedOnly Or iFile(I).Selected Then
                    ' Points must match exactly. Entities on disabled layers, and unselected ones
                    ' when SelectedOnly, neither count nor break a chain, because they do not
                    ' update oldPt.
                    If Not iFile(I).StartPt = oldPt Then C += 1
                    oldPt = iFile(I).EndPt
                End If
            End If
            I += 1
        Loop Until I > UBound(iFile, 1)

        Return C
    End Function

    Public Function SeperateChains(ByVal iFile() As GeometryEntity) As ChainArrayStruct()
        ' ====================================================================
        ' Breaks geometry into a set of chains
        ' The number of array entries will equal the number of resulting chains
        ' ====================================================================

        Dim Chains() As ChainArrayStruct
        Dim I As Integer
        Dim Index As Integer = 0
        Dim ChainIndex As Integer = 0
        Dim oldPt As dPoint

        ' Slot 0 of Chains is unused and chains are numbered from 1. Empty input returns only slot
        ' 0.
        ReDim Chains(0)
        ReDim Chains(0).gFile(0)

        For I = 1 To UBound(iFile, 1)
            If I = 1 Then
                ' Make room for the first chain
                ReDim Preserve Chains(1)
                ReDim Chains(1).gFile(0)
                ChainIndex = 1

            Else
                ' Points must match exactly, so any gap, however small, starts a new chain. Gaps
                ' within tolerance are closed only by ChainGeometry.
                If Not iFile(I).StartPt = oldPt Then
                    ' Starting point of this object is not the ending point
                    ' of the previous object so we are starting a new chain
                    ReDim Preserve Chains(ChainIndex).gFile(Index)
                    Chains(ChainIndex).ChainDir = GetChainDirection(Chains(ChainIndex).gFile)
                    Chains(ChainIndex).TotalLength = GetTotalLength(Chains(ChainIndex).gFile)

                    ' Bump to next chain and make room for entities
                    ChainIndex += 1
                    ReDim Preserve Chains(ChainIndex)
                    ReDim Chains(ChainIndex).gFile(0)
                    Index = 0
                End If
            End If

            AddEntity(Chains(ChainIndex).gFile, iFile(I), Index)
            oldPt = iFile(I).EndPt
        Next

        ReDim Preserve Chains(ChainIndex).gFile(Index)
        Chains(ChainIndex).ChainDir = GetChainDirection(Chains(ChainIndex).gFile)
        Chains(ChainIndex).TotalLength = GetTotalLength(Chains(ChainIndex).gFile)

        Return Chains.Clone

    End Function

    Public Sub ShowChainHierarchy(ByVal iChains() As ChainArrayStruct)
        ' ====================================================================
        ' Show chain hierarchy
        ' ====================================================================

        Dim I, C As Integer

        Debug.WriteLine("--- Chain hierarchy ---")
        For I = 1 To UBound(iChains, 1)
            Debug.WriteLine("Chain " & I & " contains " & UBound(iChains(I).gFile, 1) & " entities")

            If iChains(I).ChainDir = 2 Then
                Debug.WriteLine("Chain " & I & " is clockwise")
            ElseIf iChains(I).ChainDir = 3 Then
                Debug.WriteLine("Chain " & I & " is counter-clockwise")
            Else
                Debug.WriteLine("Chain " & I & " is an open chain")
            End If

            If iChains(I).OutsideCarve Then
                Debug.WriteLine("Chain " & I & " is an outside carve")
            Else
                Debug.WriteLine("Chain " & I & " is an inside carve")
            End If

            Debug.WriteLine("Chain " & I & " nearest neighbor is chain " & iChains(I).NearestChain)
            Debug.WriteLine("Chain " & I & " distance to nearest neighbor is " & iChains(I).NearestDist)
            Debug.WriteLine("Chain " & I & " nest level is " & iChains(I).NestLevel)

            ' Length > 1 because slot 0 is unused. ContainerChains is allocated only by
            ' GetChainHierarchy, which must run first.
            If iChains(I).ContainerChains.Length > 1 Then
                For C = 1 To UBound(iChains(I).ContainerChains)
                    Debug.WriteLine("Chain " & I & " is contained within chain " & iChains(I).ContainerChains(C))
                Next
            Else
                Debug.WriteLine("Chain " & I & " is an outermost chain")
            End If

            Debug.WriteLine("")
        Next

    End Sub

    Public Sub MergeChains(ByRef iChains() As ChainArrayStruct)
        ' ====================================================================
        ' Combine open subsidiary contours with their parents
        ' This is required for 2.5D models to convert open coutours into
        ' enclosed pockets so they can be cleared
        ' ====================================================================
        Dim Chng As Boolean
        Dim C, P As Integer

        ' Merging needs nest levels and containers, so the hierarchy is rebuilt first. This also
        ' overwrites ChainDir and OutsideCarve.
        GetChainHierarchy(iChains)

        Do
            Chng = False
            For C = 1 To UBound(iChains, 1)
                ' C is an outermost chain. P is a chain with exactly one container, and that
                ' container is C. P's entities are copied into C and P is left empty in the array.
                If iChains(C).NestLevel = 0 Then
                    ' Look for first level nested chain that includes this as the parent
                    ' Note that the parent chain may be open or closed
                    For P = 1 To UBound(iChains, 1)
                        If iChains(P).NestLevel = 1 Then
                            If iChains(P).ContainerChains(1) = C Then
                                ' Parent identified
                                If iChains(P).gFile.Length > 1 Then
                                    ' Merge subsidiary chain into parent
                                    CopyGeometry(iChains(P).gFile, iChains(C).gFile)
                                    ' Emptying P makes its gFile.Length 1, so it is never merged
                                    ' again. Nest data is not recomputed, so every merge happens
                                    ' in the first pass and the second pass ends the loop.
                                    ReDim iChains(P).gFile(0)
                                    Chng = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next

        Loop Until Chng = False
    End Sub

    Public Sub GetChainHierarchy(ByRef iChains() As ChainArrayStruct)
        ' ====================================================================
        ' Adds to chain array information regarding nesting level and
        ' containing chains
        '
        ' iChains(x).NestLevel         - how many chains is this chain contained in
        ' iChains(x).ContainerChains() - which chain or chains is it contained in
        ' iChains(x).NearestChain      - which chain is closest
        ' iChains(x).NearestDist       - distance to nearest chain
        ' ====================================================================
        Dim C1, C2, I, iDir As Integer
        Dim ClosestDist As Double

        ' Initialize nest level and contained by
        For C1 = 1 To UBound(iChains, 1)
            With iChains(C1)
                .NestLevel = 0
                ' Slot 0 stays unused; containers are stored from index 1.
                ReDim .ContainerChains(0)
                .NearestChain = 0
                .NearestDist = 0

                ' Assign a seguential group number
                iDir = GetChainDirection(.gFile)
                .ChainDir = iDir
                ' Every entity in the chain gets the chain's index as its group number.
                SetGroupNumber(.gFile, C1)
                ' Assume outside carve if chain direction is the required machining direction
                .OutsideCarve = iDir = CurCFG.VCarveWhichSide
            End With
        Next

        ' For all chains, loop thru all other chains and construct an array of chains that
        ' chain C1 is contained in.
        For C1 = 1 To UBound(iChains, 1)
            For C2 = 1 To UBound(iChains, 1)
                If C1 <> C2 Then
                    ClosestDist = GetClosestDistanceChains(iChains(C1).gFile, iChains(C2).gFile)
                    ' NearestChain = 0 means unset, since chain indices start at 1. With only one
                    ' chain, NearestChain and NearestDist stay 0.
                    If iChains(C1).NearestChain = 0 Then
                        ' Initial value
                        iChains(C1).NearestChain = C2
                        iChains(C1).NearestDist = ClosestDist
                    Else
                        If ClosestDist < iChains(C1).NearestDist Then
                            ' Closer than previous closest chain
                            iChains(C1).NearestChain = C2
                            iChains(C1).NearestDist = ClosestDist
                        End If
                    End If

                    ' A result of 2 is counted as C1 lying inside C2. NestLevel therefore always
                    ' equals the number of entries after slot 0 of ContainerChains, stored in
                    ' ascending C2 order.
                    If ProfileTest(iChains(C1).gFile, iChains(C2).gFile) = 2 Then
                        iChains(C1).NestLevel += 1
                        I = UBound(iChains(C1).ContainerChains, 1) + 1
                        ReDim Preserve iChains(C1).ContainerChains(I)
                        iChains(C1).ContainerChains(I) = C2
                    End If
                End If
            Next
        Next

    End Sub

    Public Function GetChainDirection(ByVal iFile() As GeometryEntity) As Integer
        ' ==================================================================================
        ' Determine if a chain is going clockwise or counter clockwise
        '
        ' The function return values are defined in GeometryEntityTypeEnum:
        ' Return value 0 = Open chain
        '              1 = Non chain object
        '              2 = Chain is clockwise
        '              3 = Chain is counter-clockwise
        '
        ' Note that this function only deals with chained entities and does not
        ' support individual entities that are arcs and circles
        '
        ' Will break arcs and circles into 15 degree segments to obtain accuraces
        ' and avoid bulging in or out due to the line segment angle checks
        ' ==================================================================================
        Dim Ie As Integer
        Dim tArc As Double
        Dim TotalA As Double
        Dim TotalCW As Double
        Dim sFile() As GeometryEntity

        ' Something is not right with this profile
        If Not IsGoodProfile(iFile) Then Return 0

        ' Handle the case of a single arc/circle entity
        If UBound(iFile, 1) = 1 Then
            ' A lone arc returns its own Type as the direction code, so this relies on that value
            ' matching 2 or 3.
            If iFile(1).IsArc Then Return iFile(1).Type
        End If

        ' Create a new detailed set of geometry to work with and break it into 15 degree segments
        ReDim sFile(0)

        Call CopyGeometry(iFile, sFile)
        Call BreakArcs(sFile, 0.0)

        ' This sums the turn at every vertex both ways. For a closed polygon of n vertices the
        ' sums are (n - 2) * 180 and (n + 2) * 180, together 360 * n. Example: for a square, one
        ' sum is 4 * 90 = 360 and the other 4 * 270 = 1080.
        For Ie = 1 To UBound(sFile, 1)
            ' Angle between two line segments
            If Ie < UBound(sFile, 1) Then
                ' Not the last segment
                tArc = (GetAngle(sFile(Ie).EndPt, sFile(Ie + 1).EndPt) - GetAngle(sFile(Ie).EndPt, sFile(Ie).StartPt)) / (Math.PI / 180.0)
                If tArc < 0 Then tArc += 360.0#
                TotalA += tArc
                TotalCW += 360.0# - tArc

            Else
                ' Last segment in array.  Compare the last pt to the first pt
                tArc = (GetAngle(sFile(Ie).EndPt, sFile(1).EndPt) - GetAngle(sFile(Ie).EndPt, sFile(Ie).StartPt)) / (Math.PI / 180.0)
                If tArc < 0 Then tArc += 360.0#
                TotalA += tArc
                TotalCW += 360.0# - tArc

            End If
        Next

        ' A tie counts as clockwise.
        If TotalCW < TotalA Then
            Return 3    ' Counter-clockwise
        Else
            Return 2    ' Clockwise
        End If

    End Function

    Public Sub FindChain(ByVal gIndex As Integer, ByRef sIndex As Integer, ByRef eIndex As Integer)
        ' ====================================================================
        ' Takes a line entity and determines if it is part of a chain of
        ' connected lines.
        ' ====================================================================
        Dim I As Integer
        Dim sPt As dPoint
        Dim ePt As dPoint

        ' This works on the module-level gFile and follows only neighbours stored in adjacent
        ' slots that match exactly. A chain whose entities are not adjacent is found only in part.
        sPt = gFile(gIndex).StartPt
        ePt = gFile(gIndex).EndPt
        sIndex = gIndex
        eIndex = gIndex

        ' Look to see if this line is connected to the start of another line segment
        If gIndex > 1 Then
            For I = gIndex - 1 To 1 Step -1
                If Not gFile(I).EndPt = sPt Then Exit For
                sIndex = I
                sPt = gFile(I).StartPt
            Next
        End If

        ' Look to see if this line is connected to the end of another line segment
        If gIndex < UBound(gFile, 1) Then
            For I = gIndex + 1 To UBound(gFile, 1)
                If Not gFile(I).StartPt = ePt Then Exit For
                eIndex = I
                ePt = gFile(I).EndPt
            Next
        End If
    End Sub

    Public Function GetChain(ByRef iFile() As GeometryEntity, ByVal gIndex As Integer, ByRef sIndex As Integer, ByRef eIndex As Integer) As GeometryEntity()
        ' ====================================================================
        ' Takes a line entity and determines if it is part of a chain of
        ' connected lines.  If it is a member of a chain then it returns all
        ' of the connected lines in the chain as a separate array.
        ' Note: If you want to include all of the help and non-plot entities
        ' that may be part of the chain then they need to be included and
        ' removed as required.
        ' ====================================================================
        Dim Ic As Integer
        Dim tFile() As GeometryEntity
        Dim sPt As dPoint
        Dim ePt As dPoint

        ' Create temporary storage.
        ReDim tFile(0)

        sPt = iFile(gIndex).StartPt
        ePt = iFile(gIndex).EndPt
        sIndex = gIndex
        eIndex = gIndex

        ' Same adjacency rule as FindChain, applied to iFile. The slots sIndex..eIndex are copied
        ' out.
        For Ic = gIndex - 1 To 1 Step -1
            If iFile(Ic).EndPt = sPt Then
                sIndex = Ic
                sPt = iFile(Ic).StartPt
            Else
                Exit For
            End If
        Next Ic

        For Ic = gIndex + 1 To UBound(iFile, 1)
            If iFile(Ic).StartPt = ePt Then
                eIndex = Ic
                ePt = iFile(Ic).EndPt
            Else
                Exit For
            End If
        Next Ic

        CopyGeometry(iFile, tFile, sIndex, eIndex)

        ' Return the new array of line segments
        Return tFile
    End Function

    Public Sub ReverseChainDirection(ByRef iFile() As GeometryEntity, ByVal gIndex As Integer, Optional ByVal UnSelect As Boolean = True)
        ' ====================================================================
        ' This code take a chain and reverses its start and end points
        ' on the lines and changes the line type from a rapid type to a draw
        ' type so the resulting cut moves will be correct.
        ' ====================================================================
        Dim I As Integer
        Dim ic As Integer = 0
        Dim tFile() As GeometryEntity
        Dim sIndex As Integer
        Dim eIndex As Integer
        Dim cnt As Integer

        ' The chain containing gFile(gIndex) is reversed in the same slots. Example: slots 5..7
        ' holding A, B, C become reversed C, B, A.
        FindChain(gIndex, sIndex, eIndex)
        cnt = eIndex - sIndex

        ' Create temporary storage.
        ReDim tFile(cnt)

        ' Store the chain in backwards order.
        For I = eIndex To sIndex Step -1
            tFile(ic) = ReverseObjDir(gFile(I))
            ic += 1
        Next I

        ' Now copy the chain back into the main file.
        For I = 0 To cnt

            gFile(sIndex + I) = tFile(I)
            If UnSelect Then gFile(sIndex + I).Selected = False

        Next I
    End Sub

    Public Sub ReverseChainDirection(ByRef iFile() As GeometryEntity)
        ' ====================================================================
        ' Reverse the direction of an entire chain in the array
        ' ====================================================================
        Dim I As Integer
        Dim nFile() As GeometryEntity
        Dim entCount As Integer = 0
        Dim E As GeometryEntity

        ReDim nFile(0)

        For I = UBound(iFile, 1) To 1 Step -1
            E = ReverseObjDir(iFile(I))
            AddEntity(nFile, E, entCount)
        Next

        ReDim Preserve nFile(entCount)

        ' iFile is ByRef, so the caller's array is replaced by the rebuilt one.
        ReDim iFile(0)
        CopyGeometry(nFile, iFile)

    End Sub

    Public Function SelectChainStartPoint(ByVal sPoint As dPoint) As Boolean
        ' ====================================================================
        ' Take a point and reorder the chain so that it starts with that point
        ' ====================================================================
        Dim I As Integer
        Dim sIndex As Integer
        Dim eIndex As Integer
        Dim pIndex As Integer
        Dim ic As Integer = 0
        Dim tFile() As GeometryEntity

        ReDim tFile(0)

        ' Find the entity that starts at the selected point.
        For I = 1 To UBound(gFile, 1)
            If gFile(I).StartPt = sPoint Then Exit For
        Next

        If I > UBound(gFile, 1) Then Return False

        ' Find all of the other lines attached to it.
        pIndex = I
        FindChain(pIndex, sIndex, eIndex)

        ' Only closed chains can be rotated. An open chain leaves gFile unchanged.
        If Not gFile(eIndex).EndPt = gFile(sIndex).StartPt Then
            PopupMessage = "Not a closed chain"
            Return False
        End If

        ' Start out by copying the entities from the selected point to the end of the chain.
        For I = pIndex To eIndex
            AddEntity(tFile, gFile(I), ic)
        Next

        ' Now copy the entities from the start of the chain up to the selected point.
        For I = sIndex To pIndex - 1
            AddEntity(tFile, gFile(I), ic)
        Next I

        ReDim Preserve tFile(ic)

        ' Now copy the chain back ending up with the selected point as the first point of the chain.
        For I = 0 To eIndex - sIndex
            ' Example: a chain in slots 3..6 picked at slot 5 is written back in the order 5, 6,
            ' 3, 4, all unselected.
            gFile(sIndex + I) = tFile(I + 1)
            gFile(sIndex + I).Selected = False
        Next I

        Return True
    End Function

    Public Function IsChainClosed(ByVal iIndex As Integer) As Boolean
        ' ====================================================================
        ' Look to see if the start and end points are the same.
        ' if they are then the chain is closed.
        ' ====================================================================
        Dim sIndex As Integer
        Dim eIndex As Integer

        ' Get the start and end points of the chain.
        FindChain(iIndex, sIndex, eIndex)

        ' See if they are the same
        If gFile(eIndex).EndPt = gFile(sIndex).StartPt Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsEndOfChain(ByVal iPt As dPoint, ByVal rFile() As GeometryEntity) As Boolean
        ' ====================================================================
        ' Determine if the point is part of one or more lines.
        ' ====================================================================
        Dim I As Integer
        Dim Hits As Integer

        For I = 1 To UBound(rFile, 1)
            If iPt = rFile(I).StartPt Then Hits += 1
            If iPt = rFile(I).EndPt Then Hits += 1
        Next

        ' Only one line has this point
        If Hits = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    '
    ' Selected chains re-chaining code
    '
    ' Will remove all selected entities, re-chain them, then re-insert them
    '
    Public Sub ChainSelected()
        Dim I, sIndex, eIndex As Integer

        ' Each pass handles one contiguous run of selected entities. The run's Selected flags are
        ' cleared before chaining so the next pass finds the following run. Entities outside the
        ' run are not reordered.
        Do
            For I = 1 To UBound(gFile, 1) ' Find the first selected entity
                If gFile(I).Selected Then Exit For

            Next

            If I > UBound(gFile, 1) Then
                'No more selections
                If IsFormLoaded(frmProgress) Then
                    frmProgress.Value = 100
                    frmProgress.Close()
                End If
                DrawViewport(VP, frmMain.Pic1, Nothing)
                Exit Do

            Else
                sIndex = I

            End If

            For I = sIndex To UBound(gFile, 1)
                If Not gFile(I).Selected Then Exit For
                gFile(I).Selected = False
            Next I

            ' A run of one entity reaches the worker as sIndex = eIndex, and the worker returns
            ' without changing it.
            eIndex = I - 1
            ChainGeometry(sIndex, eIndex)

            ' An abort on the progress form ends the whole operation
            If CancelOperation Then
                DrawViewport(VP, frmMain.Pic1, Nothing)
                Exit Do
            End If

        Loop

    End Sub

    Public Sub ChainGeometry(ByVal sIndex As Integer, ByVal eIndex As Integer)
        Dim UpdateTime As Integer = 100
        Dim UpdateWatch As New Stopwatch

        UpdateWatch.Start()

        ' With no geometry, no progress form is shown.
        If UBound(gFile, 1) = 0 Then Exit Sub

        ' Threaded version of code follows.  The thread clears the running flag when done;
        ' the wait loop also ends when the operation is cancelled

        myStartIndex = sIndex
        myEndIndex = eIndex
        ' ChainGeometry_Thread takes no arguments, so its range is passed through myStartIndex and
        ' myEndIndex.
        Dim T As New Threading.Thread(AddressOf ChainGeometry_Thread)

        frmProgress.Message = "Cleanup: Re-chaining drawing ... %"
        ShowForm(frmProgress)

        dProgressVal = 0.0
        ' Cleared before the worker starts, so a cancel left over from an earlier run does not
        ' stop this one at once.
        CancelOperation = False
        ' Set before Start so the wait loop cannot see False before the worker has begun. Only the
        ' worker clears it.
        myThreadRunning = True
        ' A background thread does not keep the process alive if the application exits during
        ' chaining.
        T.IsBackground = True
        T.Start()

        ' The UI thread polls instead of blocking. Every 100 ms it copies the worker's progress
        ' and runs DoEvents so the progress form, including its abort, keeps responding.
        Do
            ' Do processing while we are still supposed to be running
            ' Check to see if form/thread is not running or CancelOperation was set
            If UpdateWatch.ElapsedMilliseconds > UpdateTime Then
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                UpdateWatch.Restart()
            End If

        Loop While myThreadRunning And Not CancelOperation
        ' On cancel the worker stops at its next check; wait so it no longer writes gFile.
        T.Join()

        If CancelOperation Then
            frmProgress.Value = 0.0
        Else
            frmProgress.Value = 100
        End If
        frmProgress.Close()
    End Sub

    Public Sub ChainGeometry_Thread()
        ' ====================================================================
        ' This code will go thru the geometry file and will reorder the
        ' entities so that connected line segments form continuous chains.
        ' ====================================================================
        Dim I As Integer
        Dim Ie As GeometryEntity
        Dim Ie1 As GeometryEntity
        Dim Ie2 As GeometryEntity
        Dim Ie2Index As Integer
        Dim Ie1File() As GeometryEntity
        Dim tFile() As GeometryEntity
        Dim sIndex, tIndex, Count1, CntOut As Integer

        Dim GapChainTolerance As Double
        Dim sEndDist, eStartDist As Double
        Dim sEndIndex, sStartIndex, eEndIndex As Integer
        Dim eEndDist, sStartDist, tDist As Double
        Dim Used As Boolean
        Dim Cnt As Integer
        Dim tProgress As Single

        ' A gap is joined only if it is strictly below this tolerance. The same value decides
        ' whether a finished chain counts as closed.
        GapChainTolerance = PREFS.MaxGapDistance
        Dim UpdateWatch As New Stopwatch
        Dim UpdateTime As Integer = 50

        UpdateWatch.Start()

        ' Any runtime error jumps to DebugPoint, which only clears myThreadRunning. gFile slots
        ' are rewritten only at the very end, so an error or cancel leaves the entity order
        ' unchanged, with Selected set on the entities consumed so far.
        On Error GoTo DebugPoint

        ' A range of fewer than two entities has nothing to chain.
        If Not myStartIndex < myEndIndex Then
            myThreadRunning = False
            Exit Sub
        End If

        ' Create the temp storage file.
        ReDim tFile(0)
        CntOut = 0

        ' First scan for point objects.
        For I = myStartIndex To myEndIndex
            If gFile(I).IsPoint Then
                ' Transfer point object and mark it as used
                tFile(CntOut) = gFile(I)
                CntOut += 1
                ' Keeps UBound(tFile) >= CntOut so the next write always fits. Growth is in steps
                ' of 200.
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
                gFile(I).Selected = True
            End If
        Next

' Each pass from here builds one chain, starting from the first unconsumed entity in the range.
Restart:
        ' find the next unselected line segment
        For I = myStartIndex To myEndIndex
            If gFile(I).Selected = False Then Exit For
        Next

        ' Have all of the entities been removed?
        If I > myEndIndex Then

            ' Every entity in the range is consumed exactly once, so CntOut equals the range size.
            ' The range is refilled with point entities first, then each chain in the order it was
            ' built. Selected, used as the consumed marker, is cleared here.
            For I = 0 To CntOut - 1
                ' transfer the re-chained entities back to gFile
                gFile(myStartIndex + I) = tFile(I)
                gFile(myStartIndex + I).Selected = False
            Next

            myThreadRunning = False
            Exit Sub
        End If

        ReDim Ie1File(0)
        Cnt = 0
        Count1 = 0
        tIndex = I
        ' Ie1 is always the head entity, Ie1File(0), and is updated on each prepend. Ie is the
        ' tail, Ie1File(Cnt - 1), and is re-read every pass.
        Ie1 = gFile(tIndex)
        Ie2 = gFile(tIndex)
        Ie1File(Cnt) = Ie1
        gFile(tIndex).Selected = True
        Cnt += 1
        ' Capacity rule: UBound(Ie1File) stays >= Cnt after every insert. The next append and the
        ' prepend shift, which writes Ie1File(Cnt), both need that slot.
        If Cnt > Ie1File.Length - 1 Then ReDim Preserve Ie1File(Cnt + 200)

TryAgain:
        ' Check for abort button
        If CancelOperation Then
            myThreadRunning = False
            Exit Sub
        End If

        ' Look for a match to Ie2
        Ie = Ie1File(Cnt - 1)

        ' Used stays True only if neither end grew in this pass, and that ends the current chain.
        Used = True

        ' These 1.0 seeds never decide a match, because the "index < 0" tests take the first
        ' unconsumed candidate whatever its distance. With no candidate left, all four distances
        ' stay 1.0 and all indexes -1. Both "<" tests are then False and nothing is added.
        sStartDist = 1.0
        sStartIndex = -1
        sEndDist = 1.0
        sEndIndex = -1
        eStartDist = 1.0
        Ie2Index = -1
        eEndDist = 1.0
        eEndIndex = -1

        ' One scan of the unconsumed entities finds four nearest matches: a start and an end near
        ' the head start (Ie1), and a start and an end near the tail end (Ie). Each end of the
        ' chain then grows by at most one entity per pass.
        For sIndex = myStartIndex To myEndIndex
            ' Validating that we are not checking the entity against itself.
            Ie2 = gFile(sIndex)
            If Not Ie2.Selected Then

                ' Get distance between the various start/end points
                tDist = Ie1.StartPt.DistanceTo(Ie2.StartPt)
                If tDist < sStartDist Or sStartIndex < 0 Then
                    sStartDist = tDist
                    sStartIndex = sIndex
                End If

                tDist = Ie1.StartPt.DistanceTo(Ie2.EndPt)
                If tDist < sEndDist Or sEndIndex < 0 Then
                    sEndDist = tDist
                    sEndIndex = sIndex
                End If

                ' Tail side: a nearer start keeps the entity's direction. Otherwise, including a
                ' tie, the nearest end is used and the entity is reversed so it still runs away
                ' from the tail.
                tDist = Ie.EndPt.DistanceTo(Ie2.StartPt)
                If tDist < eStartDist Or Ie2Index < 0 Then
                    eStartDist = tDist
                    Ie2Index = sIndex
                End If

                tDist = Ie.EndPt.DistanceTo(Ie2.EndPt)
                If tDist < eEndDist Or eEndIndex < 0 Then
                    eEndDist = tDist
                    eEndIndex = sIndex
                End If
            End If
        Next

        ' Add this line segment to the temporary file array.
        If eStartDist < eEndDist Then

            If Ie2Index >= 0 Then
                ' Ie2 queries the end of Ie.  see if it is within the tolerance
                If eStartDist < GapChainTolerance And Not gFile(Ie2Index).Selected Then
                    ' Keep the same direction.
                    Ie1File(Cnt) = gFile(Ie2Index)
                    gFile(Ie2Index).Selected = True
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        Else

            If eEndIndex >= 0 Then
                ' Ie2 queries the end of Ie. See if it is within the tolerance
                If eEndDist < GapChainTolerance And Not gFile(eEndIndex).Selected Then
                    ' Reverse the direction.
                    Ie1File(Cnt) = ReverseObjDir(gFile(eEndIndex))
                    gFile(eEndIndex).Selected = True
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        End If

        If sStartDist < sEndDist Then

            ' The tail step above may already have taken this same entity in this pass.
            ' Re-checking Selected here and at the other head branch stops one entity being added
            ' at both ends.
            If sStartIndex >= 0 Then
                ' Ie2 queries the start of Ie1.  see if it is within the tolerance
                If sStartDist < GapChainTolerance And Not gFile(sStartIndex).Selected Then
                    ' Place it at the beginning.
                    For I = Cnt To 1 Step -1
                        Ie1File(I) = Ie1File(I - 1)
                    Next

                    ' Count1 counts the entities placed before the starting entity. The
                    ' closed-chain output below relies on it.
                    Count1 += 1
                    Ie1File(0) = ReverseObjDir(gFile(sStartIndex))
                    gFile(sStartIndex).Selected = True
                    Ie1 = Ie1File(0)
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        Else

            If sEndIndex >= 0 Then
                ' IE2 queries the start of Ie1.  see if it is within the tolerance
                If sEndDist < GapChainTolerance And Not gFile(sEndIndex).Selected Then
                    ' place ie2 before ie1
                    For I = Cnt To 1 Step -1
                        Ie1File(I) = Ie1File(I - 1)
                    Next

                    Count1 += 1
                    Ie1File(0) = gFile(sEndIndex)
                    gFile(sEndIndex).Selected = True
                    Ie1 = Ie1File(0)
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        End If

        ' Update progress
        If UpdateWatch.ElapsedMilliseconds > UpdateTime Then
            ' Progress is the range size minus the count returned here, as a percent. Example:
            ' range 201..600 is 400 entities; a count of 100 gives 300 / 400 * 100 = 75.
            tProgress = GetUnSelectedCount(gFile, myStartIndex, myEndIndex)
            tProgress = (myEndIndex - myStartIndex + 1) - tProgress
            dProgressVal = tProgress / (myEndIndex - myStartIndex + 1) * 100.0F
            UpdateWatch.Restart()
        End If

        ' Go back for another trip thru the file.
        If Not Used Then GoTo TryAgain

        ' Found all the lines.  add them to the file.
        ReDim Preserve Ie1File(Cnt - 1)

        ' The closed-chain output is rotated so it starts at the entity this pass began with.
        ' Example: Count1 = 2 and Ie1File = p2, p1, s, a, b is written as s, a, b, p2, p1. Because
        ' the chain closes, b's end meets p2's start.
        If Count1 > 0 And Ie1File(0).StartPt.DistanceTo(Ie1File(Cnt - 1).EndPt) < GapChainTolerance Then

            ' Closed chain with entities placed before the starting entity:
            ' output it beginning with the original starting entity
            For I = Count1 To UBound(Ie1File, 1)
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next

            For I = 0 To Count1 - 1
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next
        Else

            For I = 0 To UBound(Ie1File, 1)
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next
        End If

        GoTo Restart

DebugPoint:
        myThreadRunning = False
    End Sub

    Public Sub ChainGeometry(ByRef iFile() As GeometryEntity)
        ' ====================================================================
        ' This code will go thru the geometry file and will reorder the
        ' entities so that connected line segments form continuous chains.
        ' This version of ChainGeometry does NOT support operation with a thread
        ' ====================================================================
        Dim I As Integer
        Dim Ie As GeometryEntity
        Dim Ie1 As GeometryEntity
        Dim Ie2 As GeometryEntity
        Dim Ie2Index As Integer
        Dim Ie1File() As GeometryEntity
        Dim tFile() As GeometryEntity
        Dim sIndex, tIndex, Count1, CntOut As Integer

        Dim GapChainTolerance As Double
        Dim sEndDist, eStartDist As Double
        Dim sEndIndex, sStartIndex, eEndIndex As Integer
        Dim eEndDist, sStartDist, tDist As Double
        Dim Used As Boolean
        Dim Cnt As Integer
        Dim tProgress As Single

        GapChainTolerance = PREFS.MaxGapDistance
        Dim UpdateWatch As New Stopwatch
        Dim UpdateTime As Integer = 50

        UpdateWatch.Start()

        On Error GoTo DebugPoint

        ' This mirrors ChainGeometry_Thread over the whole array 1..UBound and writes the same
        ' module fields. A change to the matching rules belongs in both copies.
        myStartIndex = 1
        myEndIndex = UBound(iFile, 1)
        If Not myStartIndex < myEndIndex Then
            myThreadRunning = False
            Exit Sub
        End If

        ' Create the temp storage file.
        ReDim tFile(0)
        CntOut = 0

        ' First scan for point objects.
        For I = myStartIndex To myEndIndex
            If iFile(I).IsPoint Then

                ' Transfer point object and mark it as used
                tFile(CntOut) = iFile(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
                iFile(I).Selected = True
            End If
        Next

Restart:
        ' find the next unselected line segment
        For I = myStartIndex To myEndIndex
            If iFile(I).Selected = False Then Exit For
        Next

        ' Have all of the entities been removed?
        If I > myEndIndex Then

            For I = 0 To CntOut - 1
                ' transfer the re-chained entities back to iFile
                iFile(myStartIndex + I) = tFile(I)
                iFile(myStartIndex + I).Selected = False
            Next

            myThreadRunning = False
            Exit Sub
        End If

        ReDim Ie1File(0)
        Cnt = 0
        Count1 = 0
        tIndex = I
        Ie1 = iFile(tIndex)
        Ie2 = iFile(tIndex)
        Ie1File(Cnt) = Ie1
        iFile(tIndex).Selected = True
        Cnt += 1
        If Cnt > Ie1File.Length - 1 Then ReDim Preserve Ie1File(Cnt + 200)

TryAgain:
        ' Check for abort button
        If CancelOperation Then
            myThreadRunning = False
            Exit Sub
        End If

        ' Look for a match to Ie2
        Ie = Ie1File(Cnt - 1)

        Used = True

        sStartDist = 1.0
        sStartIndex = -1
        sEndDist = 1.0
        sEndIndex = -1
        eStartDist = 1.0
        Ie2Index = -1
        eEndDist = 1.0
        eEndIndex = -1

        For sIndex = myStartIndex To myEndIndex
            ' Validating that we are not checking the entity against itself.
            Ie2 = iFile(sIndex)
            If Not Ie2.Selected Then

                ' Get distance between the various start/end points
                tDist = Ie1.StartPt.DistanceTo(Ie2.StartPt)
                If tDist < sStartDist Or sStartIndex < 0 Then
                    sStartDist = tDist
                    sStartIndex = sIndex
                End If

                tDist = Ie1.StartPt.DistanceTo(Ie2.EndPt)
                If tDist < sEndDist Or sEndIndex < 0 Then
                    sEndDist = tDist
                    sEndIndex = sIndex
                End If

                tDist = Ie.EndPt.DistanceTo(Ie2.StartPt)
                If tDist < eStartDist Or Ie2Index < 0 Then
                    eStartDist = tDist
                    Ie2Index = sIndex
                End If

                tDist = Ie.EndPt.DistanceTo(Ie2.EndPt)
                If tDist < eEndDist Or eEndIndex < 0 Then
                    eEndDist = tDist
                    eEndIndex = sIndex
                End If
            End If
        Next

        ' Add this line segment to the temporary file array.
        If eStartDist < eEndDist Then

            If Ie2Index >= 0 Then
                ' Ie2 queries the end of Ie.  see if it is within the tolerance
                If eStartDist < GapChainTolerance And Not iFile(Ie2Index).Selected Then
                    ' Keep the same direction.
                    Ie1File(Cnt) = iFile(Ie2Index)
                    iFile(Ie2Index).Selected = True
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        Else

            If eEndIndex >= 0 Then
                ' Ie2 queries the end of Ie. See if it is within the tolerance
                If eEndDist < GapChainTolerance And Not iFile(eEndIndex).Selected Then
                    ' Reverse the direction.
                    Ie1File(Cnt) = ReverseObjDir(iFile(eEndIndex))
                    iFile(eEndIndex).Selected = True
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        End If

        If sStartDist < sEndDist Then

            If sStartIndex >= 0 Then
                ' Ie2 queries the start of Ie1.  see if it is within the tolerance
                If sStartDist < GapChainTolerance And Not iFile(sStartIndex).Selected Then
                    ' Place it at the beginning.
                    For I = Cnt To 1 Step -1
                        Ie1File(I) = Ie1File(I - 1)
                    Next

                    Count1 += 1
                    Ie1File(0) = ReverseObjDir(iFile(sStartIndex))
                    iFile(sStartIndex).Selected = True
                    Ie1 = Ie1File(0)
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        Else

            If sEndIndex >= 0 Then
                ' IE2 queries the start of Ie1.  see if it is within the tolerance
                If sEndDist < GapChainTolerance And Not iFile(sEndIndex).Selected Then
                    ' place ie2 before ie1
                    For I = Cnt To 1 Step -1
                        Ie1File(I) = Ie1File(I - 1)
                    Next

                    Count1 += 1
                    Ie1File(0) = iFile(sEndIndex)
                    iFile(sEndIndex).Selected = True
                    Ie1 = Ie1File(0)
                    Cnt += 1
                    If Cnt > UBound(Ie1File, 1) Then ReDim Preserve Ie1File(Cnt + 200)
                    Used = False
                End If
            End If
        End If

        ' Update progress
        If UpdateWatch.ElapsedMilliseconds > UpdateTime Then
            tProgress = GetUnSelectedCount(iFile, myStartIndex, myEndIndex)
            tProgress = (myEndIndex - myStartIndex + 1) - tProgress
            dProgressVal = tProgress / (myEndIndex - myStartIndex + 1) * 100.0F
            UpdateWatch.Restart()
        End If

        ' Go back for another trip thru the file.
        If Not Used Then GoTo TryAgain

        ' Found all the lines.  add them to the file.
        ReDim Preserve Ie1File(Cnt - 1)

        If Count1 > 0 And Ie1File(0).StartPt.DistanceTo(Ie1File(Cnt - 1).EndPt) < GapChainTolerance Then

            ' Closed chain with entities placed before the starting entity:
            ' output it beginning with the original starting entity
            For I = Count1 To UBound(Ie1File, 1)
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next

            For I = 0 To Count1 - 1
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next
        Else

            For I = 0 To UBound(Ie1File, 1)
                tFile(CntOut) = Ie1File(I)
                CntOut += 1
                If CntOut > UBound(tFile, 1) Then ReDim Preserve tFile(CntOut + 200)
            Next
        End If

        GoTo Restart

' An error ends the call with iFile in its old order but with Selected set on the entities
' consumed so far.
DebugPoint:
    End Sub

    Public Function GetClosestDistanceChains(ByVal iFile1() As GeometryEntity, ByVal iFile2() As GeometryEntity) As Double
        ' =========================================================================================
        ' Returns the distance between closest two vertexes of two chains
        '
        ' This code is used to build up the tool path when an isle is detected.
        ' The code will return a value of zero (0) if any part of the chains touch or if
        ' one entity is completely inside of another.
        ' =========================================================================================
        Dim I As Integer
        Dim dPtr As Double
        Dim Dist As Double

        ' Pass back 0 if either file is not populated
        If UBound(iFile1, 1) = 0 Or UBound(iFile2, 1) = 0 Then Return 0

        ' Along a connected chain each entity starts where the previous one ended, so the first
        ' start plus every end covers all vertices. Both chains are checked against each other and
        ' the smaller distance is kept.
        Dist = modGeometrySearch.GetClosestDistance(iFile2, iFile1(1).StartPt)

        For I = 1 To UBound(iFile1, 1)
            dPtr = modGeometrySearch.GetClosestDistance(iFile2, iFile1(I).EndPt)
            If dPtr < Dist Then Dist = dPtr
        Next

        dPtr = modGeometrySearch.GetClosestDistance(iFile1, iFile2(1).StartPt)
        If dPtr < Dist Then Dist = dPtr

        For I = 1 To UBound(iFile2, 1)
            dPtr = modGeometrySearch.GetClosestDistance(iFile1, iFile2(I).EndPt)
            If dPtr < Dist Then Dist = dPtr
        Next
        Return Dist
    End Function

    Public Sub UnifyChainDirections(ByVal AlignDir As ChainDirEnum)
        ' =========================================================================================
        ' Take all of the chains in the file and re-orient then so that they are all CW or CCW
        ' =========================================================================================
        Dim iFile() As GeometryEntity
        Dim I As Integer
        Dim ChainCount, SubChainCount As Integer
        Dim ePt As dPoint
        Dim Dir, alDir, reversedCount As Integer

        ChainCount = 0
        SubChainCount = 1
        reversedCount = 0

        ReDim iFile(0)

        If UBound(gFile, 1) < 2 Then Exit Sub

        ' Any other AlignDir leaves alDir at 0, so every CW or CCW chain differs from it and is
        ' reversed.
        Select Case AlignDir
            Case ChainDirEnum.CW
                alDir = 2
            Case ChainDirEnum.CCW
                alDir = 3
        End Select

        I = GetNextSelectedEntity(1)

        'start off with the first chain in the file.
        AddEntity(iFile, gFile(I), ChainCount)
        ePt = gFile(I).EndPt
        SubChainCount = I

        For I = I + 1 To UBound(gFile, 1)

            ' Check for hidden layers
            If Not DXFLayers(gFile(I).Layer).Enable Then Continue For

            ' Only selected entities on enabled layers form chains. A start that differs exactly
            ' from the last end begins a new chain.
            If gFile(I).Selected Then
                ' We have encountered a selected entity.  
                ' If it's start and end point equals the last end point found, then
                ' this entity has been added to the chain being built.

                If Not gFile(I).StartPt = ePt Then
                    ' We have a new chain so process the last chain.
                    ReDim Preserve iFile(ChainCount)
                    ' Open or non-chain results (0 or 1) are left as they are.
                    Dir = GetChainDirection(iFile)

                    ' Only work with geometry that is oriented CW or CCW
                    If (Dir = 2 Or Dir = 3) And Not Dir = alDir Then
                        ReverseChainDirection(gFile, SubChainCount, True)
                        reversedCount += 1
                    End If

                    ' Start storing the new chain.
                    ReDim iFile(0)
                    ChainCount = 0
                    SubChainCount = I
                End If

                ' Add the line segment to the chain we are working on.
                AddEntity(iFile, gFile(I), ChainCount)
                ePt = gFile(I).EndPt
            End If
        Next

        ReDim Preserve iFile(ChainCount)
        Dir = GetChainDirection(iFile)

        ' Only work with geometry that is oriented CW or CCW
        If (Dir = 2 Or Dir = 3) And Not Dir = alDir Then
            ReverseChainDirection(gFile, SubChainCount, True)
            reversedCount += 1
        End If

        If reversedCount = 1 Then
            frmMain.SetStatusBarMessage("1 chain direction was reversed")
        Else
            frmMain.SetStatusBarMessage(reversedCount & " chain directions were reversed")
        End If

    End Sub

    Public Sub ReverseSelectedChains(Optional ByVal UnSelect As Boolean = True)
        ' =========================================================================================
        ' Reverse the direction of all of the selected chains in the gFile array
        ' =========================================================================================
        Dim iFile() As GeometryEntity
        Dim I, SubStart As Integer
        Dim ChainCnt As Integer
        Dim ePt As dPoint
        Dim reversedCount As Integer

        ChainCnt = 0
        reversedCount = 0
        ReDim iFile(0)

        If UBound(gFile, 1) < 2 Then Exit Sub

        ' Identify the first selected entity
        I = GetNextSelectedEntity(1)

        ' Start off with the first chain in the file.
        AddEntity(iFile, gFile(I), ChainCnt)
        ePt = gFile(I).EndPt
        SubStart = I

        For I = I + 1 To UBound(gFile, 1)

            ' Check for hidden layers
            If Not DXFLayers(gFile(I).Layer).Enable Then Continue For

            If gFile(I).Selected Then
                ' We have encountered a selected entity.  
                ' If it's start and end point equals the last end point found, then
                ' this entity has been added to the chain being built.

                If Not gFile(I).StartPt = ePt Then
                    ' We have a new chain so process the last chain.
                    ReDim Preserve iFile(ChainCnt)

                    ' Every selected chain is reversed whatever its direction. UnSelect decides
                    ' whether its flags are cleared.
                    ReverseChainDirection(gFile, SubStart, UnSelect)
                    reversedCount += 1

                    ' Start storing the new chain.
                    ReDim iFile(0)
                    ChainCnt = 0
                    SubStart = I
                End If

                ' Add the line segment to the chain we are working on.
                AddEntity(iFile, gFile(I), ChainCnt)
                ePt = gFile(I).EndPt
            End If
        Next

        ReDim Preserve iFile(ChainCnt)

        ReverseChainDirection(gFile, SubStart, UnSelect)
        reversedCount += 1

        If reversedCount = 1 Then
            frmMain.SetStatusBarMessage("1 chain direction was reversed")
        Else
            frmMain.SetStatusBarMessage(reversedCount & " chain directions were reversed")
        End If
    End Sub

End Module
