' Defines the shared geometry value types: double and single precision points, extents, a vector
' record and GeometryEntity, which stores rapid and feed lines, clockwise and counterclockwise
' arcs, points, text and vcarve items. Arcs keep separate start and end radii, so one entity can
' be a spiral. Arc queries take angles from GetAngle around Center and share one direction rule:
' clockwise runs from the start angle down to the end angle, counterclockwise runs up, and a range
' that crosses zero is wrapped by TwoPI. GeometryEntity constructors read ActiveLayer and
' GetDefaultColor for their default layer and color.
Option Strict Off
Option Explicit On

Module modGeometryDefinitions
    Public eiObj As GeometryEntity

    ''' <summary>
    ''' Multiply degrees by RadCnvt to get radians, so 90 * RadCnvt equals hPI. PIh is three
    ''' quarters of a turn.
    ''' </summary>
    Public Const RadCnvt As Double = Math.PI / 180
    Public Const hPI As Double = Math.PI / 2
    Public Const PI As Double = Math.PI
    Public Const PIh As Double = 3 * Math.PI / 2
    Public Const TwoPI As Double = 2 * Math.PI
    Public SectionM As dPoint
    Public SectionP As dPoint


    Public gExtents As dExtents
    Public vExtents As dExtents
    Public TObjects() As TextObject
    Public ActiveText As TextObject

    Public Structure TextObject
        Dim Text As String
        Dim Font As String
        Dim Location As dPoint
        Dim Height As Double
        Dim Mirror As Integer  '0=none 1=vertical 2=horizontal
        Dim Spacing As Double
        Dim gPath() As GeometryEntity
        Dim gFile() As GeometryEntity
    End Structure

    Public Structure dPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Public Sub New(iX As Double, iY As Double, Optional iZ As Double = 0)
            X = iX
            Y = iY
            Z = iZ
        End Sub
        Public Sub New(iPt As dPoint)
            X = iPt.X
            Y = iPt.Y
            Z = iPt.Z
        End Sub
        ''' <summary>
        ''' Equality is tolerant and planar: points count as equal when their X/Y distance is at
        ''' most 0.0001, and Z is ignored. For example, (0,0) and (0.00005,0.00005) are about
        ''' 0.0000707 apart, so they compare equal.
        ''' </summary>
        Public Shared Operator =(Pt1 As dPoint, Pt2 As dPoint) As Boolean
            If Math.Sqrt((Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2) <= 0.0001 Then
                Return True
            Else
                Return False
            End If
        End Operator
        ''' <summary>
        ''' Returns exactly the opposite of the tolerant = test, using the same 0.0001 threshold.
        ''' </summary>
        Public Shared Operator <>(Pt1 As dPoint, Pt2 As dPoint) As Boolean
            If Math.Sqrt((Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2) > 0.0001 Then
                Return True
            Else
                Return False
            End If
        End Operator
        ''' <summary>
        ''' &amp; is redefined as an exact comparison of X and Y with no tolerance. It returns
        ''' Boolean rather than joining strings.
        ''' </summary>
        Public Shared Operator &(Pt1 As dPoint, Pt2 As dPoint) As Boolean
            Return Pt1.X = Pt2.X And Pt1.Y = Pt2.Y
        End Operator
        ''' <summary>
        ''' Measures planar distance only and ignores Z, matching the equality operators.
        ''' </summary>
        Public Function DistanceTo(iPt As dPoint) As Double
            Return Math.Sqrt((iPt.X - X) ^ 2 + (iPt.Y - Y) ^ 2)
        End Function
        Public Function AngleTo(iPt As dPoint) As Double
            ' Passes a copy of this point as the origin, so the result is the direction from this
            ' point toward iPt.
            Return GetAngle(New dPoint(X, Y, Z), iPt)
        End Function
    End Structure

    Public Structure sPoint
        Dim X As Single
        Dim Y As Single
        Dim Z As Single
        Public Sub New(iX As Single, iY As Single, Optional iZ As Single = 0)
            X = iX
            Y = iY
            Z = iZ
        End Sub
        Public Sub New(iPt As sPoint)
            X = iPt.X
            Y = iPt.Y
            Z = iPt.Z
        End Sub
        Public Shared Operator =(Pt1 As sPoint, Pt2 As sPoint) As Boolean
            If Math.Sqrt((Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2) <= 0.0001 Then
                Return True
            Else
                Return False
            End If
        End Operator
        Public Shared Operator <>(Pt1 As sPoint, Pt2 As sPoint) As Boolean
            If Math.Sqrt((Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2) > 0.0001 Then
                Return True
            Else
                Return False
            End If
        End Operator
        Public Shared Operator &(Pt1 As sPoint, Pt2 As sPoint) As Boolean
            Return Pt1.X = Pt2.X And Pt1.Y = Pt2.Y
        End Operator
        ''' <summary>
        ''' The square root is computed in Double and narrowed to Single on return, which Option
        ''' Strict Off allows implicitly.
        ''' </summary>
        Public Function DistanceTo(iPt As sPoint) As Single
            Return Math.Sqrt((iPt.X - X) ^ 2 + (iPt.Y - Y) ^ 2)
        End Function
        Public Function AngleTo(iPt As sPoint) As Single
            ' Uses the GetAngle overload that takes X and Y deltas instead of two points.
            Return GetAngle(iPt.X - X, iPt.Y - Y)
        End Function
    End Structure

    Public Structure dVector
        Dim gType As Integer
        Dim Pt As dPoint
        Dim dDir As Double
        Public Sub New(iType As Integer, iPt As dPoint, iDir As Double)
            gType = iType
            Pt = iPt
            dDir = iDir
        End Sub
    End Structure

    Public Structure PointListStruct
        Dim thisPoint As dPoint
        Dim iCount As Integer
        Dim sourceIndex As Integer  'tracks the active geometry object for snap action within insert command
    End Structure

    ''' <summary>
    ''' Height and Width use absolute differences, so they give the same result whichever corner is
    ''' stored in mP or pP. MidPoint sets Z to 0.
    ''' </summary>
    Public Structure dExtents
        Dim mP As dPoint
        Dim pP As dPoint
        Function MidPoint() As dPoint
            Dim lPt As New dPoint((mP.X + pP.X) / 2, (mP.Y + pP.Y) / 2, 0)
            Return lPt
        End Function
        Function Height() As Double
            Return Math.Abs(pP.Y - mP.Y)
        End Function
        Function Width() As Double
            Return Math.Abs(pP.X - mP.X)
        End Function
    End Structure

    Public Structure dRExtents
        Dim lL As dPoint
        Dim lR As dPoint
        Dim uL As dPoint
        Dim uR As dPoint
    End Structure
    ''' <summary>
    ''' Each invalid member is its valid counterpart plus 1000: 1001 pairs with Feed, 1002 with
    ''' CWArc and 1003 with CCWArc. Rapid has no invalid member.
    ''' </summary>
    Public Enum entType
        Rapid = 0
        Feed = 1
        LineInvalid = 1001
        CWArc = 2
        CWInvalid = 1002
        CCWArc = 3
        CCWInvalid = 1003
        Point = 4
        Text = 10
        VCarve = 98

    End Enum
    Public Enum dimType
        Horizontal = 0
        Vertical = 1
        Parallel = 2
        Radius = 3
        Diameter = 4
        Angle = 5
    End Enum

    Public Structure GeometryEntity
        Dim Type As entType
        Dim StartPt As dPoint
        Dim EndPt As dPoint
        Dim Center As dPoint
        Dim Selected As Boolean
        Dim Layer As Integer
        Dim Group As Integer
        Dim Color As Long
        ''' <summary>
        ''' EndPt and Center are copied only for the types that use them. A Point gets EndPt equal
        ''' to StartPt, and every other type leaves both at their zero default. A layer of 0 and a
        ''' color of -1 act as sentinels for ActiveLayer and GetDefaultColor, so an explicit layer 0
        ''' needs SetProperties.
        ''' </summary>
        Public Sub New(iType As entType, iStartPt As dPoint, Optional iEndPt As dPoint = Nothing, Optional iCenter As dPoint = Nothing, Optional iLayer As Integer = 0, Optional iGroup As Integer = 0, Optional iColor As Long = -1)
            Type = iType
            StartPt = iStartPt
            Select Case iType
                Case entType.Rapid, entType.Feed
                    EndPt = iEndPt
                Case entType.CWArc, entType.CCWArc
                    EndPt = iEndPt
                    Center = iCenter
                Case entType.Point
                    EndPt = iStartPt
            End Select
            If iLayer = 0 Then
                Layer = ActiveLayer
            Else
                Layer = iLayer
            End If
            If iColor = -1 Then
                Color = GetDefaultColor()
            Else
                Color = iColor
            End If
            Group = iGroup
            Selected = False
        End Sub

        ''' <summary>
        ''' Builds a full circle. StartPt is Center shifted by iRadius along +X, and EndPt equals
        ''' StartPt. For example, center (10,5) with radius 2 gives start and end (12,5), which
        ''' IsCircle accepts when the radius exceeds 0.0001. Non-arc types leave every point at
        ''' zero.
        ''' </summary>
        Public Sub New(iType As entType, iCenter As dPoint, iRadius As Double, Optional iLayer As Integer = 0, Optional iGroup As Integer = 0, Optional iColor As Long = -1)
            Type = iType
            Select Case iType
                Case entType.CWArc, entType.CCWArc
                    Center = iCenter
                    StartPt = Center
                    With StartPt
                        .X += iRadius
                    End With
                    EndPt = StartPt
            End Select
            If iLayer = 0 Then
                Layer = ActiveLayer
            Else
                Layer = iLayer
            End If
            If iColor = -1 Then
                Color = GetDefaultColor()
            Else
                Color = iColor
            End If
            Group = iGroup
            Selected = False
        End Sub
        ''' <summary>
        ''' Unlike the other constructors, this copy keeps the source's Selected flag instead of
        ''' clearing it.
        ''' </summary>
        Public Sub New(iObj As GeometryEntity)
            Type = iObj.Type
            StartPt = iObj.StartPt
            EndPt = iObj.EndPt
            Center = iObj.Center
            Selected = iObj.Selected
            Layer = iObj.Layer
            Group = iObj.Group
            Color = iObj.Color
        End Sub
        ''' <summary>
        ''' Resets layer, color and group to their defaults but leaves Selected unchanged.
        ''' </summary>
        Public Sub SetDefaultProperties()
            Layer = ActiveLayer
            Color = GetDefaultColor()
            Group = 0
        End Sub
        Public Sub SetProperties(iLayer As Integer, iColor As Long, iGroup As Integer)
            Layer = iLayer
            Color = iColor
            Group = iGroup
        End Sub
        ''' <summary>
        ''' StartRadius and EndRadius are measured separately, and a difference between them is what
        ''' makes an arc a spiral.
        ''' </summary>
        Function StartRadius() As Double
            Return Math.Sqrt((Center.X - StartPt.X) ^ 2 + (Center.Y - StartPt.Y) ^ 2)
        End Function
        Function EndRadius() As Double
            Return Math.Sqrt((EndPt.X - Center.X) ^ 2 + (EndPt.Y - Center.Y) ^ 2)
        End Function

        Function StartAngle() As Double
            Return GetAngle(Center, StartPt)
        End Function
        Function EndAngle() As Double
            Return GetAngle(Center, EndPt)
        End Function
        Function LineAngle() As Double
            Return GetAngle(StartPt, EndPt)
        End Function

        ''' <summary>
        ''' Arc length treats a spiral as a sheared strip: the sweep times the mean radius is
        ''' combined with the radial change by Pythagoras. With r1=1, r2=3 and a sweep of PI, this
        ''' gives sqrt((2PI)^2 + 4), about 6.59. Invalid arcs that are not circles get a sweep of 0
        ''' from SweepAngle, so their length is just the absolute radius change.
        ''' </summary>
        Function Length() As Double
            Select Case Type
                Case entType.Rapid, entType.Feed
                    Return Math.Sqrt((EndPt.X - StartPt.X) ^ 2 + (EndPt.Y - StartPt.Y) ^ 2)
                Case entType.CWArc, entType.CWInvalid, entType.CCWArc, entType.CCWInvalid
                    Dim r1 As Double = StartRadius()
                    Dim r2 As Double = EndRadius()
                    Dim sa As Double = SweepAngle()
                    Return Math.Sqrt((sa * (r1 + r2) / 2) ^ 2 + (r2 - r1) ^ 2)
                Case Else
                    Return 0
            End Select
        End Function
        ''' <summary>
        ''' Invalid lines are not counted as lines, while IsArc below does include invalid arcs.
        ''' </summary>
        Function IsLine() As Boolean
            If Type = entType.Rapid Then Return True
            If Type = entType.Feed Then Return True
            Return False
        End Function
        Function IsArc() As Boolean
            If Type = entType.CWArc Then Return True
            If Type = entType.CWInvalid Then Return True
            If Type = entType.CCWArc Then Return True
            If Type = entType.CCWInvalid Then Return True
            Return False
        End Function
        Function IsCircle() As Boolean
            If Me.IsArc Then
                ' The tolerant = operator applies here, so endpoints within 0.0001 count as
                ' closed. The radius check stops a zero-size arc from being reported as a circle.
                If StartPt = EndPt And StartRadius() > 0.0001 Then
                    Return True
                End If
            End If
            Return False
        End Function

        Function IsPoint() As Boolean
            Return Type = entType.Point
        End Function
        Function IsText() As Boolean
            Return Type = entType.Text
        End Function
        Function IsVCarve() As Boolean
            Return Type = entType.VCarve
        End Function
        ''' <summary>
        ''' A rapid or feed line is invalid only when its length is exactly 0. A line of tiny
        ''' nonzero length passes, and arcs are judged by type alone.
        ''' </summary>
        Function IsInvalid() As Boolean
            Select Case Type
                Case entType.CWInvalid, entType.CCWInvalid, entType.LineInvalid
                    Return True
                Case entType.Rapid
                    If Me.Length = 0 Then Return True
                Case entType.Feed
                    If Me.Length = 0 Then Return True
            End Select
            Return False
        End Function
        ''' <summary>
        ''' For example, a clockwise arc with sa=1.0 and ea=0.5 sweeps 0.5, while sa=0.5 and ea=1.0
        ''' sweeps 2PI-0.5. When the angles are equal but the endpoints differ, as on a one-turn
        ''' spiral, the result is TwoPI. Types other than CWArc and CCWArc return the default 0
        ''' unless IsCircle holds.
        ''' </summary>
        Function SweepAngle() As Double
            Dim sa As Double
            If Me.IsCircle Then Return TwoPI
            sa = StartAngle()
            Dim ea As Double = EndAngle()

            If Type = entType.CWArc Then
                If sa > ea Then
                    SweepAngle = sa - ea
                Else
                    SweepAngle = TwoPI - (ea - sa)
                End If
            ElseIf Type = entType.CCWArc Then
                If sa < ea Then
                    SweepAngle = ea - sa
                Else
                    SweepAngle = TwoPI - (sa - ea)
                End If
            End If
        End Function
        ''' <summary>
        ''' Both ends of the range are inclusive, and equal start and end angles accept any angle.
        ''' Every type that is not CWArc, including the invalid arcs, takes the counterclockwise
        ''' branch. For example, a clockwise arc with sa=0.5 and ea=5.5 wraps through zero, so
        ''' angles of 0.5 or less, or 5.5 or more, are inside.
        ''' </summary>
        Function WithinSweep(iAngle As Double) As Boolean
            Dim sa As Double = StartAngle()
            Dim ea As Double = EndAngle()

            If Type = entType.CWArc Then
                If sa = ea Then Return True
                If sa > ea Then
                    If iAngle >= ea And iAngle <= sa Then Return True
                Else
                    If iAngle <= sa Or iAngle >= ea Then Return True
                End If
            Else
                If sa = ea Then Return True
                If sa < ea Then
                    If iAngle >= sa And iAngle <= ea Then Return True
                Else
                    If iAngle <= ea Or iAngle >= sa Then Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Tests only the direction of iPt from Center, using the same rules as the angle overload.
        ''' The point's distance from Center is not checked.
        ''' </summary>
        Function WithinSweep(iPt As dPoint) As Boolean
            Dim Angle As Double = GetAngle(Center, iPt)
            Dim sa As Double = StartAngle()
            Dim ea As Double = EndAngle()

            If Type = entType.CWArc Then
                If sa = ea Then Return True
                If sa > ea Then
                    If Angle >= ea And Angle <= sa Then Return True
                Else
                    If Angle <= sa Or Angle >= ea Then Return True
                End If
            Else
                If sa = ea Then Return True
                If sa < ea Then
                    If Angle >= sa And Angle <= ea Then Return True
                Else
                    If Angle <= ea Or Angle >= sa Then Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Interpolates the radius linearly with angular progress from the start angle. For
        ''' example, a counterclockwise arc with sa=0, ea=PI, r1=1 and r2=2 gives 1.5 at PI/2. Equal
        ''' start and end angles are treated as a full turn. The radius difference r3 is held as a
        ''' Single, so it is rounded to single precision.
        ''' </summary>
        Function Radius(iAngle As Double) As Double
            Dim sa As Double = StartAngle()        'starting angle
            Dim ea As Double = EndAngle()          'ending angle
            Dim r1 As Double = StartRadius()
            Dim r2 As Double = EndRadius()
            Dim r3 As Single = r2 - r1   'difference in the radii
            Dim AngleDif As Double
            Dim iANgleDif As Double
            Dim iRadius As Double

            If Type = entType.CWArc Then
                If sa = ea Then
                    AngleDif = TwoPI
                Else
                    If sa > ea Then
                        AngleDif = sa - ea
                    Else
                        AngleDif = TwoPI - (ea - sa)
                    End If
                End If
                ' Clockwise progress is measured downward from sa, and a negative result is
                ' wrapped by adding TwoPI. An angle outside the sweep therefore extrapolates past
                ' r2 instead of being clamped.
                iANgleDif = sa - iAngle
                If iANgleDif < 0 Then iANgleDif += TwoPI
                iRadius = r1 + iANgleDif / AngleDif * r3
                Return iRadius
            Else
                If sa = ea Then
                    AngleDif = TwoPI
                Else 'counterclockwise
                    If sa < ea Then
                        AngleDif = ea - sa
                    Else
                        AngleDif = TwoPI - (sa - ea)
                    End If
                End If
                iANgleDif = iAngle - sa
                If iANgleDif < 0 Then iANgleDif += TwoPI
                iRadius = r1 + iANgleDif / AngleDif * r3
                Return iRadius
            End If
        End Function
        ''' <summary>
        ''' Lines return the average of their endpoints. Arcs return the point at half the sweep on
        ''' the mean of the two radii, and types not listed return a zero point.
        ''' </summary>
        Function MidPoint() As dPoint
            Dim Pt As dPoint
            Select Case Type
                Case entType.Point
                    Return StartPt
                Case entType.Rapid, entType.Feed
                    Return (New dPoint((StartPt.X + EndPt.X) / 2, (StartPt.Y + EndPt.Y) / 2, 0))
                Case entType.CWArc
                    Dim sa As Double = StartAngle()
                    Dim ea As Double = EndAngle()
                    Dim r1 As Double = StartRadius()
                    Dim r2 As Double = r1 + (EndRadius() - r1) / 2
                    Dim a As Double
                    ' Equal start and end angles mean a full turn, so the midpoint lies on the
                    ' opposite side at sa+PI.
                    If sa = ea Then
                        a = sa + Math.PI
                    ElseIf sa > ea Then  ' normally clockwise
                        a = sa - ((sa - ea) / 2)
                    Else
                        ' The wrapped case can give a negative angle, which Cos and Sin handle
                        ' directly. For example, sa=0.5 and ea=5.5 give a = 0.5 - (2PI-5)/2, about
                        ' -0.142.
                        a = sa - ((TwoPI - (ea - sa)) / 2)
                    End If
                    Pt = New dPoint(Center.X + Math.Cos(a) * r2, Center.Y + Math.Sin(a) * r2, 0)
                Case entType.CCWArc
                    Dim sa As Double = StartAngle()
                    Dim ea As Double = EndAngle()
                    Dim r1 As Double = StartRadius()
                    Dim r2 As Double = r1 + (EndRadius() - r1) / 2
                    Dim a As Double
                    If sa = ea Then
                        a = sa + Math.PI
                    ElseIf sa < ea Then
                        a = sa + (ea - sa) / 2
                    Else
                        ' Mirrors the clockwise wrap: half of the wrapped sweep is added to sa, so
                        ' the result can exceed TwoPI, which Cos and Sin also accept.
                        a = sa + ((TwoPI - (sa - ea)) / 2)
                    End If
                    Pt = New dPoint(Center.X + Math.Cos(a) * r2, Center.Y + Math.Sin(a) * r2, 0)
            End Select
            Return Pt
        End Function
    End Structure

End Module
