' Samples a chain of profile entities on a background thread and, at each sample, finds the
' largest circle no wider than the tool radius that touches the sample point without cutting into
' any profile entity. StartTask launches ThreadTask, which first builds a list of sample points
' with directions pointing to the side chosen by CurCFG.VCarveWhichSide, then calls
' FitCircleInsideProfile for each sample and gathers the circles into ResultData. Arrays here are
' used from index 1 with slot 0 left empty; AddEntity and AddVector grow them in blocks, and they
' are trimmed to size once filling ends. Callers poll TaskIsRunning and TaskProgress, and
' CancelOperation is checked between samples.
Imports System.Threading
Imports SketchNC.modGeometryDefinitions
Public Class ucVCarveControl
#Region "TaskThread"
    Dim myThread As Thread
    ''' <summary>
    ''' Percentage from 0 to 100, written by the worker thread in ThreadTask and exposed through
    ''' TaskProgress.
    ''' </summary>
    Private dProgressVal As Single = 0
    ''' <summary>
    ''' StartTask sets this True before the thread starts, and ThreadTask sets it False only after
    ''' rFile has been trimmed, so False after a start means ResultData holds its final length.
    ''' </summary>
    Public Property TaskIsRunning As Boolean
    ''' <summary>
    ''' Input read by the worker thread; every loop starts at index 1, so entities must be stored
    ''' from slot 1 and this must be set before StartTask.
    ''' </summary>
    Friend Property ProfileData As GeometryEntity()
        Get
            Return iFile
        End Get
        Set(value As GeometryEntity())
            iFile = value
        End Set
    End Property
    ''' <summary>
    ''' ThreadTask replaces this array when it begins and fills it from index 1; the array only gets
    ''' its final length when the thread finishes.
    ''' </summary>
    Friend Property ResultData As GeometryEntity()
        Get
            Return rFile
        End Get
        Set(value As GeometryEntity())
            rFile = value
        End Set
    End Property
    ReadOnly Property TaskProgress As Single
        Get
            Return dProgressVal
        End Get
    End Property
    Dim iFile() As GeometryEntity
    Dim rFile() As GeometryEntity
    Dim dirKnown As Boolean = False
    Dim dirCW As Boolean = False
    ''' <summary>
    ''' Half of this value is the largest circle radius FitCircleInsideProfile can return.
    ''' </summary>
    Dim myToolDiameter As Double = 1
    ''' <summary>
    ''' Target spacing between samples along each entity; a smaller value gives more samples and so
    ''' more circle fits.
    ''' </summary>
    Dim myStepLength As Double = 0.01
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dProgressVal = 0
    End Sub
    Private Sub VCarveControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub
    'VARIABLES
    Public Property ToolDiameter As Double
        Get
            Return myToolDiameter
        End Get
        Set(value As Double)
            myToolDiameter = value
        End Set
    End Property
    Public Property StepLength As Double
        Get
            Return myStepLength
        End Get
        Set(value As Double)
            myStepLength = value
        End Set
    End Property
    ''' <summary>
    ''' Each call creates a new thread; IsBackground means the thread will not keep the process
    ''' alive on exit.
    ''' </summary>
    Public Sub StartTask()
        myThread = New Thread(AddressOf ThreadTask) With {
            .IsBackground = True
        }
        ' Set before Start, so a poll made right after StartTask cannot see False before the
        ' worker has begun.
        TaskIsRunning = True
        myThread.Start()
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. It turns ProfileData into sample vectors, then fits one circle
    ''' per sample, keeping the results in the same order as the samples.
    ''' </summary>
    Public Sub ThreadTask()
        Dim i As Integer
        Dim pFile(0) As dVector
        Dim rObj As GeometryEntity
        Dim iCount As Integer = 0
        ' Reset to a single empty slot so that AddEntity numbering starts again at 1.
        ReDim rFile(0)
        GenerateProfileVectorList(iFile, pFile)
        ' When the profile has zero total length, pFile keeps only slot 0, the loop does not run,
        ' and rFile stays empty apart from slot 0.
        For i = 1 To UBound(pFile)
            If CancelOperation Then Exit For
            ' For example, sample 50 of 200 reports 50 / 200 * 100 = 25.
            dProgressVal = i / UBound(pFile) * 100
            ' A gType of 4 is the break marker that GenerateProfileVectorList places between
            ' disconnected chains; it is passed on as a Point at ZeroPt so the break keeps its
            ' place in the output.
            If pFile(i).gType = 4 Then
                AddEntity(rFile, New GeometryEntity(entType.Point, ZeroPt), iCount)
            Else
                rObj = FitCircleInsideProfile(iFile, pFile(i).Pt, pFile(i).dDir, CurCFG.VCarveWhichSide)
                ' A fit whose Type is LineInvalid adds nothing, so the result count can be lower
                ' than the sample count.
                If rObj.Type <> entType.LineInvalid Then
                    AddEntity(rFile, rObj, iCount)
                End If
            End If
        Next
        ReDim Preserve rFile(iCount)
        TaskIsRunning = False
    End Sub
    ''' <summary>
    ''' Walks the entities in order and emits, for each one, evenly spaced interior sample points
    ''' whose direction is normal to the entity on the cutting side. At corners it adds a fan of
    ''' directions or one point near the end, depending on how sharply the path turns. Each
    ''' connected chain ends with a copy of its first sample, followed by a gType 4 marker when
    ''' another chain follows.
    ''' </summary>
    Private Sub GenerateProfileVectorList(ByVal iFile() As GeometryEntity, ByRef pFile() As dVector)
        Dim pObj As GeometryEntity
        Dim nextObj As GeometryEntity
        Dim pCVec As New dVector(0, ZeroPt, 0)
        ' Chord lengths are summed only to detect an empty or degenerate profile.
        Dim CLen As Double = GetTotalLength(iFile)
        Dim i As Integer
        Dim ii, slen, segStep As Double
        Dim segLen As Double = myStepLength
        ' sPrevIndex is the entity that starts the current chain; nextIndex is the pFile slot that
        ' holds that chain's first sample.
        Dim sPrevIndex As Integer = 1
        Dim segCount As Integer
        Dim nextIndex As Integer = 1
        Dim bHasSharp As Boolean
        Dim a, ea, na As Double
        Dim ang_diff As Double
        ' Angular step between the directions in a corner fan; its sign is set below according to
        ' the cutting side.
        Dim iAngle As Double = 0.08726646259971647 'PI / 36
        Dim iCount As Integer
        ReDim pFile(0)
        iCount = 0
        If CLen = 0 Then Exit Sub
        For i = 1 To UBound(iFile)
            If CancelOperation Then Exit For
            ' A gap larger than 0.0001 between the previous end and this start ends the chain: the
            ' chain's first sample is repeated to close it, then the marker is added.
            If i > 1 And GetDistance(pObj.EndPt, iFile(i).StartPt) > 0.0001 Then
                AddVector(pFile, pFile(nextIndex), iCount)
                'add a blank point so we know its jump here
                AddVector(pFile, New dVector(4, ZeroPt, 0), iCount)
                sPrevIndex = i
                ' The next AddVector call will use slot iCount + 1, so that slot becomes the first
                ' sample of the new chain.
                nextIndex = iCount + 1
            End If
            pObj = iFile(i)
            slen = pObj.Length
            'SET WHICH SIDE OF THE LINE WE HAVE TO CUT ON
            a = GetAngle(pObj.StartPt, pObj.EndPt)
            ' Side 2 turns the entity angle 90 degrees clockwise and side 3 turns it 90 degrees
            ' counterclockwise; any other side leaves dDir at its previous value.
            If CurCFG.VCarveWhichSide = 2 Then
                pCVec.dDir = a - (PI / 2)
            ElseIf CurCFG.VCarveWhichSide = 3 Then
                pCVec.dDir = a + (PI / 2)
            End If

            ' The entity after this one is used for the corner test. If that entity is
            ' disconnected, or this is the last entity, the chain's first entity is used instead,
            ' so the chain is treated as closed.
            If i < UBound(iFile) Then
                'LOOK WHERE NEXT SHAPE IS
                If GetDistance(pObj.EndPt, iFile(i + 1).StartPt) > 0.0001 Then
                    nextObj = iFile(sPrevIndex)
                Else
                    nextObj = iFile(i + 1)
                End If
            Else
                If i > 1 Then
                    nextObj = iFile(sPrevIndex)
                Else
                    nextObj = New GeometryEntity(entType.LineInvalid, ZeroPt)
                End If
            End If
            ' Example: slen 0.05 and segLen 0.01 give segCount 5 and segStep 0.05 / 6, about
            ' 0.00833, which yields five interior points and excludes both ends.
            segCount = CInt(Fix(slen / segLen))
            segStep = slen / (segCount + 1)
            ' An entity shorter than one step gets only its midpoint, so even tiny entities
            ' receive one sample.
            If slen < segLen Then
                'IF LESS THAN ONE SEGMENT LENGTH  -> ADD SINGLE POINT IN MIDDLE
                pCVec.Pt = pObj.MidPoint
                AddVector(pFile, pCVec, iCount)
            Else
                'IF MORE THAN ONE SEGMENT LENGTH  -> CREATE SEGMENTED LINE OF ENTITY
                ii = segStep
                ' The 0.0002 margin stops rounding from adding a sample on the end point, which
                ' the next entity or the corner handling covers.
                Do While ii < slen - 0.0002
                    pCVec.Pt = GetPointOnLine(pObj, ii)
                    AddVector(pFile, pCVec, iCount)
                    ii += segStep
                Loop
            End If
            bHasSharp = False
            'LOOK FOR SHARP CORNERS
            ea = GetAngle(pObj.StartPt, pObj.EndPt)
            na = GetAngle(nextObj.StartPt, nextObj.EndPt)
            ' GetAngleDiff returns PI when the next entity continues straight on. Values above the
            ' upper constant mean a turn one way, values below the lower constant mean a turn the
            ' other way, and the band between the two constants is about 0.35 rad on either side
            ' of PI.
            ang_diff = GetAngleDiff(ea, na)
            ' The two sides mirror each other: a turn away from the cutting side gets a fan at the
            ' corner, and a turn toward it gets one extra sample 0.002 before the end.
            If CurCFG.VCarveWhichSide = 2 Then
                If ang_diff > 3.490658503988659 Then
                    'concave corner
                    bHasSharp = True
                ElseIf ang_diff < 2.792526803190927 Then
                    pCVec.Pt = GetPointOnLine(pObj, pObj.Length - 0.002)
                    AddVector(pFile, pCVec, iCount)
                End If
                ' A positive step sweeps angles upward for side 2; the other sides sweep downward.
                iAngle = Math.Abs(iAngle)
            Else
                If ang_diff < 2.792526803190927 Then
                    'concave corner
                    bHasSharp = True
                ElseIf ang_diff > 3.490658503988659 Then
                    pCVec.Pt = GetPointOnLine(pObj, pObj.Length - 0.002)
                    AddVector(pFile, pCVec, iCount)
                End If
                iAngle = -Math.Abs(iAngle)
            End If

            'CREATE ARC IF NEEDED
            If bHasSharp Then
                ' na is moved by a full turn so that it lies in the direction of the step from ea;
                ' otherwise the For loop would run zero times.
                If iAngle > 0 Then
                    If na < ea Then na += 2 * PI
                Else
                    If na > ea Then na -= 2 * PI
                End If
                ' Every fan sample sits on the corner point. Only the direction changes, in steps
                ' of iAngle from ea to na, turned by 90 degrees to the cutting side as above.
                pCVec.Pt = pObj.EndPt
                If CurCFG.VCarveWhichSide = 2 Then
                    For ii = ea To na Step iAngle
                        pCVec.dDir = ii - (PI / 2)
                        AddVector(pFile, pCVec, iCount)
                    Next
                Else
                    For ii = ea To na Step iAngle
                        pCVec.dDir = ii + (PI / 2)
                        AddVector(pFile, pCVec, iCount)
                    Next
                End If
            End If
        Next
        'Add Blank At End
        AddVector(pFile, pFile(nextIndex), iCount)
        ' The AddVector call before this line closes the last chain with a copy of its first
        ' sample; this trim then removes the spare capacity left by AddVector.
        ReDim Preserve pFile(iCount)

    End Sub
    ''' <summary>
    ''' lObj runs from iPt along the sample direction for one tool radius, and every candidate
    ''' circle centre lies on it. Because lObj is perpendicular to bObj, a circle centred on lObj at
    ''' distance d from iPt touches bObj's line at iPt with radius d. Each candidate centre is
    ''' accepted only if TestArc finds that its circle crosses no nearby entity, and the accepted
    ''' circle with the largest radius is kept.
    ''' </summary>
    Private Function FitCircleInsideProfile(ByVal iFile() As GeometryEntity, ByVal iPt As dPoint, ByVal iAngle As Double, ByVal profileDir As Integer) As GeometryEntity
        Dim a As Integer
        Dim dcenter As Double = myToolDiameter / 2
        Dim dmax As Double = myToolDiameter / 2
        Dim bObj As New GeometryEntity(entType.Feed, iPt)
        Dim lObj As New GeometryEntity(entType.Feed, iPt)
        Dim intList(0) As GeometryEntity
        Dim iListCount As Integer = 0
        Dim iPoint As dPoint
        Dim iPoint2 As dPoint
        lObj.EndPt = GetPointAtAngle(iPt, iAngle, dcenter)
        ' With the directions made in GenerateProfileVectorList, both cases point bObj along the
        ' source entity's own direction, so bObj stands for the tangent line at the sample.
        If profileDir = 2 Then
            bObj.EndPt = GetPointAtAngle(iPt, iAngle + (PI / 2), dcenter)
        ElseIf profileDir = 3 Then
            bObj.EndPt = GetPointAtAngle(iPt, iAngle - (PI / 2), dcenter)
        End If
        ' This is the largest circle allowed: tool radius, built from the far end of lObj. Its
        ' Center and StartRadius drive the filter below.
        Dim maxArc As New GeometryEntity(entType.CWArc, lObj.EndPt, dcenter)
        Dim bLine1, bLine2 As GeometryEntity
        Dim midpt As dPoint
        Dim nLine1, nextObj As GeometryEntity
        Dim iVal As Double
        Dim maxRObj As GeometryEntity
        ' An entity is kept as an obstacle when either of its end points lies inside the largest
        ' circle by more than 0.00001, or when its line crosses the circle at two points that both
        ' lie on the segment and on the circle. A single touching point (return value 2) does not
        ' count.
        For a = 1 To UBound(iFile)
            'ONLY CHECK IF IT CAN CUT INTO LINE
            If GetDistance(iFile(a).StartPt, maxArc.Center) - maxArc.StartRadius < (0 - 0.00001) Then
                'distance to start of obj from center is less than radius of drill
                AddEntity(intList, iFile(a), iListCount)
            ElseIf GetDistance(iFile(a).EndPt, maxArc.Center) - maxArc.StartRadius < (0 - 0.00001) Then
                'distance to end of obj from center is less than radius of drill
                AddEntity(intList, iFile(a), iListCount)
            ElseIf GetLAIntersect(iFile(a), maxArc, iPoint, iPoint2) = 1 Then
                If PointOnLine(iFile(a), iPoint, 0.0002) And PointOnArc(maxArc, iPoint, 0.0002) And PointOnLine(iFile(a), iPoint2, 0.0002) And PointOnArc(maxArc, iPoint2, 0.0002) Then
                    AddEntity(intList, iFile(a), iListCount)
                End If
            End If
        Next
        ' When no entity reaches into the largest circle, the full tool radius fits and is
        ' returned.
        If iListCount = 0 Then
            'NO OBJECTS ADDED SO RETURN MAX WIDTH ARC
            Return maxArc
        Else
            ReDim Preserve intList(iListCount)
        End If
        'LOOP OBJECTS, CREATE BISECTORS, AND LOOK FOR LONGEST ARC
        iPoint = New dPoint
        nextObj = New GeometryEntity(entType.Feed, ZeroPt, ZeroPt)
        nLine1 = New GeometryEntity(entType.Feed, ZeroPt, ZeroPt)
        ' Each obstacle offers up to four candidate centres: two where an angle bisector between
        ' bObj and the obstacle meets lObj, one for the parallel case, and one on the
        ' perpendicular bisector of iPt and the obstacle's end point.
        For a = 1 To UBound(intList)
            'GET POINT AND BISECTORS
            If CreateBisectorLines(bObj, intList(a), bLine1, bLine2) Then
                'does intersect
                If LineIntersect(lObj, bLine1, iPoint) Then
                    'check if intersect on line
                    If PointOnLine(lObj, iPoint, 0.0002) Then
                        'SET RADIUS
                        dcenter = Math.Sqrt(((iPt.X - iPoint.X) ^ 2) + ((iPt.Y - iPoint.Y) ^ 2))
                        ' A point on a bisector is equally far from both lines, so this circle
                        ' touches bObj at iPt and also touches the obstacle's line; centres more
                        ' than one tool radius away are rejected.
                        If dcenter <= dmax Then
                            maxArc.Center = iPoint
                            ' Setting StartPt equal to EndPt makes PointOnArc treat the arc as a
                            ' full circle.
                            maxArc.StartPt = New dPoint(iPoint.X + dcenter, iPoint.Y)
                            maxArc.EndPt = maxArc.StartPt
                            If TestArc(intList, maxArc) Then
                                If maxArc.StartRadius > iVal Then
                                    maxRObj = maxArc
                                    iVal = maxArc.StartRadius
                                End If
                            End If
                        End If
                    End If
                End If
                ' The second bisector is perpendicular to the first, so the two together cover
                ' both angles formed by the crossing lines.
                If LineIntersect(lObj, bLine2, iPoint) Then
                    'check if intersect on line
                    If PointOnLine(lObj, iPoint, 0.0002) Then
                        'SET RADIUS
                        dcenter = Math.Sqrt(((iPt.X - iPoint.X) ^ 2) + ((iPt.Y - iPoint.Y) ^ 2))
                        If dcenter <= dmax Then
                            maxArc.Center = iPoint
                            maxArc.StartPt = New dPoint(iPoint.X + dcenter, iPoint.Y)
                            maxArc.EndPt = maxArc.StartPt
                            If TestArc(intList, maxArc) Then
                                If maxArc.StartRadius > iVal Then
                                    maxRObj = maxArc
                                    iVal = dcenter
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' When the obstacle is parallel to bObj, the circle that touches both lines has
                ' its centre halfway between iPt and the point where lObj meets the obstacle's
                ' line, and its radius is half that gap.
                If LineIntersect(lObj, intList(a), iPoint) Then
                    midpt = MidPoint(lObj.StartPt, iPoint)
                    If PointOnLine(lObj, midpt, 0.0002) Then
                        dcenter = Math.Sqrt(((midpt.X - lObj.StartPt.X) ^ 2) + ((midpt.Y - lObj.StartPt.Y) ^ 2))
                        If dcenter > 0 And dcenter <= dmax Then
                            maxArc.Center = midpt
                            maxArc.StartPt = New dPoint(midpt.X + dcenter, midpt.Y)
                            maxArc.EndPt = maxArc.StartPt
                            If TestArc(intList, maxArc) Then
                                If maxArc.StartRadius > iVal Then
                                    maxRObj = maxArc
                                    iVal = maxArc.StartRadius
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'create line perpendicular to the line
            nextObj.StartPt = iPt
            ' Points on the perpendicular bisector of iPt and the obstacle's end point are equally
            ' far from both, so this circle passes through iPt and through that end point.
            nextObj.EndPt = intList(a).EndPt
            midpt = nextObj.MidPoint
            nLine1.StartPt = midpt
            ' The direction is the segment direction rotated by 90 degrees, (dy, -dx), and it
            ' starts at the segment's midpoint.
            nLine1.EndPt.X = nLine1.StartPt.X + (nextObj.EndPt.Y - nextObj.StartPt.Y)
            nLine1.EndPt.Y = nLine1.StartPt.Y + (nextObj.StartPt.X - nextObj.EndPt.X)
            If LineIntersect(lObj, nLine1, midpt) Then
                'check if intersect on line segment
                If PointOnLine(lObj, midpt, 0.0002) Then
                    'SET RADIUS
                    dcenter = Math.Sqrt(((iPt.X - midpt.X) ^ 2) + ((iPt.Y - midpt.Y) ^ 2))
                    If dcenter > 0 And dcenter <= dmax Then
                        maxArc.Center = midpt
                        maxArc.StartPt = New dPoint(midpt.X + dcenter, midpt.Y)
                        maxArc.EndPt = maxArc.StartPt
                        If TestArc(intList, maxArc) Then
                            If maxArc.StartRadius > iVal Then
                                maxRObj = maxArc
                                iVal = maxArc.StartRadius
                            End If
                        End If
                    End If
                End If
            End If

        Next a
        Return maxRObj
    End Function
    ''' <summary>
    ''' Rejects the circle if any end point lies inside it by more than 0.00001, or if any segment
    ''' crosses it at two points that both lie on the segment and on the circle. Touching within
    ''' tolerance is allowed, so circles tangent to the profile pass.
    ''' </summary>
    Private Function TestArc(ByVal iFile() As GeometryEntity, ByVal iArc As GeometryEntity) As Boolean
        Dim a As Integer
        Dim iPt1, iPt2 As dPoint
        For a = 1 To UBound(iFile)
            If Math.Sqrt(((iArc.Center.X - iFile(a).EndPt.X) ^ 2) + ((iArc.Center.Y - iFile(a).EndPt.Y) ^ 2)) - iArc.StartRadius < (0 - 0.00001) Then
                Return False
            End If
        Next a
        For a = 1 To UBound(iFile)
            If GetLAIntersect(iFile(a), iArc, iPt1, iPt2) = 1 Then
                If PointOnLine(iFile(a), iPt1, 0.0002) And PointOnArc(iArc, iPt1, 0.0002) And PointOnLine(iFile(a), iPt2, 0.0002) And PointOnArc(iArc, iPt2, 0.0002) Then
                    Return False
                End If
            End If

        Next a

        Return True
    End Function
    ''' <summary>
    ''' Pre-increments the index, so the first item goes in slot 1. When the array is full it grows
    ''' to index + 100; for example, UBound 0 with index 1 grows the array to 0..101. Callers trim
    ''' the array with ReDim Preserve using the final count.
    ''' </summary>
    Private Sub AddEntity(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByRef iIndex As Integer)
        iIndex += 1
        If iIndex > UBound(iFile) Then ReDim Preserve iFile(iIndex + 100)
        iFile(iIndex) = gObj

    End Sub
    Private Sub AddVector(ByRef iFile() As dVector, ByVal gObj As dVector, ByRef iIndex As Integer)
        iIndex += 1
        If iIndex > UBound(iFile) Then ReDim Preserve iFile(iIndex + 100)
        iFile(iIndex) = gObj

    End Sub
    ''' <summary>
    ''' Sums straight start-to-end distances, so an arc counts as its chord.
    ''' </summary>
    Private Function GetTotalLength(ByVal iFile() As GeometryEntity) As Double
        Dim a As Integer
        Dim Len As Double = 0
        For a = 1 To UBound(iFile)
            Len += Math.Sqrt(((iFile(a).EndPt.X - iFile(a).StartPt.X) ^ 2) + ((iFile(a).EndPt.Y - iFile(a).StartPt.Y) ^ 2))
        Next a
        Return Len
    End Function
    ''' <summary>
    ''' Returns the direction from sPoint to ePoint in the range [0, 2PI). Axis cases are handled
    ''' first to avoid dividing by zero, and a zero-length vector gives 0.
    ''' </summary>
    Private Function GetAngle(ByVal sPoint As dPoint, ByVal ePoint As dPoint) As Double
        Dim dx, dy, retval As Double
        dx = ePoint.X - sPoint.X
        dy = ePoint.Y - sPoint.Y
        If dx = 0 And dy = 0 Then
            Return 0
        ElseIf dy = 0 And dx > 0 Then
            Return 0
        ElseIf dx = 0 And dy > 0 Then
            Return PI / 2
        ElseIf dy = 0 And dx < 0 Then
            Return PI
        ElseIf dx = 0 And dy < 0 Then
            Return (3 * PI) / 2
        End If
        ' Example: dx = -1 and dy = -1 give Atan(1) = PI/4, and the third-quadrant branch returns
        ' 5PI/4.
        retval = Math.Abs(Math.Atan(dy / dx))
        If dx > 0 And dy > 0 Then
            Return retval
        ElseIf dx < 0 And dy > 0 Then
            Return PI - retval
        ElseIf dx < 0 And dy < 0 Then
            Return retval + PI
        ElseIf dx > 0 And dy < 0 Then
            Return (2 * PI) - retval
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Reverses the first direction, then measures counterclockwise to the second. With dAngle1 = 0
    ''' and dAngle2 = PI/2 the result is PI/2 - PI + 2PI = 3PI/2; with dAngle2 = 0 it is PI, which
    ''' means straight on.
    ''' </summary>
    Private Function GetAngleDiff(ByVal dAngle1 As Double, ByVal dAngle2 As Double) As Double
        'dAngle1 = primary, dAngle2 = offset
        Dim a As Double
        dAngle1 += PI
        If dAngle1 > (PI * 2) Then dAngle1 -= (PI * 2)
        a = dAngle2 - dAngle1
        If a < 0 Then a += (PI * 2)
        Return a
    End Function
    ''' <summary>
    ''' The two distances to the ends add up to the segment length only for points on the segment.
    ''' For (0,0)-(10,0) and the point (5,0.1), the sum is about 10.002, which fails the default
    ''' tolerance.
    ''' </summary>
    Private Function PointOnLine(ByVal iLine As GeometryEntity, ByVal iPt As dPoint, Optional ByVal pTol As Double = 0.0002) As Boolean
        'THIS JUST TESTS IF POINT IN FALLS SOMEWHERE ON LENGTH OF LINE
        Dim testDist As Double = Math.Sqrt(((iLine.EndPt.X - iLine.StartPt.X) ^ 2) + ((iLine.EndPt.Y - iLine.StartPt.Y) ^ 2))
        Dim sumDist As Double = Math.Sqrt(((iPt.X - iLine.StartPt.X) ^ 2) + ((iPt.Y - iLine.StartPt.Y) ^ 2)) + Math.Sqrt(((iPt.X - iLine.EndPt.X) ^ 2) + ((iPt.Y - iLine.EndPt.Y) ^ 2))
        If Math.Abs(testDist - sumDist) < pTol Then Return True Else Return False
    End Function
    ''' <summary>
    ''' The point must be at the radius within pTol; it then passes at either end point, or if its
    ''' angle from the centre lies within the arc's sweep.
    ''' </summary>
    Private Function PointOnArc(ByVal iArc As GeometryEntity, ByVal iPt As dPoint, Optional ByVal pTol As Double = 0.0002) As Boolean
        'THIS JUST TESTS IF POINT IN FALLS SOMEWHERE ON LENGTH OF ARC
        Dim dval As Double
        Dim dd, d2, d1 As Double
        dval = Math.Sqrt(((iPt.X - iArc.Center.X) ^ 2) + ((iPt.Y - iArc.Center.Y) ^ 2))
        If Math.Abs(dval - Math.Abs(iArc.StartRadius)) < pTol Then
            If Math.Sqrt(((iPt.X - iArc.StartPt.X) ^ 2) + ((iPt.Y - iArc.StartPt.Y) ^ 2)) < pTol Then Return True
            If Math.Sqrt(((iPt.X - iArc.EndPt.X) ^ 2) + ((iPt.Y - iArc.EndPt.Y) ^ 2)) < pTol Then Return True
            d1 = GetAngle(iArc.Center, iArc.StartPt)
            d2 = GetAngle(iArc.Center, iPt)
            dd = GetAngle(iArc.Center, iArc.EndPt)
            ' Equal start and end angles are taken to mean a full circle, which is how
            ' FitCircleInsideProfile builds its candidates.
            If d1 = dd Then
                Return True
            ElseIf iArc.Type = entType.CWArc Then
                If d1 > dd Then
                    If d2 >= dd And d2 <= d1 Then Return True
                Else
                    If d2 <= d1 Or d2 >= dd Then Return True
                End If
            Else
                If d1 < dd Then
                    If d2 >= d1 And d2 <= dd Then Return True
                Else
                    If d2 <= dd Or d2 >= d1 Then Return True
                End If
            End If
        End If
        Return False
    End Function
    Private Function GetDistance(p1 As dPoint, p2 As dPoint) As Double
        Return Math.Sqrt(((p2.X - p1.X) ^ 2) + ((p2.Y - p1.Y) ^ 2))
    End Function
    ''' <summary>
    ''' Far end points are used so that each ray points away from the crossing along its segment;
    ''' the mean of the two ray angles gives one bisector, and the second line is at 90 degrees to
    ''' it. Both lines have unit length and only their directions matter.
    ''' </summary>
    Private Function CreateBisectorLines(iObj1 As GeometryEntity, iObj2 As GeometryEntity, ByRef bLine1 As GeometryEntity, ByRef bLine2 As GeometryEntity) As Boolean
        'THIS RETURNS TWO (2) LINES BISECTING THE ANGLE IF LINES INTERSECT
        Dim iPt As dPoint
        Dim sPt1, sPt2 As dPoint
        If LineIntersect(iObj1, iObj2, iPt) Then
            'GET FARTHER POINT ON LINE 1
            If GetDistance(iPt, iObj1.StartPt) > GetDistance(iPt, iObj1.EndPt) Then
                sPt1 = iObj1.StartPt
            Else
                sPt1 = iObj1.EndPt
            End If
            'GET FARTHER POINT ON LINE 2
            If GetDistance(iPt, iObj2.StartPt) > GetDistance(iPt, iObj2.EndPt) Then
                sPt2 = iObj2.StartPt
            Else
                sPt2 = iObj2.EndPt
            End If
            'CREATE LINES BISECTING ANGLE
            bLine1 = New GeometryEntity(entType.Feed, iPt)
            bLine2 = New GeometryEntity(entType.Feed, iPt)
            Dim dEAngle As Double = GetAngle(iPt, sPt1)
            Dim dOAngle As Double = GetAngle(iPt, sPt2)
            ' Averaging across the 0/2PI wrap shifts aDiff by PI. Because the two lines are
            ' perpendicular infinite lines, the pair still gives the same two bisectors.
            Dim aDiff As Double = (dEAngle + dOAngle) / 2
            bLine1.EndPt.X = iPt.X + Math.Cos(aDiff)
            bLine1.EndPt.Y = iPt.Y + Math.Sin(aDiff)
            bLine2.EndPt.X = iPt.X + Math.Cos(aDiff - (PI / 2))
            bLine2.EndPt.Y = iPt.Y + Math.Sin(aDiff - (PI / 2))
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Solves the two infinite lines, written as A x + B y = C, by Cramer's rule. For (0,0)-(1,1)
    ''' and (0,1)-(1,0) it gives (0.5, 0.5). When the lines are parallel, iPoint is left unchanged.
    ''' </summary>
    Private Function LineIntersect(ByVal iLine1 As GeometryEntity, ByVal iLine2 As GeometryEntity, ByRef iPoint As dPoint) As Boolean
        Dim A1, A2, B1, B2, C1, C2 As Double
        A1 = iLine1.StartPt.Y - iLine1.EndPt.Y
        A2 = iLine2.StartPt.Y - iLine2.EndPt.Y
        B1 = iLine1.EndPt.X - iLine1.StartPt.X
        B2 = iLine2.EndPt.X - iLine2.StartPt.X
        C1 = ((A1 * iLine1.StartPt.X) + (B1 * iLine1.StartPt.Y))
        C2 = ((A2 * iLine2.StartPt.X) + (B2 * iLine2.StartPt.Y))
        ' The determinant is the cross product of the two direction vectors.
        If Math.Abs(((B1 * A2) - (A1 * B2))) < 0.000001 Then
            'LINES ARE PARALLEL
            Return False
        Else
            iPoint.X = (((C1 * B2) - (B1 * C2)) / ((B2 * A1) - (A2 * B1)))
            iPoint.Y = (((C1 * A2) - (A1 * C2)) / ((B1 * A2) - (A1 * B2)))
            Return True
        End If
    End Function
    ''' <summary>
    ''' Uses the foot of the perpendicular from the centre to the line. Returns 0 for no contact, 2
    ''' for a touch (only Pt1 is set), and 1 for two points placed one half-chord either side of the
    ''' foot. For example, a line through (0,0) and (10,0) with centre (5,3) and radius 5 gives a
    ''' foot at (5,0), a half-chord of 4, and the points (9,0) and (1,0).
    ''' </summary>
    Private Function GetLAIntersect(ByVal iLine As GeometryEntity, ByVal iArc As GeometryEntity, ByRef Pt1 As dPoint, ByRef Pt2 As dPoint) As Integer
        'THIS RETURNS THE INTERSECTIONS OF THE ARC'S CIRCLE WITH THE INFINITE LINE
        Dim iPoint As dPoint
        Dim pDist, pdX, pdy, ciAngle As Double
        iPoint = PointPerp(iLine, iArc.Center)
        pDist = Math.Sqrt(((iPoint.X - iArc.Center.X) ^ 2) + ((iPoint.Y - iArc.Center.Y) ^ 2))
        If pDist > iArc.StartRadius + 0.0001 Then
            'NO TOUCH
            Return 0
        ElseIf Math.Abs(pDist - iArc.StartRadius) < 0.0001 Then
            'TOUCHES AT ONE (1) POINT
            Pt1 = iPoint
            Return 2
        Else
            'FIND THE TWO (2) POINTS ON THE LINE, EITHER SIDE OF THE PERPENDICULAR FOOT
            ciAngle = GetAngle(iLine.StartPt, iLine.EndPt)
            Dim intSide As Double = Math.Sqrt(Math.Abs((iArc.StartRadius ^ 2) - (pDist ^ 2)))
            pdX = Math.Cos(ciAngle) * intSide
            pdy = Math.Sin(ciAngle) * intSide

            Pt1 = iPoint
            Pt1.X = iPoint.X + pdX
            Pt1.Y = iPoint.Y + pdy
            Pt2 = iPoint
            Pt2.X = iPoint.X - pdX
            Pt2.Y = iPoint.Y - pdy

            Return 1
        End If
    End Function
    ''' <summary>
    ''' Builds a line through pP at 90 degrees to iLine and crosses the two lines to find the foot
    ''' of the perpendicular.
    ''' </summary>
    Private Function PointPerp(ByVal iLine As GeometryEntity, ByVal pP As dPoint) As dPoint
        Dim perpObj As New GeometryEntity
        Dim retPoint As dPoint
        perpObj.StartPt = pP
        perpObj.EndPt.X = pP.X + (iLine.EndPt.Y - iLine.StartPt.Y)
        perpObj.EndPt.Y = pP.Y + (iLine.StartPt.X - iLine.EndPt.X)
        LineIntersect(iLine, perpObj, retPoint)
        Return retPoint
    End Function
    Private Function MidPoint(ByVal sPt As dPoint, ByVal ePt As dPoint) As dPoint
        Return New dPoint((sPt.X + ePt.X) / 2, (sPt.Y + ePt.Y) / 2)

    End Function
    ''' <summary>
    ''' Interpolates along the chord by the fraction pDist / length; for (0,0)-(4,0) with pDist 1,
    ''' the fraction is 0.25 and the result is (1,0).
    ''' </summary>
    Private Function GetPointOnLine(ByVal iLine As GeometryEntity, ByVal pDist As Double) As dPoint
        Dim retPt As dPoint
        Dim pPercent As Double
        pPercent = pDist / Math.Sqrt(((iLine.EndPt.X - iLine.StartPt.X) ^ 2) + ((iLine.EndPt.Y - iLine.StartPt.Y) ^ 2))
        retPt.X = iLine.StartPt.X + ((iLine.EndPt.X - iLine.StartPt.X) * pPercent)
        retPt.Y = iLine.StartPt.Y + ((iLine.EndPt.Y - iLine.StartPt.Y) * pPercent)
        Return retPt
    End Function
    ''' <summary>
    ''' Polar offset: moves iLength from iPt in direction iAngle, measured in radians
    ''' counterclockwise from +X.
    ''' </summary>
    Private Function GetPointAtAngle(ByVal iPt As dPoint, ByVal iAngle As Double, ByVal iLength As Double) As dPoint
        Return New dPoint(iPt.X + Math.Cos(iAngle) * iLength, iPt.Y + Math.Sin(iAngle) * iLength)
    End Function
#End Region

End Class
