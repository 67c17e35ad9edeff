''' <summary>
''' Does 2D boolean and intersection work on profiles built from line and arc entities held in
''' 1-based arrays whose slot 0 is unused. It tests whether points lie inside a profile by casting
''' random rays, counts and collects crossings, and classifies how two profiles relate. JoinProfiles
''' drives the main path: it checks both profiles, confirms through ProfileTest that they cross, and
''' lets SplitProfiles cut both at their crossings using NumEntityIntersections, SplitTwoEntities
''' and InsertEntity. It then marks segments by inside/outside tests and deletes the marked ones.
''' SplitGeometry and IsSelfIntersecting run the same pairwise intersection on a single array, and
''' SplitSelectedGeometry applies SplitGeometry to the selection in the global gFile. The entity
''' Selected flags serve as shared marks, and long loops poll the global CancelOperation flag.
''' </summary>
Module modGeometryBoolean

    'Check if the specified point is inside or outside of the profile
    'This function is used to check if the selected entity can be offseted inwards/outwards
    Function IsPointInsideProfile(ByVal iPt As dPoint, ByVal iFile() As GeometryEntity) As Boolean
        ' Returns True for points on a vertex and otherwise takes a majority vote over three ray
        ' casts; every loop starts at index 1, so element 0 of the array is never read.
        Dim i As Integer
        Dim QC As Double
        Dim Angle As Double
        Dim TempEnt As GeometryEntity

        QC = 0
        ' The ray is a Feed (line) entity anchored at iPt; only its end point is moved for each
        ' attempt, so the ray is a finite segment of length 999999.
        TempEnt = New GeometryEntity(entType.Feed, iPt, iPt, Nothing, 0, 0)

        'First check if the point lies on the profile, if so point is inside the profile
        For i = 1 To UBound(iFile)
            ' The match uses the dPoint = operator on exact endpoints, so a point near a vertex
            ' but not equal to it still goes on to the ray test.
            If iFile(i).StartPt = iPt Or iFile(i).EndPt = iPt Then
                IsPointInsideProfile = True
                Exit Function
            End If
        Next

        'Pick up a random angle, then trace a line from the selected point to the extreme and count the number of the intersections
        'if the number of intersections is odd then the point is inside the profile otherwise it is outside
        'do randomly a test more than once to make sure we get the correct result

        Randomize()
        ' Three independent random directions are tried, and each ray with an odd crossing count
        ' adds one vote to QC.
        For i = 1 To 3
            ' Rnd(1) is in [0,1), so Angle covers a full turn, [0, 2π).
            Angle = (Rnd(1) * (2 * Math.PI))
            TempEnt.EndPt.X = TempEnt.StartPt.X + Math.Cos(Angle) * 999999.0#
            TempEnt.EndPt.Y = TempEnt.StartPt.Y + Math.Sin(Angle) * 999999.0#
            ' And 1 keeps only the lowest bit of the count, for example 3 crossings gives 3 And 1
            ' = 1 (odd, a vote) and 2 crossings gives 0 (no vote).
            If (NumProfileIntersections(TempEnt, iFile) And 1) > 0 Then QC = QC + 1
        Next i

        ' Majority of three: QC = 2 gives 0.667 and the point is inside, while QC = 1 gives 0.333
        ' and it is outside.
        If QC / 3 >= 0.5 Then IsPointInsideProfile = True Else IsPointInsideProfile = False
    End Function

    ''' <summary>
    ''' Exact endpoint match against every entity of rFile; JoinProfiles uses it to find segments
    ''' that run between two vertices of the other profile.
    ''' </summary>
    Function IsPointOnVertex(ByVal iPt As dPoint, ByVal rFile() As GeometryEntity) As Boolean
        Dim I As Integer
        For I = 1 To UBound(rFile)
            If rFile(I).StartPt = iPt Or rFile(I).EndPt = iPt Then Return True
        Next
        Return False
    End Function

    'Check if the specified point is on the profile
    Function IsPointOnProfile(ByVal iPt As dPoint, ByVal iFile() As GeometryEntity) As Boolean
        ' Lines and arcs are checked against a 0.0002 tolerance, and other entity types are
        ' skipped, so a profile made only of points returns False.
        Dim i As Integer
        For i = 1 To UBound(iFile)
            Select Case iFile(i).Type
                Case entType.Rapid, entType.Feed
                    If IsPointOnLine(iFile(i), iPt, 0.0002) Then Return True
                Case entType.CCwArc, entType.CwArc
                    If IsPointOnArc(iFile(i), iPt, 0.0002) Then Return True
            End Select
        Next i
        Return False
    End Function

    'Tests if the queried file is inside, outside or equal to the reference file
    '0=Profile Cross
    '1=Profile Touch or they are equal
    '2=QFile is inside RFile profile
    '3=RFile is inside QFile profile
    Public Function ProfileTest(ByVal qFile() As GeometryEntity, ByVal rFile() As GeometryEntity) As Integer
        ' Crossing is checked first because the inside tests below only make sense once no
        ' segments intersect; the start point of the first entity of each profile stands for the
        ' whole profile.
        Dim i As Integer

        For i = 1 To UBound(qFile)
            ' A single intersecting pair is enough to decide, so the loop returns on the first
            ' entity with a non-zero count.
            If NumProfileIntersections(qFile(i), rFile) > 0 Then Return 0 'If any Entity intersects then profiles are crossing and we can stop right here
        Next i
        ' IsPointInsideProfile also returns True when the point equals a vertex of rFile, so such
        ' a start point yields 2.
        If IsPointInsideProfile(qFile(1).StartPt, rFile) = True Then Return 2
        If IsPointInsideProfile(rFile(1).StartPt, qFile) = True Then Return 3
        ' Reached when neither start point tests inside the other profile.
        Return 1
    End Function

    'Get the number of profile intersections with the specified entity
    Function NumProfileIntersections(ByVal gObj As GeometryEntity, ByVal GFile() As GeometryEntity) As Integer
        ' ArcStartPt and ArcEndPt only carry candidate intersection points from the helpers and
        ' need not be arc ends; each candidate counts only if it lies on both entities within
        ' tolerance.
        Dim ArcStartPt As dPoint, ArcEndPt As dPoint
        Dim Zi As Integer, Temp1 As GeometryEntity, Temp2 As GeometryEntity, Temp4 As GeometryEntity
        Dim Qi As Integer
        Dim NumInt As Integer
        NumInt = 0
        ' An empty profile, with only slot 0, has no crossings.
        If UBound(GFile) < 1 Then Return 0
        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                Temp1 = gObj
                For Zi = 1 To UBound(GFile)
                    Select Case GFile(Zi).Type
                        Case entType.Rapid, entType.Feed
                            Temp2 = GFile(Zi)

                            'Quick test to check if both endpoints of the line are left/right of the line
                            'if this is the case then are no intersections for now
                            If IsLeft(Temp1, Temp2.StartPt) <> IsLeft(Temp1, Temp2.EndPt) Then
                                ' LineIntersect works on the infinite lines, so the on-segment
                                ' checks below decide whether the point lies within both segments.
                                LineIntersect(Temp1, Temp2, ArcStartPt)

                                'The intersection might not lie exactly on the line so we use a small tolerance (for safety)
                                If (IsPointOnLine(Temp1, ArcStartPt, 0.0001) And (IsPointOnLine(Temp2, ArcStartPt, 0.0001))) Then NumInt = NumInt + 1
                            End If
                        Case entType.CCwArc, entType.CwArc
                            Temp4 = GFile(Zi)
                            ' When GetLAIntersect returns 1, both candidate points are tested;
                            ' when it returns 2, only ArcStartPt is tested; any other value adds
                            ' nothing.
                            Qi = GetLAIntersect(Temp1, Temp4, ArcStartPt, ArcEndPt)
                            If Qi = 1 Then
                                ' Each candidate must lie on the line segment and within the arc's
                                ' span, 0.0002 tolerance, to add one crossing.
                                If (IsPointOnLine(Temp1, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                                If (IsPointOnLine(Temp1, ArcEndPt, 0.0002)) And (IsPointOnArc(Temp4, ArcEndPt, 0.0002)) Then NumInt = NumInt + 1
                            ElseIf Qi = 2 Then
                                If (IsPointOnLine(Temp1, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                            End If
                    End Select
                Next

            ' The roles mirror the line case: gObj is the arc, and each profile line or arc is
            ' tested against it with the same return-code handling.
            Case entType.CCwArc, entType.CwArc
                Temp4 = gObj
                For Zi = 1 To UBound(GFile)
                    Select Case GFile(Zi).Type
                        Case entType.Rapid, entType.Feed
                            Temp1 = GFile(Zi)
                            Qi = GetLAIntersect(Temp1, Temp4, ArcStartPt, ArcEndPt)
                            If Qi = 1 Then
                                If (IsPointOnLine(Temp1, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                                If (IsPointOnLine(Temp1, ArcEndPt, 0.0002)) And (IsPointOnArc(Temp4, ArcEndPt, 0.0002)) Then NumInt = NumInt + 1
                            ElseIf Qi = 2 Then
                                If (IsPointOnLine(Temp1, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                            End If
                        Case entType.CCwArc, entType.CwArc
                            Temp2 = GFile(Zi)
                            ' For arc pairs, the same 1/2 return-code convention as GetLAIntersect
                            ' is handled, with both arcs required to contain the point.
                            Qi = GetAAIntersect(Temp4, Temp2, ArcStartPt, ArcEndPt)
                            If Qi = 1 Then
                                If (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp2, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                                If (IsPointOnArc(Temp4, ArcEndPt, 0.0002)) And (IsPointOnArc(Temp2, ArcEndPt, 0.0002)) Then NumInt = NumInt + 1
                            ElseIf Qi = 2 Then
                                If (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) And (IsPointOnArc(Temp2, ArcStartPt, 0.0002)) Then NumInt = NumInt + 1
                            End If

                    End Select

                Next
        End Select
        Return NumInt
    End Function

    ''' <summary>
    ''' Collects the points where iObj meets the profile, sorts them relative to iObj.StartPt,
    ''' returns them through rPts (slot 0 unused) and returns their count; iObj is passed to the
    ''' line intersection helpers, so it is handled as a line.
    ''' </summary>
    Public Function GetProfileIntersections(ByVal iObj As GeometryEntity, ByVal iFile() As GeometryEntity, ByRef rPts() As dPoint, ByVal sDir As Boolean) As Integer
        Dim ArcStartPt As dPoint, ArcEndPt As dPoint
        Dim Temp2 As GeometryEntity, Temp4 As GeometryEntity
        Dim Qi As Integer, i As Integer
        Dim NumInt As Integer
        ' TmpPts grows by one slot per accepted point through ReDim Preserve, so TmpPts(NumInt) is
        ' always the last point found.
        Dim TmpPts(0) As dPoint

        NumInt = 0
        If UBound(iFile) < 1 Then Return 0

        For i = 1 To UBound(iFile)
            Select Case iFile(i).Type
                Case entType.Rapid, entType.Feed
                    Temp2 = iFile(i)

                    'Quick test to check if both endpoints of the line are left/right of the line
                    'if this is the case then are no intersections for now
                    If IsLeft(iObj, Temp2.StartPt) <> IsLeft(iObj, Temp2.EndPt) Then
                        LineIntersect(iObj, Temp2, ArcStartPt)

                        'The intersection might not lie exactly on the line so we use a small tolerance (for safety)
                        If (IsPointOnLine(Temp2, ArcStartPt, 0.0001)) Then
                            NumInt = NumInt + 1
                            ReDim Preserve TmpPts(NumInt)
                            TmpPts(NumInt) = ArcStartPt
                        End If
                    End If
                Case entType.CCwArc, entType.CwArc
                    Temp4 = iFile(i)
                    Qi = GetLAIntersect(iObj, Temp4, ArcStartPt, ArcEndPt)
                    If Qi = 1 Then
                        ' Each of the two candidates is kept if it lies within the arc span, with
                        ' the same 0.0002 tolerance used for counting.
                        If (IsPointOnArc(Temp4, ArcStartPt, 0.0002)) Then
                            NumInt = NumInt + 1
                            ReDim Preserve TmpPts(NumInt)
                            TmpPts(NumInt) = ArcStartPt
                        End If
                        If (IsPointOnArc(Temp4, ArcEndPt, 0.0002)) Then
                            NumInt = NumInt + 1
                            ReDim Preserve TmpPts(NumInt)
                            TmpPts(NumInt) = ArcEndPt
                        End If
                    ElseIf Qi = 2 Then
                    End If
            End Select

        Next

        'Sort points in ascending or descending mode
        SortPoints(TmpPts, iObj.StartPt, sDir)

        ' The returned array has NumInt + 1 slots, for example 2 points give indices 0..2 with 1
        ' and 2 filled.
        rPts = TmpPts.Clone()
        Return NumInt
    End Function

    'Join two intersecting profiles
    'bJoin Mode
    '1=Union  : Join the profiles leaving the external path only
    '2=Subtract : Subtract profile 1 with profile 2
    '3=Difference : Join profiles but cut off their intersections
    Public Sub JoinProfiles(ByRef iFile() As GeometryEntity, ByRef jFile() As GeometryEntity, ByVal bJoin As Integer)
        ' Both profiles are passed ByRef and modified in place: they are split at their crossings,
        ' and then the segments marked Selected are removed from each.
        Dim i As Integer, LeftInside As Boolean, RightInside As Boolean

        Dim ArcStartPt As dPoint

        'Check if profiles are valid for boolean operations
        If Not IsGoodProfile(iFile) Or Not IsGoodProfile(jFile) Then Exit Sub

        'Unselect all before processing
        For i = 1 To UBound(iFile)
            iFile(i).Selected = False
        Next i
        For i = 1 To UBound(jFile)
            jFile(i).Selected = False
        Next i

        'Exit if profiles are not crossing
        If ProfileTest(iFile, jFile) > 0 Then Exit Sub

        'Split both profiles
        SplitProfiles(iFile, jFile)

        'Mark the first segment of profile i being inside/outside profile j
        LeftInside = IsPointInsideProfile(iFile(1).StartPt, jFile)
        RightInside = IsPointInsideProfile(iFile(1).EndPt, jFile)

        Select Case bJoin
            ' Modes 1 and 3 mark the iFile segments lying inside jFile, while mode 2 marks those
            ' not fully inside, so in mode 2 only the inside segments of iFile remain.
            Case 1, 3 : iFile(1).Selected = (LeftInside = True) And (RightInside = True)
            Case 2 : iFile(1).Selected = ((LeftInside = True) And (RightInside = True)) = False
        End Select

        'Run through all segments of the profile and find their location based on their endpoints
        For i = 2 To UBound(iFile)
            'Mark the entity based on the purpose of the join
            LeftInside = RightInside
            RightInside = IsPointInsideProfile(iFile(i).EndPt, jFile)
            Select Case bJoin
                Case 1, 3 : iFile(i).Selected = (LeftInside = True) And (RightInside = True)
                Case 2 : iFile(i).Selected = ((LeftInside = True) And (RightInside = True)) = False
            End Select
        Next i

        ' Select segments in i profile based on the anticipated bjoin result
        For i = 1 To UBound(iFile)
            Select Case bJoin
                'Union
                Case 1, 3
                    ' Endpoint tests return True for any vertex of jFile, so a segment running
                    ' between two crossing points always looks inside; its midpoint decides
                    ' instead, for example an outside piece between two crossings keeps Selected =
                    ' False in union and survives.
                    If IsPointOnVertex(iFile(i).StartPt, jFile) And IsPointOnVertex(iFile(i).EndPt, jFile) Then
                        ArcStartPt = iFile(i).MidPoint
                        iFile(i).Selected = IsPointInsideProfile(ArcStartPt, jFile)
                    End If

                    'Subtract
                Case 2
                    If IsPointOnVertex(iFile(i).StartPt, jFile) And IsPointOnVertex(iFile(i).EndPt, jFile) Then
                        ArcStartPt = iFile(i).MidPoint
                        ' The comparison with False inverts the midpoint result, so in mode 2 a
                        ' piece outside jFile is deleted.
                        iFile(i).Selected = IsPointInsideProfile(ArcStartPt, jFile) = False
                    End If
            End Select
        Next i

        'Mark the first segment of profile j being inside/outside profile i
        LeftInside = IsPointInsideProfile(jFile(1).StartPt, iFile)
        RightInside = IsPointInsideProfile(jFile(1).EndPt, iFile)

        Select Case bJoin
            ' Mode 3 treats jFile like mode 2 while treating iFile like mode 1, which is how the
            ' two modes differ.
            Case 1 : jFile(1).Selected = (LeftInside = True) And (RightInside = True) 'Union
            Case 2, 3 : jFile(1).Selected = ((LeftInside = True) And (RightInside = True)) = False 'Subtract
        End Select

        'Run through all segments of the profile and find their location based on their endpoints
        For i = 2 To UBound(jFile)
            'Mark the entity based on the purpose of the join
            LeftInside = RightInside
            RightInside = IsPointInsideProfile(jFile(i).EndPt, iFile)
            Select Case bJoin
                Case 1 : jFile(i).Selected = (LeftInside = True) And (RightInside = True)
                Case 2, 3 : jFile(i).Selected = ((LeftInside = True) And (RightInside = True)) = False
            End Select
        Next i

        ' Select segments in j profile based on the anticipated bjoin result
        For i = 1 To UBound(jFile)
            Select Case bJoin
                'Union
                Case 1
                    If IsPointOnVertex(jFile(i).StartPt, iFile) And IsPointOnVertex(jFile(i).EndPt, iFile) Then
                        ArcStartPt = jFile(i).MidPoint
                        jFile(i).Selected = IsPointInsideProfile(ArcStartPt, iFile)
                    End If
                    'Subtract
                Case 2, 3
                    ' Same midpoint re-check as for iFile, with the mode 2 and 3 inversion.
                    If IsPointOnVertex(jFile(i).StartPt, iFile) And IsPointOnVertex(jFile(i).EndPt, iFile) Then
                        ArcStartPt = jFile(i).MidPoint
                        jFile(i).Selected = IsPointInsideProfile(ArcStartPt, iFile) = False
                    End If
            End Select
        Next i

        'Delete selected segments
        DeleteSelected(iFile)
        DeleteSelected(jFile)
    End Sub

    ''' <summary>
    ''' Shortens gObj1 so it ends at its first valid intersection with gObj2, and returns in nObj
    ''' the remaining part, which starts at that point; gObj2 is only read.
    ''' </summary>
    Private Sub SplitTwoEntities(ByRef gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity, ByRef nObj As GeometryEntity)
        Dim Qi As Integer, ArcStartPt As dPoint, ArcEndPt As dPoint
        Dim Temp1 As GeometryEntity, Temp2 As GeometryEntity
        ' nObj is taken from gObj1 before gObj1's end is moved; every branch that finds a split
        ' point then sets nObj.StartPt to gObj1's new end.
        nObj = gObj1
        Dim SplitTol As Double
        SplitTol = 0.00005 'units are inch units
        '-------------------------------------------------------------------------------------------------------------------------------
        'split two entities
        '-------------------------------------------------------------------------------------------------------------------------------
        Select Case gObj1.Type
            Case entType.Rapid, entType.Feed
                Select Case gObj2.Type
                    Case entType.Rapid, entType.Feed
                        ' The line-line split point is not range-checked here; SplitProfiles only
                        ' calls this after NumEntityIntersections has confirmed a crossing within
                        ' tolerance.
                        If LineIntersect(gObj1, gObj2, ArcStartPt) Then
                            gObj1.EndPt = ArcStartPt
                            nObj.StartPt = gObj1.EndPt
                        End If

                    Case entType.CCwArc, entType.CwArc
                        Temp1 = gObj1
                        Temp2 = gObj2
                        Qi = GetLAIntersect(Temp1, Temp2, ArcStartPt, ArcEndPt)
                        If Qi = 1 Then
                            If (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) And (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) And
                            (IsPointOnLine(Temp1, ArcEndPt, SplitTol)) And (IsPointOnArc(Temp2, ArcEndPt, SplitTol)) Then
                                ' When both crossings are valid, a crossing that coincides with
                                ' the line start is not a real split, so the other one is used.
                                If Temp1.StartPt.DistanceTo(ArcStartPt) < SplitTol Then
                                    gObj1.EndPt = ArcEndPt
                                ElseIf Temp1.StartPt.DistanceTo(ArcEndPt) < SplitTol Then
                                    gObj1.EndPt = ArcStartPt
                                Else
                                    'No point lies really close so sort based on cordinate order
                                    If gObj1.StartPt.DistanceTo(ArcStartPt) < gObj1.StartPt.DistanceTo(ArcEndPt) Then
                                        gObj1.EndPt = ArcStartPt
                                    Else
                                        gObj1.EndPt = ArcEndPt
                                    End If

                                End If
                            ElseIf (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) And (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) Then
                                gObj1.EndPt = ArcStartPt
                            ElseIf (IsPointOnLine(Temp1, ArcEndPt, SplitTol)) And (IsPointOnArc(Temp2, ArcEndPt, SplitTol)) Then
                                gObj1.EndPt = ArcEndPt
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf Qi = 2 Then
                            If (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) And (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) Then
                                gObj1.EndPt = ArcStartPt
                            End If
                            nObj.StartPt = gObj1.EndPt
                        End If
                End Select

            Case entType.CCwArc, entType.CwArc
                Select Case gObj2.Type
                    Case entType.Rapid, entType.Feed
                        ' gObj1 is the arc here, so Temp2 holds it and Temp1 holds the line, to
                        ' keep GetLAIntersect's line-then-arc argument order.
                        Temp2 = gObj1
                        Temp1 = gObj2
                        Qi = GetLAIntersect(Temp1, Temp2, ArcStartPt, ArcEndPt)
                        If Qi = 1 Then
                            If (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) And (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) And
                               (IsPointOnArc(Temp2, ArcEndPt, SplitTol)) And (IsPointOnLine(Temp1, ArcEndPt, SplitTol)) Then
                                If Temp2.StartPt.DistanceTo(ArcStartPt) < SplitTol Then
                                    gObj1.EndPt = ArcEndPt
                                ElseIf Temp2.StartPt.DistanceTo(ArcEndPt) < SplitTol Then
                                    gObj1.EndPt = ArcStartPt
                                Else
                                    ' Along an arc, order is measured by sweep angle from its
                                    ' start, so the crossing with the smaller sweep comes first
                                    ' and becomes the split.
                                    If GetSweepAngle(Temp2, ArcStartPt) < GetSweepAngle(Temp2, ArcEndPt) Then
                                        gObj1.EndPt = ArcStartPt
                                    Else
                                        gObj1.EndPt = ArcEndPt
                                    End If
                                End If
                            ElseIf (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) And (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) Then
                                gObj1.EndPt = ArcStartPt
                            ElseIf (IsPointOnArc(Temp2, ArcEndPt, SplitTol)) And (IsPointOnLine(Temp1, ArcEndPt, SplitTol)) Then
                                gObj1.EndPt = ArcEndPt
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf Qi = 2 Then
                            If (IsPointOnArc(Temp2, ArcStartPt, SplitTol)) And (IsPointOnLine(Temp1, ArcStartPt, SplitTol)) Then
                                gObj1.EndPt = ArcStartPt
                            End If
                            nObj.StartPt = gObj1.EndPt
                        End If

                    Case entType.CCwArc, entType.CwArc
                        Temp1 = gObj1
                        Qi = GetAAIntersect(Temp1, gObj2, ArcStartPt, ArcEndPt)
                        If Qi = 1 Then
                            ' For two arcs, the candidates are checked only against gObj1 (Temp1);
                            ' a candidate that matches either end of gObj1 within SplitTol is
                            ' skipped in favour of the other.
                            If (IsPointOnArc(Temp1, ArcStartPt, SplitTol)) And (IsPointOnArc(Temp1, ArcEndPt, SplitTol)) Then
                                If Temp1.StartPt.DistanceTo(ArcStartPt) < SplitTol Then
                                    gObj1.EndPt = ArcEndPt
                                ElseIf Temp1.StartPt.DistanceTo(ArcEndPt) < SplitTol Then
                                    gObj1.EndPt = ArcStartPt
                                ElseIf Temp1.EndPt.DistanceTo(ArcStartPt) < SplitTol Then
                                    gObj1.EndPt = ArcEndPt
                                ElseIf Temp1.EndPt.DistanceTo(ArcEndPt) < SplitTol Then
                                    gObj1.EndPt = ArcStartPt
                                Else
                                    If GetSweepAngle(Temp1, ArcStartPt) < GetSweepAngle(Temp1, ArcEndPt) Then
                                        gObj1.EndPt = ArcStartPt
                                    Else
                                        gObj1.EndPt = ArcEndPt
                                    End If
                                End If
                            Else
                                ' If the candidates are not both on gObj1, ArcStartPt is used when
                                ' it is on gObj1 and ArcEndPt is used otherwise, without a further
                                ' check.
                                If (IsPointOnArc(Temp1, ArcStartPt, SplitTol)) Then
                                    gObj1.EndPt = ArcStartPt
                                Else
                                    gObj1.EndPt = ArcEndPt
                                End If
                            End If
                            nObj.StartPt = gObj1.EndPt
                        ElseIf Qi = 2 Then
                            If (IsPointOnArc(Temp1, ArcStartPt, SplitTol)) Then gObj1.EndPt = ArcStartPt
                            nObj.StartPt = gObj1.EndPt
                        End If
                End Select

        End Select
    End Sub

    'Test and split profile together if certain segments are intersecting
    Public Sub SplitProfiles(ByRef iFile() As GeometryEntity, ByRef jFile() As GeometryEntity)
        ' First cuts each iFile segment at its crossings with jFile, then cuts each jFile segment
        ' at its crossings with the split iFile, updating the progress form in two halves.
        Dim i As Integer, j As Integer
        Dim Pt1 As dPoint, Pt2 As dPoint, nObj As GeometryEntity
        Dim Ni As Integer, Nj As Integer

        ' Smax is the number of milliseconds between progress bar updates.
        Dim Smax As Integer = 100
        Dim sw As New Stopwatch

        sw.Start()

        'Check if profiles are valid type
        If Not IsGoodProfile(iFile) Or Not IsGoodProfile(jFile) Then Exit Sub

        ' The original counts cap growth: a phase stops once its array exceeds five times its
        ' starting size, for example 20 segments stop after 100.
        Ni = UBound(iFile)
        Nj = UBound(jFile)

        'Unselect all
        For i = 1 To UBound(iFile)
            iFile(i).Selected = False
        Next i
        For i = 1 To UBound(jFile)
            jFile(i).Selected = False
        Next i


        'Exit if profiles are not crossing
        If ProfileTest(iFile, jFile) > 0 Then Exit Sub


        'Show progressbar
        frmProgress.Message = "Split profiles ... %"
        ShowForm(frmProgress)

        'Run through all segments of the iFile and split all segments based on intersections between
        'two different profiles

        i = 1
' A label loop is used because InsertEntity grows iFile while it is scanned; a For loop would
' evaluate UBound only once and miss the inserted pieces.
nextcut1:
        For j = 1 To UBound(jFile)
            ' NumEntityIntersections returns the count and fills Pt1 and, for two crossings, Pt2
            ' in order along the entity.
            Select Case NumEntityIntersections(iFile(i), jFile(j), Pt1, Pt2)
                Case 1
                    ' No split is made when the single crossing already is an endpoint of
                    ' iFile(i); this avoids zero-length pieces and repeated splits at the same
                    ' point.
                    If (iFile(i).StartPt <> Pt1) And (iFile(i).EndPt <> Pt1) Then
                        'Split it
                        SplitTwoEntities(iFile(i), jFile(j), nObj)
                        InsertEntity(iFile, nObj, i)
                    End If
                Case 2
                    ' With two crossings, a split is made only if the segment does not already end
                    ' at one of them, since splitting at its start would change nothing.
                    If (iFile(i).StartPt = Pt1) Then
                        If (iFile(i).EndPt <> Pt1) And (iFile(i).EndPt <> Pt2) Then
                            SplitTwoEntities(iFile(i), jFile(j), nObj)
                            InsertEntity(iFile, nObj, i)
                        End If
                    ElseIf (iFile(i).StartPt = Pt2) Then
                        If (iFile(i).EndPt <> Pt1) And (iFile(i).EndPt <> Pt2) Then
                            SplitTwoEntities(iFile(i), jFile(j), nObj)
                            InsertEntity(iFile, nObj, i)
                        End If
                    Else
                        If (iFile(i).StartPt <> Pt1) And (iFile(i).StartPt <> Pt2) And (iFile(i).EndPt <> Pt1) And (iFile(i).EndPt <> Pt2) Then
                            SplitTwoEntities(iFile(i), jFile(j), nObj)
                            InsertEntity(iFile, nObj, i)
                        End If
                    End If
            End Select
        Next j
        i = i + 1
        If i > UBound(iFile) Then GoTo nextCut2

        ' Stops the first phase early when splitting multiplies the entity count beyond the cap.
        If UBound(iFile) > Ni * 5 Then GoTo nextCut2
        If sw.ElapsedMilliseconds > Smax Then
            ' First half of the bar, 0..50: for example i = 10 of 40 gives Fix(0.25*50) = 12.
            frmProgress.Value = Fix((i / UBound(iFile)) * 50)
            sw.Restart()
        End If
        GoTo nextCut1
nextcut2:
        j = 1
nextcut3:
        ' The second phase mirrors the first for jFile against the split iFile, which no longer
        ' changes size, so a For loop is enough here.
        For i = 1 To UBound(iFile)
            Select Case NumEntityIntersections(jFile(j), iFile(i), Pt1, Pt2)
                Case 1
                    If (jFile(j).EndPt <> Pt1) And (jFile(j).StartPt <> Pt1) Then
                        'Split it
                        SplitTwoEntities(jFile(j), iFile(i), nObj)
                        InsertEntity(jFile, nObj, j)
                    End If
                Case 2
                    ' For two crossings, only the segment's end is compared with the crossing
                    ' points in this phase.
                    If (jFile(j).EndPt <> Pt1) And (jFile(j).EndPt <> Pt2) Then
                        SplitTwoEntities(jFile(j), iFile(i), nObj)
                        InsertEntity(jFile, nObj, j)
                    End If
            End Select
        Next i
        j = j + 1
        If j > UBound(jFile) Then GoTo nextcut4

        If UBound(jFile) > Nj * 5 Then GoTo nextcut4
        If sw.ElapsedMilliseconds > Smax Then
            ' Second half, 50..100: j = 9 with UBound 19 gives 50 + Fix(0.45*50) = 72.
            frmProgress.Value = 50 + Fix((j / (UBound(jFile) + 1)) * 50)
            sw.Restart()
        End If
        GoTo nextcut3
nextcut4:
        frmProgress.Value = 100
        frmProgress.Close()
    End Sub

    'Test if the profile is self intersecting
    Public Function IsSelfIntersecting(ByRef iFile() As GeometryEntity) As Boolean
        ' Returns on the first pair of non-adjacent segments that intersect, leaving both marked
        ' Selected; Selected is cleared first so that the marks reflect only this test.
        Dim i As Integer, j As Integer
        Dim gObj As GeometryEntity, jObj As GeometryEntity
        Dim ArcStartPt As dPoint, ArcEndPt As dPoint
        Dim sw As New Stopwatch

        sw.Start()

        ' An array holding only slot 0 has no segments to test.
        If UBound(iFile) = 0 Then Return False

        'Unselect any selection before running the tests
        UnselectAll(iFile)

        'Run through all segments of the profile and find all intersection between segments of itself
        For i = 1 To UBound(iFile) - 1
            gObj = iFile(i)
            For j = i To UBound(iFile)
                If i <> j Then
                    jObj = iFile(j)
                    ' Pairs sharing any endpoint exactly are skipped, because joined neighbours
                    ' always meet at their common vertex.
                    If (gObj.EndPt <> jObj.StartPt) And (gObj.EndPt <> jObj.EndPt) And
                    (gObj.StartPt <> jObj.StartPt) And (gObj.StartPt <> jObj.EndPt) Then
                        Select Case NumEntityIntersections(gObj, jObj, ArcStartPt, ArcEndPt)
                            Case 1, 2
                                'Intersection is found return
                                iFile(i).Selected = True
                                iFile(j).Selected = True
                                Return True
                        End Select
                    End If
                End If
                ' Every 250 ms, events are pumped so a cancel request can set CancelOperation;
                ' cancelling returns False.
                If sw.ElapsedMilliseconds > 250 Then
                    Application.DoEvents()
                    If CancelOperation Then Return False
                    sw.Restart()
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Moves the selected entities of gFile into tFile, removes them from gFile, splits tFile at
    ''' its self-intersections and adds the result back, then redraws and reports the entity count
    ''' change.
    ''' </summary>
    Public Sub SplitSelectedGeometry()
        Dim eCountStart As Integer, eCountEnd As Integer

        'Check if there is selection otherwise exit
        eCountStart = gFile.Length - 1
        If GetSelectionCount(gFile) <= 0 Then Exit Sub

        Dim tFile(0) As GeometryEntity

        'store the selection in temporary array
        CopySelected(gFile, tFile)

        'Delete selected geometry
        DeleteSelected(gFile)

        ' Cleared before SplitGeometry, which polls it and stops when it is set.
        CancelOperation = False

        SplitGeometry(tFile)

        CopyGeometry(tFile, gFile)

        eCountEnd = gFile.Length - 1

        TerminateCommand(False)
        DrawViewport(VP, frmMain.Pic1, Nothing)
        frmMain.SetStatusBarMessage("Split completed, " & CStr(eCountEnd - eCountStart) & " new entities were created")
    End Sub

    'Trim / split any intersecting geometry from a file
    Public Function SplitGeometry(ByRef iFile() As GeometryEntity) As dPoint()
        ' Phase one collects the unique crossing points between non-adjacent entities into Pts;
        ' phase two cuts every entity at each collected point lying strictly inside it, and iFile
        ' is replaced by the pieces. The points are returned.
        Dim i As Integer, j As Integer

        Dim gObj As GeometryEntity, jObj As GeometryEntity
        Dim StartPt As dPoint, Dist2 As Double
        Dim sw As New Stopwatch
        Dim ArcStartPt As dPoint, ArcEndPt As dPoint
        Dim Cnt As Integer = 0

        ' Pts is 1-based; Cnt counts the used slots while the buffer may be larger, see
        ' AddPointToArray.
        Dim Pts(0) As dPoint

        If UBound(iFile) = 0 Then Return Pts

        sw.Start()

        'Unselect any selection before running the tests
        UnselectAll(iFile)

        'Run through all segments of the profile and find all intersection between segments of itself
        For i = 1 To UBound(iFile) - 1
            gObj = iFile(i)
            For j = i To UBound(iFile)
                If i <> j Then
                    jObj = iFile(j)
                    ' Entities sharing an exact endpoint are not tested, so joined neighbours add
                    ' no points.
                    If (gObj.EndPt <> jObj.StartPt) And (gObj.EndPt <> jObj.EndPt) And
                    (gObj.StartPt <> jObj.StartPt) And (gObj.StartPt <> jObj.EndPt) Then
                        Select Case NumEntityIntersections(gObj, jObj, ArcStartPt, ArcEndPt)
                            Case 1
                                ' AddPointToArray skips exact duplicates, so a point shared by
                                ' several pairs is stored once.
                                AddPointToArray(ArcStartPt, Cnt, Pts)
                            Case 2
                                AddPointToArray(ArcStartPt, Cnt, Pts)
                                AddPointToArray(ArcEndPt, Cnt, Pts)
                        End Select

                    End If
                End If
                If sw.ElapsedMilliseconds > 250 Then
                    Application.DoEvents()
                    ' Cancelling here returns the points found so far without cutting anything.
                    If CancelOperation Then Return Pts
                    sw.Restart()
                End If

            Next
        Next

        ' Cuts the growth buffer back to exactly Cnt used slots, so UBound(Pts) equals the point
        ' count.
        ReDim Preserve Pts(Cnt)


        'Copy point in the group 3 for debug reasons
        If (OffsetDebug > 0) And (OffsetDebug < 4) Then
            NewCommandGroup()
            For i = 1 To UBound(Pts)
                gObj = New GeometryEntity(entType.Point, Pts(i), Pts(i), Nothing, 0, 0)
                AddEntity(iFile, gObj)
            Next i
        End If


        'Trim the geometry based on the points found in the profile
        Dim nFile(0) As GeometryEntity, nCnt As Integer = 0
        Dim Tol As Double = 0.0001
        Dim MinDist As Double, BestPt As dPoint
        sw.Restart()
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            ' Each pass picks the collected point nearest the current start that lies on the
            ' entity and more than Tol from both ends, emits the piece up to it, and moves the
            ' start there.
            Do
                MinDist = -1.0#
                For j = 1 To UBound(Pts)
                    StartPt = Pts(j)

                    If (IsPointOnEntity(gObj, StartPt, Tol)) And (gObj.StartPt.DistanceTo(StartPt) > Tol) And (gObj.EndPt.DistanceTo(StartPt) > Tol) Then


                        'We return distances only from startpt to avoid rounding point distance errors at different directions
                        Dist2 = GetPointDistanceFromEntityStart(gObj, StartPt)
                        ' Example: a line (0,0)-(10,0) with points at x=7 and x=3 emits
                        ' (0,0)-(3,0) and then (3,0)-(7,0); on the next pass both points are
                        ' within Tol of an end, so MinDist stays -1.
                        If (MinDist < 0) Or (Dist2 < MinDist) Then
                            MinDist = Dist2
                            BestPt = StartPt
                        End If
                    End If
                    If sw.ElapsedMilliseconds > 250 Then
                        Application.DoEvents()
                        If CancelOperation Then Return Pts
                        sw.Restart()
                    End If

                Next j

                ' MinDist still -1 means no interior point remains, which ends cutting this
                ' entity.
                If MinDist < 0 Then Exit Do

                jObj = New GeometryEntity(gObj)
                jObj.EndPt = BestPt
                AddEntity(nFile, jObj, nCnt)

                gObj.StartPt = BestPt
            Loop
            'Save the original entity if no modifications have been done to it
            AddEntity(nFile, gObj, nCnt)
        Next i

        ReDim Preserve nFile(nCnt)
        ' iFile is replaced only when both phases finish; cancelled runs return earlier.
        iFile = nFile.Clone()

        Return Pts
    End Function

    ''' <summary>
    ''' Appends iPt after rPts(1..rCnt) unless an exactly equal point is already there; when full,
    ''' the array grows with 50 spare slots, for example from UBound 0 the first point gives rCnt =
    ''' 1 and resizes to 0..51.
    ''' </summary>
    Private Sub AddPointToArray(ByVal iPt As dPoint, ByRef rCnt As Integer, ByRef rPts() As dPoint)
        Dim i As Integer

        For i = 1 To rCnt
            If rPts(i) = iPt Then Exit Sub
        Next

        rCnt = rCnt + 1
        'Redim array if necessary
        If rCnt > UBound(rPts) Then ReDim Preserve rPts(rCnt + 50)
        rPts(rCnt) = iPt
    End Sub

    'Get the number of entity intersections gObj1 with gObj2
    'Both entities must be either line or arcs otherwise 0 is returned and no intersections exists
    'Intersections are taken in the counterclockwise direction from gObj1 to gObj2
    Public Function NumEntityIntersections(ByVal gObj1 As GeometryEntity, ByVal gObj2 As GeometryEntity, ByRef Pt1 As dPoint, ByRef Pt2 As dPoint) As Integer
        ' Returns 0, 1 or 2 for point, line and arc pairs, with a 0.0003 tolerance; point-point
        ' and other type pairs return 0. When one point is valid it ends up in Pt1, and when two
        ' are valid they are ordered along the arc.
        Dim res As Integer
        Dim NumInt As Integer
        Dim Tol As Double = 0.0003 'units are inch units

        If gObj1.IsPoint Then
            If (gObj2.IsLine) Then
                'Check if point is on line
                If IsPointOnLine(gObj2, gObj1.StartPt, Tol) Then
                    ' A point entity is represented by its StartPt.
                    Pt1 = gObj1.StartPt
                    NumInt = NumInt + 1
                End If
            ElseIf (gObj2.IsArc) Then
                'Check if point is on arc
                If IsPointOnArc(gObj2, gObj1.StartPt, Tol) Then
                    Pt1 = gObj1.StartPt
                    NumInt = NumInt + 1
                End If
            End If
        ElseIf gObj1.IsLine Then
            If gObj2.IsPoint Then
                'Check if point is on line
                If IsPointOnLine(gObj1, gObj2.StartPt, Tol) Then
                    Pt1 = gObj2.StartPt
                    NumInt = NumInt + 1
                End If
            ElseIf (gObj2.IsLine) Then
                ' Line-line yields at most one point and fills only Pt1; Pt2 is left as passed in.
                If LineIntersect(gObj1, gObj2, Pt1) Then
                    If (IsPointOnLine(gObj1, Pt1, Tol)) And (IsPointOnLine(gObj2, Pt1, Tol)) Then NumInt = NumInt + 1
                End If

            ElseIf gObj2.IsArc Then
                res = GetLAIntersect(gObj1, gObj2, Pt1, Pt2)
                If res = 1 Then
                    If (IsPointOnLine(gObj1, Pt1, Tol)) And (IsPointOnArc(gObj2, Pt1, Tol)) Then NumInt = NumInt + 1
                    If (IsPointOnLine(gObj1, Pt2, Tol)) And (IsPointOnArc(gObj2, Pt2, Tol)) Then NumInt = NumInt + 1
                    If NumInt = 1 Then
                        ' If only the second candidate is valid, the swap moves it into Pt1 so
                        ' callers can rely on Pt1.
                        If (IsPointOnLine(gObj1, Pt2, Tol)) And (IsPointOnArc(gObj2, Pt2, Tol)) Then SwapPoints(Pt1, Pt2)
                    ElseIf NumInt = 2 Then
                        ' If the arc's end equals Pt1 the points are swapped so that point becomes
                        ' Pt2; otherwise the point with the smaller sweep angle from the arc start
                        ' goes into Pt1.
                        If gObj2.EndPt = Pt1 Then
                            SwapPoints(Pt1, Pt2)
                        ElseIf GetSweepAngle(gObj2, Pt2) < GetSweepAngle(gObj2, Pt1) Then
                            SwapPoints(Pt1, Pt2)
                        End If
                    End If
                ElseIf res = 2 Then
                    If (IsPointOnLine(gObj1, Pt1, Tol)) And (IsPointOnArc(gObj2, Pt1, Tol)) Then NumInt = NumInt + 1
                End If

            End If
        ElseIf gObj1.IsArc Then
            If gObj2.IsPoint Then
                'Check if point is on arc
                If IsPointOnArc(gObj1, gObj2.StartPt, Tol) Then
                    Pt1 = gObj2.StartPt
                    NumInt = NumInt + 1
                End If
            ElseIf gObj2.IsLine Then
                ' The line is passed first to match GetLAIntersect's argument order; ordering
                ' below uses gObj1, the arc.
                res = GetLAIntersect(gObj2, gObj1, Pt1, Pt2)
                If res = 1 Then
                    If (IsPointOnLine(gObj2, Pt1, Tol)) And (IsPointOnArc(gObj1, Pt1, Tol)) Then NumInt = NumInt + 1
                    If (IsPointOnLine(gObj2, Pt2, Tol)) And (IsPointOnArc(gObj1, Pt2, Tol)) Then NumInt = NumInt + 1
                    If NumInt = 1 Then
                        If (IsPointOnLine(gObj2, Pt2, Tol)) And (IsPointOnArc(gObj1, Pt2, Tol)) Then SwapPoints(Pt1, Pt2)
                    ElseIf NumInt = 2 Then
                        ' Here a Pt2 equal to the arc's end is swapped into Pt1; otherwise the
                        ' smaller sweep angle on gObj1 decides.
                        If gObj1.EndPt = Pt2 Then
                            SwapPoints(Pt1, Pt2)
                        ElseIf GetSweepAngle(gObj1, Pt2) < GetSweepAngle(gObj1, Pt1) Then
                            SwapPoints(Pt1, Pt2)
                        End If

                    End If
                ElseIf res = 2 Then
                    If (IsPointOnLine(gObj2, Pt1, Tol)) And (IsPointOnArc(gObj1, Pt1, Tol)) Then NumInt = NumInt + 1
                End If
            ElseIf gObj2.IsArc Then
                ' For two arcs, the two points are validated on both arcs and then ordered along
                ' gObj1, with the same end-point and sweep rule as the arc-line case.
                res = GetAAIntersect(gObj1, gObj2, Pt1, Pt2)
                If res = 1 Then
                    If (IsPointOnArc(gObj1, Pt1, Tol)) And (IsPointOnArc(gObj2, Pt1, Tol)) Then NumInt = NumInt + 1
                    If (IsPointOnArc(gObj1, Pt2, Tol)) And (IsPointOnArc(gObj2, Pt2, Tol)) Then NumInt = NumInt + 1
                    If NumInt = 1 Then
                        If (IsPointOnArc(gObj1, Pt2, Tol)) And (IsPointOnArc(gObj2, Pt2, Tol)) Then
                            SwapPoints(Pt1, Pt2)
                        End If
                    ElseIf NumInt = 2 Then
                        If gObj1.EndPt = Pt2 Then
                            SwapPoints(Pt1, Pt2)
                        ElseIf GetSweepAngle(gObj1, Pt2) < GetSweepAngle(gObj1, Pt1) Then
                            SwapPoints(Pt1, Pt2)
                        End If

                    End If
                ElseIf res = 2 Then
                    ' A return of 2 gives at most one intersection, which is checked in Pt1 only.
                    If (IsPointOnArc(gObj1, Pt1, Tol)) And (IsPointOnArc(gObj2, Pt1, Tol)) Then NumInt = NumInt + 1
                End If
            End If
        End If

        Return NumInt

    End Function

End Module
