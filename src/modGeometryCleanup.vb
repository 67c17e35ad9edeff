''' <summary>
''' Cleans up and reshapes the shared drawing array gFile and other entity arrays of the same kind.
''' These arrays are handled as 1-based, with UBound 0 meaning empty. CleanUpGeometry runs its
''' optional passes in a fixed order: RemoveCoLinear joins straight and cocircular neighbours,
''' zero-length entities are flagged, a background thread flags duplicates, DeleteSelected removes
''' what was flagged, and then chaining and gap healing run over the smaller array. The Selected
''' flag also serves as a delete mark, so every pass that flags entities relies on a later
''' DeleteSelected call. Helper routines break arcs and ellipses into Feed segments, reverse paths,
''' test profiles for closure, sort and dedupe point lists, and build tool outline contours.
''' </summary>
Module modGeometryCleanup
    Public MaxJoinDistance As Double

    ''' <summary>
    ''' Progress percentage written by RemoveDuplicateEntities_Thread after each outer index and
    ''' read by the polling loop in CleanUpGeometry on the UI thread; it is reset to 0 before each
    ''' worker starts.
    ''' </summary>
    Private dProgressVal As Single

    Public mtlFile() As GeometryEntity

    ''' <summary>
    ''' Receives the selected entities copied out of gFile by TestSUB, which then walks it as a
    ''' closed ring.
    ''' </summary>
    Public tPath() As GeometryEntity


    ' Cleanup geometry, remove zero-length entities,
    ' remove duplicate entities, and re-chain geometry.
    ' blnHealGaps specifies whether or not gaps should be healed
    Public Function CleanUpGeometry(blnHealGaps As Boolean, blnJoin As Boolean, blnZL As Boolean, blnRD As Boolean, blnChain As Boolean) As Integer

        Dim BgThread As Threading.Thread
        Dim sw As New Stopwatch

        Dim i, n As Integer
        Dim uStr As String
        Dim iLen As Double
        Dim nMoved As Integer

        ' Progress updates are throttled to at most one per 100 ms of Stopwatch time, so long
        ' loops do not spend their time repainting the progress form.
        Const sw_limit As Integer = 100

        sw.Start()

        ' n is the entity count before any pass; the return value and status message are n minus
        ' the final UBound(gFile), e.g. 50 before and 47 after reports 3 entities removed. An
        ' empty array returns 0 at once.
        n = UBound(gFile)
        If n = 0 Then Return 0
        ' UnselectAll is called first so the Selected flags set below reflect only what this
        ' cleanup wants deleted.
        UnselectAll(gFile)
        CancelOperation = False

        ' remove colinear lines
        If blnJoin Then
            RemoveCoLinear()
        End If

        If blnZL Then
            frmProgress.Message = "Cleanup: Remove zero-length entities ... %"
            ShowForm(frmProgress)
            sw.Restart()
            For i = 1 To UBound(gFile)
                ' Only entity types ordered at or below CCWArc are measured; anything shorter than
                ' 0.001 is flagged for the DeleteSelected call after the duplicate pass, and its
                ' start and end points are handed to MovePoint.
                If gFile(i).Type <= entType.CCWArc Then
                    iLen = gFile(i).Length()
                    If iLen < 0.001 Then
                        gFile(i).Selected = True
                        MovePoint(gFile, gFile(i).StartPt, gFile(i).EndPt)
                    End If
                End If
                If sw.ElapsedMilliseconds > sw_limit Then
                    frmProgress.Value = Fix((CDbl(i) / UBound(gFile)) * 100)
                    sw.Restart()
                End If
                ' Cancelling jumps straight to CleanupDone, skipping duplicate removal,
                ' DeleteSelected, chaining and gap healing, so entities flagged so far are not
                ' deleted by this call.
                If CancelOperation Then GoTo CleanupDone
            Next
        End If


        If blnRD Then
            frmProgress.Message = "Cleanup: Remove duplicate entities ... %"
            ShowForm(frmProgress)
            dProgressVal = 0
            CancelOperation = False
            ' Duplicate detection runs on a background thread while this thread polls: every 100
            ' ms it copies dProgressVal to the form and calls Application.DoEvents so the UI keeps
            ' processing messages. IsBackground keeps the worker from holding the process open.
            BgThread = New Threading.Thread(AddressOf RemoveDuplicateEntities_Thread)
            BgThread.IsBackground = True
            BgThread.Start()
            Do
                If sw.ElapsedMilliseconds > sw_limit Then
                    frmProgress.Value = dProgressVal
                    Application.DoEvents()
                    sw.Restart()
                End If
                ' On cancel the poll stops early, and Join below waits for the worker, which
                ' checks CancelOperation after each outer index and returns before its own
                ' DeleteSelected.
                If CancelOperation Then Exit Do
            Loop While BgThread.IsAlive
            BgThread.Join()
        End If

        ' Runs whether or not the zero-length and duplicate passes ran; after UnselectAll, only
        ' flags set by passes in this call are acted on.
        DeleteSelected(gFile)

        ' Chaining runs before gap healing because healing compares each entity's end with the
        ' next entity's start and so depends on array order.
        If blnChain Then ChainGeometry(1, UBound(gFile))

        ' heal gaps
        If blnHealGaps Then
            frmProgress.Message = "Cleanup: Heal gaps %"
            frmProgress.Value = 0
            sw.Restart()
            nMoved = 0
            For i = 1 To UBound(gFile) - 1
                If gFile(i).Type <= entType.CCWArc And gFile(i + 1).Type <= entType.CCWArc Then
                    iLen = gFile(i).EndPt.DistanceTo(gFile(i + 1).StartPt)
                    ' A gap is healed only when one entity's end and the next entity's start are
                    ' apart but closer than PREFS.MaxGapDistance; pairs that already touch
                    ' (distance 0) are left alone, so nMoved counts only real moves.
                    If iLen > 0 And iLen < PREFS.MaxGapDistance Then
                        MovePoint(gFile, gFile(i).EndPt, gFile(i + 1).StartPt)
                        nMoved += 1
                    End If
                End If
                If sw.ElapsedMilliseconds > sw_limit Then
                    frmProgress.Value = Fix((CDbl(i) / UBound(gFile)) * 100)
                    sw.Restart()
                End If
                If CancelOperation Then Exit For
            Next
        End If

CleanupDone:
        frmProgress.Value = 100
        frmProgress.Close()

        i = n - UBound(gFile)
        uStr = "Cleanup complete"

        If i > 0 Then
            If i = 1 Then
                uStr = uStr & ", 1 entity was removed"
            Else
                uStr = uStr & ", " & i & " entities were removed"
            End If
        Else
            uStr = uStr & ", no entities were removed"
        End If

        If nMoved > 0 Then
            If nMoved = 1 Then
                uStr = uStr & ", 1 endpoint was moved"
            Else
                uStr = uStr & ", " & nMoved & " endpoints were moved"
            End If
        Else
            uStr = uStr & ", no endpoints were moved"
        End If

        frmMain.stMessage.Text = uStr
        frmMain.sBar.Refresh()

        Return i

    End Function

    ''' <summary>
    ''' Flags later copies of earlier entities so the first occurrence survives: for each i it scans
    ''' only j &gt; i and skips entities already flagged. Points must coincide exactly; lines match
    ''' within 0.0001 at both ends in the same or reversed direction; arcs need exactly equal
    ''' centres and equal start angle, end angle and radius within 0.0001, with the angles swapped
    ''' when the two arcs turn opposite ways. It reports back only through dProgressVal and the
    ''' Selected flags.
    ''' </summary>
    Private Sub RemoveDuplicateEntities_Thread()

        Dim i, j As Integer
        Dim dOffset1, dOffset2, dRadius, dAngle1, dAngle2 As Double
        Dim Obj1 As GeometryEntity

        For i = 1 To UBound(gFile) - 1
            Obj1 = gFile(i)
            Select Case Obj1.Type
                Case entType.Point
                    For j = i + 1 To UBound(gFile)
                        If Not gFile(j).Selected Then
                            If gFile(j).Type = entType.Point Then
                                dOffset1 = Math.Sqrt((Obj1.StartPt.X - gFile(j).StartPt.X) ^ 2 + (Obj1.StartPt.Y - gFile(j).StartPt.Y) ^ 2)
                                If dOffset1 = 0 Then
                                    gFile(j).Selected = True
                                End If
                            End If
                        End If
                    Next

                Case entType.Rapid, entType.Feed
                    For j = i + 1 To UBound(gFile)
                        If Not gFile(j).Selected Then
                            ' Lines are compared only against types ordered below CWArc; the
                            ' second test catches the same segment drawn in reverse, e.g.
                            ' (0,0)-(5,0) against (5,0)-(0,0).
                            If gFile(j).Type < entType.CWArc Then
                                dOffset1 = Math.Sqrt((Obj1.StartPt.X - gFile(j).StartPt.X) ^ 2 + (Obj1.StartPt.Y - gFile(j).StartPt.Y) ^ 2)
                                If dOffset1 < 0.0001 Then
                                    dOffset2 = Math.Sqrt((Obj1.EndPt.X - gFile(j).EndPt.X) ^ 2 + (Obj1.EndPt.Y - gFile(j).EndPt.Y) ^ 2)
                                    If dOffset2 < 0.0001 Then
                                        gFile(j).Selected = True
                                    End If
                                End If
                                dOffset2 = Math.Sqrt((Obj1.StartPt.X - gFile(j).EndPt.X) ^ 2 + (Obj1.StartPt.Y - gFile(j).EndPt.Y) ^ 2)
                                If dOffset2 < 0.0001 Then
                                    dOffset2 = Math.Sqrt((Obj1.EndPt.X - gFile(j).StartPt.X) ^ 2 + (Obj1.EndPt.Y - gFile(j).StartPt.Y) ^ 2)
                                    If dOffset2 < 0.0001 Then
                                        gFile(j).Selected = True
                                    End If
                                End If
                            End If
                        End If
                    Next

                Case entType.CWArc, entType.CCWArc
                    For j = i + 1 To UBound(gFile)
                        If Not gFile(j).Selected Then
                            If gFile(j).Type = entType.CWArc Or gFile(j).Type = entType.CCWArc Then
                                If Obj1.Center = gFile(j).Center Then
                                    If Obj1.Type = gFile(j).Type Then
                                        dAngle1 = Obj1.StartAngle
                                        dAngle2 = gFile(j).StartAngle
                                        If Math.Abs(dAngle1 - dAngle2) < 0.0001 Then
                                            dAngle1 = Obj1.EndAngle
                                            dAngle2 = gFile(j).EndAngle
                                            If Math.Abs(dAngle1 - dAngle2) < 0.0001 Then
                                                dRadius = Obj1.StartRadius
                                                dOffset1 = gFile(j).StartRadius
                                                If Math.Abs(dRadius - dOffset1) < 0.0001 Then
                                                    gFile(j).Selected = True
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A CW and a CCW arc over the same span have swapped ends,
                                        ' so the first arc's start angle is matched to the
                                        ' second's end angle and vice versa.
                                        dAngle1 = Obj1.StartAngle
                                        dAngle2 = gFile(j).EndAngle
                                        If Math.Abs(dAngle1 - dAngle2) < 0.0001 Then
                                            dAngle1 = Obj1.EndAngle
                                            dAngle2 = gFile(j).StartAngle
                                            If Math.Abs(dAngle1 - dAngle2) < 0.0001 Then
                                                dRadius = Obj1.StartRadius
                                                dOffset1 = gFile(j).StartRadius
                                                If Math.Abs(dRadius - dOffset1) < 0.0001 Then
                                                    gFile(j).Selected = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

            End Select
            ' Progress is the fraction of outer indices done, e.g. i = 250 of 1000 gives 25.
            dProgressVal = (CDbl(i) / UBound(gFile)) * 100.0
            If CancelOperation Then Exit Sub
        Next
        ' Flagged duplicates are deleted here on the worker thread; CleanUpGeometry calls
        ' DeleteSelected again afterwards, which also covers the cancelled case.
        DeleteSelected(gFile)
    End Sub

    ' Find co-linear adjacent line, toolpath entities and join them together and-
    ' delete any adjacent zero-length line and arc entities
    Public Sub RemoveCoLinear()
        ' Scans adjacent pairs in gFile. A join extends entity i to cover i+1 and collapses i+1 to
        ' zero size instead of removing it, so indices stay stable during the scan. When the scan
        ' reaches the end, a sweep flags and deletes collapsed entities, and if any join happened
        ' the scan restarts at 1. Runs of three or more segments therefore merge over several
        ' passes, until a pass makes no join.
        Dim i As Integer
        Dim dR, dS As Double
        Dim sw As New Stopwatch
        Dim bAdded, bFirst, bLast As Boolean
        Dim iProg As Integer

        Const sw_limit As Integer = 100

        sw.Start()

        ' Angular tolerance in radians taken from the preference; a setting of 10 gives about
        ' 0.0175, so two segments whose turn at the shared point is within 0.0175 of a straight PI
        ' can be joined.
        dS = PREFS.ColinearTolerance * 0.00174533

        If UBound(gFile) < 2 Then Exit Sub

        i = 1
        bAdded = False

        frmProgress.Message = "Joining colinear & cocircular segments ... %"
        ShowForm(frmProgress)
        CancelOperation = False

        ' Each step examines the pair (i, i+1), so the loop stops one short of UBound.
        Do While i < UBound(gFile)
            If gFile(i).Type < entType.CWArc And gFile(i + 1).Type < entType.CWArc Then
                ' Lines must meet exactly, with no tolerance; a GetRelAngle near PI at the shared
                ' point means the second segment carries straight on.
                If gFile(i).EndPt = gFile(i + 1).StartPt Then
                    dR = GetRelAngle(gFile(i).StartPt, gFile(i).EndPt, gFile(i + 1).EndPt)
                    If Math.Abs(Math.PI - dR) < dS Then
                        ' bFirst and bLast record whether each segment is horizontal or vertical
                        ' within 0.0001; a join happens only when both are or neither is, so an
                        ' axis-aligned segment is never absorbed into a slanted one.
                        bFirst = (Math.Abs(gFile(i).StartPt.X - gFile(i).EndPt.X) < 0.0001 Or Math.Abs(gFile(i).StartPt.Y - gFile(i).EndPt.Y) < 0.0001)
                        bLast = (Math.Abs(gFile(i + 1).StartPt.X - gFile(i + 1).EndPt.X) < 0.0001) Or Math.Abs(gFile(i + 1).StartPt.Y - gFile(i + 1).EndPt.Y) < 0.0001
                        If bFirst = bLast Then
                            ' Entity i now runs to the far end of i+1, and i+1 shrinks to a point
                            ' at that end; the extra increment skips it so it is not joined again
                            ' in this pass.
                            gFile(i).EndPt = gFile(i + 1).EndPt
                            gFile(i + 1).StartPt = gFile(i + 1).EndPt
                            i = i + 1
                            bAdded = True
                        End If
                    End If
                End If
            ElseIf (gFile(i).Type = entType.CWArc Or gFile(i).Type = entType.CCWArc) And (gFile(i + 1).Type = entType.CWArc Or gFile(i + 1).Type = entType.CCWArc) Then
                If gFile(i).Type = gFile(i + 1).Type Then
                    If gFile(i).EndPt = gFile(i + 1).StartPt Then
                        ' Arcs join only when they turn the same way, meet exactly, sweep no more
                        ' than a full turn together, and have centres within 2% of the first arc's
                        ' radius, e.g. radius 10 allows centres 0.2 apart.
                        If gFile(i).SweepAngle + gFile(i + 1).SweepAngle <= 2 * Math.PI Then
                            If gFile(i).Center.DistanceTo(gFile(i + 1).Center) < gFile(i).Center.DistanceTo(gFile(i).StartPt) * 0.02 Then
                                gFile(i) = MergeArcs(gFile(i), gFile(i + 1))
                                i = i + 1
                                bAdded = True
                            End If
                        End If
                    End If
                End If
            End If

            If sw.ElapsedMilliseconds > sw_limit Then
                ' The number of passes is unknown, so the bar cycles in steps of 10 and wraps to 0
                ' after 100 rather than showing real progress.
                iProg = iProg + 10
                If iProg > 100 Then
                    iProg = 0
                End If
                frmProgress.Value = iProg
                sw.Restart()
            End If

            ' Cancelling exits before the sweep below, so entities collapsed earlier in this pass
            ' are not deleted here.
            If CancelOperation Then Exit Do

            i = i + 1

            If i >= UBound(gFile) Then
                ' End-of-scan sweep: each line's and arc's Selected flag is recomputed. It is true
                ' only for lines whose ends coincide and for arcs whose start equals the centre,
                ' which is the shape MergeArcs leaves its second arc in. Other types keep their
                ' flag.
                For i = 1 To UBound(gFile)
                    If gFile(i).Type < entType.CWArc Then
                        If gFile(i).StartPt = gFile(i).EndPt Then
                            gFile(i).Selected = True
                        Else
                            gFile(i).Selected = False
                        End If
                    ElseIf gFile(i).Type = entType.CWArc Or gFile(i).Type = entType.CCWArc Then
                        If gFile(i).StartPt = gFile(i).Center Then
                            gFile(i).Selected = True
                        Else
                            gFile(i).Selected = False
                        End If
                    End If
                Next
                DeleteSelected(gFile)
                ' After the For loop i is UBound+1; with no join in this pass it stays there and
                ' the Do condition ends the loop, otherwise scanning restarts at 1.
                If bAdded Then
                    bAdded = False
                    i = 1
                    If UBound(gFile) <= 1 Then Exit Do
                End If
            End If

        Loop

        frmProgress.Value = 100
        frmProgress.Close()

    End Sub

    ' Merge 2 arcs into a single arc
    Public Function MergeArcs(gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity) As GeometryEntity
        ' gObj2 is passed ByRef, so the changes made to it at the end land in the caller's array
        ' element, which in RemoveCoLinear is gFile(i + 1).
        Dim dRadius1, dRadius2 As Double
        Dim g As GeometryEntity

        dRadius1 = gObj1.StartRadius
        dRadius2 = gObj2.StartRadius
        ' Candidate chord from gObj1's start to gObj2's end, centered with the mean of the two
        ' radii. A positive radius gives the short arc, so a merged sweep over PI asks for the
        ' long one with a negative radius.
        If gObj1.SweepAngle + gObj2.SweepAngle > Math.PI Then dRadius1 = -dRadius1 : dRadius2 = -dRadius2
        g = New GeometryEntity(gObj1.Type, gObj1.StartPt, gObj2.EndPt, Nothing, 0, 0, -1)
        MergeArcs = gObj1
        ' Worked case: radii 5 and 5.02 ask for a centre at radius 5.01. If GetArcCenterP returns
        ' False, the centre copied from gObj1 is kept.
        If GetArcCenterP(g, (dRadius1 + dRadius2) / 2.0) Then
            MergeArcs.Center = g.Center
        End If
        ' The result keeps gObj1's other properties and takes gObj2's end point.
        MergeArcs.EndPt = gObj2.EndPt
        ' gObj2 becomes a point at its own end with its centre on that point, the
        ' start-equals-centre shape that RemoveCoLinear's sweep flags for deletion.
        gObj2.StartPt = gObj2.EndPt
        gObj2.Center = gObj2.StartPt
        gObj2.Selected = True

    End Function

    ' Checks to see if iPt matches to any of the point in iFile.  Returns positive integer is match has been made
    ' to a start point, negative value if match has been made to an end point and zero for no match
    Public Function FindPoint(iPt As dPoint, iFile() As GeometryEntity) As Integer

        ' Scans from index 1 and returns the first hit, testing each entity's start before its
        ' end, with a per-axis tolerance of 0.0001 (a square box, not a circle). A point on the
        ' end of entity 4 that matches nothing earlier returns -4. Index 0 is never scanned, so 0
        ' is free to mean no match.
        Dim i As Integer

        For i = 1 To UBound(iFile)
            If Math.Abs(iPt.X - iFile(i).StartPt.X) < 0.0001 And Math.Abs(iPt.Y - iFile(i).StartPt.Y) < 0.0001 Then
                Return i
            End If
            If Math.Abs(iPt.X - iFile(i).EndPt.X) < 0.0001 And Math.Abs(iPt.Y - iFile(i).EndPt.Y) < 0.0001 Then
                Return -i
            End If
        Next

        Return 0

    End Function

    ' Checks to see if iFile forms a complete profile
    Public Function IsGoodProfile(iFile() As GeometryEntity) As Boolean

        Dim i, j As Integer
        Dim iPt As dPoint
        Dim dLen As Double

        ' An empty array is never a profile.
        If UBound(iFile) = 0 Then Return False

        ' With one or two entities, the first start must equal the last end exactly, both must be
        ' longer than 0.0001, and at least one must be an arc, so a single closed arc passes but
        ' two lines cannot.
        If UBound(iFile) < 3 Then
            If iFile(1).StartPt = iFile(UBound(iFile)).EndPt Then
                If iFile(1).Length > 0.0001 And iFile(UBound(iFile)).Length > 0.0001 Then
                    If iFile(1).Type = entType.CWArc Or iFile(1).Type = entType.CCWArc Or (iFile(UBound(iFile)).Type = entType.CWArc Or iFile(UBound(iFile)).Type = entType.CCWArc) Then Return True
                End If
            End If
            Return False
        End If

        ' From three entities on, the array is split into runs in which each end meets the next
        ' start exactly. Every run must have a total length of at least 0.0001 and finish at its
        ' own start point, so separate closed loops, e.g. a square in 1-4 and a triangle in 5-7,
        ' still pass.
        i = 1
        iPt = iFile(1).StartPt

        Do Until i > UBound(iFile)
            dLen = 0
            For j = i To UBound(iFile)
                dLen = dLen + iFile(j).Length
                ' OrElse keeps iFile(j + 1) from being read past the last entity.
                If j = UBound(iFile) OrElse iFile(j).EndPt <> iFile(j + 1).StartPt Then Exit For
            Next
            If dLen < 0.0001 Then Return False
            If iPt <> iFile(j).EndPt Then Return False
            i = j + 1

            If i > UBound(iFile) Then Exit Do

            iPt = iFile(i).StartPt
        Loop

        Return True

    End Function

    ' Checks to see if any points in rFIle match to iPt
    Public Function NumMatchingPoints(iPt As dPoint, rFile() As GeometryEntity) As Integer
        Dim i As Integer
        Dim iMatch As Integer

        ' Counts every start and end point within 0.0001 (Euclidean) of iPt, so one closed entity
        ' can add 2; a vertex shared by two lines gives 2 and a free end gives 1.
        iMatch = 0

        For i = 1 To UBound(rFile)
            If Math.Sqrt((rFile(i).StartPt.X - iPt.X) ^ 2 + (rFile(i).StartPt.Y - iPt.Y) ^ 2) < 0.0001 Then
                iMatch = iMatch + 1
            End If
            If Math.Sqrt((rFile(i).EndPt.X - iPt.X) ^ 2 + (rFile(i).EndPt.Y - iPt.Y) ^ 2) < 0.0001 Then
                iMatch = iMatch + 1
            End If
        Next

        Return iMatch
    End Function

    ' Reverses direction of all entities in pFile
    Public Sub ReversePath(ByRef pFile() As GeometryEntity)

        Dim i, j As Integer
        Dim gObj As GeometryEntity
        Dim iPt As dPoint
        ' The new array has the same bounds; j - i maps entity 1 to slot n and entity n to slot 1,
        ' leaving slot 0 at its default.
        Dim tFile(UBound(pFile)) As GeometryEntity

        j = UBound(pFile) + 1

        For i = 1 To UBound(pFile)
            gObj = pFile(i)
            iPt = gObj.EndPt
            gObj.EndPt = gObj.StartPt
            gObj.StartPt = iPt
            ' Swapping ends alone would send an arc the wrong way round its centre, so its turn
            ' direction is flipped too.
            If gObj.Type = entType.CWArc Then
                gObj.Type = entType.CCWArc
            ElseIf gObj.Type = entType.CCWArc Then
                gObj.Type = entType.CWArc
            End If
            tFile(j - i) = gObj
        Next i

        ' The caller's array is replaced with the reversed copy.
        pFile = tFile

    End Sub

    ''' <summary>
    ''' Bubble sorts iPts(1..n) by distance from iPoint: nearest first when sDir is False, farthest
    ''' first when True. Slot 0 is ignored, and fewer than two points leave the array untouched.
    ''' </summary>
    Public Sub SortPoints(ByRef iPts() As dPoint, iPoint As dPoint, sDir As Boolean)
        Dim i As Integer
        Dim Tmp As dPoint
        Dim ok As Boolean

        ok = True
        If UBound(iPts) < 2 Then Exit Sub
        Do While ok
            ok = False
            For i = 1 To UBound(iPts) - 1
                ' VB's And binds tighter than Or, so this reads (ascending and next is nearer) or
                ' (descending and next is farther); strict comparisons leave equal distances in
                ' place, which lets the loop end.
                If Not sDir And iPoint.DistanceTo(iPts(i + 1)) < iPoint.DistanceTo(iPts(i)) Or sDir And iPoint.DistanceTo(iPts(i + 1)) > iPoint.DistanceTo(iPts(i)) Then
                    Tmp = iPts(i)
                    iPts(i) = iPts(i + 1)
                    iPts(i + 1) = Tmp
                    ok = True
                End If
            Next
        Loop
    End Sub
    ''' <summary>
    ''' Removes only exact duplicates that sit next to each other, so (A, A, B) becomes (A, B) but
    ''' (A, B, A) is unchanged. Each removal shifts the tail left, shrinks the array by one and
    ''' rescans from the start.
    ''' </summary>
    Public Sub RemoveDuplicatePoints(ByRef iPts() As dPoint)
        Dim i, j As Integer
        Dim ok As Boolean
        ok = True

        If UBound(iPts) < 2 Then Exit Sub

        Do While ok
            ok = False
            For i = 1 To UBound(iPts) - 1
                If iPts(i) = iPts(i + 1) Then
                    ' When the duplicate is the last element nothing needs shifting, and the ReDim
                    ' alone drops it.
                    If (i + 1) < UBound(iPts) Then
                        For j = i + 1 To UBound(iPts) - 1
                            iPts(j) = iPts(j + 1)
                        Next j
                    End If
                    ReDim Preserve iPts(UBound(iPts) - 1)
                    ok = True
                    Exit For
                End If
            Next i
        Loop
    End Sub

    ' Breaks any circular entities into small linear segments
    Public Sub BreakArcs(ByRef iFile() As GeometryEntity, Optional aRes As Double = 0)

        ' Builds a new array in tFile: selected arcs are replaced by the Feed segments that
        ' ArcToGeometry appends, and every other entity is copied with Selected cleared. The
        ' segments carry the arc's Selected flag, so afterwards the selection is exactly the new
        ' segments.
        Dim i As Integer
        Dim tFile(0) As GeometryEntity
        Dim tObj As GeometryEntity
        Dim cnt As Integer = 0
        Dim dDev As Double

        ' With aRes of 0 the chord deviation comes from PREFS.ArcResolution, e.g. 90 gives (100 -
        ' 90) / 1000 = 0.01; ArcToGeometry then clamps it to 0.0001..0.1.
        If aRes = 0 Then
            dDev = (100.0 - PREFS.ArcResolution) / 1000.0   ' Max deviation
        Else
            dDev = aRes
        End If

        For i = 1 To UBound(iFile)
            tObj = iFile(i)
            If tObj.Selected And (tObj.Type = entType.CWArc Or tObj.Type = entType.CCWArc) Then
                ArcToGeometry(tFile, tObj, dDev)
                ' ArcToGeometry appends after the current upper bound and trims the array to its
                ' last segment, so cnt resyncs from UBound.
                cnt = UBound(tFile)
            Else
                tObj.Selected = False
                cnt = cnt + 1
                ReDim Preserve tFile(cnt)
                tFile(cnt) = tObj
            End If
        Next i
        ReDim Preserve tFile(cnt)
        iFile = tFile

    End Sub

    ' Breaks an arc into discrete linear segments
    Public Sub ArcToGeometry(ByRef iFile() As GeometryEntity, iObj As GeometryEntity, dResolution As Double)
        Dim sAng, eAng, rAng, Inc, dTol As Double
        Dim Obj As GeometryEntity
        Dim i As Integer
        Dim Radius As Double

        ' Appends straight Feed segments approximating iObj after the current end of iFile,
        ' stepping the angle from the start angle toward the end angle and finishing on iObj's
        ' exact end point. Space is grown 100 slots at a time and trimmed at the end, so on return
        ' UBound(iFile) is the last segment.
        Obj = iObj
        Radius = Obj.StartRadius
        i = UBound(iFile)
        sAng = GetAngle(Obj.Center, Obj.StartPt)
        eAng = GetAngle(Obj.Center, Obj.EndPt)
        rAng = sAng

        ' A zero radius is nudged to 0.0001 so the ratio below avoids division by zero.
        If Radius = 0 Then Radius = 0.0001

        dTol = dResolution
        If dTol < 0.0001 Then dTol = 0.0001
        If dTol > 0.1 Then dTol = 0.1

        ' Inc is the angular step whose chord sags dTol inside the arc, 2 * acos((R - dTol) / R).
        ' For R = 10 and dTol = 0.01 the ratio is 0.999, giving about 0.089 rad, roughly 5 degrees
        ' per segment; larger radii get smaller steps.
        Inc = Math.Abs(2 * ArcCosine((Radius - dTol) / Radius))

        ' If the ratio comes out as exactly 1, the step would be 0 and the loops would never
        ' advance, so one degree is used instead.
        If Inc = 0 Then Inc = 1.0 * (Math.PI / 180.0)

        ' Each segment starts where the previous one ended, beginning with the arc's start point.
        Obj.EndPt = iObj.StartPt

        If Obj.Type = entType.CWArc Then
            rAng -= Inc
            ' The angles are compared as plain numbers. A CW arc steps downward, and when its
            ' start angle is not above its end angle it must pass through 0: it walks down to 0,
            ' adds 2*PI and carries on down to eAng. The CCW branch mirrors this, walking up to
            ' 2*PI and then subtracting it.
            If sAng <= eAng Then
                Do While rAng >= 0
                    Obj.StartPt = Obj.EndPt
                    Obj.EndPt.X = Obj.Center.X + Math.Cos(rAng) * Radius
                    Obj.EndPt.Y = Obj.Center.Y + Math.Sin(rAng) * Radius
                    i = i + 1
                    If i > UBound(iFile) Then ReDim Preserve iFile(i + 100)
                    iFile(i) = Obj
                    iFile(i).Type = entType.Feed
                    rAng = rAng - Inc
                Loop
                rAng += 2 * Math.PI
            End If
            Do While rAng >= eAng
                Obj.StartPt = Obj.EndPt
                Obj.EndPt.X = Obj.Center.X + Math.Cos(rAng) * Radius
                Obj.EndPt.Y = Obj.Center.Y + Math.Sin(rAng) * Radius
                i = i + 1
                If i > UBound(iFile) Then ReDim Preserve iFile(i + 100)
                iFile(i) = Obj
                iFile(i).Type = entType.Feed
                rAng = rAng - Inc
            Loop
        Else
            rAng += Inc
            If sAng >= eAng Then
                Do While rAng <= 2 * Math.PI
                    Obj.StartPt = Obj.EndPt
                    Obj.EndPt.X = Obj.Center.X + Math.Cos(rAng) * Radius
                    Obj.EndPt.Y = Obj.Center.Y + Math.Sin(rAng) * Radius
                    i = i + 1
                    If i > UBound(iFile) Then ReDim Preserve iFile(i + 100)
                    iFile(i) = Obj
                    iFile(i).Type = entType.Feed
                    rAng += Inc
                Loop
                rAng -= 2 * Math.PI
            End If
            Do While rAng <= eAng
                Obj.StartPt = Obj.EndPt
                Obj.EndPt.X = Obj.Center.X + Math.Cos(rAng) * Radius
                Obj.EndPt.Y = Obj.Center.Y + Math.Sin(rAng) * Radius
                i = i + 1
                If i > UBound(iFile) Then ReDim Preserve iFile(i + 100)
                iFile(i) = Obj
                iFile(i).Type = entType.Feed
                rAng = rAng + Inc
            Loop
        End If

        ' Stepping stops short of the exact end angle, so a closing segment to iObj's true end
        ' point is added unless the last point already equals it exactly.
        If Obj.EndPt <> iObj.EndPt Then
            Obj.StartPt = Obj.EndPt
            Obj.EndPt = iObj.EndPt
            i = i + 1
            If i > UBound(iFile) Then ReDim Preserve iFile(i + 100)
            iFile(i) = Obj
            iFile(i).Type = entType.Feed
        End If

        ReDim Preserve iFile(i)
    End Sub

    ''' <summary>
    ''' Appends Feed segments to gFile that trace an elliptical version of GArc. Points use the same
    ''' angle stepping as ArcToGeometry, but X is scaled by Radius * rRatio and Y by Radius; rRatio
    ''' 0.5 on radius 4 gives half-axes 2 and 4. All segments and the optional centre mark share the
    ''' group opened by NewCommandGroup. The step is sized from the circular radius, and the
    ''' tolerance floor here is 0.001.
    ''' </summary>
    Public Sub EllipseToGeometry(GArc As GeometryEntity, rRatio As Double)
        Dim sAng, eAng, rAng, Inc, dTol, dRad1, dRad2 As Double
        Dim Obj As GeometryEntity
        Dim i As Integer
        Dim Radius As Double

        i = UBound(gFile)

        NewCommandGroup()

        sAng = GetAngle(GArc.Center, GArc.StartPt)
        eAng = GetAngle(GArc.Center, GArc.EndPt)
        rAng = sAng
        Radius = GArc.StartRadius
        If Radius = 0 Then Radius = 0.0001

        dRad2 = Radius
        dRad1 = Radius * rRatio

        dTol = (100.0 - PREFS.ArcResolution) / 1000.0

        If dTol < 0.001 Then dTol = 0.001
        If dTol > 0.1 Then dTol = 0.1

        Inc = Math.Abs(2 * ArcCosine((Radius - dTol) / Radius))
        If Inc = 0 Then Inc = 1.0 * (Math.PI / 180.0)

        ' Obj carries only the fields set here and by SetDefaultProperties; its first segment
        ' begins at GArc's start point.
        Obj.EndPt = GArc.StartPt
        Obj.Type = entType.Feed
        Obj.SetDefaultProperties()
        Obj.Group = CommandGroup

        If GArc.Type = entType.CWArc Then
            rAng -= Inc
            If sAng <= eAng Then
                Do While rAng >= 0
                    Obj.StartPt = Obj.EndPt
                    Obj.EndPt.X = GArc.Center.X + (Math.Cos(rAng) * dRad1)
                    Obj.EndPt.Y = GArc.Center.Y + (Math.Sin(rAng) * dRad2)
                    AddEntity(gFile, Obj, i)
                    rAng = rAng - Inc
                Loop
                rAng += 2 * Math.PI
            End If
            Do While rAng >= eAng
                Obj.StartPt = Obj.EndPt
                Obj.EndPt.X = GArc.Center.X + (Math.Cos(rAng) * dRad1)
                Obj.EndPt.Y = GArc.Center.Y + (Math.Sin(rAng) * dRad2)
                AddEntity(gFile, Obj, i)
                rAng = rAng - Inc
            Loop
        Else
            rAng += Inc
            If sAng >= eAng Then
                Do While rAng <= 2 * Math.PI
                    Obj.StartPt = Obj.EndPt
                    Obj.EndPt.X = GArc.Center.X + (Math.Cos(rAng) * dRad1)
                    Obj.EndPt.Y = GArc.Center.Y + (Math.Sin(rAng) * dRad2)
                    AddEntity(gFile, Obj, i)
                    rAng += Inc
                Loop
                rAng -= 2 * Math.PI
            End If
            Do While rAng <= eAng
                Obj.StartPt = Obj.EndPt
                Obj.EndPt.X = GArc.Center.X + (Math.Cos(rAng) * dRad1)
                Obj.EndPt.Y = GArc.Center.Y + (Math.Sin(rAng) * dRad2)
                AddEntity(gFile, Obj, i)
                rAng = rAng + Inc
            Loop
        End If

        ' The closing segment is added only when the last point is more than 0.005 from GArc's
        ' end, a looser test than ArcToGeometry's exact comparison.
        If Obj.EndPt.DistanceTo(GArc.EndPt) > 0.005 Then
            Obj.StartPt = Obj.EndPt
            Obj.EndPt = GArc.EndPt
            AddEntity(gFile, Obj, i)
        End If

        ' gFile is trimmed to i as left by the AddEntity calls.
        ReDim Preserve gFile(i)

        If CurCFG.MarkCenter Then
            MarkPoint(GArc.Center, CommandGroup)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected entities from gFile into tPath, then adds one entity per moved item, from
    ''' that item's midpoint to the next item's midpoint, wrapping the last back to the first to
    ''' close the ring. The view is redrawn and the command ended.
    ''' </summary>
    Public Sub TestSUB()
        Dim i As Integer
        Dim mObj As GeometryEntity
        Dim mPath(0) As GeometryEntity
        ActiveCommand = cmdType.CMD_TEST
        CopySelected(gFile, tPath)
        DeleteSelected(gFile)

        For i = 1 To UBound(tPath)
            mObj.StartPt = tPath(i).MidPoint
            If i = UBound(tPath) Then
                mObj.EndPt = tPath(1).MidPoint
            Else
                mObj.EndPt = tPath(i + 1).MidPoint
            End If
            AddEntity(mObj)
        Next

        DrawViewport(VP, frmMain.Pic1, Nothing)
        TerminateCommand(False)
    End Sub

    ' Removes duplicate line and arc entities from file
    Public Sub RemoveDuplicates(ByRef iFile() As GeometryEntity)

        ' Works like the background duplicate pass but with a 0.001 tolerance, comparing arcs by
        ' centre distance, start and end angles from GetAngle, sweep and radius. Each i checks
        ' every other index from i upward, and flagged entities are not checked again. Anything
        ' already Selected on entry is neither a candidate nor cleared, so the final
        ' DeleteSelected also acts on it.
        Dim i, j As Integer
        Dim Obj As GeometryEntity

        For i = 1 To UBound(iFile)
            Obj = iFile(i)
            For j = i To UBound(iFile)
                If Not iFile(j).Selected And j <> i Then
                    If Obj.Type < entType.CWArc And iFile(j).Type < entType.CWArc Then
                        If Obj.StartPt.DistanceTo(iFile(j).StartPt) < 0.001 And Obj.EndPt.DistanceTo(iFile(j).EndPt) < 0.001 Then
                            iFile(j).Selected = True
                        End If
                        If Obj.StartPt.DistanceTo(iFile(j).EndPt) < 0.001 And Obj.EndPt.DistanceTo(iFile(j).StartPt) < 0.001 Then
                            iFile(j).Selected = True
                        End If
                    ElseIf Obj.Type > entType.Feed And iFile(j).Type > entType.Feed Then
                        If Obj.Center.DistanceTo(iFile(j).Center) < 0.001 Then
                            If Obj.Type = iFile(j).Type Then
                                If Math.Abs(GetAngle(Obj.Center, Obj.StartPt) - GetAngle(iFile(j).Center, iFile(j).StartPt)) < 0.001 And Math.Abs(GetAngle(Obj.Center, Obj.EndPt) - GetAngle(iFile(j).Center, iFile(j).EndPt)) < 0.001 And Math.Abs(Obj.SweepAngle - iFile(j).SweepAngle) < 0.001 And Math.Abs(Obj.Center.DistanceTo(Obj.StartPt) - iFile(j).Center.DistanceTo(iFile(j).StartPt)) < 0.001 Then
                                    iFile(j).Selected = True
                                End If
                            Else
                                If Math.Abs(GetAngle(Obj.Center, Obj.StartPt) - GetAngle(iFile(j).Center, iFile(j).EndPt)) < 0.001 And Math.Abs(GetAngle(Obj.Center, Obj.EndPt) - GetAngle(iFile(j).Center, iFile(j).StartPt)) < 0.001 And Math.Abs(Obj.SweepAngle - iFile(j).SweepAngle) < 0.001 And Math.Abs(Obj.Center.DistanceTo(Obj.StartPt) - iFile(j).Center.DistanceTo(iFile(j).StartPt)) < 0.001 Then
                                    iFile(j).Selected = True
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        Next
        DeleteSelected(iFile)
    End Sub
    ''' <summary>
    ''' Builds in rFile the closed outline of a tool of diameter ToolDia following iObj: the entity
    ''' offset by plus and minus half the diameter, joined by CWArc caps centred on iObj's end and
    ''' start. For a line or an arc rFile ends with four entities: the first offset forward, the cap
    ''' at the end, the second offset reversed, and the cap at the start back to the first offset's
    ''' start. Other types leave rFile with only slot 0.
    ''' </summary>
    Public Sub CreateToolCutProfile(ByRef iObj As GeometryEntity, ToolDia As Double, ByRef rFile() As GeometryEntity)
        Dim Obj, iOff1, iOff2 As GeometryEntity
        Dim dRad As Double
        Dim cnt As Integer
        Dim rVec As dPoint
        ReDim rFile(0)
        cnt = 0
        dRad = ToolDia / 2

        Select Case iObj.Type
            Case entType.Rapid, entType.Feed
                iOff1 = OffsetEntity(iObj, dRad)
                iOff2 = OffsetEntity(iObj, -dRad)

                ' Create contour for line
                Obj = iOff1
                Obj.Type = entType.Feed
                AddEntity(rFile, Obj, cnt)

                Obj.Type = entType.CWArc
                Obj.StartPt = Obj.EndPt
                Obj.Center = iObj.EndPt
                Obj.EndPt = iOff2.EndPt
                AddEntity(rFile, Obj, cnt)

                Obj.Type = entType.Feed
                Obj.StartPt = iOff2.EndPt
                Obj.EndPt = iOff2.StartPt
                ' rVec keeps the default dPoint value, so the straight segment does not carry over
                ' the cap's centre.
                Obj.Center = rVec
                AddEntity(rFile, Obj, cnt)

                Obj.Type = entType.CWArc
                Obj.StartPt = Obj.EndPt
                Obj.Center = iObj.StartPt
                Obj.EndPt = iOff1.StartPt
                AddEntity(rFile, Obj, cnt)
            Case entType.CWArc, entType.CCWArc

                iOff1 = OffsetEntity(iObj, dRad)
                iOff2 = OffsetEntity(iObj, -dRad)

                ' Offset on left
                Obj = iOff1
                Obj.Type = iObj.Type
                AddEntity(rFile, Obj, cnt)

                Obj.Type = entType.CWArc
                Obj.StartPt = Obj.EndPt
                Obj.Center = iObj.EndPt
                Obj.EndPt = iOff2.EndPt
                AddEntity(rFile, Obj, cnt)

                ' Offset on right, reversed
                Obj = iOff2
                ' The second offset is walked backwards so the outline stays continuous, and
                ' reversing an arc needs its turn direction flipped.
                Obj.EndPt = iOff2.StartPt
                Obj.StartPt = iOff2.EndPt
                If iObj.Type = entType.CWArc Then
                    Obj.Type = entType.CCWArc
                Else
                    Obj.Type = entType.CWArc
                End If
                AddEntity(rFile, Obj, cnt)

                Obj.Type = entType.CWArc
                Obj.StartPt = Obj.EndPt
                Obj.Center = iObj.StartPt
                Obj.EndPt = iOff1.StartPt
                AddEntity(rFile, Obj, cnt)

        End Select

        ReDim Preserve rFile(cnt)

    End Sub


    ''' <summary>
    ''' Records an undo step when the drawing or layers changed, then flags every entity whose start
    ''' does not exactly meet the previous entity's end, marking breaks in the chain; entity 1 is
    ''' never flagged.
    ''' </summary>
    Public Sub TestJOIN()
        Dim i, j, jPt As Integer
        Dim iPts() As dPoint
        Dim iTol As Double
        Dim xN As dPoint

        If DrawingChanged() Or LayersChanged() Then PushToUndoStack(cmdType.CMD_JOIN)

        For i = 2 To UBound(gFile)
            If gFile(i).StartPt <> gFile(i - 1).EndPt Then
                gFile(i).Selected = True
            End If
        Next


    End Sub

End Module
