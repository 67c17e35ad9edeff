''' <summary>
''' Builds arrays of GeometryEntity outlines: closed slot profiles around a straight line or an arc,
''' dimension annotations (horizontal, vertical, parallel, radius or diameter, and angle), and small
''' arrowhead triangles. Each builder reads its sizes from CurCFG and PREFS and fills a local array
''' through AddEntity and CopyGeometry while keeping a running count. It then trims the array to
''' that count with ReDim Preserve before returning it. Picked input comes from the shared PPoints,
''' NPoints, PObj and gFile. Each outline is tagged with the CommandGroup that NewCommandGroup opens
''' just before it is built, and the dimension builder uses the two arrow builders for its
''' arrowheads.
''' </summary>
Module modGeometryShapes

    Public Function CreateStraightSlotGeometry(ByVal iPt1 As dPoint, ByVal iPt2 As dPoint) As GeometryEntity()
        Dim mEnts(0) As GeometryEntity
        Dim nCnt As Integer = 0
        Dim mLine As New GeometryEntity(entType.Feed, iPt1, iPt2, Nothing)

        Dim mLine1 As GeometryEntity = mLine
        Dim mEndLeft, mEndRight, mArcCTop, mArcLeft, mArcCBot, mArcRight As GeometryEntity
        Dim EndRad As Double
        Dim d As Double
        EndRad = SketchNC.CurCFG.StraightSlotEndRadius
        ' d is the distance from the centre line to each side wall, and every offset below is d or
        ' d - EndRad.
        d = CurCFG.StraightSlotWidth / 2

        ' The end radius never exceeds half the width: with a width of 10 (d = 5), a configured
        ' radius of 8 is cut to 5, which gives a full semicircular end.
        If EndRad > d Then EndRad = d
        ' A SQUARE end type or a configured radius of zero or less forces EndRad to 0, so both
        ' caps become straight lines across the slot.
        If CurCFG.StraightSlotEndType = SlotEndType.SQUARE Or CurCFG.StraightSlotEndRadius <= 0 Then EndRad = 0

        ' With SLOT_END_END the picked points are the slot's extreme ends, and mLine1 is moved in
        ' by EndRad at each end to mark where the straight walls stop. Otherwise the picked points
        ' are where the walls stop, and mLine is pushed out by EndRad. Example: points at X 0 and
        ' 50 with EndRad 2 give walls from 2 to 48 and ends at 0 and 50, or walls from 0 to 50 and
        ' ends at -2 and 52.
        If CurCFG.StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
            mLine1.StartPt = GetPointOnLine(mLine, EndRad)
            mLine1.EndPt = GetPointOnLine(mLine, mLine.Length - EndRad)
        Else
            mLine.StartPt = GetPointOnLine(mLine1, -EndRad)
            mLine.EndPt = GetPointOnLine(mLine1, mLine1.Length + EndRad)
        End If
        ' The walls are mLine1 offset by +d and -d, and the +d wall is the one traced first.
        mEndLeft = OffsetEntity(mLine1, d)
        mEndRight = OffsetEntity(mLine1, -d)
        ' The helpers are only computed when EndRad < d and are only read in the third cap case.
        ' Corner centres lie on mLine1 offset by d - EndRad, and the flat part of each cap ends on
        ' mLine offset by the same amount. Example: d 5 and EndRad 2 put the centres 3 off the
        ' centre line, giving corner arcs of radius 2 and a flat part 6 long.
        If EndRad >= d Then
            'do nothing; mEndLeft and mEndRight are the end points of the slot
        Else
            mArcCTop = OffsetEntity(mLine1, d - EndRad)
            mArcCBot = OffsetEntity(mLine1, -(d - EndRad))
            mArcLeft = OffsetEntity(mLine, d - EndRad)
            mArcRight = OffsetEntity(mLine, -(d - EndRad))
        End If

        'left side and top
        NewCommandGroup()
        ' Every entity of the slot carries the CommandGroup opened just above, so the outline
        ' stays one group.
        AddEntity(mEnts,
                  New GeometryEntity(entType.Feed, mEndLeft.StartPt, mEndLeft.EndPt, Nothing, 0, CommandGroup),
                   nCnt)
        ' The far cap has three cases. EndRad 0 gives a straight line between the wall ends.
        ' EndRad equal to d within 0.0001 gives one clockwise half circle centred midway between
        ' the wall ends. Anything in between gives a corner arc, a flat part and a second corner
        ' arc.
        If EndRad = 0 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mEndLeft.EndPt, mEndRight.EndPt, Nothing, 0, CommandGroup),
                       nCnt)
        ElseIf Math.Abs(EndRad - d) < 0.0001 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndLeft.EndPt, mEndRight.EndPt, GetLineMidPoint(mEndLeft.EndPt, mEndRight.EndPt), 0, CommandGroup),
                       nCnt)
        Else
            ' The rounded-corner cap runs clockwise from the first wall's end around the mArcCTop
            ' centre to the flat part. It then crosses the flat part and turns clockwise around
            ' the mArcCBot centre onto the second wall's end.
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndLeft.EndPt, mArcLeft.EndPt, mArcCTop.EndPt, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mArcLeft.EndPt, mArcRight.EndPt, Nothing, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mArcRight.EndPt, mEndRight.EndPt, mArcCBot.EndPt, 0, CommandGroup),
                       nCnt)
        End If

        'right and bottom
        AddEntity(mEnts,
                  New GeometryEntity(entType.Feed, mEndRight.EndPt, mEndRight.StartPt, Nothing, 0, CommandGroup),
                   nCnt)
        ' The second wall is walked from its end back to its start. The near cap then runs from
        ' the second wall's start to the first wall's start, closing the loop where it began. Its
        ' three cases mirror the far cap but use the StartPt of each offset line.
        If EndRad = 0 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mEndRight.StartPt, mEndLeft.StartPt, Nothing, 0, CommandGroup),
                       nCnt)
        ElseIf Math.Abs(EndRad - d) < 0.0001 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndRight.StartPt, mEndLeft.StartPt, GetLineMidPoint(mEndLeft.StartPt, mEndRight.StartPt), 0, CommandGroup),
                       nCnt)
        Else
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndRight.StartPt, mArcRight.StartPt, mArcCBot.StartPt, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mArcRight.StartPt, mArcLeft.StartPt, Nothing, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mArcLeft.StartPt, mEndLeft.StartPt, mArcCTop.StartPt, 0, CommandGroup),
                       nCnt)
        End If
        ' nCnt, passed to every AddEntity call, becomes the upper bound, so the returned array
        ' ends at the last added entity.
        ReDim Preserve mEnts(nCnt)

        Return mEnts

    End Function

    ''' <summary>
    ''' Builds the same closed slot outline as the straight slot, but around the arc iArc. The walls
    ''' are drawn as arcs about iArc.Center, and the end caps are built as in the straight case.
    ''' iArc is passed ByRef and its EndPt is first recomputed from Center, EndAngle and
    ''' StartRadius, so this call changes the caller's arc.
    ''' </summary>
    Public Function CreateCircularSlotGeometry(ByRef iArc As GeometryEntity) As GeometryEntity()
        Dim mEnts(0) As GeometryEntity
        Dim nCnt As Integer = 0
        iArc.EndPt = GetPointAtAngle(iArc.Center, iArc.EndAngle, iArc.StartRadius)
        ' mArc and mArc1 are both built from iArc after its EndPt is recomputed, so both start
        ' from the recomputed end point.
        Dim mArc As New GeometryEntity(iArc)

        Dim mArc1 As New GeometryEntity(iArc)
        Dim mEndInner, mEndOuter, mArcCInner, mArcLeft, mArcCOuter, mArcRight As GeometryEntity
        Dim EndRad As Double
        Dim d As Double
        EndRad = SketchNC.CurCFG.CircularSlotEndRadius
        d = CurCFG.CircularSlotWidth / 2

        ' The end radius is clamped to half the width, and a SQUARE end type or a non-positive
        ' configured radius sets it to 0, exactly as for the straight slot.
        If EndRad > d Then EndRad = d
        If CurCFG.CircularSlotEndType = SlotEndType.SQUARE Or CurCFG.CircularSlotEndRadius <= 0 Then EndRad = 0

        ' With SLOT_END_END, mArc1 is shortened by EndRad at each end. Otherwise mArc is
        ' lengthened by EndRad at each end, with the negative distance reaching back past the
        ' start. The distances are measured with GetPointOnArc, so they run along the arc rather
        ' than in a straight line.
        If CurCFG.CircularSlotEndRefPoint = SlotEndRefPoint.SLOT_END_END Then
            mArc1.StartPt = GetPointOnArc(mArc, EndRad)
            mArc1.EndPt = GetPointOnArc(mArc, mArc.Length - EndRad)
        Else
            mArc.StartPt = GetPointOnArc(mArc1, -EndRad)
            mArc.EndPt = GetPointOnArc(mArc1, mArc1.Length + EndRad)
        End If

        ' The two walls are mArc1 offset by +d and -d, and both are later drawn as arcs about
        ' iArc.Center.
        mEndInner = OffsetEntity(mArc1, d)
        mEndOuter = OffsetEntity(mArc1, -d)
        ' The corner helpers are made only for 0 < EndRad < d, which is the case that uses them.
        ' The flat part of each cap ends on mArc offset by d - EndRad.
        If EndRad > 0 And EndRad < d Then
            Dim mTest As New GeometryEntity(entType.Feed, mEndInner.EndPt, mEndOuter.EndPt, Nothing, 0, Nothing)
            mArcCInner = OffsetEntity(mArc1, d - EndRad)
            mArcCOuter = OffsetEntity(mArc1, -(d - EndRad))
            mArcLeft = OffsetEntity(mArc, d - EndRad)
            mArcRight = OffsetEntity(mArc, -(d - EndRad))
        End If

        NewCommandGroup()
        ' The +d wall is drawn clockwise from its start to its end, and the -d wall later
        ' counter-clockwise from its end back to its start, so the loop keeps one direction of
        ' travel.
        AddEntity(mEnts,
                  New GeometryEntity(entType.CWArc, mEndInner.StartPt, mEndInner.EndPt, iArc.Center, 0, CommandGroup),
                   nCnt)
        ' The cap at the arc's end point uses the same three cases as the straight slot, with a
        ' half circle centred midway between the wall ends when EndRad matches d within 0.0001.
        If EndRad = 0 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mEndInner.EndPt, mEndOuter.EndPt, Nothing, 0, CommandGroup),
                       nCnt)
        ElseIf Math.Abs(EndRad - d) < 0.0001 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndInner.EndPt, mEndOuter.EndPt,
                                         GetLineMidPoint(mEndInner.EndPt, mEndOuter.EndPt),
                                         0, CommandGroup),
                       nCnt)
        Else
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndInner.EndPt, mArcLeft.EndPt, mArcCInner.EndPt, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mArcLeft.EndPt, mArcRight.EndPt, Nothing, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mArcRight.EndPt, mEndOuter.EndPt, mArcCOuter.EndPt, 0, CommandGroup),
                       nCnt)
        End If

        AddEntity(mEnts,
                  New GeometryEntity(entType.CCWArc, mEndOuter.EndPt, mEndOuter.StartPt, iArc.Center, 0, CommandGroup),
                   nCnt)
        ' The cap at the arc's start point closes the loop back to the first wall's start point.
        If EndRad = 0 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mEndOuter.StartPt, mEndInner.StartPt, Nothing, 0, CommandGroup),
                       nCnt)
        ElseIf Math.Abs(EndRad - d) < 0.0001 Then
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndOuter.StartPt, mEndInner.StartPt,
                                         GetLineMidPoint(mEndInner.StartPt, mEndOuter.StartPt),
                                         0, CommandGroup),
                       nCnt)
        Else
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mEndOuter.StartPt, mArcRight.StartPt, mArcCOuter.StartPt, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.Feed, mArcRight.StartPt, mArcLeft.StartPt, Nothing, 0, CommandGroup),
                       nCnt)
            AddEntity(mEnts,
                      New GeometryEntity(entType.CWArc, mArcLeft.StartPt, mEndInner.StartPt, mArcCInner.StartPt, 0, CommandGroup),
                       nCnt)
        End If
        ReDim Preserve mEnts(nCnt)

        Return mEnts
    End Function

    ''' <summary>
    ''' Builds a dimension of type dType from the picked points in PPoints and the cursor point mP,
    ''' which places the dimension line and the text. Radius, diameter and angle dimensions also
    ''' branch on NPoints. Text is made by loading dim.chr and stroking a TextObject into entities,
    ''' which are then rotated and shifted into place.
    ''' </summary>
    Public Function CreateDimensionGeometry(ByVal mP As dPoint, ByVal dType As dimType) As GeometryEntity()
        Dim mPt1, mPt2, mPt3, mTmp, mPt As dPoint
        Dim mEnts(), dObj() As GeometryEntity
        Dim mArc As GeometryEntity
        Dim mExt As dExtents
        Dim mCen, mTxt, mp4 As dPoint
        Dim dA, dL, dW, dD As Double
        Dim bInside As Boolean
        Dim mL, mL1, mL2, mL3, mW As GeometryEntity
        Dim vText As TextObject = Nothing
        Dim dimFormat As String = "###0.000"
        Dim dimFormat1 As String = "####0.0000"
        Dim nCnt As Integer = 0
        Dim lCG As Integer
        Dim lColor As Long
        Dim dPrec As Double
        Dim bRegen As Boolean

        dPrec = PREFS.DimensionPrecisionLinear

        ' Picks the number format for lengths from the linear precision preference, and any
        ' unlisted value falls back to three decimals. Example: 0.01 selects "#####0.00", so
        ' 12.3456 prints as 12.35. The 0.0001 pattern has no 0 before the point, so a value under
        ' 1 prints as, for example, .5000.
        If dPrec = "1.0" Then
            dimFormat1 = "######0"
        ElseIf dPrec = "0.1" Then
            dimFormat1 = "#####0.0"
        ElseIf dPrec = "0.01" Then
            dimFormat1 = "#####0.00"
        ElseIf dPrec = "0.001" Then
            dimFormat1 = "#####0.000"
        ElseIf dPrec = "0.0001" Then
            dimFormat1 = "#####.0000"
        ElseIf dPrec = "0.00001" Then
            dimFormat1 = "#####0.00000"
        Else
            dimFormat1 = "#####0.000"
        End If
        ' Angles use the same mapping from the angle precision preference, but there is no
        ' five-decimal choice, and unmatched values also give three decimals.
        dPrec = PREFS.DimensionPrecisionAngle
        If dPrec = "1.0" Then
            dimFormat = "######0"
        ElseIf dPrec = "0.1" Then
            dimFormat = "#####0.0"
        ElseIf dPrec = "0.01" Then
            dimFormat = "#####0.00"
        ElseIf dPrec = "0.001" Then
            dimFormat = "#####0.000"
        ElseIf dPrec = "0.0001" Then
            dimFormat = "#####.0000"
        Else
            dimFormat = "#####0.000"
        End If

        ' dL, the arrow length, sets how far extension lines stand off from their points and run
        ' past the dimension line. dW, the arrow width, is reused as the text height and as the
        ' gap around text.
        dL = CurCFG.LeadArrowLength
        dW = CurCFG.LeadArrowWidth
        nCnt = 0
        ReDim dObj(0)
        ' The group is saved in lCG because CreateLeaderArrowGeometry opens groups of its own, and
        ' the final loop puts every entity back into lCG.
        NewCommandGroup()
        lCG = CommandGroup

        Select Case dType
            Case dimType.Horizontal
                ' The points are ordered so mPt1 is the left one, because the placement tests
                ' below compare mP.X against mPt1.X and mPt2.X in that order.
                If PPoints(1).X < PPoints(2).X Then
                    mPt1 = PPoints(1)
                    mPt2 = PPoints(2)
                Else
                    mPt1 = PPoints(2)
                    mPt2 = PPoints(1)
                End If
                ' Each extension line is vertical at its point's X. It starts dL from the point on
                ' mP's side and ends dL beyond mP.Y. Example: point (0,0), mP.Y 10 and dL 0.1 give
                ' a line from (0,0.1) to (0,10.1).
                If mP.Y > mPt1.Y Then
                    mL1 = New GeometryEntity(entType.Feed, New dPoint(mPt1.X, mPt1.Y + dL), New dPoint(mPt1.X, mP.Y + dL), Nothing)
                Else
                    mL1 = New GeometryEntity(entType.Feed, New dPoint(mPt1.X, mPt1.Y - dL), New dPoint(mPt1.X, mP.Y - dL), Nothing)
                End If
                If mP.Y > mPt2.Y Then
                    mL2 = New GeometryEntity(entType.Feed, New dPoint(mPt2.X, mPt2.Y + dL), New dPoint(mPt2.X, mP.Y + dL), Nothing)
                Else
                    mL2 = New GeometryEntity(entType.Feed, New dPoint(mPt2.X, mPt2.Y - dL), New dPoint(mPt2.X, mP.Y - dL), Nothing)
                End If
                ' mW is the whole dimension line at mP.Y. The printed value is the X difference
                ' times dimScale, so the points' Y values do not affect it.
                mW = New GeometryEntity(entType.Feed, New dPoint(mPt1.X, mP.Y), New dPoint(mPt2.X, mP.Y), Nothing)
                vText.Font = "default_new"
                vText.Height = dW
                vText.Location = New dPoint
                vText.Mirror = 0
                vText.Spacing = 1
                vText.Text = Format(Math.Abs(mPt2.X - mPt1.X) * CurCFG.dimScale, dimFormat1)
                LoadCharacters(AppPath & "\dim.chr")
                mEnts = StringToGeometry(vText)
                mExt = GetExtents(mEnts)
                ' If the cursor is left of both points, the anchor is the extents' pP X at mid
                ' height, placed dW left of mPt1. If it is right of both, the anchor is the
                ' extents' mP X, placed dW right of mPt2. Otherwise the text is centred on mW, and
                ' the shift moves the anchor onto mCen.
                If mP.X < mPt1.X Then
                    mCen = New dPoint(mPt1.X - dW, mP.Y)
                    mTxt = New dPoint(mExt.pP.X, mExt.mP.Y + mExt.Height / 2)
                ElseIf mP.X > mPt2.X Then
                    mCen = New dPoint(mPt2.X + dW, mP.Y)
                    mTxt = New dPoint(mExt.mP.X, mExt.mP.Y + mExt.Height / 2)
                Else
                    mCen = mW.MidPoint
                    mTxt = mExt.MidPoint
                End If
                ShiftGeometry(mEnts, New dPoint(mCen.X - mTxt.X, mCen.Y - mTxt.Y))
                mExt = GetExtents(mEnts)
                CopyGeometry(mEnts, dObj)
                ' nCnt is reset to dObj's upper bound after each copy, so the next AddEntity count
                ' continues after the copied entities.
                nCnt = UBound(dObj)
                ' With the text outside, both arrows run from mW's middle out to the extension
                ' lines. With it inside, each arrow starts half the text width plus dW from the
                ' middle. Example: mW from X 0 to 20, text width 4 and dW 0.5 give arrows from 7.5
                ' to 0 and from 12.5 to 20.
                If mP.X < mPt1.X Or mP.X > mPt2.X Then
                    mL = New GeometryEntity(entType.Feed, New dPoint(mW.MidPoint.X, mP.Y), New dPoint(mPt1.X, mP.Y))
                    mL3 = New GeometryEntity(entType.Feed, New dPoint(mW.MidPoint.X, mP.Y), New dPoint(mPt2.X, mP.Y))
                Else
                    mL = New GeometryEntity(entType.Feed, New dPoint(mW.MidPoint.X - mExt.Width / 2 - dW, mP.Y), New dPoint(mPt1.X, mP.Y))
                    mL3 = New GeometryEntity(entType.Feed, New dPoint(mW.MidPoint.X + mExt.Width / 2 + dW, mP.Y), New dPoint(mPt2.X, mP.Y))
                End If
                ReDim Preserve dObj(nCnt)
                mEnts = CreateLeaderArrowGeometry(mL, False)
                CopyGeometry(mEnts, dObj)
                mEnts = CreateLeaderArrowGeometry(mL3, False)
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
                AddEntity(dObj, mL1, nCnt)
                AddEntity(dObj, mL2, nCnt)
            Case dimType.Vertical
                ' Here mPt1 is the point with the larger Y, and the extension lines run
                ' horizontally at each point's Y, mirroring the horizontal case.
                If PPoints(1).Y > PPoints(2).Y Then
                    mPt1 = PPoints(1)
                    mPt2 = PPoints(2)
                Else
                    mPt1 = PPoints(2)
                    mPt2 = PPoints(1)
                End If
                If mP.X > mPt1.X Then
                    mL1 = New GeometryEntity(entType.Feed, New dPoint(mPt1.X + dL, mPt1.Y), New dPoint(mP.X + dL, mPt1.Y), Nothing)
                Else
                    mL1 = New GeometryEntity(entType.Feed, New dPoint(mPt1.X - dL, mPt1.Y), New dPoint(mP.X - dL, mPt1.Y), Nothing)
                End If
                If mP.X > mPt2.X Then
                    mL2 = New GeometryEntity(entType.Feed, New dPoint(mPt2.X + dL, mPt2.Y), New dPoint(mP.X + dL, mPt2.Y), Nothing)
                Else
                    mL2 = New GeometryEntity(entType.Feed, New dPoint(mPt2.X - dL, mPt2.Y), New dPoint(mP.X - dL, mPt2.Y), Nothing)
                End If
                mW = New GeometryEntity(entType.Feed, New dPoint(mP.X, mPt1.Y), New dPoint(mP.X, mPt2.Y), Nothing)
                vText.Font = "default"
                vText.Height = dW
                vText.Location = New dPoint
                vText.Mirror = 0
                vText.Spacing = 1
                vText.Text = Format(Math.Abs(mPt2.Y - mPt1.Y) * CurCFG.dimScale, dimFormat1)
                LoadCharacters(AppPath & "\dim.chr")
                mEnts = StringToGeometry(vText)
                ' The text is turned 90 or 270 degrees about ZeroPt, depending on which picked
                ' point is higher, before its extents are read, so placement uses the turned
                ' extents.
                If PPoints(1).Y < PPoints(2).Y Then
                    RotateGeometry(mEnts, ZeroPt, 90)
                Else
                    RotateGeometry(mEnts, ZeroPt, 270)
                End If
                mExt = GetExtents(mEnts)
                mCen = mExt.MidPoint
                ' Above mPt1, the text sits dW above it, anchored at mid width on the extents' mP
                ' Y. Below mPt2, it sits dW below, anchored on the pP Y. Otherwise it is centred
                ' on mW.
                If mP.Y > mPt1.Y Then
                    mCen = New dPoint(mP.X, mPt1.Y + dW)
                    mTxt = New dPoint(mExt.mP.X + mExt.Width / 2, mExt.mP.Y)
                ElseIf mP.Y < mPt2.Y Then
                    mCen = New dPoint(mP.X, mPt2.Y - dW)
                    mTxt = New dPoint(mExt.mP.X + mExt.Width / 2, mExt.pP.Y)
                Else
                    mCen = mW.MidPoint
                    mTxt = mExt.MidPoint
                End If
                ShiftGeometry(mEnts, New dPoint(mCen.X - mTxt.X, mCen.Y - mTxt.Y))
                mExt = GetExtents(mEnts)
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
                ' Outside placement draws both arrows from mW's midpoint. Inside placement runs
                ' one arrow from dW past the extents' mP Y to mPt2 and the other from dW past the
                ' pP Y to mPt1.
                If mP.Y > mPt1.Y Or mP.Y < mPt2.Y Then
                    mL = New GeometryEntity(entType.Feed, New dPoint(mP.X, mW.MidPoint.Y), New dPoint(mP.X, mPt1.Y), Nothing)
                    mL3 = New GeometryEntity(entType.Feed, New dPoint(mP.X, mW.MidPoint.Y), New dPoint(mP.X, mPt2.Y), Nothing)
                Else
                    mL = New GeometryEntity(entType.Feed, New dPoint(mP.X, mExt.mP.Y - dW), New dPoint(mP.X, mPt2.Y))
                    mL3 = New GeometryEntity(entType.Feed, New dPoint(mP.X, mExt.pP.Y + dW), New dPoint(mP.X, mPt1.Y))
                End If
                ReDim Preserve dObj(nCnt)
                mEnts = CreateLeaderArrowGeometry(mL, False)
                CopyGeometry(mEnts, dObj)
                mEnts = CreateLeaderArrowGeometry(mL3, False)
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
                AddEntity(dObj, mL1, nCnt)
                AddEntity(dObj, mL2, nCnt)
            ' An aligned dimension measures the straight distance between the two points, with the
            ' dimension line at their angle dA.
            Case dimType.Parallel
                mPt1 = PPoints(1)
                mPt2 = PPoints(2)
                dA = GetAngle(mPt1, mPt2)
                ' bInside records which side of the line from mPt1 to mPt2 the cursor is on. The
                ' extension lines are turned +90 degrees for that side and -90 degrees for the
                ' other, so they grow toward mP.
                bInside = IsLeft(New GeometryEntity(entType.Feed, mPt1, mPt2), mP)
                If bInside Then
                    ' Each extension line first gets a stand-off segment of length dW. It is then
                    ' rebuilt from that segment's end, with a length equal to the distance from
                    ' the picked point to PointPerp of mP on the segment.
                    mL1 = CreateLineAtAngle(mPt1, dA + PI / 2, dW)
                    mTmp = PointPerp(mL1, mP)
                    mL1 = CreateLineAtAngle(mL1.EndPt, dA + PI / 2, mPt1.DistanceTo(mTmp))
                    mL2 = CreateLineAtAngle(mPt2, dA + PI / 2, dW)
                    mTmp = PointPerp(mL2, mP)
                    mL2 = CreateLineAtAngle(mL2.EndPt, dA + PI / 2, mPt2.DistanceTo(mTmp))
                Else
                    mL1 = CreateLineAtAngle(mPt1, dA - PI / 2, dW)
                    mTmp = PointPerp(mL1, mP)
                    mL1 = CreateLineAtAngle(mL1.EndPt, dA - PI / 2, mPt1.DistanceTo(mTmp))
                    mL2 = CreateLineAtAngle(mPt2, dA - PI / 2, dW)
                    mTmp = PointPerp(mL2, mP)
                    mL2 = CreateLineAtAngle(mL2.EndPt, dA - PI / 2, mPt2.DistanceTo(mTmp))
                End If
                ' mW runs between PointPerp(mL1, mP) and PointPerp(mL2, mP), so it crosses both
                ' extension lines.
                mW = New GeometryEntity(entType.Feed, PointPerp(mL1, mP), PointPerp(mL2, mP))
                vText.Font = "default"
                vText.Height = dW
                vText.Location = New dPoint
                vText.Mirror = 0
                vText.Spacing = 1
                vText.Text = Format(mPt1.DistanceTo(mPt2) * CurCFG.dimScale, dimFormat1)
                LoadCharacters(AppPath & "\dim.chr")
                mEnts = StringToGeometry(vText)
                mExt = GetExtents(mEnts)
                ' dD is the gap left in mW for the text: its width plus dW on each side. Example:
                ' text 3 wide with dW 0.5 needs a gap of 4.
                dD = mExt.Width + (2 * dW)
                bRegen = True
                mExt = GetExtents(mEnts)
                ' If mP is past the first extension line, the text goes dL before mW's start; if
                ' it is past the second, dL after its end. The IsLeft test is reversed when
                ' bInside is false. In both cases bRegen is cleared so the arrows are not split
                ' around the text; otherwise the text is centred on mW.
                If (bInside And IsLeft(mL1, mP)) Or
                    (Not bInside And Not IsLeft(mL1, mP)) Then
                    mCen = GetPointOnLine(mW, -dL)
                    mTxt = New dPoint(mExt.pP.X + dW, mExt.MidPoint.Y)
                    bRegen = False
                ElseIf (bInside And Not IsLeft(mL2, mP)) Or
                    (Not bInside And IsLeft(mL2, mP)) Then
                    mCen = GetPointOnLine(mW, mW.Length + dL)
                    mTxt = New dPoint(mExt.mP.X - dW, mExt.MidPoint.Y)
                    bRegen = False
                Else
                    mCen = mW.MidPoint
                    mTxt = mExt.MidPoint
                End If
                ' The radian angle is divided by RadCnvt because RotateGeometry is given degrees, as
                ' the 90 and 270 above show.
                RotateGeometry(mEnts, mTxt, dA / RadCnvt)
                ShiftGeometry(mEnts, New dPoint(mCen.X - mTxt.X, mCen.Y - mTxt.Y))
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
                ' For centred text, each arrow is a piece of mW whose length is half of mW minus
                ' half of dD. It is built from the outer end inward and then reversed, so its
                ' arrowhead lands on the extension line. Example: mW 20 long with dD 4 gives two
                ' pieces 8 long.
                If bRegen Then
                    mL = CreateLineAtAngle(mW.StartPt, dA, mW.Length / 2 - dD / 2)
                    mL = New GeometryEntity(entType.Feed, mL.EndPt, mL.StartPt, Nothing)
                    mL3 = CreateLineAtAngle(mW.EndPt, dA + PI, mW.Length / 2 - dD / 2)
                    mL3 = New GeometryEntity(entType.Feed, mL3.EndPt, mL3.StartPt, Nothing)
                Else
                    mL = New GeometryEntity(entType.Feed, mW.MidPoint, mW.StartPt, Nothing)
                    mL3 = New GeometryEntity(entType.Feed, mW.MidPoint, mW.EndPt, Nothing)
                End If
                ReDim Preserve dObj(nCnt)
                mEnts = CreateLeaderArrowGeometry(mL, False)
                CopyGeometry(mEnts, dObj)
                mEnts = CreateLeaderArrowGeometry(mL3, False)
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
                AddEntity(dObj, mL1, nCnt)
                AddEntity(dObj, mL2, nCnt)
            ' PObj(1) indexes the picked circle or arc in gFile. The leader aims at the circle
            ' along the angle from its centre to a point.
            Case dimType.Radius, dimType.Diameter
                ' With no picked points the leader runs from mP to the circle, and no text is made
                ' because the text block needs NPoints > 0.
                If NPoints = 0 Then 'no points, just mP
                    mArc = gFile(PObj(1))
                    dA = GetAngle(mArc.Center, mP)
                    mPt = GetPointOnCircle(mArc, dA)
                    mL1 = New GeometryEntity(entType.Feed, mP, mPt, Nothing)
                    mEnts = CreateLeaderArrowGeometry(mL1, False)
                    CopyGeometry(mEnts, dObj)
                    nCnt = UBound(dObj)
                ElseIf NPoints = 1 Then 'have 1 point, and mP
                    mPt1 = PPoints(1)
                    mArc = gFile(PObj(1))
                    dA = GetAngle(mArc.Center, mPt1)
                    mPt = GetPointOnCircle(mArc, dA)
                    mL1 = New GeometryEntity(entType.Feed, mPt1, mPt, Nothing)
                    mEnts = CreateLeaderArrowGeometry(mL1, False)
                    CopyGeometry(mEnts, dObj)
                    nCnt = UBound(dObj)
                    mPt = mL1.StartPt
                    mL1 = New GeometryEntity(entType.Feed, mPt, New dPoint(mP.X, mPt.Y), Nothing)
                    AddEntity(dObj, mL1, nCnt)
                ElseIf NPoints = 2 Then
                    mPt1 = PPoints(1)
                    mPt2 = PPoints(2)
                    mArc = gFile(PObj(1))
                    dA = GetAngle(mArc.Center, mPt1)
                    mPt = GetPointOnCircle(mArc, dA)
                    mL1 = New GeometryEntity(entType.Feed, mPt1, mPt, Nothing)
                    mEnts = CreateLeaderArrowGeometry(mL1, False)
                    CopyGeometry(mEnts, dObj)
                    nCnt = UBound(dObj)
                    mPt = mL1.StartPt
                    mL1 = New GeometryEntity(entType.Feed, mPt, New dPoint(mP.X, mPt.Y), Nothing)
                    AddEntity(dObj, mL1, nCnt)
                End If
                If NPoints > 0 Then
                    vText.Font = "default"
                    vText.Height = dW
                    vText.Location = New dPoint
                    vText.Mirror = 0
                    vText.Spacing = 1
                    ' The value is the radius at angle dA times dimScale, doubled for a diameter,
                    ' followed by a space and a suffix character.
                    If dType = dimType.Radius Then
                        vText.Text = Format(mArc.Radius(dA) * CurCFG.dimScale, dimFormat1) & " R"
                    Else
                        vText.Text = Format(mArc.Radius(dA) * 2 * CurCFG.dimScale, dimFormat1) & " @"
                    End If
                    LoadCharacters(AppPath & "\dim.chr")
                    mEnts = StringToGeometry(vText)
                    mExt = GetExtents(mEnts)
                    ' The anchor sits dW outside the extents' mP X when the cursor is right of the
                    ' first point, or outside its pP X when it is left. It is also dW/2 above the
                    ' extents' mP Y. Shifting the anchor onto the shelf's end puts the text dW
                    ' past the shelf.
                    If mP.X > mPt1.X Then
                        mCen = New dPoint(mExt.mP.X - dW, mExt.mP.Y + dW / 2)
                    Else
                        mCen = New dPoint(mExt.pP.X + dW, mExt.mP.Y + dW / 2)
                    End If
                    ShiftGeometry(mEnts, New dPoint(mL1.EndPt.X - mCen.X, mL1.EndPt.Y - mCen.Y))
                    ReDim Preserve dObj(nCnt)
                    CopyGeometry(mEnts, dObj)
                    nCnt = UBound(dObj)
                End If
            Case dimType.Angle
                ' With one picked point, the angle of mP is measured from a horizontal reference
                ' line through it. Both lines run from 10 percent of the distance dD out to dD.
                If NPoints = 1 Then
                    mPt1 = PPoints(1)
                    dD = mPt1.DistanceTo(mP)
                    mL1 = New GeometryEntity(entType.Feed, mPt1, New dPoint(mPt1.X + dD, mPt1.Y))
                    mL1.StartPt = GetPointOnLine(mL1, dD * 0.1)
                    AddEntity(dObj, mL1, nCnt)
                    mL2 = New GeometryEntity(entType.Feed, mPt1, mP)
                    mL2.StartPt = GetPointOnLine(mL2, dD * 0.1)
                    AddEntity(dObj, mL2, nCnt)
                    'add arc
                    mCen = mPt1
                    ' The arc runs counter-clockwise at radius 0.95 times dD from the horizontal
                    ' line to the mP line. dA keeps the angle of mP and becomes the printed value.
                    mTxt = New dPoint(mPt1.X + dD * 0.95, mPt1.Y)
                    dA = GetAngle(mPt1, mP)
                    ' When mP lies straight to the right, the arc's start and end would coincide,
                    ' so the end is lifted by 0.001 in Y to keep them apart.
                    If dA = 0 Then
                        mp4 = New dPoint(mTxt.X, mTxt.Y + 0.001)
                    Else
                        mp4 = GetPointAtAngle(mPt1, dA, dD * 0.95)
                    End If
                    mArc = New GeometryEntity(entType.CCWArc, mTxt, mp4, mCen)
                    mCen = mArc.MidPoint
                    AddEntity(dObj, mArc, nCnt)
                    ReDim Preserve dObj(nCnt)
                    'add arrows
                    dL = dL / mArc.StartRadius / RadCnvt * 0.5
                    ' Dividing the arrow length by the radius gives the angle it spans in radians,
                    ' dividing by RadCnvt turns that into degrees, and each arrowhead is tilted by
                    ' half of it. Example: length 0.2 on radius 4 gives 0.05 radians, about 2.86
                    ' degrees, so the tilt is about 1.43 degrees. The end arrow follows the arc's
                    ' end direction, and the start arrow points against its start direction, hence
                    ' the added PI.
                    mEnts = CreateArrowGeometry(mp4, GetArcDirectionAtEnd(mArc) / RadCnvt - dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                    mEnts = CreateArrowGeometry(mTxt, (GetArcDirectionAtStart(mArc) + PI) / RadCnvt + dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                ElseIf NPoints = 2 Then
                    mPt1 = PPoints(1)
                    mPt2 = PPoints(2)
                    dD = mPt1.DistanceTo(mP)
                    mL1 = New GeometryEntity(entType.Feed, mPt1, mPt2)
                    mL1.StartPt = GetPointOnLine(mL1, dD * 0.05)
                    mL1.EndPt = GetPointOnLine(mL1, dD * 1.05)
                    AddEntity(dObj, mL1, nCnt)
                    mL2 = New GeometryEntity(entType.Feed, mPt1, mP)
                    mL2.StartPt = GetPointOnLine(mL2, dD * 0.05)
                    mL2.EndPt = GetPointOnLine(mL2, dD * 1.05)
                    AddEntity(dObj, mL2, nCnt)
                    'add arc
                    mTxt = GetPointOnLine(mPt1, mPt2, dD * 1)
                    mp4 = GetPointAtAngle(mPt1, GetAngle(mPt1, mP), dD * 1)
                    mArc = New GeometryEntity(entType.CCWArc, mTxt, mp4, mPt1)
                    mCen = mArc.MidPoint
                    dA = mArc.SweepAngle
                    AddEntity(dObj, mArc, nCnt)
                    ReDim Preserve dObj(nCnt)
                    'add arrows
                    dL = dL / mArc.StartRadius / RadCnvt * 0.5
                    mEnts = CreateArrowGeometry(mp4, GetArcDirectionAtEnd(mArc) / RadCnvt - dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                    mEnts = CreateArrowGeometry(mTxt, (GetArcDirectionAtStart(mArc) + PI) / RadCnvt + dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                ElseIf NPoints = 3 Then
                    mPt1 = PPoints(1)
                    mPt2 = PPoints(2)
                    mPt3 = PPoints(3)
                    dD = mPt1.DistanceTo(mP)
                    mL1 = New GeometryEntity(entType.Feed, mPt1, mPt2)
                    mL1.StartPt = GetPointOnLine(mL1, dD * 0.05)
                    mL1.EndPt = GetPointOnLine(mL1, dD * 1.05)
                    AddEntity(dObj, mL1, nCnt)
                    mL2 = New GeometryEntity(entType.Feed, mPt1, mPt3)
                    mL2.StartPt = GetPointOnLine(mL2, dD * 0.05)
                    mL2.EndPt = GetPointOnLine(mL2, dD * 1.05)
                    AddEntity(dObj, mL2, nCnt)
                    'add arc
                    mTxt = GetPointOnLine(mPt1, mPt2, dD * 1)
                    mp4 = GetPointAtAngle(mPt1, GetAngle(mPt1, mPt3), dD * 1)
                    mArc = New GeometryEntity(entType.CCWArc, mTxt, mp4, mPt1)
                    mCen = mArc.MidPoint
                    dA = mArc.SweepAngle
                    AddEntity(dObj, mArc, nCnt)
                    ReDim Preserve dObj(nCnt)
                    'add arrows
                    dL = dL / mArc.StartRadius / RadCnvt * 0.5
                    mEnts = CreateArrowGeometry(mp4, GetArcDirectionAtEnd(mArc) / RadCnvt - dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                    mEnts = CreateArrowGeometry(mTxt, (GetArcDirectionAtStart(mArc) + PI) / RadCnvt + dL, CurCFG.LeadArrowWidth, CurCFG.LeadArrowLength)
                    CopyGeometry(mEnts, dObj)
                End If
                'add text
                vText.Font = "default"
                vText.Height = dW
                vText.Location = New dPoint
                vText.Mirror = 0
                vText.Spacing = 1
                ' The printed angle is dA converted to degrees with the angle format, followed by
                ' Chr(96).
                vText.Text = Format(dA / RadCnvt, dimFormat) & Chr(96)
                LoadCharacters(AppPath & "\dim.chr")
                mEnts = StringToGeometry(vText)
                mExt = GetExtents(mEnts)
                ' The text is turned by the angle from the vertex to the arc's midpoint less 90
                ' degrees, so it lies across that radial line. It is then moved to a point 1.5
                ' times dW beyond the arc's midpoint on that line.
                dA = GetAngle(mPt1, mCen) - PI / 2
                RotateGeometry(mEnts, mExt.MidPoint, dA / RadCnvt)
                mL = New GeometryEntity(entType.Feed, mPt1, mCen)
                mCen = GetPointOnLine(mL, mL.Length + dW * 1.5)
                ShiftGeometry(mEnts, New dPoint(mCen.X - mExt.MidPoint.X, mCen.Y - mExt.MidPoint.Y))
                CopyGeometry(mEnts, dObj)
                nCnt = UBound(dObj)
        End Select

        ' After the trim, every entity from index 1 up gets the active layer, the saved group lCG
        ' and the default color, replacing the groups the arrow builders opened.
        ReDim Preserve dObj(nCnt)

        'set to active layer and netral color
        lColor = GetDefaultColor()
        For nl As Integer = 1 To UBound(dObj)
            dObj(nl).Layer = ActiveLayer
            dObj(nl).Group = lCG
            dObj(nl).Color = lColor
        Next

        Return dObj
    End Function

    ''' <summary>
    ''' Builds a triangular arrowhead with its tip at iPt. It is first made pointing along +X, with
    ''' its base dLength behind the tip and dWidth across, then rotated about the tip by dDir
    ''' degrees. Example: tip (0,0), length 0.2 and width 0.1 give base corners (-0.2, 0.05) and
    ''' (-0.2, -0.05).
    ''' </summary>
    Public Function CreateArrowGeometry(ByVal iPt As dPoint, ByVal dDir As Double, ByVal dWidth As Double, ByVal dLength As Double) As GeometryEntity()
        Dim nEnts() As GeometryEntity
        Dim nCnt As Integer
        Dim mP1, mP2, mP3 As dPoint
        nCnt = 0
        ReDim nEnts(0)
        mP1 = New dPoint(iPt.X - dLength, iPt.Y)
        mP2 = New dPoint(mP1.X, mP1.Y + dWidth / 2)
        mP3 = New dPoint(mP1.X, mP1.Y - dWidth / 2)
        AddEntity(nEnts, New GeometryEntity(entType.Feed, iPt, mP2), nCnt)
        AddEntity(nEnts, New GeometryEntity(entType.Feed, mP2, mP3), nCnt)
        AddEntity(nEnts, New GeometryEntity(entType.Feed, mP3, iPt), nCnt)
        ReDim Preserve nEnts(nCnt)
        RotateGeometry(nEnts, iPt, dDir)
        Return nEnts
    End Function

    Public Function CreateLeaderArrowGeometry(ByVal iLine As GeometryEntity, ByVal bAutoSize As Boolean) As GeometryEntity()
        Dim nEnts() As GeometryEntity
        Dim mLine, mArc As GeometryEntity
        Dim mP1, mP2, mP3, mP4 As dPoint
        Dim dL As Double = CurCFG.LeadArrowLength
        Dim dW As Double = CurCFG.LeadArrowWidth
        Dim nCnt As Integer = 0
        ReDim nEnts(0)

        NewCommandGroup()
        ' The group is set on iLine before the copy is made, so mLine is built from the grouped
        ' line.
        iLine.Group = CommandGroup

        mLine = New GeometryEntity(iLine)

        AddEntity(nEnts, mLine, nCnt)

        If (bAutoSize) Then
            dL *= mLine.Length
            dW *= mLine.Length
        End If
        ' mP1 is the middle of the arrowhead's base, dL back from the end. The arc whose start and
        ' end are both mP2, dW/2 from mP1, is only used to find the two base corners at right
        ' angles to the line, for any line direction.
        mP1 = GetPointOnLine(mLine, mLine.Length - dL)
        mP2 = New dPoint(mP1.X + dW / 2, mP1.Y)
        mArc = New GeometryEntity(entType.CWArc, mP2, mP2, mP1)
        mP3 = GetPointOnCircle(mArc, mLine.LineAngle + PI / 2)
        mP4 = GetPointOnCircle(mArc, mLine.LineAngle - PI / 2)
        AddEntity(nEnts,
                  New GeometryEntity(entType.Feed, mLine.EndPt, mP3, Nothing, 0, CommandGroup),
                  nCnt)
        AddEntity(nEnts,
                  New GeometryEntity(entType.Feed, mP3, mP4, Nothing, 0, CommandGroup),
                  nCnt)
        AddEntity(nEnts,
                  New GeometryEntity(entType.Feed, mP4, mLine.EndPt, Nothing, 0, CommandGroup),
                  nCnt)

        ReDim Preserve nEnts(nCnt)
        Return nEnts
    End Function

    ''' <summary>
    ''' Walks every entity in gFile from index 1 and reads the midpoint of each selected entity on
    ''' an enabled layer into mPt, and lW is read from VCarveWhichSide. The returned array is the
    ''' one sized at the start, holding only element 0.
    ''' </summary>
    Public Function CreateVCarvePreview() As GeometryEntity()
        Dim nEnts() As GeometryEntity
        Dim nCnt, lW As Integer
        Dim mPt As dPoint
        nCnt = 0
        ReDim nEnts(0)
        lW = CurCFG.VCarveWhichSide

        For nE As Integer = 1 To UBound(gFile)
            If DXFLayers(gFile(nE).Layer).Enable Then
                If gFile(nE).Selected Then
                    mPt = gFile(nE).MidPoint
                End If
            End If
        Next

        Return nEnts
    End Function

End Module
