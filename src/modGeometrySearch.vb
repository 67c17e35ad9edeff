''' <summary>
''' Selects and picks drawing entities by geometry: window and crossing selection, nearest-entity
''' picking, distances from points and chains to entities, and positions along a machining profile.
''' WindowSelect turns the drag rectangle into the shared corners SectionM and SectionP, which
''' PointInBoundary and GetLBIntersect read, so those corners must be set before either is called.
''' Arcs are judged by FindPickArc as a run of short chords, each counted by GetLBIntersect. Entity
''' arrays such as gFile are used from index 1. WindowSelect, FindPickEntity and FindNearestEntity
''' skip entities whose DXFLayers layer is disabled.
''' </summary>
Module modGeometrySearch

    ''' <summary>
    ''' Return selected id's in window boundary
    ''' </summary>
    ''' <param name="bndLeft"></param>
    ''' <param name="bndBottom"></param>
    ''' <param name="bndRight"></param>
    ''' <param name="bndTop"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WindowSelect(ByVal bndLeft As Double, ByVal bndBottom As Double, ByVal bndRight As Single, ByVal bndTop As Single,
                                 ByVal selLayer As Integer, ByVal selState As Boolean) As Integer
        'Find objects in the selected window
        'Returns the last id found or 0 if none found
        Dim i As Integer
        Dim LastSel As Integer
        Dim iObj As GeometryEntity
        Dim lObj As GeometryEntity
        Dim nObj As Integer
        Dim I1, I2 As dPoint
        ' True when the window was dragged right to left, which selects crossing mode where
        ' touching the window is enough; a left-to-right drag only takes entities lying wholly
        ' inside.
        Dim bndCrossing As Boolean
        'Check window direction
        If bndLeft > bndRight Then
            'Right to left
            SectionM.X = bndRight
            SectionP.X = bndLeft
            bndCrossing = True
        Else
            'Left to right
            SectionM.X = bndLeft
            SectionP.X = bndRight
            bndCrossing = False
        End If
        ' SectionM always ends up as the lower-left corner and SectionP as the upper-right,
        ' whichever way the drag went; the containment tests depend on that ordering.
        If bndBottom > bndTop Then
            SectionM.Y = bndTop
            SectionP.Y = bndBottom
        Else
            SectionM.Y = bndBottom
            SectionP.Y = bndTop
        End If
        ' Stays 0 unless something is selected, so the caller gets the highest selected index or
        ' 0.
        LastSel = 0
        For i = 1 To UBound(gFile)
            iObj = gFile(i)
            ' A negative selLayer matches every layer, but the layer must still be enabled.
            If DXFLayers(iObj.Layer).Enable And (iObj.Layer = selLayer Or selLayer < 0) Then
                Select Case iObj.Type
                    Case entType.Point
                        ' Points have no extent, so both modes use the same inclusive containment
                        ' test.
                        If PointInBoundary(iObj.StartPt) Then
                            gFile(i).Selected = selState
                            LastSel = i
                        End If
                    Case entType.Rapid, entType.Feed
                        lObj.StartPt = iObj.StartPt
                        lObj.EndPt = iObj.EndPt
                        nObj = GetLBIntersect(lObj, I1, I2)
                        ' GetLBIntersect returns 3 only when both endpoints lie strictly inside,
                        ' which window mode requires; crossing mode accepts any nonzero code,
                        ' meaning one endpoint inside or the segment cutting through two edges
                        ' (code 4).
                        If (Not bndCrossing And nObj = 3) Or (bndCrossing And nObj > 0) Then
                            'Object is intersected by boundary
                            gFile(i).Selected = selState
                            LastSel = i
                        End If
                    Case entType.CWArc, entType.CCWArc
                        ' gFile(i) is passed ByRef so FindPickArc can set Selected on the array
                        ' element and update LastSel itself.
                        Call FindPickArc(gFile(i), i, bndCrossing, selState, LastSel)
                End Select
            End If
        Next i
        WindowSelect = LastSel
    End Function

    ''' <summary>
    ''' Tests an arc, or a spiral whose radius moves linearly from StartRadius to EndRadius, against
    ''' the window by walking it as a chain of short chords through GetLBIntersect. Window mode
    ''' gives up at the first chord not wholly inside; crossing mode selects at the first chord that
    ''' touches. Selected and LastSel are written only when the arc passes.
    ''' </summary>
    Public Sub FindPickArc(ByRef gObj As GeometryEntity, ByVal eCount As Integer, ByVal selCrossing As Boolean,
                           ByVal selState As Boolean, ByRef LastSel As Integer)
        Dim Sa As Single
        Dim iIncrement As Single
        Dim iSweep As Double
        Dim dAngle, R1 As Double
        Dim Radius As Single
        Dim iObj As GeometryEntity
        Dim I1, I2 As dPoint
        Dim nObj As Integer
        Dim pt2 As dPoint
        'Initialize
        Sa = gObj.StartAngle
        iSweep = gObj.SweepAngle
        R1 = gObj.StartRadius
        ' Holds the change in radius over the whole sweep, not a radius.
        Radius = gObj.EndRadius - R1
        ' Scratch Feed entity that carries each chord's endpoints into GetLBIntersect.
        iObj = New GeometryEntity(entType.Feed, ZeroPt, New dPoint, New dPoint, 0, 0, -1)
        'Inc. angle based on current view
        iIncrement = Math.Abs(2 * ArcCosine((R1 - VP.PixelScale * 0.5) / R1))
        ' A zero step would never advance the loop, so it falls back to one degree.
        If iIncrement = 0 Then iIncrement = Math.PI / 180
        ' Clockwise arcs step to decreasing angles; dAngle still grows by the magnitude so the end
        ' test works in both directions.
        If gObj.Type = entType.CWArc Then iIncrement = -iIncrement
        'DXF arcs should be convertible to polyline. The direction is then determined by the start/endpoints.
        iObj.StartPt = gObj.StartPt
        dAngle = 0#
        ' The first pass has dAngle 0, giving a chord from StartPt to the point at the start
        ' angle; a sweep of 0 or less skips the loop and only the closing chord to EndPt is
        ' tested.
        Do Until dAngle >= iSweep
            ' Linear interpolation of the radius: with R1 = 10 and EndRadius = 12, halfway through
            ' the sweep R2 = 11.
            Dim R2 As Double = R1 + Radius * (dAngle / iSweep)
            pt2.X = gObj.Center.X + (Math.Cos(Sa) * R2)
            pt2.Y = gObj.Center.Y + (Math.Sin(Sa) * R2)
            iObj.EndPt = pt2
            nObj = GetLBIntersect(iObj, I1, I2)
            ' In window mode one chord leaving the window already rules the whole arc out.
            If Not selCrossing And nObj <> 3 Then Exit Sub 'No need to continue checking quadrants
            If selCrossing And nObj > 0 Then
                'Segment is intersected by boundary
                gObj.Selected = selState
                LastSel = eCount
                Exit Sub
            End If
            iObj.StartPt = iObj.EndPt
            dAngle += Math.Abs(iIncrement)
            Sa += iIncrement
        Loop
        ' The stepped points rarely land exactly on the end, so a last chord always closes onto
        ' EndPt and the checks below judge it.
        iObj.EndPt = gObj.EndPt
        nObj = GetLBIntersect(iObj, I1, I2)
        If selCrossing Then
            If nObj > 0 Then
                'Segment is intersected by boundary
                gObj.Selected = selState
                LastSel = eCount
            End If
        Else
            If nObj = 3 Then
                'Segment is intersected by boundary
                gObj.Selected = selState
                LastSel = eCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inclusive test against SectionM and SectionP, so a point on an edge counts as inside, unlike
    ''' GetLBIntersect's strict endpoint test.
    ''' </summary>
    Private Function PointInBoundary(ByVal Pt1 As dPoint) As Boolean
        'Check if Pt is inside boundary
        If Pt1.X < SectionM.X Or Pt1.X > SectionP.X Then Return False
        If Pt1.Y < SectionM.Y Or Pt1.Y > SectionP.Y Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Gets the number of intersections of an entity with a specified rectangle
    ''' </summary>
    ''' <param name="iObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLBIntersect(ByVal iObj As GeometryEntity, ByRef I1 As dPoint, ByRef I2 As dPoint) As Integer
        'SectionM and SectionP must be set to the bounding rect
        Dim aLine As GeometryEntity
        ' Room for five hits though only four edges are tested; a segment through a corner can be
        ' counted on both edges meeting there.
        Dim aPt(4) As dPoint
        Dim ePt As dPoint
        Dim bIntersect As Integer
        Dim n As Integer
        'Start point
        n = 0
        ePt = iObj.StartPt
        If (ePt.X > SectionM.X And ePt.X < SectionP.X And ePt.Y > SectionM.Y And ePt.Y < SectionP.Y) Then n += 1
        ' The result is a bit code: 1 when the start point is strictly inside, plus 2 when the end
        ' point is; points on an edge count as outside.
        bIntersect = n
        'End Point
        n = 0
        ePt = iObj.EndPt
        If (ePt.X > SectionM.X And ePt.X < SectionP.X And ePt.Y > SectionM.Y And ePt.Y < SectionP.Y) Then n += 1
        bIntersect += (n * 2)
        n = 0
        'Left
        aLine.StartPt = SectionM
        aLine.EndPt.X = SectionM.X
        aLine.EndPt.Y = SectionP.Y
        If LineIntersect(iObj, aLine, ePt) Then
            ' The point from LineIntersect is kept only when it lies on both the entity and the
            ' edge within 0.0002.
            If IsPointOnLine(iObj, ePt, 0.0002) And IsPointOnLine(aLine, ePt, 0.0002) Then
                aPt(n) = ePt
                n += 1
            End If
        End If
        'Top
        aLine.StartPt = aLine.EndPt
        aLine.EndPt = SectionP
        If LineIntersect(iObj, aLine, ePt) Then
            If IsPointOnLine(iObj, ePt, 0.0002) And IsPointOnLine(aLine, ePt, 0.0002) Then
                aPt(n) = ePt
                n += 1
            End If
        End If
        'Right
        aLine.StartPt = aLine.EndPt
        aLine.EndPt.Y = SectionM.Y
        If LineIntersect(iObj, aLine, ePt) Then
            If IsPointOnLine(iObj, ePt, 0.0002) And IsPointOnLine(aLine, ePt, 0.0002) Then
                aPt(n) = ePt
                n += 1
            End If
        End If
        'Bottom
        aLine.StartPt = aLine.EndPt
        aLine.EndPt = SectionM
        If LineIntersect(iObj, aLine, ePt) Then
            If IsPointOnLine(iObj, ePt, 0.0002) And IsPointOnLine(aLine, ePt, 0.0002) Then
                aPt(n) = ePt
                n += 1
            End If
        End If
        ' With fewer than two edge hits the result is just the endpoint bits; a single hit is
        ' still reported in I1 while I2 is left unchanged.
        If n = 0 Then
            'No intersections with the box
            GetLBIntersect = bIntersect
            Exit Function
        ElseIf n = 1 Then
            'Only 1 intersection
            I1 = aPt(0)
            GetLBIntersect = bIntersect
            Exit Function
        End If
        'Determine intersection
        If bIntersect = 0 Then bIntersect = 4 'Intersects both sides of the box
        ' Only the first two stored hits are ordered, the one nearer the start point first.
        If iObj.StartPt.DistanceTo(aPt(0)) < iObj.StartPt.DistanceTo(aPt(1)) Then
            'Point 1 at the start
            I1 = aPt(0)
            I2 = aPt(1)
        Else
            'Point 2 at the start
            I1 = aPt(1)
            I2 = aPt(0)
        End If
        GetLBIntersect = bIntersect
    End Function

    ''' <summary>
    ''' Linear scan of a 1-based array for the smallest distance from iPt to an entity's Center; the
    ''' strict comparison keeps the first of equal candidates, an array holding only slot 0 yields a
    ''' new empty entity, and entity type is not checked.
    ''' </summary>
    Public Function GetNearestCircle(ByVal iPt As dPoint, ByVal tObj() As GeometryEntity) As GeometryEntity
        'Get the circle with its center closest to iPt
        Dim i, n As Integer
        Dim dist As Double
        If UBound(tObj) = 0 Then Return New GeometryEntity()
        n = 1
        dist = iPt.DistanceTo(tObj(1).Center)
        For i = 1 To UBound(tObj)
            If iPt.DistanceTo(tObj(i).Center) < dist Then
                n = i
                dist = iPt.DistanceTo(tObj(i).Center)
            End If
        Next i
        Return tObj(n)
    End Function

#Region "Machining profile"

    ''' <summary>
    ''' Walks the profile summing segment lengths until the running total pl reaches iDist, then
    ''' places the point within that segment and returns it with a direction angle and the segment's
    ''' type.
    ''' </summary>
    Public Function GetPointOnProfile(ByVal iFile() As GeometryEntity, ByVal iDist As Double) As dVector
        'Get the direction and coordinates of a point on the
        'profile. iDist = length along the profile
        Dim i As Integer
        Dim pl, dl As Double
        Dim a1 As Double
        Dim iObj As GeometryEntity
        pl = 0.0#
        For i = 1 To UBound(iFile)
            iObj = iFile(i)
            dl = iObj.Length
            pl = pl + dl
            ' The 0.0001 tolerance lets a distance just past a joint resolve to the earlier
            ' segment.
            If iDist - pl < 0.0001 Then Exit For 'add an error factor
        Next i
        ' Taken when iDist overruns the whole profile or passes a joint by under 0.0001; dl
        ' becomes the segment length plus the overrun, measured from that segment's start.
        If iDist > pl Then
            'point beyond this segment
            dl = dl + Math.Abs(iDist - pl)
            Select Case iObj.Type
                Case entType.Rapid, entType.Feed
                    GetPointOnProfile.Pt = GetPointOnLine(iObj.StartPt, iObj.EndPt, dl)
                    ' Lines report their own angle plus 90 degrees, CW arcs the radial angle from
                    ' the centre, CCW arcs that radial angle turned by 180 degrees.
                    a1 = GetAngle(iObj.StartPt, iObj.EndPt) + Math.PI / 2
                Case entType.CWArc
                    GetPointOnProfile.Pt = GetPointOnArc(iObj, dl)
                    a1 = GetAngle(iObj.Center, GetPointOnProfile.Pt)
                Case entType.CCWArc
                    GetPointOnProfile.Pt = GetPointOnArc(iObj, dl)
                    a1 = GetAngle(iObj.Center, GetPointOnProfile.Pt) + Math.PI
            End Select
            ' A single subtraction brings the angle back under 2π; negative angles are left as
            ' they are.
            If a1 > 2 * Math.PI Then a1 -= 2 * Math.PI
            GetPointOnProfile.dDir = a1
            GetPointOnProfile.gType = iObj.Type
            Exit Function
        Else
            ' Distance into the found segment: lengths 3 and 4 with iDist 5 stop on the second
            ' segment with pl 7, so dl = 4 − 2 = 2.
            dl = dl - Math.Abs(iDist - pl)
            Select Case iObj.Type
                Case entType.Rapid, entType.Feed
                    GetPointOnProfile.Pt = GetPointOnLine(iObj.StartPt, iObj.EndPt, dl)
                    a1 = GetAngle(iObj.StartPt, iObj.EndPt) + Math.PI / 2
                Case entType.CWArc
                    GetPointOnProfile.Pt = GetPointOnArc(iObj, dl)
                    a1 = GetAngle(iObj.Center, GetPointOnProfile.Pt)
                Case entType.CCWArc
                    GetPointOnProfile.Pt = GetPointOnArc(iObj, dl)
                    a1 = GetAngle(iObj.Center, GetPointOnProfile.Pt) + Math.PI
            End Select
            If a1 > 2 * Math.PI Then a1 -= 2 * Math.PI
            GetPointOnProfile.gType = iObj.Type
            GetPointOnProfile.dDir = a1
        End If
    End Function

    ''' <summary>
    ''' Same walk as the public version, but it hands back the segment found through gObj, returns
    ''' only the point, and clamps an overrun to the profile's final end point instead of extending
    ''' past it.
    ''' </summary>
    Private Function GetPointOnProfile(ByVal iFile() As GeometryEntity, ByVal iDist As Double, ByRef gObj As GeometryEntity) As dPoint
        'Get the direction and coordinates of a point on the
        'profile. iDist = length along the profile
        Dim i As Integer
        Dim pl, dl As Double
        pl = 0.0#
        For i = 1 To UBound(iFile)
            gObj = iFile(i)
            dl = gObj.Length
            pl = pl + dl
            If iDist - pl < 0.0001 Then Exit For 'add an error factor
        Next i
        If iDist > pl Then
            'point beyond this segment
            Return iFile(UBound(iFile)).EndPt
        Else
            dl = dl - Math.Abs(iDist - pl)
            Select Case gObj.Type
                Case entType.Rapid, entType.Feed
                    GetPointOnProfile = GetPointOnLine(gObj.StartPt, gObj.EndPt, dl)
                Case entType.CWArc, entType.CCWArc
                    GetPointOnProfile = GetPointOnArc(gObj, dl)
            End Select
        End If
    End Function
#End Region

    ''' <summary>
    ''' Find closest entity to screen co-ordinates (X,Y) within VP.PickDistance
    ''' </summary>
    ''' <param name="pPoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindPickEntity(ByVal pPoint As dPoint) As Integer

        Dim i As Integer
        Dim pd As Double
        ' A value of −1 marks that no candidate has been measured yet.
        Dim tDist As Double = -1
        Dim iObj As GeometryEntity
        Dim ePick As Integer = 0

        pd = 0

        For i = 1 To UBound(gFile)
            iObj = gFile(i)
            If Not DXFLayers(iObj.Layer).Enable Then Continue For 'Skip this entity
            Select Case iObj.Type
                Case entType.Point
                    pd = iObj.StartPt.DistanceTo(pPoint)
                    ' A point within pick distance is returned at once, ahead of any closer line
                    ' or arc; PickDistance is divided by VP.Scale before comparing with drawing
                    ' distances.
                    If pd <= PREFS.PickDistance / VP.Scale Then Return i
                Case entType.Rapid, entType.Feed
                    pd = GetClosestDistL(iObj, pPoint)
                Case entType.CWArc, entType.CCWArc
                    pd = GetClosestDistA(iObj, pPoint)
            End Select
            If tDist < 0 Then
                tDist = pd 'Set intial value
                ePick = i
            Else
                ' The <= comparison lets the later of equally distant entities win.
                If pd <= tDist Then
                    tDist = pd
                    ePick = i
                End If
            End If
        Next
        ' When no enabled entity was seen, tDist is still −1 and passes this test, so ePick's
        ' starting value 0 is returned.
        If tDist <= PREFS.PickDistance / VP.Scale Then Return ePick Else Return -1

    End Function

    ''' <summary>
    ''' Like FindPickEntity without the distance limit or the point shortcut: returns the index of
    ''' the closest enabled entity, by default among selected ones only, and its distance through
    ''' nearDist; with no candidate both come back as −1.
    ''' </summary>
    Public Function FindNearestEntity(ByVal iFile() As GeometryEntity, ByVal pPoint As dPoint, _
                                      Optional ByRef nearDist As Double = 0, Optional ByVal SelectedOnly As Boolean = True) As Integer

        Dim i, nearEnt As Integer
        Dim pd As Double
        Dim tDist As Double = -1
        Dim iObj As GeometryEntity

        pd = 0 : nearEnt = -1
        For i = 1 To UBound(iFile)
            If SelectedOnly Then
                If Not iFile(i).Selected Then Continue For 'Skip this entity
            End If
            iObj = iFile(i)
            If Not DXFLayers(iObj.Layer).Enable Then Continue For 'Skip this entity
            Select Case iObj.Type
                Case entType.Point
                    pd = iObj.StartPt.DistanceTo(pPoint)
                Case entType.Rapid, entType.Feed
                    pd = GetClosestDistL(iObj, pPoint)
                Case entType.CWArc, entType.CCWArc
                    pd = GetClosestDistA(iObj, pPoint)
            End Select
            If tDist < 0 Then
                tDist = pd 'Set inital value
                nearEnt = i
            Else
                If pd <= tDist Then
                    tDist = pd
                    nearEnt = i
                End If
            End If
        Next
        nearDist = tDist
        Return nearEnt

    End Function

    ''' <summary>
    ''' Smallest distance from any vertex of chain iFile1 to chain iFile2, treating iFile1 as
    ''' connected so its vertices are the first start point plus every end point; an empty chain on
    ''' either side gives 0.
    ''' </summary>
    Public Function GetChainsClosestDistance(ByVal iFile1() As GeometryEntity, ByVal iFile2() As GeometryEntity) As Double
        Dim i As Integer
        Dim tDist1, tDist As Double
        tDist = 0
        If UBound(iFile1) = 0 Then Return 0
        If UBound(iFile2) = 0 Then Return 0
        For i = 1 To UBound(iFile1)
            If i = 1 Then
                tDist = GetClosestDistance(iFile2, iFile1(i).StartPt)
                tDist1 = GetClosestDistance(iFile2, iFile1(i).EndPt)
                If tDist < tDist1 Then tDist1 = tDist
            Else
                tDist1 = GetClosestDistance(iFile2, iFile1(i).EndPt)
            End If
            If i = 1 Then
                tDist = tDist1
            Else
                If tDist1 < tDist Then tDist = tDist1
            End If
        Next
        Return tDist
    End Function

    ''' <summary>
    ''' Minimum of the line and arc distances from iPt over every entity; an array holding only slot
    ''' 0 returns 0.
    ''' </summary>
    Public Function GetClosestDistance(ByVal iFile() As GeometryEntity, ByVal iPt As dPoint) As Double
        Dim i As Integer
        Dim tDist1, tDist As Double
        If UBound(iFile) = 0 Then Return 0
        tDist = 0
        For i = 1 To UBound(iFile)
            If iFile(i).IsLine Then
                tDist1 = GetClosestDistL(iFile(i), iPt)
            ElseIf iFile(i).IsArc Then
                tDist1 = GetClosestDistA(iFile(i), iPt)
            End If
            If i = 1 Then
                tDist = tDist1
            Else
                If tDist1 < tDist Then tDist = tDist1
            End If
        Next
        Return tDist
    End Function

    ''' <summary>
    ''' Distance from dP to a segment: to the perpendicular foot from PointPerp when it falls on the
    ''' segment within 0.0002, otherwise to the nearer endpoint.
    ''' </summary>
    Public Function GetClosestDistL(ByVal iLine As GeometryEntity, ByVal dP As dPoint) As Double
        Dim Pp As dPoint
        Dim dDistS, dDistE As Double
        Pp = PointPerp(iLine, dP)
        If IsPointOnLine(iLine, Pp, 0.0002) Then
            Return dP.DistanceTo(Pp)
        Else
            'Find the closest endpoint
            dDistS = iLine.StartPt.DistanceTo(dP)
            dDistE = iLine.EndPt.DistanceTo(dP)
            If dDistS <= dDistE Then
                Return dDistS
            Else
                Return dDistE
            End If
        End If
    End Function

    Public Function GetPerpDistanceL(ByVal iLine As GeometryEntity, ByVal dP As dPoint) As Double
        'Doesn't take endpoints into consideration
        Dim Pp As dPoint
        Pp = PointPerp(iLine, dP)
        Return dP.DistanceTo(Pp)
    End Function

    ''' <summary>
    ''' Inside the sweep the distance is radial, using the radius at that angle so spiral arcs work;
    ''' outside it, the nearer endpoint. Example: centre (0,0), radius 5 and point (0,8) within the
    ''' sweep give 3.
    ''' </summary>
    Public Function GetClosestDistA(ByVal gObj As GeometryEntity, ByVal iPt As dPoint) As Double
        Dim dAngle, dDistS, dDistE As Double
        'Included angle from cp
        dAngle = GetAngle(gObj.Center, iPt)
        If gObj.WithinSweep(dAngle) Then
            Return Math.Abs(gObj.Center.DistanceTo(iPt) - gObj.Radius(dAngle))
        Else
            'Closest endpoint
            dDistS = gObj.StartPt.DistanceTo(iPt)
            dDistE = gObj.EndPt.DistanceTo(iPt)
            If dDistS <= dDistE Then
                Return dDistS
            Else
                Return dDistE
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the perpendicular bisector of chord dl, starting at its midpoint and turned by (dy,
    ''' −dx), and intersects it with arc gObj through GetLAIntersect. Only a result of 1 gives a
    ''' distance, the nearer of I1 and I2 from the midpoint; every other result gives 0. Example:
    ''' chord (0,0)-(4,0) gives a bisector from (2,0) towards (2,−4).
    ''' </summary>
    Public Function GetChordalDistance(ByVal gObj As GeometryEntity, ByVal dl As GeometryEntity) As Double
        'Returns the distance to the center of the arc if a chord passes through it
        Dim cL As GeometryEntity
        Dim I1, I2 As dPoint
        Dim n As Integer
        'Chordal line
        cL.StartPt.X = (dl.StartPt.X + dl.EndPt.X) / 2
        cL.StartPt.Y = (dl.StartPt.Y + dl.EndPt.Y) / 2
        cL.EndPt.X = cL.StartPt.X + (dl.EndPt.Y - dl.StartPt.Y)
        cL.EndPt.Y = cL.StartPt.Y + (dl.StartPt.X - dl.EndPt.X)
        n = GetLAIntersect(cL, gObj, I1, I2)
        If n = 1 Then
            'Found an intersection
            Dim d1, d2 As Double
            d1 = cL.StartPt.DistanceTo(I1)
            d2 = cL.StartPt.DistanceTo(I2)
            If d1 < d2 Then
                Return d1
            Else
                Return d2
            End If
        ElseIf n = 2 Then
            Return 0.0#
        Else
            Return 0.0#
        End If

    End Function

    ''' <summary>
    ''' Clears Selected on every entity of iFile, passed ByRef, sets it again on those the search
    ''' circle reaches, and gathers them into a 1-based result array.
    ''' </summary>
    Public Function GetNearestEntities(ByRef iFile() As GeometryEntity, ByVal iPt As dPoint, _
                                       ByVal iRadius As Double) As GeometryEntity()
        'This function determines all entities that fall within the search radius
        'If the circle from the mouse click intersects an entity, the entity is selected.
        Dim i, n As Integer
        Dim d1, d2 As Double
        Dim [cObj](0) As GeometryEntity
        n = 0
        For i = 1 To UBound(iFile)
            If i = UBound(iFile) Then
                Debug.WriteLine("break...")
            End If
            iFile(i).Selected = False
            If iFile(i).IsLine Then
                'Both distances < than the line length
                d1 = iFile(i).StartPt.DistanceTo(iPt)
                d2 = iFile(i).EndPt.DistanceTo(iPt)
                ' Ellipse test with the endpoints as foci: the path through iPt may exceed the
                ' segment length by at most iRadius. For (0,0)-(10,0) and iRadius 1, (5,2) sums
                ' about 10.77 and is taken, while (5,3) sums about 11.66 and is not.
                If d1 + d2 <= iFile(i).StartPt.DistanceTo(iFile(i).EndPt) + iRadius Then
                    n += 1
                    ' The array grows in steps of 50, so it can end with up to 50 unfilled slots
                    ' after the last match; the first match raises its upper bound to 51.
                    If n > UBound([cObj]) Then ReDim Preserve [cObj](n + 50)
                    [cObj](n) = iFile(i)
                    iFile(i).Selected = True
                End If
            ElseIf iFile(i).IsArc Then
                d1 = iFile(i).Center.DistanceTo(iPt)
                ' An arc passes when its centre lies within iRadius, when the distance from the
                ' centre is within iRadius of either radius, or when it falls between the two
                ' radii; the sweep angle is not checked, so the whole circle or ring counts.
                If d1 <= iRadius Or _
                    Math.Abs(d1 - iFile(i).StartRadius) <= iRadius Or _
                    Math.Abs(d1 - iFile(i).EndRadius) <= iRadius Or _
                    (d1 >= iFile(i).StartRadius And d1 <= iFile(i).EndRadius) Or _
                    (d1 >= iFile(i).EndRadius And d1 <= iFile(i).StartRadius) Then
                    n += 1
                    If n > UBound([cObj]) Then ReDim Preserve [cObj](n + 50)
                    [cObj](n) = iFile(i)
                    iFile(i).Selected = True
                End If
            End If
        Next
        Return [cObj]
    End Function

End Module
