' Turns the profile in prFile1 into a V-carve toolpath and holds the geometry helpers behind it.
' GenerateVCarvePoints starts one ucVCarveControl task per chain and polls them on the UI thread
' while a progress form runs. It then passes each task's ResultData through CalculateVCarveDepths,
' which turns widths into Z depths, and appends the feed moves to gFile under one new group.
' myGroup is the shared state: it must be set before CalculateVCarveDepths runs.
' FitCircleInsideProfile finds the largest circle that fits the profile at a picked point, using
' TestArc and GetProfileSegment, and VC_RemoveCoLinear merges straight runs of segments.
Option Strict Off
Option Explicit On

Module modGeometryVCarve

    Private dProgressVal As Single
    Private myThreadRunning As Boolean
    ''' <summary>
    ''' Group number that GenerateVCarvePoints gets from GetNextAvailableGroup and that
    ''' CalculateVCarveDepths stamps on every feed move it builds.
    ''' </summary>
    Private myGroup As Integer

    ''' <summary>
    ''' Arrays here are used from index 1, so index 0 of chain and uVC stays empty and UBound gives
    ''' the count of chains.
    ''' </summary>
    Public Sub GenerateVCarvePoints()
        Dim chain() As ChainArrayStruct
        Dim uVC() As ucVCarveControl
        Dim progressValue As Single

        On Error GoTo L0
        ReDim chain(1)
        chain(1) = New ChainArrayStruct
        chain(1).gFile = prFile1  'entire profile is already a chain

        Dim chainCount As Integer = UBound(chain)
        If chainCount = 0 Then Exit Sub  'avoid div by 0 below

        ReDim uVC(chainCount)
        Dim i As Integer = 0
        Dim tCount As Integer = 0
        Dim chn As Integer = 0
        Dim alldone As Boolean = False
        Const progressInterval As Double = 100
        Dim swView As New Stopwatch
        swView.Start()

        Dim sw As New Stopwatch
        sw.Start()
        frmProgress.Message = "Generating V-Carve Path ... %"

        'load screen with progress message
        ShowForm(frmProgress)
        CancelOperation = False

        ' Only chains with at least one entity past index 0 get a task. tCount packs them, so
        ' uVC(1..tCount) holds no gaps and the later loops can run up to tCount.
        For i = 1 To chainCount
            If chain(i).gFile.Length > 1 Then
                tCount = tCount + 1
                uVC(tCount) = New ucVCarveControl With {
                    .ToolDiameter = CurCFG.VCarveToolDiameter,
                    .StepLength = CurCFG.VCarveStepLength,
                    .ProfileData = chain(i).gFile
                }
                ' The Do loop below has no other signal than TaskIsRunning and TaskProgress to
                ' tell when the tasks finish and how far along they are.
                uVC(tCount).StartTask()
            End If
        Next i
        chainCount = tCount 'reset to actual count

        ' This loop waits on the UI thread. The form is updated and DoEvents is pumped only after
        ' more than progressInterval (100 ms) has passed, so the poll stays cheap while the form stays
        ' responsive.
        Do
            ' The form shows the average from the previous pass. That value is 0 on the first
            ' pass, because the timer must pass 100 ms first.
            If swView.ElapsedMilliseconds > progressInterval Then
                frmProgress.Value = progressValue
                Application.DoEvents()
                swView.Restart()
            End If
            ' alldone is set again on every pass. Any task that is still running clears it, so the
            ' loop ends only when none are running.
            alldone = True
            progressValue = 0.0F
            For i = 1 To chainCount
                If uVC(i).TaskIsRunning Then
                    alldone = False
                End If
                progressValue = progressValue + uVC(i).TaskProgress
            Next i
            ' Mean progress over all tasks. For example, two tasks at 40 and 80 show 60.
            progressValue = progressValue / chainCount
        Loop While alldone = False
        frmProgress.Value = 100.0F
        frmProgress.Close()

        Dim VCFile() As GeometryEntity
        ' CancelOperation was cleared before the tasks started. If it was set while they ran, no
        ' geometry is added.
        If Not CancelOperation Then
            ' The group is taken once, so the depth moves from every chain share one group number.
            myGroup = GetNextAvailableGroup(gFile)

            For i = 1 To chainCount
                VCFile = CalculateVCarveDepths(uVC(i).ResultData, CurCFG.VCarveToolAngle)
                CopyGeometry(VCFile, gFile)
            Next i
        End If
        sw.Stop()
        ' Milliseconds are shown as seconds with three decimals. For example, 2345 ms shows as
        ' 2.345.
        frmMain.SetStatusBarMessage("Elapsed processing time = " & Format(sw.ElapsedMilliseconds / 1000, "####0.000") & " seconds")
        Exit Sub
' On any error the form is closed and the results of any finished tasks are still converted and added to
' gFile, unless the user cancelled. Only then is the error logged and shown.
L0:
        frmProgress.Value = 0
        frmProgress.Close()
        If Not CancelOperation Then
            'process any completed other threads here
            For i = 1 To chainCount
                ' The error may happen before uVC or an element is created. Tasks that are still
                ' running are skipped, so only finished results are converted.
                If uVC IsNot Nothing AndAlso uVC(i) IsNot Nothing AndAlso Not uVC(i).TaskIsRunning Then
                    VCFile = CalculateVCarveDepths(uVC(i).ResultData, CurCFG.VCarveToolAngle)
                    CopyGeometry(VCFile, gFile)
                End If
            Next i
        End If

        Dim sMsg As String = "Error in modGeometryVCarve::GenerateVCarvePoints!  " &
            Err.Number & ", " & Err.Description
        AddToErrorLog(sMsg)

        MsgBox(sMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "SketchNC")

    End Sub

    ''' <summary>
    ''' Each input entity gives an XY position in Center and a width in StartRadius. Each one
    ''' becomes a feed from the previous point down to Center at the depth the tool needs for that
    ''' width, so the moves chain end to start.
    ''' </summary>
    Private Function CalculateVCarveDepths(ByVal iFile() As GeometryEntity, ByVal ToolAngle As Double) As GeometryEntity()

        Dim radius As Double
        Dim angle As Double
        Dim z As Double
        Dim pLast As New dPoint(0, 0, 0) 'last point captured
        Dim L As Integer
        Dim GData As GeometryEntity
        Dim rFile() As GeometryEntity
        Dim rCount As Integer
        Dim pStart As Boolean

        radius = CurCFG.VCarveToolDiameter / 2.0
        ' Tangent of half the tool angle (ToolAngle times RadCnvt, halved). A V-bit's depth is the
        ' width divided by this value.
        angle = Math.Tan(ToolAngle * RadCnvt * 0.5)

        ReDim rFile(0)

        rCount = 0
        pStart = True
        For L = 1 To UBound(iFile)
            GData = iFile(L)
            ' A Point entity breaks the path. The next entity only sets the start point and makes
            ' no move, so no feed joins the two sides of the break.
            If GData.Type = entType.Point Then
                pStart = True 'don't do anything with tack points
            ElseIf pStart Then
                pLast = iFile(L).Center
                If CurCFG.VCarveToolType = VCarveToolEnum.VBIT Then
                    ' V-bit depth is -StartRadius / tan(half angle). For example, with a tangent
                    ' of 0.5 and a width of 0.1, Z is -0.2.
                    pLast.Z = -(GData.StartRadius / angle)
                ElseIf CurCFG.VCarveToolType = VCarveToolEnum.BALLNOSE Then
                    ' Ball-nose depth is where a sphere of the tool radius is StartRadius wide.
                    ' For radius 0.25 and width 0.15, sqrt(0.0625 - 0.0225) = 0.2, so Z is -0.05.
                    pLast.Z = -(radius - Math.Sqrt((radius ^ 2) - (GData.StartRadius ^ 2)))
                    ' A width larger than the tool radius takes the square root of a negative
                    ' number and gives NaN, so the depth is held at the full radius.
                    If Double.IsNaN(pLast.Z) Then
                        pLast.Z = -radius
                    End If
                End If
                pStart = False
            Else
                If CurCFG.VCarveToolType = VCarveToolEnum.VBIT Then
                    z = -(GData.StartRadius / angle)
                ElseIf CurCFG.VCarveToolType = VCarveToolEnum.BALLNOSE Then
                    z = -(radius - Math.Sqrt((radius ^ 2) - (GData.StartRadius ^ 2)))
                    If Double.IsNaN(z) Then
                        z = -radius
                    End If
                End If
                GData.Type = entType.Feed
                ' The move starts where the last one ended. pLast then advances to this move's
                ' end, so the moves join up.
                GData.StartPt = pLast
                GData.EndPt = GData.Center
                GData.EndPt.Z = z
                pLast = GData.EndPt
                ' Center is cleared because the entity is now a straight feed and no longer a
                ' position record.
                GData.Center = ZeroPt
                GData.Group = myGroup
                AddEntity(rFile, GData, rCount)
            End If
        Next L
        ' Sizes rFile to rCount, so its UBound equals the number of moves, with index 0 unused.
        ReDim Preserve rFile(rCount)

        Return rFile

    End Function

    ''' <summary>
    ''' Merges neighbouring segments that share an end point when their two lengths add up to the
    ''' direct distance within dTol. For (0,0)-(1,0) and (1,0)-(2,0), that is 1 + 1 against 2, so
    ''' they merge. For (0,0)-(1,0) and (1,0)-(1,1), that is 2 against 1.414, so both are kept.
    ''' </summary>
    Public Sub VC_RemoveCoLinear(ByRef iFile() As GeometryEntity, ByVal dTol As Double)
        Dim L As Integer
        Dim rDist As Double
        Dim Ent1 As GeometryEntity
        Dim Ent2 As GeometryEntity
        Dim dist As Double
        Dim ds1, ds2 As Double
        Dim foundDup As Boolean

        '   Checks the given file for collinear line segments

        If UBound(iFile) < 2 Then Exit Sub
' Each pass merges pairs. Passes repeat until one finds nothing, which handles runs of three or
' more segments.
DoAgain:
        foundDup = False
        L = 1
Do2:
        Ent1 = iFile(L)
        Ent2 = iFile(L + 1)
        If Ent1.EndPt = Ent2.StartPt Then
            ds1 = GetDistance3D(Ent1.StartPt, Ent1.EndPt)
            ds2 = GetDistance3D(Ent2.StartPt, Ent2.EndPt)
            dist = GetDistance3D(Ent1.StartPt, Ent2.EndPt)
            rDist = Math.Abs(dist - (ds1 + ds2))
            If rDist < dTol Then
                ' The first segment is stretched to the second's end. The second collapses to zero
                ' length and is marked Selected so DeleteSelected removes it.
                iFile(L).EndPt = iFile(L + 1).EndPt
                iFile(L + 1).StartPt = iFile(L + 1).EndPt
                iFile(L + 1).Selected = True
                ' Skips the collapsed segment in this pass, so it is never compared with the next
                ' one.
                L = L + 1
                foundDup = True
            End If
        End If
        L = L + 1
        ' Stops when L reaches UBound, so iFile(L + 1) stays in range.
        If L >= UBound(iFile) Then GoTo EndLoop2
        GoTo Do2
EndLoop2:
        Call DeleteSelected(iFile)

        If Not foundDup Then Exit Sub

        If UBound(iFile) < 2 Then Exit Sub

        GoTo DoAgain
    End Sub

    Private Function GetDistance3D(ByVal Pt1 As dPoint, ByVal Pt2 As dPoint) As Double

        GetDistance3D = Math.Sqrt(((Pt2.X - Pt1.X) ^ 2) + ((Pt2.Y - Pt1.Y) ^ 2) + ((Pt2.Z - Pt1.Z) ^ 2))

    End Function

    ''' <summary>
    ''' Builds the largest circle (a CWArc whose StartPt equals EndPt) that touches the nearest
    ''' entity at iPt, stays inside the profile and is no larger than FitArcMaxRadius. Candidate
    ''' centres all lie on sLine, which runs across the profile from iPt. The first candidate that
    ''' passes TestArc is kept, and later ones replace it only if their radius is larger.
    ''' </summary>
    Public Function FitCircleInsideProfile(ByVal iFile() As GeometryEntity, ByVal uPt As dPoint) As GeometryEntity
        Dim eIndex As Integer, L As Integer
        Dim eEntity, gEntity As GeometryEntity
        Dim iPt As dPoint
        Dim tAngle As Double
        Dim cRadius, maxRadius As Double
        Dim sLine, pMidLine, pLine As GeometryEntity
        Dim ePt As dPoint
        Dim tFile() As GeometryEntity, tCount As Integer
        Dim aStart As dPoint
        Dim rE1, rE2 As GeometryEntity
        Dim lPt As dPoint
        Dim bestArc As GeometryEntity
        Dim bestRadius As Double

        eIndex = FindNearestEntity(iFile, uPt, 0.0#, False)
        eEntity = iFile(eIndex)
        iPt = PointPerp(eEntity, uPt)

        'starting line
        maxRadius = CurCFG.FitArcMaxRadius
        sLine = New GeometryEntity(entType.Feed, iPt, New dPoint, New dPoint, 0, 0, -1)
        'test arc
        pMidLine = New GeometryEntity(entType.CWArc, ZeroPt, New dPoint, New dPoint, 0, 0, -1)
        'temporary file to process along with iArc and opl to test for overlap
        ReDim tFile(0)
        tCount = 0

        ' When iPt lies on the entity, sLine is its normal: the entity's angle plus 90 degrees.
        ' Otherwise uPt is beyond an end, so sLine runs from the nearer vertex toward uPt.
        If IsPointOnLine(eEntity, iPt, 0.0002) Then
            'get the midpoint line
            tAngle = GetAngle(eEntity.StartPt, eEntity.EndPt) + Math.PI / 2.0#
            sLine.StartPt = iPt
            sLine.EndPt = GetPointAtAngle(sLine.StartPt, tAngle, 1.0#)
            sLine = GetProfileSegment(iFile, eEntity, sLine)
        Else
            'starting line endpoint is connected to the vertex and perpendicular to the entity
            If uPt.DistanceTo(eEntity.StartPt) < uPt.DistanceTo(eEntity.EndPt) Then
                sLine.StartPt = eEntity.StartPt
            Else
                sLine.StartPt = eEntity.EndPt
            End If
            tAngle = GetAngle(sLine.StartPt, uPt)
            sLine.EndPt = GetPointAtAngle(sLine.StartPt, tAngle, 1.0#)
            'starting line startpoint connected to vertex and perpendicular to the midpoint line
            eEntity.StartPt = sLine.StartPt
            ' eEntity becomes a unit line at right angles to sLine at the vertex.
            ' GetProfileSegment and GetBisectorLines then see it as the side that touches the
            ' circle.
            eEntity.EndPt = GetPointAtAngle(eEntity.StartPt, tAngle - Math.PI / 2.0#, 1.0#)
            sLine = GetProfileSegment(iFile, eEntity, sLine)
        End If

        pMidLine.Center = sLine.MidPoint
        ' Half of sLine's length, so a circle centred on its midpoint reaches both ends.
        cRadius = sLine.StartPt.DistanceTo(sLine.MidPoint)
        pMidLine.StartPt = New dPoint(pMidLine.Center.X + cRadius, pMidLine.Center.Y, 0.0#)
        pMidLine.EndPt = pMidLine.StartPt
        ' Collects into tFile each entity that has an end point inside this first circle, or that
        ' crosses it at two points lying on both the line and the arc. Later candidates are tested
        ' only against these.
        For L = 1 To UBound(iFile)
            If iFile(L).StartPt.DistanceTo(pMidLine.Center) - pMidLine.StartRadius < -0.00001 Then
                AddEntity(tFile, iFile(L), tCount)
            ElseIf iFile(L).EndPt.DistanceTo(pMidLine.Center) - pMidLine.StartRadius < -0.00001 Then
                AddEntity(tFile, iFile(L), tCount)
            Else
                If GetLAIntersect(iFile(L), pMidLine, aStart, ePt) = 1 Then
                    If IsPointOnLine(iFile(L), aStart, 0.0002) And
                    IsPointOnArc(pMidLine, aStart, 0.0002) And
                    IsPointOnLine(iFile(L), ePt, 0.0002) And
                    IsPointOnArc(pMidLine, ePt, 0.0002) Then
                        AddEntity(tFile, iFile(L), tCount)
                    End If
                End If
            End If
        Next L
        ' Nothing cuts the circle on sLine's midpoint, so that circle is returned as is.
        If tCount = 0 Then
            'no intersections so any radius in midline is valid
            FitCircleInsideProfile = pMidLine
            Exit Function
        End If
        ReDim Preserve tFile(tCount)

        lPt = New dPoint
        pLine = New GeometryEntity(entType.Feed, ZeroPt, ZeroPt, New dPoint, 0, 0, -1)
        gEntity = New GeometryEntity(entType.Feed, ZeroPt, ZeroPt, New dPoint, 0, 0, -1)
        For L = 1 To UBound(tFile)
            ' A bisector between eEntity and the entity in the way holds points equally far from
            ' both. Where it meets sLine is a centre, and its distance to iPt is the radius.
            If GetBisectorLines(eEntity, tFile(L), rE1, rE2) Then
                If LineIntersect(sLine, rE1, aStart) Then
                    If IsPointOnLine(sLine, aStart, 0.0002) Then
                        cRadius = Math.Sqrt(((iPt.X - aStart.X) ^ 2) + ((iPt.Y - aStart.Y) ^ 2))
                        If cRadius <= maxRadius Then
                            pMidLine.Center = aStart
                            pMidLine.StartPt = New dPoint(aStart.X + cRadius, aStart.Y, 0.0#)
                            pMidLine.EndPt = pMidLine.StartPt
                            If TestArc(tFile, pMidLine) Then
                                ' bestRadius starts at 0, so the first candidate that passes is
                                ' kept, and later ones must be larger.
                                If cRadius > bestRadius Then
                                    bestArc = pMidLine
                                    bestRadius = cRadius
                                End If
                            End If
                        End If
                    End If
                End If
                If LineIntersect(sLine, rE2, aStart) Then
                    If IsPointOnLine(sLine, aStart, 0.0002) Then
                        cRadius = Math.Sqrt(((iPt.X - aStart.X) ^ 2) + ((iPt.Y - aStart.Y) ^ 2))
                        If cRadius <= maxRadius Then
                            pMidLine.Center = aStart
                            pMidLine.StartPt = New dPoint(aStart.X + cRadius, aStart.Y, 0.0#)
                            pMidLine.EndPt = pMidLine.StartPt
                            If TestArc(tFile, pMidLine) Then
                                If cRadius > bestRadius Then
                                    bestArc = pMidLine
                                    bestRadius = cRadius
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' With no bisectors, the centre tried is halfway between sLine's start and the
                ' point where the entity in the way crosses sLine.
                If LineIntersect(sLine, tFile(L), aStart) Then
                    ePt = GetLineMidPoint(sLine.StartPt, aStart)
                    If IsPointOnLine(sLine, ePt, 0.0002) Then
                        cRadius = sLine.StartPt.DistanceTo(ePt)
                        If cRadius > 0 And cRadius <= maxRadius Then
                            'try just this point
                            pMidLine.Center = ePt
                            pMidLine.StartPt = New dPoint(ePt.X + cRadius, ePt.Y, 0.0#)
                            pMidLine.EndPt = pMidLine.StartPt
                            If TestArc(tFile, pMidLine) Then
                                If cRadius > bestRadius Then
                                    bestArc = pMidLine
                                    bestRadius = cRadius
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            gEntity.StartPt = iPt
            gEntity.EndPt = tFile(L).EndPt
            ePt = gEntity.MidPoint
            pLine.StartPt = ePt
            ' Turns iPt→EndPt by 90 degrees to make its perpendicular bisector. For (0,0)→(2,0),
            ' the midpoint is (1,0) and the line runs to (1,-2). A centre where this meets sLine
            ' is equally far from iPt and that end point.
            pLine.EndPt.X = pLine.StartPt.X + (gEntity.EndPt.Y - gEntity.StartPt.Y) 'X is -Y
            pLine.EndPt.Y = pLine.StartPt.Y + (gEntity.StartPt.X - gEntity.EndPt.X) 'Y is X
            If LineIntersect(sLine, pLine, ePt) Then
                If IsPointOnLine(sLine, ePt, 0.0002) Then
                    cRadius = ePt.DistanceTo(iPt)
                    If cRadius > 0 And cRadius <= maxRadius Then
                        'try just this point
                        pMidLine.Center = ePt
                        pMidLine.StartPt = New dPoint(ePt.X + cRadius, ePt.Y, 0.0#)
                        pMidLine.EndPt = pMidLine.StartPt
                        If TestArc(tFile, pMidLine) Then
                            If cRadius > bestRadius Then
                                bestArc = pMidLine
                                bestRadius = cRadius
                            End If
                        End If
                    End If
                End If
            End If
        Next L

        Return bestArc
    End Function

    ''' <summary>
    ''' A circle fails if any entity's EndPt lies inside it by more than 0.00001. It also fails if
    ''' any entity crosses it (GetLAIntersect returns 1) at two points that lie on both the line and
    ''' the arc.
    ''' </summary>
    Private Function TestArc(ByVal iFile() As GeometryEntity, ByVal iArc As GeometryEntity) As Boolean

        Dim L As Integer, [cType] As Integer
        Dim aStart, ePt As dPoint

        For L = 1 To UBound(iFile)
            If iFile(L).EndPt.DistanceTo(iArc.Center) - iArc.StartRadius < -0.00001 Then
                Return False
            End If
        Next L

        For L = 1 To UBound(iFile)
            [cType] = GetLAIntersect(iFile(L), iArc, aStart, ePt)
            If [cType] = 1 Then
                If IsPointOnLine(iFile(L), aStart, 0.0002) And
                                IsPointOnArc(iArc, aStart, 0.0002) And
                                IsPointOnLine(iFile(L), ePt, 0.0002) And
                                IsPointOnArc(iArc, ePt, 0.0002) Then
                    Return False
                End If
            End If
        Next L

        Return True

    End Function

    ''' <summary>
    ''' Stretches pLine 99999 units both ways and collects the points where it crosses the profile,
    ''' split by which side of sLine they fall on. The left side is tried first. The segment from
    ''' pLine.StartPt to the first point after SortPoints is returned if its midpoint lies inside
    ''' the profile.
    ''' </summary>
    Private Function GetProfileSegment(ByVal iFile() As GeometryEntity, ByVal sLine As GeometryEntity, ByVal pLine As GeometryEntity) As GeometryEntity
        Dim L As Integer, aStart, ePt As dPoint
        Dim gEntity As GeometryEntity
        Dim leftPts(), rightPts() As dPoint, lCount, rCount As Integer

        gEntity = New GeometryEntity(entType.Feed, pLine.StartPt, New dPoint, New dPoint, 0, 0, -1)
        ReDim leftPts(0), rightPts(0)

        Dim iLine As GeometryEntity
        iLine = pLine
        iLine.EndPt = GetPointOnLine(pLine, 99999.0) 'make line long so it can intersect with available geometry
        iLine.StartPt = GetPointOnLine(pLine.EndPt, pLine.StartPt, 99999.0) 'make line long so it can intersect with available geometry
        For L = 1 To UBound(iFile)
            If LineIntersect(iFile(L), iLine, aStart) Then
                ' The start point lies on the profile itself, so it is left out and cannot become
                ' its own far end.
                If aStart <> pLine.StartPt Then
                    If IsPointOnLine(iFile(L), aStart, 0.0002) And
                    IsPointOnLine(iLine, aStart, 0.0002) Then
                        If IsLeft(sLine, aStart) Then
                            lCount = lCount + 1
                            ReDim Preserve leftPts(lCount)
                            leftPts(lCount) = aStart
                        Else
                            rCount = rCount + 1
                            ReDim Preserve rightPts(rCount)
                            rightPts(rCount) = aStart
                        End If
                    End If
                End If
            End If
        Next L
        If UBound(leftPts) > 0 Then
            SortPoints(leftPts, pLine.StartPt, False)
            gEntity.EndPt = leftPts(1)
            If IsPointInsideProfile(gEntity.MidPoint, iFile) Then
                GetProfileSegment = gEntity
                Exit Function
            End If
        End If
        If UBound(rightPts) > 0 Then
            SortPoints(rightPts, pLine.StartPt, False)
            gEntity.EndPt = rightPts(1)
            If IsPointInsideProfile(gEntity.MidPoint, iFile) Then
                GetProfileSegment = gEntity
            End If
        End If
    End Function
End Module
