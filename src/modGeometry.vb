' Holds the 2D geometry routines for an array-based drawing of lines, arcs and points: clip-text
' conversion, angle and intersection primitives, array transforms, extents, and edits such as
' fillet, join, trim, split and tangent circles. GetAngle (radians in [0, 2π), counterclockwise
' from +X), LineIntersect, PointPerp, GetLAIntersect, GetAAIntersect and GetArcCenterP feed the
' higher routines. The two curve intersections return 0 for none, 2 for one point in the first
' output and 1 for two points. Most loops start at index 1, copy modes append with ReDim Preserve,
' and edits change entities through ByRef parameters. RotatePoint and the array rotations take
' degrees.
Option Compare Text
Option Explicit On

Imports System.Math
Imports SketchNC.modGeometryDefinitions

''' <summary>
''' Routines here read and write shared state besides their arguments: the copy transforms index
''' tGroups, MoveEndPoint and the extents Sub work on gFile, extents filter through DXFLayers, and
''' several edits consult CurCFG, so callers must keep those in step with the arrays they pass.
''' </summary>
Module modGeometry
    ''' <summary>
    ''' Builds the text for the requested range once, then sends that same string to the debug
    ''' output and to the clipboard; the index defaults mean the same as in GetGeometryAsString.
    ''' </summary>
    Public Sub DisplayGeometry(iFile() As GeometryEntity, Optional StartIndex As Integer = 1, Optional EndIndex As Integer = 0)
        Dim strGeometry As String = GetGeometryAsString(iFile, StartIndex, EndIndex)
        Debug.WriteLine(strGeometry)
        ' Any exception from clearing or setting the clipboard is caught, so the debug output
        ' already written stands and the caller never sees a clipboard failure.
        Try
            Clipboard.Clear()
            Clipboard.SetText(strGeometry)
        Catch ex As Exception
            ' my motherboard has a broken clipboard audio stack (but no audio at all) and this code blows up
        End Try
    End Sub

    ''' <summary>
    ''' Concatenates one ClipGeometryToString line per entity, each followed by CRLF including the
    ''' last. StartIndex defaults to 1, so slot 0 is left out unless asked for; for an array with
    ''' UBound 3 and default arguments the result holds three lines, for entries 1, 2 and 3.
    ''' </summary>
    Public Function GetGeometryAsString(iFile() As GeometryEntity, Optional StartIndex As Integer = 1, Optional EndIndex As Integer = 0) As String
        Dim strLine As String
        Dim strGeometry As String = ""
        Dim I As Integer

        ' Because 0 is the end sentinel, a caller cannot ask to stop at slot 0; a StartIndex
        ' beyond the resolved end skips the loop and returns an empty string.
        If EndIndex = 0 Then ' if 0, then end of gcode file
            EndIndex = UBound(iFile)
        End If

        For I = StartIndex To EndIndex
            strLine = ClipGeometryToString(iFile(I))

            strGeometry = strGeometry & strLine & vbCrLf
        Next I
        GetGeometryAsString = strGeometry
    End Function

    ''' <summary>
    ''' Writes the single-entity text only to the debug output; unlike DisplayGeometry it leaves the
    ''' clipboard alone.
    ''' </summary>
    Public Sub DisplayEntity(gObj As GeometryEntity)
        Dim strLine As String

        strLine = GetEntityAsString(gObj)

        Debug.WriteLine(strLine)
    End Sub

    ''' <summary>
    ''' Gives the same text as one line of GetGeometryAsString, without the trailing CRLF.
    ''' </summary>
    Public Function GetEntityAsString(gObj As GeometryEntity) As String
        GetEntityAsString = ClipGeometryToString(gObj)
    End Function

    Public Sub PointToXY(iPt As dPoint, ByRef X As Double, ByRef Y As Double)
        X = iPt.X
        Y = iPt.Y
    End Sub

    ''' <summary>
    ''' Takes a copy of iPt1 before it is overwritten, so after the call each ByRef argument holds
    ''' the other's former value.
    ''' </summary>
    Public Sub SwapPoints(ByRef iPt1 As dPoint, ByRef iPt2 As dPoint)
        Dim iPt As dPoint

        iPt = New dPoint(iPt1)
        iPt1 = iPt2
        iPt2 = iPt
    End Sub

    ''' <summary>
    ''' Wraps a point and a second position into a temporary entity so the property form can show
    ''' them; ex and ey are Single and are widened into EndPt, and the other entity fields are left
    ''' as declared.
    ''' </summary>
    Public Sub ShowPointInfo(sPoint As dPoint, ex As Single, ey As Single)
        Dim gObj As GeometryEntity

        gObj.StartPt = sPoint
        gObj.EndPt.X = ex
        gObj.EndPt.Y = ey

        ShowEntityInfo(gObj)
    End Sub

    ''' <summary>
    ''' Stores the entity in the shared eiObj before asking FrmObjectProperties to refresh, so the
    ''' value is in place when UpdateEntityInfo runs; clrInfo is passed straight through.
    ''' </summary>
    Public Sub ShowEntityInfo(gObj As GeometryEntity, Optional clrInfo As Boolean = False)
        eiObj = gObj
        Call FrmObjectProperties.UpdateEntityInfo(clrInfo)
    End Sub

    ''' <summary>
    ''' Writes one entity as a comma-separated line: a type prefix glued to the first number, the
    ''' coordinates, then layer, group and color. Lines give four numbers, arcs six (start, end,
    ''' center) and points two; a line from (1, 2) to (3.25, 4) yields the numbers 1.0, 2.0, 3.25
    ''' and 4.0 after the prefix L. ClipStringToGeometry reads the same field order back.
    ''' </summary>
    Public Function ClipGeometryToString(gObj As GeometryEntity) As String
        Dim strGeo As String = ""
        ' The pattern forces at least one integer digit and one decimal and allows up to seven
        ' decimals, so 1 prints as 1.0 and 0.123456789 as 0.1234568.
        Const fmStr As String = "###0.0######"
        ' IsLine is tested before IsArc and IsPoint; an entity matching none of them gets no
        ' prefix and no coordinates, only the trailing layer, group and color.
        If gObj.IsLine Then
            strGeo = "L"
            strGeo &= RegionalFormat(gObj.StartPt.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.StartPt.Y, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.EndPt.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.EndPt.Y, fmStr) & ", "
        ElseIf gObj.IsArc Then
            ' CWArc writes AC and any other arc writes AW; ClipStringToGeometry maps AC back to
            ' CWArc and AW to CCWArc.
            If gObj.Type = entType.CWArc Then strGeo = "AC" Else strGeo = "AW"
            strGeo &= RegionalFormat(gObj.StartPt.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.StartPt.Y, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.EndPt.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.EndPt.Y, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.Center.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.Center.Y, fmStr) & ", "
        ElseIf gObj.IsPoint Then
            strGeo = "P"
            strGeo &= RegionalFormat(gObj.StartPt.X, fmStr) & ", "
            strGeo &= RegionalFormat(gObj.StartPt.Y, fmStr) & ", "
        End If
        ' These three fields follow every entity kind; color comes last with no trailing
        ' separator.
        strGeo &= gObj.Layer & ", "
        strGeo &= gObj.Group & ", "
        strGeo &= gObj.Color
        ClipGeometryToString = strGeo

    End Function

    ''' <summary>
    ''' Parses one clip line back into an entity by calling GetValue repeatedly with the same cursor
    ''' variable tB, so the reads follow ClipGeometryToString's field order. Under Option Compare
    ''' Text the prefix tests ignore case, so a line starting with a lowercase l is read as a line.
    ''' </summary>
    Public Function ClipStringToGeometry(gStr As String) As GeometryEntity
        ' reads a line from a legacy .clip file and converts it to a geometry structure
        Dim tB As Integer
        ' The entity starts as Rapid; it keeps that type only when the text starts with neither L
        ' nor P and its first two characters are neither AC nor AW.
        Dim gObj As New GeometryEntity(entType.Rapid, ZeroPt, Nothing, Nothing, 0, 0, -1)
        ' The one-letter prefixes L and P are checked first; any other text falls into the arc
        ' branch.
        If Left(gStr, 1) = "L" Then
            ' lines -- 5 values
            tB = 2
            ' A clip line beginning with L becomes a Feed entity, not a Rapid one.
            gObj.Type = entType.Feed
            gObj.StartPt.X = GetValue(gStr, tB)  ' start of line
            gObj.StartPt.Y = GetValue(gStr, tB)
            gObj.EndPt.X = GetValue(gStr, tB)  ' end
            gObj.EndPt.Y = GetValue(gStr, tB)
        ElseIf Left(gStr, 1) = "P" Then
            ' tB 2 sits just past a one-letter prefix; the arc branch uses 3 to step past AC or
            ' AW.
            tB = 2
            gObj.Type = entType.Point
            gObj.StartPt.X = GetValue(gStr, tB)  ' start of line
            gObj.StartPt.Y = GetValue(gStr, tB)
        Else
            ' arcs -- 7 values
            tB = 3
            ' Text that reaches this branch without AC or AW still has six coordinates read from
            ' position 3 and stays Rapid.
            If Left(gStr, 2) = "AC" Then
                gObj.Type = entType.CWArc
            ElseIf Left(gStr, 2) = "AW" Then
                gObj.Type = entType.CCWArc
            End If
            gObj.StartPt.X = GetValue(gStr, tB)  ' start of arc
            gObj.StartPt.Y = GetValue(gStr, tB)
            gObj.EndPt.X = GetValue(gStr, tB)  ' end
            gObj.EndPt.Y = GetValue(gStr, tB)
            gObj.Center.X = GetValue(gStr, tB)  ' center
            gObj.Center.Y = GetValue(gStr, tB)
        End If
        ' The trailing layer, group and color are read from wherever the cursor stopped in
        ' whichever branch ran.
        gObj.Layer = GetValue(gStr, tB)  ' layer
        gObj.Group = GetValue(gStr, tB)
        gObj.Color = GetValue(gStr, tB)
        Return gObj
    End Function

    ''' <summary>
    ''' Treats the line as valid when four successive GetValue calls each move the cursor; the first
    ''' call that leaves tB where it was makes the result False. Reading starts at position 1, so
    ''' any prefix letter is part of what the first call sees. Value itself is never checked; only
    ''' the cursor movement counts.
    ''' </summary>
    Public Function ClipStringOK(gStr As String) As Boolean
        ' validates short (legacy) string from .clip file
        Dim tB As Integer
        Dim tB2 As Integer
        Dim Value As Double
        tB = 1
        tB2 = 1
        Value = GetValue(gStr, tB)
        ' tB2 holds the cursor position from before the read; finding it equal afterwards is taken
        ' as no value read.
        If tB2 = tB Then
            ClipStringOK = False
            Exit Function
        Else
            tB2 = tB
        End If
        Value = GetValue(gStr, tB)
        If tB2 = tB Then
            ClipStringOK = False
            Exit Function
        Else
            tB2 = tB
        End If
        Value = GetValue(gStr, tB)
        If tB2 = tB Then
            ClipStringOK = False
            Exit Function
        Else
            tB2 = tB
        End If
        Value = GetValue(gStr, tB)
        If tB2 = tB Then
            ClipStringOK = False
            Exit Function
        Else
            ' True is reached only after the fourth read has moved the cursor; text beyond four
            ' values is not examined.
            ClipStringOK = True
        End If
    End Function

    ''' <summary>
    ''' Computes arccos through the identity acos(x) = π/2 − atan(x / sqrt(1 − x²)), giving radians
    ''' in (0, π); for 0.5 the Atan term is −π/6, so the result is π/3.
    ''' </summary>
    Public Function ArcCosine(op1 As Double) As Double
        ' Any |op1| of 1 or more returns 0, both 1 and −1 included, which keeps the square root
        ' away from zero and negative arguments.
        If Abs(op1) >= 1.0 Then
            Return 0
        Else
            Return Atan(-op1 / Sqrt(1.0 - op1 ^ 2)) + PI / 2
        End If
    End Function

    ''' <summary>
    ''' Returns the direction of (DeltaX, DeltaY) in radians in [0, 2π), counterclockwise from +X.
    ''' The axis cases are handled first so Atan never divides by zero, and a zero vector gives 0.
    ''' For (−1, 1) the reference angle is π/4 and the second-quadrant rule gives 3π/4; for (1, −1)
    ''' the result is 7π/4.
    ''' </summary>
    Public Function GetAngle(DeltaX As Double, DeltaY As Double) As Double
        Dim A As Double
        If DeltaX = 0 And DeltaY = 0 Then
            Return 0
        ElseIf DeltaY = 0 And DeltaX > 0 Then
            Return 0
        ElseIf DeltaX = 0 And DeltaY > 0 Then
            Return PI / 2
        ElseIf DeltaY = 0 And DeltaX < 0 Then
            Return PI
        ElseIf DeltaX = 0 And DeltaY < 0 Then
            Return PI * 3 / 2
        Else
            ' A is the reference angle in (0, π/2); each quadrant maps it onto the full turn:
            ' first A, second π − A, third π + A, fourth 2π − A.
            A = Abs(Atan(DeltaY / DeltaX))
            If DeltaX > 0 And DeltaY > 0 Then
                Return A
            ElseIf DeltaX < 0 And DeltaY > 0 Then
                Return PI - A
            ElseIf DeltaX < 0 And DeltaY < 0 Then
                Return A + PI
            ElseIf DeltaX > 0 And DeltaY < 0 Then
                Return PI * 2 - A
            Else
                Return A
            End If
        End If

    End Function

    ''' <summary>
    ''' Same quadrant logic applied to ePoint − sPoint, giving the direction from sPoint toward
    ''' ePoint; for sPoint (2, 2) and ePoint (2, 0) the deltas are 0 and −2, so the result is 3π/2.
    ''' Coincident points give 0.
    ''' </summary>
    Public Function GetAngle(sPoint As dPoint, ePoint As dPoint) As Double
        Dim DeltaX As Double = ePoint.X - sPoint.X
        Dim DeltaY As Double = ePoint.Y - sPoint.Y
        Dim A As Double
        If DeltaX = 0 And DeltaY = 0 Then
            Return 0
        ElseIf DeltaY = 0 And DeltaX > 0 Then
            Return 0
        ElseIf DeltaX = 0 And DeltaY > 0 Then
            Return PI / 2
        ElseIf DeltaY = 0 And DeltaX < 0 Then
            Return PI
        ElseIf DeltaX = 0 And DeltaY < 0 Then
            Return PI * 3 / 2
        Else
            A = Abs(Atan(DeltaY / DeltaX))
            If DeltaX > 0 And DeltaY > 0 Then
                Return A
            ElseIf DeltaX < 0 And DeltaY > 0 Then
                Return PI - A
            ElseIf DeltaX < 0 And DeltaY < 0 Then
                Return A + PI
            ElseIf DeltaX > 0 And DeltaY < 0 Then
                Return PI * 2 - A
            Else
                Return A
            End If
        End If

    End Function

    ''' <summary>
    ''' Gives the counterclockwise turn from ray iPt2→iPt1 to ray iPt2→iPt3, in [0, 2π). With the
    ''' vertex at the origin, iPt1 (1, 0) and iPt3 (0, 1) give π/2; swapping iPt1 and iPt3 gives
    ''' −π/2, which is wrapped to 3π/2.
    ''' </summary>
    Public Function GetRelAngle(iPt1 As dPoint, iPt2 As dPoint, iPt3 As dPoint) As Double
        ' iPt2 is vertex
        Dim a1 As Double
        a1 = GetAngle(iPt2, iPt3) - GetAngle(iPt2, iPt1)
        If a1 < 0 Then a1 += PI * 2 ' ensure angle is positive

        Return a1

    End Function

    ''' <summary>
    ''' Measures at iPtE: the angle toward iPoint minus the angle back toward iPtS, wrapped to [0,
    ''' 2π), is at least π when iPoint lies left. For iPtS (0, 0), iPtE (1, 0) and iPoint (1, 1) the
    ''' angles are π/2 and π, the difference −π/2 wraps to 3π/2, so True. Collinear points give π
    ''' when beyond iPtE (True) and 0 when behind it (False).
    ''' </summary>
    Public Function IsLeft(iPtS As dPoint, iPtE As dPoint, iPoint As dPoint) As Boolean
        ' returns true if the rotation from iPtS to iPoint is to the left of the rotation from iPtS to iPtE
        Dim a2 As Double

        a2 = GetAngle(iPtE, iPoint) - GetAngle(iPtE, iPtS)
        If a2 < 0 Then a2 += PI * 2 ' ensure angle is positive
        Return a2 >= PI

    End Function

    ''' <summary>
    ''' Same test using the entity's StartPt and EndPt; only those two points are read, so for an
    ''' arc it judges against the chord, not the curve.
    ''' </summary>
    Public Function IsLeft(iLine As GeometryEntity, iPoint As dPoint) As Boolean
        ' returns true if iPoint is to the left of iLine (looking from iLine.ptS to iLine.ptE)
        Dim a2 As Double

        a2 = GetAngle(iLine.EndPt, iPoint) - GetAngle(iLine.EndPt, iLine.StartPt)
        If a2 < 0 Then a2 += PI * 2 ' ensure angle is positive
        Return a2 >= PI

    End Function

    ''' <summary>
    ''' Reflects entities about the infinite line through iLine's endpoints, acting only on selected
    ''' entries. Without CopyGeometry each reflected entity replaces its original; with it the
    ''' original stays and an unselected reflected copy is appended.
    ''' </summary>
    Public Sub MirrorGeometry(ByRef iFile() As GeometryEntity, iLine As GeometryEntity, Optional CopyGeometry As Boolean = False)
        Dim I As Integer
        Dim I2 As Integer
        Dim iPt As dPoint
        Dim gObj As GeometryEntity

        If CopyGeometry Then Call GetGroupsTransform(gFile) ' in case we split a group

        ' The For bound is evaluated once when the loop starts, so copies appended inside the loop
        ' are not visited and only the original entries are reflected.
        For I = 1 To UBound(iFile)
            gObj = iFile(I)
            If gObj.Selected Then
                ' Each point P is reflected by finding its foot F on iLine and rotating P 180°
                ' about F, which lands on 2F − P; with iLine along the X axis, (3, 4) has foot (3,
                ' 0) and maps to (3, −4). Center is reflected for every entity type.
                iPt = PointPerp(iLine, gObj.StartPt)
                gObj.StartPt = RotatePoint(iPt, gObj.StartPt, 180)
                iPt = PointPerp(iLine, gObj.EndPt)
                gObj.EndPt = RotatePoint(iPt, gObj.EndPt, 180)
                iPt = PointPerp(iLine, gObj.Center)
                gObj.Center = RotatePoint(iPt, gObj.Center, 180)
                ' A reflection reverses turning direction, so the arc direction is swapped for the
                ' arc to trace the mirrored curve.
                If gObj.Type = entType.CWArc Then
                    gObj.Type = entType.CCWArc
                ElseIf gObj.Type = entType.CCWArc Then
                    gObj.Type = entType.CWArc
                End If

                If CopyGeometry Then
                    ' The copy goes to a new last slot and is marked unselected, leaving only
                    ' originals selected; a positive group number is translated through tGroups
                    ' instead of being kept.
                    I2 = UBound(iFile) + 1
                    ReDim Preserve iFile(I2)
                    iFile(I2) = gObj
                    iFile(I2).Selected = False
                    If gObj.Group > 0 Then iFile(I2).Group = tGroups(iFile(I2).Group)
                Else
                    iFile(I) = gObj
                End If

            End If
        Next I

    End Sub

    ''' <summary>
    ''' Applies the horizontal shear x' = x + y·ShearValue with y unchanged; for ShearValue 0.5 the
    ''' point (2, 4) becomes (4, 4). Lines shear their endpoints; arcs are first broken into line
    ''' entities by ArcToGeometry with 0.005 as its third argument and those are sheared, so arcs
    ''' come back as chains of lines.
    ''' </summary>
    Public Sub ShearGeometry(ByRef iFile() As GeometryEntity, ShearValue As Double, Optional CopyGeometry As Boolean = False)
        ' shears lines, arcs (as short lines) and points
        Dim I As Integer
        Dim I2 As Integer
        Dim tFile() As GeometryEntity
        Dim gObj As GeometryEntity
        Dim I1 As Integer

        ' Copy mode appends sheared results after the existing entries and leaves the originals
        ' untouched; only lines and arcs produce copies in this branch.
        If CopyGeometry Then
            ' I1 first holds the original UBound as the loop bound; the For bound is fixed when
            ' the loop starts, so reassigning I1 inside the arc branch does not change how many
            ' originals are visited.
            I1 = UBound(iFile)
            For I = 1 To I1
                gObj = iFile(I)
                If gObj.Selected Then
                    If gObj.IsLine Then
                        gObj.StartPt.X += gObj.StartPt.Y * ShearValue
                        gObj.EndPt.X += gObj.EndPt.Y * ShearValue
                        ' The appended copy keeps the original's Selected flag.
                        ReDim Preserve iFile(UBound(iFile) + 1)
                        iFile(UBound(iFile)) = gObj
                    ElseIf gObj.IsArc Then
                        ' I1 now marks the first index past the current end, so the inner loop
                        ' shears only the entries from there to the UBound reached after
                        ' ArcToGeometry runs.
                        I1 = UBound(iFile) + 1
                        Call ArcToGeometry(iFile, gObj, 0.005)
                        For I2 = I1 To UBound(iFile)
                            gObj = iFile(I2)
                            gObj.StartPt.X += gObj.StartPt.Y * ShearValue
                            gObj.EndPt.X += gObj.EndPt.Y * ShearValue
                            iFile(I2) = gObj
                        Next I2
                    End If
                End If
            Next I
        Else
            ' tFile keeps the old array while ReDim without Preserve gives iFile a fresh one-slot
            ' array; every entity is then re-added in its original order, so an arc's segments
            ' take the arc's place in the sequence. Slot 0 of the result is a new default entry,
            ' not the old slot 0.
            tFile = iFile
            ReDim iFile(0)
            For I = 1 To UBound(tFile)
                gObj = tFile(I)
                If gObj.Selected Then
                    If gObj.IsLine Then
                        gObj.StartPt.X += gObj.StartPt.Y * ShearValue
                        gObj.EndPt.X += gObj.EndPt.Y * ShearValue
                        ReDim Preserve iFile(UBound(iFile) + 1)
                        iFile(UBound(iFile)) = gObj
                    ElseIf gObj.IsArc Then
                        I1 = UBound(iFile) + 1
                        ' now get the arc geometry and offset those entities
                        Call ArcToGeometry(iFile, gObj, 0.005)
                        For I2 = I1 To UBound(iFile)
                            gObj = iFile(I2)
                            gObj.StartPt.X += gObj.StartPt.Y * ShearValue
                            gObj.EndPt.X += gObj.EndPt.Y * ShearValue
                            iFile(I2) = gObj
                        Next I2
                    ElseIf gObj.IsPoint Then
                        gObj.StartPt.X += gObj.StartPt.Y * ShearValue
                        ' A point keeps EndPt equal to its sheared StartPt.
                        gObj.EndPt = gObj.StartPt
                        ReDim Preserve iFile(UBound(iFile) + 1)
                        iFile(UBound(iFile)) = gObj
                    End If
                Else
                    ' Unselected entities are re-added unchanged so the rebuilt array keeps them
                    ' in order.
                    ReDim Preserve iFile(UBound(iFile) + 1)
                    iFile(UBound(iFile)) = gObj
                End If
            Next I

        End If

    End Sub

    ''' <summary>
    ''' Translates by sShift either every entity or, with SelectedOnly, the selected ones. Start and
    ''' end always move; Center moves only for arcs. With CopyGeometry the moved versions are
    ''' appended unselected and the originals stay.
    ''' </summary>
    Public Sub ShiftGeometry(ByRef iFile() As GeometryEntity, sShift As dPoint, Optional CopyGeometry As Boolean = False, Optional SelectedOnly As Boolean = False)
        ' shift entire geometry file
        Dim I As Integer
        Dim I1 As Integer
        Dim gObj As GeometryEntity

        If CopyGeometry Then Call GetGroupsTransform(gFile) ' in case we split a group

        For I = 1 To UBound(iFile)
            gObj = iFile(I)
            If (SelectedOnly = False) Or (gObj.Selected = True) Then

                gObj.StartPt.X += sShift.X
                gObj.StartPt.Y += sShift.Y
                gObj.EndPt.X += sShift.X
                gObj.EndPt.Y += sShift.Y

                If gObj.IsArc Then
                    gObj.Center.X += sShift.X
                    gObj.Center.Y += sShift.Y
                End If


                ' Copy handling matches MirrorGeometry: a new last slot, Selected cleared, a
                ' positive group remapped through tGroups.
                If CopyGeometry Then
                    I1 = UBound(iFile) + 1
                    ReDim Preserve iFile(I1)
                    iFile(I1) = gObj
                    iFile(I1).Selected = False
                    If gObj.Group > 0 Then iFile(I1).Group = tGroups(iFile(I1).Group)
                Else
                    iFile(I) = gObj
                End If
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Applies the same translation rules as ShiftGeometry to one entity and returns the result;
    ''' Center moves only when the entity is an arc.
    ''' </summary>
    Public Function ShiftEntity(iObj As GeometryEntity, sShift As dPoint) As GeometryEntity
        ' shift a single selected entity
        Dim gObj As GeometryEntity

        gObj = iObj

        gObj.StartPt.X += sShift.X
        gObj.StartPt.Y += sShift.Y
        gObj.EndPt.X += sShift.X
        gObj.EndPt.Y += sShift.Y

        If gObj.IsArc Then
            gObj.Center.X += sShift.X
            gObj.Center.Y += sShift.Y
        End If

        Return gObj


    End Function

    ''' <summary>
    ''' Rotates about rCenter by Rangle degrees, counterclockwise for positive values, since
    ''' RotatePoint does the conversion; rotating (1, 0) about the origin by 90 gives (0, 1). Start,
    ''' end and Center rotate for every entity type. Selection and copy handling match
    ''' ShiftGeometry.
    ''' </summary>
    Public Sub RotateGeometry(ByRef iFile() As GeometryEntity, rCenter As dPoint, Rangle As Double, Optional CopyGeometry As Boolean = False, Optional SelectedOnly As Boolean = False)
        ' rotate entire geometry file
        Dim I As Integer
        Dim I1 As Integer
        Dim gObj As GeometryEntity

        If CopyGeometry Then Call GetGroupsTransform(iFile) ' in case we split a group

        For I = 1 To UBound(iFile)
            gObj = iFile(I)
            If (SelectedOnly = False) Or (gObj.Selected = True) Then
                gObj.StartPt = RotatePoint(rCenter, gObj.StartPt, Rangle)

                gObj.EndPt = RotatePoint(rCenter, gObj.EndPt, Rangle)

                gObj.Center = RotatePoint(rCenter, gObj.Center, Rangle)

                If CopyGeometry Then
                    I1 = UBound(iFile) + 1
                    ReDim Preserve iFile(I1)
                    iFile(I1) = gObj
                    iFile(I1).Selected = False
                    If gObj.Group > 0 Then iFile(I1).Group = tGroups(iFile(I1).Group)
                Else
                    iFile(I) = gObj
                End If
            End If

        Next I
    End Sub

    ''' <summary>
    ''' Scales selected entities about sPoint with independent factors, p' = s + (p − s)·k per axis;
    ''' with sPoint (1, 1), xScale 2 and yScale 3, the point (2, 2) becomes (3, 4). There is no
    ''' SelectedOnly switch here: only selected entities are scaled. Center moves only for arcs.
    ''' </summary>
    Public Sub ScaleGeometry(ByRef iFile() As GeometryEntity, sPoint As dPoint, xScale As Double, yScale As Double, Optional CopyGeometry As Boolean = False)
        ' scale entire geometry file
        Dim I As Integer
        Dim I1 As Integer
        Dim gObj As GeometryEntity

        If CopyGeometry Then Call GetGroupsTransform(gFile) ' in case we split a group

        For I = 1 To UBound(iFile)
            gObj = iFile(I)
            If (gObj.Selected = True) Then

                gObj.StartPt.X = sPoint.X + ((gObj.StartPt.X - sPoint.X) * xScale)
                gObj.StartPt.Y = sPoint.Y + ((gObj.StartPt.Y - sPoint.Y) * yScale)

                gObj.EndPt.X = sPoint.X + ((gObj.EndPt.X - sPoint.X) * xScale)
                gObj.EndPt.Y = sPoint.Y + ((gObj.EndPt.Y - sPoint.Y) * yScale)

                If gObj.IsArc Then
                    gObj.Center.X = sPoint.X + ((gObj.Center.X - sPoint.X) * xScale)
                    gObj.Center.Y = sPoint.Y + ((gObj.Center.Y - sPoint.Y) * yScale)
                End If


                If CopyGeometry Then
                    I1 = UBound(iFile) + 1
                    ReDim Preserve iFile(I1)
                    iFile(I1) = gObj
                    iFile(I1).Selected = False
                    If gObj.Group > 0 Then iFile(I1).Group = tGroups(iFile(I1).Group)
                Else
                    iFile(I) = gObj
                End If
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Replaces the endpoint iPt1 with iPt2 on every entity from index 1 whose start or end equals
    ''' iPt1, so entities joined at that point stay joined.
    ''' </summary>
    Public Sub MovePoint(ByRef iFile() As GeometryEntity, iPt1 As dPoint, iPt2 As dPoint)
        ' moves a point between entities
        ' used to apply a line extend
        ' can only move lines
        Dim I As Integer
        Dim sRad As Double

        Dim ePt1 As dPoint = iPt1 ' test for equal points -- a mysterious crash came down to == with negative zero (!)
        Dim ePt2 As dPoint = iPt2

        For I = 1 To UBound(iFile)
            If iFile(I).StartPt = ePt1 Then
                If iFile(I).IsLine Then
                    iFile(I).StartPt = ePt2
                Else
                    ' not arc or circle
                    If Not iFile(I).IsCircle Then
                        ' For an arc the signed radius is taken before the endpoint moves:
                        ' StartRadius, negated when the sweep exceeds π, so GetArcCenterP picks
                        ' the far-side center and a major arc stays major. The center is only
                        ' recomputed when CurCFG.MoveCenter is set; otherwise it stays put and the
                        ' moved endpoint need not lie at the old radius.
                        sRad = iFile(I).StartRadius
                        If iFile(I).SweepAngle > PI Then sRad = -sRad
                        iFile(I).StartPt = ePt2
                        If CurCFG.MoveCenter Then
                            Call GetArcCenterP(iFile(I), sRad)
                        End If
                    End If
                End If
            End If
            ' The end test sees the entity as already updated above. A circle, whose start equals
            ' its end, is skipped by the start test and handled here, where both start and end
            ' move to ePt2 while its Center stays.
            If iFile(I).EndPt = ePt1 Then
                If iFile(I).IsLine Then
                    iFile(I).EndPt = ePt2
                Else

                    ' not arc or circle
                    sRad = iFile(I).StartRadius
                    If iFile(I).IsCircle Then
                        ' just move it
                        iFile(I).StartPt = ePt2
                        iFile(I).EndPt = ePt2
                    Else
                        If iFile(I).SweepAngle > PI Then sRad = -sRad
                        iFile(I).EndPt = ePt2
                        If CurCFG.MoveCenter Then
                            Call GetArcCenterP(iFile(I), sRad)
                        End If
                    End If
                End If
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Makes entity lIndex of gFile end where entity lIndex + 1 starts, closing a gap in a chain.
    ''' Nothing happens for the last entry or beyond. Arcs are recentered with the same
    ''' signed-radius rule as MovePoint, without checking CurCFG.MoveCenter; circles are left alone.
    ''' </summary>
    Public Sub MoveEndPoint(lIndex As Integer)
        ' moves end point for line tools
        Dim sRad As Double
        If lIndex >= UBound(gFile) Then Exit Sub

        If gFile(lIndex).IsLine Then
            gFile(lIndex).EndPt = gFile(lIndex + 1).StartPt
        ElseIf gFile(lIndex).IsArc Then
            sRad = gFile(lIndex).StartRadius
            If Not gFile(lIndex).IsCircle Then
                If gFile(lIndex).SweepAngle > PI Then sRad = -sRad
                gFile(lIndex).EndPt = gFile(lIndex + 1).StartPt
                Call GetArcCenterP(gFile(lIndex), sRad)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Interpolates along StartPt→EndPt by pDist / Length, so pDist beyond the length extrapolates
    ''' past EndPt and a negative one lands behind StartPt. For (0, 0)–(10, 0) and pDist 2.5 the
    ''' ratio is 0.25, giving (2.5, 0). A zero-length line returns StartPt rather than dividing by
    ''' zero.
    ''' </summary>
    Public Function GetPointOnLine(iLine As GeometryEntity, pDist As Double) As dPoint
        ' get point on line. distance from start iLine.StartPt and aline
        Dim pRatio As Double
        Dim dLen As Double = iLine.Length
        Dim gPt As New dPoint

        If dLen > 0 Then
            pRatio = pDist / dLen
            gPt.X = iLine.StartPt.X + ((iLine.EndPt.X - iLine.StartPt.X) * pRatio)
            gPt.Y = iLine.StartPt.Y + ((iLine.EndPt.Y - iLine.StartPt.Y) * pRatio)
        Else
            gPt = iLine.StartPt
        End If

        Return gPt

    End Function

    ''' <summary>
    ''' Same interpolation taken between two bare points, with the same zero-length fallback to sPt.
    ''' </summary>
    Public Function GetPointOnLine(sPt As dPoint, ePt As dPoint, pDist As Double) As dPoint
        ' get point on line. distance from start iLine.StartPt and aline
        Dim pRatio As Double
        Dim dLen As Double = sPt.DistanceTo(ePt)
        Dim gPt As dPoint

        If dLen > 0 Then
            pRatio = pDist / dLen
            gPt.X = sPt.X + ((ePt.X - sPt.X) * pRatio)
            gPt.Y = sPt.Y + ((ePt.Y - sPt.Y) * pRatio)
        Else
            gPt = sPt
        End If

        Return gPt
    End Function

    ''' <summary>
    ''' For lines and points this is the straight distance from StartPt, not a distance projected
    ''' along the line; arcs go through GetPointDistanceFromArcStart, and any other type returns 0.
    ''' </summary>
    Public Function GetPointDistanceFromEntityStart(gObj As GeometryEntity, iPt As dPoint) As Double
        ' returns point distance from start of entity
        If gObj.IsLine Then Return gObj.StartPt.DistanceTo(iPt)
        If gObj.IsArc Then Return GetPointDistanceFromArcStart(gObj, iPt)
        If gObj.IsPoint Then Return gObj.StartPt.DistanceTo(iPt)
        Return 0
    End Function

    ''' <summary>
    ''' Measures along an arc from its start to the angle of iPt about Center: the sweep in the
    ''' arc's direction times StartRadius, combined by Pythagoras with the radius change between the
    ''' start and that angle. For a CCW arc of radius 2 starting at angle 0 and a point at π/2,
    ''' dAngle is π/2 and the result is π.
    ''' </summary>
    Public Function GetPointDistanceFromArcStart(gObj As GeometryEntity, iPt As dPoint) As Double
        Dim sAngle As Double
        Dim eAngle As Double
        Dim sRadius As Double
        Dim eRadius As Double
        Dim dAngle As Double

        sAngle = gObj.StartAngle
        eAngle = GetAngle(gObj.Center, iPt)
        sRadius = gObj.StartRadius
        eRadius = gObj.Radius(eAngle)
        ' A point at exactly the start angle counts as a full turn, so it yields the whole
        ' circumference rather than 0; for types other than CWArc and CCWArc dAngle stays 0.
        If sAngle = eAngle Then
            dAngle = PI * 2
        ElseIf gObj.Type = entType.CWArc Then
            If sAngle > eAngle Then
                dAngle = sAngle - eAngle
            Else
                dAngle = (PI * 2) - (eAngle - sAngle)
            End If
        ElseIf gObj.Type = entType.CCWArc Then
            If sAngle < eAngle Then
                dAngle = eAngle - sAngle
            Else
                dAngle = (PI * 2) - (sAngle - eAngle)
            End If
        End If

        ' sweep distance on avg radius
        Return Math.Sqrt(((dAngle * sRadius) ^ 2) + ((eRadius - sRadius) ^ 2))

    End Function

    ''' <summary>
    ''' Polar offset: returns iPt moved iLength along direction iAngle in radians, so angle π/2 and
    ''' length 3 from (1, 1) gives (1, 4).
    ''' </summary>
    Public Function GetPointAtAngle(iPt As dPoint, iAngle As Double, iLength As Double) As dPoint
        Dim gPt As dPoint

        gPt = New dPoint((iPt.X + Cos(iAngle) * iLength), (iPt.Y + Sin(iAngle) * iLength), 0)
        Return gPt
    End Function

    ''' <summary>
    ''' Point on the arc's circle at iAngle using StartRadius; the angle need not lie within the
    ''' arc's sweep.
    ''' </summary>
    Public Function GetPointOnCircle(iArc As GeometryEntity, iAngle As Double) As dPoint
        Dim gPt As dPoint

        gPt = New dPoint(iArc.Center.X + Cos(iAngle) * iArc.StartRadius, iArc.Center.Y + Sin(iAngle) * iArc.StartRadius, 0)
        Return gPt

    End Function

    ''' <summary>
    ''' Same as the previous overload but with a caller-given radius, so points on concentric
    ''' circles can be found.
    ''' </summary>
    Public Function GetPointOnCircle(iArc As GeometryEntity, iAngle As Double, iRadius As Double) As dPoint
        Dim gPt As dPoint

        gPt = New dPoint(iArc.Center.X + Cos(iAngle) * iRadius, iArc.Center.Y + Sin(iAngle) * iRadius, 0)
        Return gPt

    End Function

    ''' <summary>
    ''' Walks pDist along the circle from the start angle: the distance becomes pDist / StartRadius
    ''' radians, subtracted for CW arcs and added for any other type. With radius 2, start angle 0,
    ''' CCW and pDist π the angle is π/2, giving Center + (0, 2). The result is not clamped to the
    ''' arc's end.
    ''' </summary>
    Public Function GetPointOnArc(iArc As GeometryEntity, pDist As Double) As dPoint
        ' get point on arc. distance from start iArc.StartPt
        Dim sAng As Double = iArc.StartAngle
        Dim cAng As Double
        Dim gPt As dPoint

        If iArc.Type = entType.CWArc Then
            cAng = sAng - (pDist / iArc.StartRadius)
        Else
            cAng = sAng + (pDist / iArc.StartRadius)
        End If
        gPt.X = iArc.Center.X + System.Math.Cos(cAng) * iArc.StartRadius
        gPt.Y = iArc.Center.Y + System.Math.Sin(cAng) * iArc.StartRadius

        Return gPt

    End Function


    ''' <summary>
    ''' Builds a helper line through iPt whose direction is iLine's turned 90° and returns where it
    ''' meets iLine, the foot of the perpendicular on the infinite line. For iLine (0, 0)–(10, 0)
    ''' and iPt (3, 4) the helper runs to (3, −6) and the foot is (3, 0). If iLine has zero length
    ''' LineIntersect reports no crossing and does not set ePt.
    ''' </summary>
    Public Function PointPerp(iLine As GeometryEntity, iPt As dPoint) As dPoint
        ' create line perp to iLine that passes through iPt and get intesection
        ' lazy - better to solve using dot product of line vectors when it becomes
        ' an issue with execution speed
        Dim gBase As GeometryEntity
        Dim ePt As dPoint

        ' compute bases
        gBase.StartPt = iPt
        gBase.EndPt.X = iPt.X + (iLine.EndPt.Y - iLine.StartPt.Y)
        gBase.EndPt.Y = iPt.Y + (iLine.StartPt.X - iLine.EndPt.X)

        Call LineIntersect(iLine, gBase, ePt)
        Return ePt
    End Function

    ''' <summary>
    ''' Returns iLine's fields with StartPt moved to iPt and EndPt placed so the segment keeps
    ''' iLine's length with its direction turned 90° clockwise: (dx, dy) becomes (dy, −dx).
    ''' </summary>
    Public Function LinePerp(iLine As GeometryEntity, iPt As dPoint) As GeometryEntity
        ' create line perp to iLine that passes through iPt
        Dim gLine As GeometryEntity

        gLine = iLine

        ' compute bases
        gLine.StartPt = iPt
        gLine.EndPt.X = iPt.X + (iLine.EndPt.Y - iLine.StartPt.Y)
        gLine.EndPt.Y = iPt.Y + (iLine.StartPt.X - iLine.EndPt.X)

        Return gLine
    End Function


    ''' <summary>
    ''' Finds the circle through three points as the meeting point of the perpendicular bisectors of
    ''' the chords sPt–mPt and mPt–ePt. For (−1, 0), (0, 1), (1, 0) the bisectors start at (−0.5,
    ''' 0.5) and (0.5, 0.5) and meet at (0, 0). The type stays CWArc whatever order the points run
    ''' in.
    ''' </summary>
    Public Function GetArc3Point(sPt As dPoint, mPt As dPoint, ePt As dPoint) As GeometryEntity
        ' create CW arc from three points
        Dim gObjL1 As GeometryEntity
        Dim gObjL2 As GeometryEntity
        Dim gObjA As New GeometryEntity(entType.CWArc, ZeroPt, Nothing, Nothing, 0, 0, -1)

        ' Each helper starts at a chord midpoint and heads along that chord's direction turned 90°
        ' clockwise.
        gObjL1.StartPt.X = (sPt.X + mPt.X) / 2
        gObjL1.StartPt.Y = (sPt.Y + mPt.Y) / 2
        gObjL1.EndPt.X = gObjL1.StartPt.X + (mPt.Y - sPt.Y)
        gObjL1.EndPt.Y = gObjL1.StartPt.Y + (sPt.X - mPt.X)
        gObjL2.StartPt.X = (mPt.X + ePt.X) / 2
        gObjL2.StartPt.Y = (mPt.Y + ePt.Y) / 2
        gObjL2.EndPt.X = gObjL2.StartPt.X + (ePt.Y - mPt.Y)
        gObjL2.EndPt.Y = gObjL2.StartPt.Y + (mPt.X - ePt.X)

        If LineIntersect(gObjL1, gObjL2, gObjA.Center) Then
            gObjA.StartPt = sPt
            gObjA.EndPt = ePt
        Else
            ' Collinear points give parallel bisectors; the entity is then set to Rapid and handed
            ' to GetArcCenterP with radius 5000, whose type test matches neither arc type for
            ' Rapid, so its second candidate center is used and the caller receives a Rapid
            ' entity.
            gObjA.StartPt = sPt
            gObjA.EndPt = ePt
            gObjA.Type = entType.Rapid
            Call GetArcCenterP(gObjA, 5000)
        End If

        Return gObjA
    End Function

    ''' <summary>
    ''' Recomputes gObj.Center from StartPt, mPt and EndPt with the same bisector construction as
    ''' GetArc3Point; start, end and type are not changed, and LineIntersect writes the center
    ''' straight into the ByRef entity.
    ''' </summary>
    Public Sub GetGArc3Point(ByRef gObj As GeometryEntity, mPt As dPoint)
        ' point is passed in gObj.EndPt
        ' startpt and center are fixed
        ' just need to figure out endpt and just assume this is a CW arc

        Dim gObjL1 As GeometryEntity
        Dim gObjL2 As GeometryEntity

        gObjL1.StartPt.X = (gObj.StartPt.X + mPt.X) / 2
        gObjL1.StartPt.Y = (gObj.StartPt.Y + mPt.Y) / 2
        gObjL1.EndPt.X = gObjL1.StartPt.X + (mPt.Y - gObj.StartPt.Y)
        gObjL1.EndPt.Y = gObjL1.StartPt.Y + (gObj.StartPt.X - mPt.X)
        gObjL2.StartPt.X = (mPt.X + gObj.EndPt.X) / 2
        gObjL2.StartPt.Y = (mPt.Y + gObj.EndPt.Y) / 2
        gObjL2.EndPt.X = gObjL2.StartPt.X + (gObj.EndPt.Y - mPt.Y)
        gObjL2.EndPt.Y = gObjL2.StartPt.Y + (mPt.X - gObj.EndPt.X)

        ' When the three points are collinear the center instead comes from GetArcCenterP with
        ' radius 5000, using the entity's existing type to choose the side.
        If Not LineIntersect(gObjL1, gObjL2, gObj.Center) Then
            Call GetArcCenterP(gObj, 5000)
        End If

    End Sub

    ''' <summary>
    ''' Same bisector construction returning only the center; collinear input returns mPt itself, so
    ''' callers can only spot that case by comparing the result with mPt.
    ''' </summary>
    Public Function GetArcCenterFrom3Points(sPt As dPoint, mPt As dPoint, ePt As dPoint) As dPoint
        ' get arc center from three points
        Dim gObjL1 As GeometryEntity
        Dim gObjL2 As GeometryEntity
        Dim cPt As dPoint

        gObjL1.StartPt.X = (sPt.X + mPt.X) / 2
        gObjL1.StartPt.Y = (sPt.Y + mPt.Y) / 2
        gObjL1.EndPt.X = gObjL1.StartPt.X + (mPt.Y - sPt.Y)
        gObjL1.EndPt.Y = gObjL1.StartPt.Y + (sPt.X - mPt.X)
        gObjL2.StartPt.X = (mPt.X + ePt.X) / 2
        gObjL2.StartPt.Y = (mPt.Y + ePt.Y) / 2
        gObjL2.EndPt.X = gObjL2.StartPt.X + (ePt.Y - mPt.Y)
        gObjL2.EndPt.Y = gObjL2.StartPt.Y + (mPt.X - ePt.X)

        If LineIntersect(gObjL1, gObjL2, cPt) Then
            Return cPt
        Else
            Return mPt
        End If

    End Function

    Public Function GetLineMidPoint(sPt As dPoint, ePt As dPoint) As dPoint
        Dim mPt As New dPoint((sPt.X + ePt.X) / 2, (sPt.Y + ePt.Y) / 2, 0)

        Return mPt

    End Function

    ''' <summary>
    ''' Builds an arc from iArc.EndPt to ptEnd whose center lies on the radius through iArc.EndPt,
    ''' so the new arc leaves that point along the same tangent line as iArc has there. If no such
    ''' center exists the returned entity carries only default fields.
    ''' </summary>
    Public Function GetArcMatchDirectionAtStart(ptEnd As dPoint, iArc As GeometryEntity) As GeometryEntity
        ' returns an arc with the same center that matches the direction when:
        ' iArc is translated to iArc.StartPt (orign1)
        ' iArc.EndPt is translated to ptEnd (orign2)
        ' assumes that the iArc radius is already adjusted
        ' and it the new point may lie on the curve from iArc....
        Dim gBase1 As GeometryEntity
        Dim gObjL2 As GeometryEntity
        Dim gObjA As GeometryEntity

        ' Any circle centered on this radial line and passing through iArc.EndPt shares iArc's
        ' tangent at that point.
        gBase1.StartPt = iArc.EndPt
        gBase1.EndPt = iArc.Center
        ' gObjL2 is the perpendicular bisector of iArc.EndPt–ptEnd, so its crossing with the
        ' radial line is equidistant from both ends of the new arc. The two lines are parallel
        ' when ptEnd lies on the tangent line at iArc.EndPt, and then the default entity comes
        ' back.
        gObjL2.StartPt.X = (iArc.EndPt.X + ptEnd.X) / 2
        gObjL2.StartPt.Y = (iArc.EndPt.Y + ptEnd.Y) / 2
        gObjL2.EndPt.X = gObjL2.StartPt.X + (ptEnd.Y - iArc.EndPt.Y)
        gObjL2.EndPt.Y = gObjL2.StartPt.Y + (iArc.EndPt.X - ptEnd.X)

        If LineIntersect(gBase1, gObjL2, gObjA.Center) Then
            gObjA.StartPt = iArc.EndPt
            gObjA.EndPt = ptEnd
            ' which way to move along the arc ?
            If IsLeft(iArc.EndPt, ptEnd, iArc.Center) = IsLeft(iArc.EndPt, ptEnd, gObjA.Center) Then
                ' Direction follows iArc when the new center sits on the same side of the chord
                ' iArc.EndPt→ptEnd as iArc's center, and is reversed otherwise.
                gObjA.Type = iArc.Type
            Else
                If iArc.Type = entType.CWArc Then gObjA.Type = entType.CCWArc Else gObjA.Type = entType.CWArc
            End If
        End If

        Return gObjA

    End Function

    ''' <summary>
    ''' Bounds an arc by its two endpoints plus each axis extreme (angles 0, π/2, π and 3π/2) that
    ''' lies within its sweep. A CCW quarter arc of radius 1 about the origin from angle 0 to π/2
    ''' yields corners (0, 0) and (1, 1).
    ''' </summary>
    Public Function GetArcBBox(iArc As GeometryEntity) As dExtents
        ' returns extents for arc and perp endpoints

        Dim gEx As dExtents

        gEx.mP = iArc.StartPt
        gEx.pP = iArc.StartPt

        CheckPointExtents(iArc.EndPt, gEx)

        ' Each extreme uses Radius evaluated at that angle rather than StartRadius.
        If iArc.WithinSweep(0) Then CheckPointExtents(iArc.Center.X + iArc.Radius(0), iArc.Center.Y, gEx)
        If iArc.WithinSweep(PI / 2) Then CheckPointExtents(iArc.Center.X, iArc.Center.Y + iArc.Radius(PI / 2), gEx)
        If iArc.WithinSweep(PI) Then CheckPointExtents(iArc.Center.X - iArc.Radius(PI), iArc.Center.Y, gEx)
        If iArc.WithinSweep(PI + PI / 2) Then CheckPointExtents(iArc.Center.X, iArc.Center.Y - iArc.Radius(PI + PI / 2), gEx)

        Return gEx
    End Function
    ''' <summary>
    ''' Same bounds as the previous overload, also copied out as the minimum corner eM and the
    ''' maximum corner eP.
    ''' </summary>
    Public Function GetArcBBox(iArc As GeometryEntity, ByRef eM As dPoint, ByRef eP As dPoint) As dExtents
        ' returns extents for arc and perp endpoints

        Dim gEx As dExtents

        gEx.mP = iArc.StartPt
        gEx.pP = iArc.StartPt

        CheckPointExtents(iArc.EndPt, gEx)

        If iArc.WithinSweep(0) Then CheckPointExtents(iArc.Center.X + iArc.Radius(0), iArc.Center.Y, gEx)
        If iArc.WithinSweep(PI / 2) Then CheckPointExtents(iArc.Center.X, iArc.Center.Y + iArc.Radius(PI / 2), gEx)
        If iArc.WithinSweep(PI) Then CheckPointExtents(iArc.Center.X - iArc.Radius(PI), iArc.Center.Y, gEx)
        If iArc.WithinSweep(PI + PI / 2) Then CheckPointExtents(iArc.Center.X, iArc.Center.Y - iArc.Radius(PI + PI / 2), gEx)

        eM = gEx.mP
        eP = gEx.pP
        Return gEx

    End Function

    ''' <summary>
    ''' Grows the box to include iPt; mP is the minimum corner and pP the maximum, so the caller
    ''' must seed both with a real point first, as the extents routines do.
    ''' </summary>
    Public Sub CheckPointExtents(iPt As dPoint, ByRef iExtents As dExtents)
        ' test for extents

        If iPt.X < iExtents.mP.X Then iExtents.mP.X = iPt.X
        If iPt.X > iExtents.pP.X Then iExtents.pP.X = iPt.X
        If iPt.Y < iExtents.mP.Y Then iExtents.mP.Y = iPt.Y
        If iPt.Y > iExtents.pP.Y Then iExtents.pP.Y = iPt.Y

    End Sub

    ''' <summary>
    ''' Coordinate overload of the same box growth, used for the arc extremes.
    ''' </summary>
    Public Sub CheckPointExtents(X As Double, Y As Double, ByRef iExtents As dExtents)
        ' test for extents

        If X < iExtents.mP.X Then iExtents.mP.X = X
        If X > iExtents.pP.X Then iExtents.pP.X = X
        If Y < iExtents.mP.Y Then iExtents.mP.Y = Y
        If Y > iExtents.pP.Y Then iExtents.pP.Y = Y

    End Sub

    ''' <summary>
    ''' Returns how far iPt's angle about Center lies from the start angle, measured in the arc's
    ''' own direction, in (0, 2π]. For a CW arc starting at π/2, a point at angle 0 gives π/2 and a
    ''' point at π gives 2π − π/2 = 3π/2. A point at the start angle gives 2π, and types other than
    ''' the two arcs give 0.
    ''' </summary>
    Public Function GetSweepAngle(iArc As GeometryEntity, iPt As dPoint) As Double
        ' get sweep angle

        Dim sAngle As Double
        Dim eAngle As Double
        Dim gAngle As Double

        sAngle = iArc.StartAngle
        eAngle = GetAngle(iArc.Center, iPt)
        gAngle = 0
        If sAngle = eAngle Then
            gAngle = PI * 2
        ElseIf iArc.Type = entType.CWArc Then
            If sAngle > eAngle Then
                gAngle = sAngle - eAngle
            Else
                gAngle = (PI * 2) - (eAngle - sAngle)
            End If
        ElseIf iArc.Type = entType.CCWArc Then
            If sAngle < eAngle Then
                gAngle = eAngle - sAngle
            Else
                gAngle = (PI * 2) - (sAngle - eAngle)
            End If
        End If

        Return gAngle

    End Function

    ''' <summary>
    ''' Uses the half-angle formula tan(C/2) = sqrt((s − L1)(s − L2) / (s(s − L3))) with s the half
    ''' perimeter, which gives the angle opposite L3 in radians. For sides 3, 4, 5: s = 6, A = 3·2 =
    ''' 6, B = 6·1 = 6, so C = 2·atan(1) = π/2.
    ''' </summary>
    Public Function GetInsideAngle(L1, L2, L3) As Double
        ' gets the inside angle opposite side L1 (c)
        Dim K As Double
        Dim A As Double
        Dim B As Double
        Dim C As Double

        ' A side within 0.0001 of the sum of the other two is a flat triangle and returns 0 before
        ' any square root.
        If Math.Abs(L1 - (L2 + L3)) < 0.0001 Or Math.Abs(L2 - (L1 + L3)) < 0.0001 Or Math.Abs(L3 - (L1 + L2)) < 0.0001 Then
            Return 0
        End If
        K = (L1 + L2 + L3) / 2

        A = (K - L1) * (K - L2)
        B = K * (K - L3)
        ' Non-positive products, which come from side lengths that cannot form a triangle, return
        ' 0 instead of a square-root error.
        If A > 0 And B > 0 Then
            C = Math.Atan(Math.Sqrt(A / B)) * 2
        Else
            C = 0
        End If

        GetInsideAngle = C

    End Function

    ''' <summary>
    ''' Dispatches on type with a shared tolerance pTol; a point entity matches when iPt is within
    ''' pTol of StartPt, and any other type never matches.
    ''' </summary>
    Public Function IsPointOnEntity(gObj As GeometryEntity, iPt As dPoint, Optional pTol As Double = 0.0002) As Boolean
        Select Case gObj.Type
            Case entType.Feed, entType.Rapid
                Return IsPointOnLine(gObj, iPt, pTol)
            Case entType.CWArc, entType.CCWArc
                Return IsPointOnArc(gObj, iPt, pTol)
            Case entType.Point
                Return (gObj.StartPt.DistanceTo(iPt) < pTol)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Accepts iPt when its distances to the two ends add up to the line length within pTol. The
    ''' allowed sideways offset grows with length: on a line of 10 an offset d at the middle adds
    ''' about d²/5, so up to roughly 0.03 passes with the default 0.0002. Points beyond the ends
    ''' fail because the sum exceeds the length.
    ''' </summary>
    Public Function IsPointOnLine(iLine As GeometryEntity, iPt As dPoint, Optional pTol As Double = 0.0002) As Boolean
        Dim lLen As Double
        Dim lLen1 As Double
        lLen = iLine.Length
        lLen1 = iLine.StartPt.DistanceTo(iPt) + iLine.EndPt.DistanceTo(iPt)
        If Math.Abs(lLen - lLen1) < pTol Then Return True ' the sum of the distances to the ends should be the line length

        Return False

    End Function

    ''' <summary>
    ''' Endpoints match first by distance alone; otherwise iPt's angle must lie within the sweep and
    ''' its distance from Center must match Radius at that angle within pTol. A point exactly at
    ''' Center, or a Radius of 0 there, never matches through the radius test.
    ''' </summary>
    Public Function IsPointOnArc(iArc As GeometryEntity, iPt As dPoint, Optional pTol As Double = 0.0002) As Boolean

        If iArc.StartPt.DistanceTo(iPt) < pTol Then
            Return True
        End If
        If iArc.EndPt.DistanceTo(iPt) < pTol Then
            Return True
        End If
        Dim ptAngle As Double
        Dim arcRadius As Double
        Dim iptRadius As Double
        ptAngle = GetAngle(iArc.Center, iPt)
        If iArc.WithinSweep(ptAngle) Then
            arcRadius = iArc.Radius(ptAngle)
            iptRadius = iArc.Center.DistanceTo(iPt)
            If arcRadius > 0 And iptRadius > 0 Then
                If Math.Abs(arcRadius - iptRadius) < pTol Then Return True ' must be on the circle
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Intersects the infinite lines through each entity's endpoints, solving A·x + B·y = C by
    ''' Cramer's rule, and writes the crossing into iPoint only when returning True. For (0, 0)–(2,
    ''' 2) and (0, 2)–(2, 0): A1 −2, B1 2, C1 0, A2 2, B2 2, C2 4, determinant 8, giving (1, 1). The
    ''' crossing may lie outside either segment.
    ''' </summary>
    Public Function LineIntersect(iLine1 As GeometryEntity, iLine2 As GeometryEntity, ByRef iPoint As dPoint) As Boolean
        ' returns intersection point of two lines 
        ' if lines are parallel, return retVal = False
        ' use GetIntesection for line segments with 0 length (prevents divide by 0 error)
        Dim A1 As Double
        Dim A2 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim C1 As Double
        Dim C2 As Double

        ' line equations -- ax + bx = c
        A1 = iLine1.StartPt.Y - iLine1.EndPt.Y
        A2 = iLine2.StartPt.Y - iLine2.EndPt.Y
        B1 = iLine1.EndPt.X - iLine1.StartPt.X
        B2 = iLine2.EndPt.X - iLine2.StartPt.X
        C1 = A1 * iLine1.StartPt.X + B1 * iLine1.StartPt.Y
        C2 = A2 * iLine2.StartPt.X + B2 * iLine2.StartPt.Y

        ' The parallel test is an absolute threshold on the cross product of the two direction
        ' vectors, so it scales with segment lengths: two perpendicular segments 0.0009 long give
        ' 8.1e−7 and are treated as parallel.
        If Math.Abs(B1 * A2 - A1 * B2) < 0.000001 Then
            Return False ' lines are parallel
        End If

        iPoint = New dPoint((C1 * B2 - B1 * C2) / (B2 * A1 - A2 * B1), (C1 * A2 - A1 * C2) / (B1 * A2 - A1 * B2), 0)
        Return True

    End Function

    ''' <summary>
    ''' Intersects an infinite line with the full circle of iArc at StartRadius, ignoring the sweep.
    ''' Returns 0 for no contact, 2 for tangency with the point in I1, and 1 for two crossings in I1
    ''' and I2; I2 is only written in the two-crossing case.
    ''' </summary>
    Public Function GetLAIntersect(iLine As GeometryEntity, iArc As GeometryEntity, ByRef I1 As dPoint, ByRef I2 As dPoint) As Integer
        Dim L1 As dPoint
        Dim cDist As Double
        Dim dX As Double
        Dim dY As Double
        Dim lAngle As Double


        ' L1 is the foot of the perpendicular from the center, so cDist is the center-to-line
        ' distance and both crossings sit symmetrically about L1.
        L1 = PointPerp(iLine, iArc.Center)
        cDist = iArc.Center.DistanceTo(L1)
        ' Within 0.0001 of the radius counts as tangent; farther than that there is no contact.
        If cDist > iArc.StartRadius + 0.0001 Then Return 0
        If Math.Abs(cDist - iArc.StartRadius) < 0.0001 Then
            I1 = L1
            Return 2
        End If

        ' line is interecsting in two places -- get offsets
        lAngle = iLine.LineAngle
        ' The half-chord is sqrt(r² − d²), split into x and y parts with LineAngle's cosine and
        ' sine, then added to and subtracted from the foot. For radius 5 and center distance 3 the
        ' half-chord is 4, so the crossings lie 4 either way of the foot along the line.
        dX = Math.Sqrt(Math.Abs(iArc.StartRadius ^ 2 - cDist ^ 2))
        dY = Math.Cos(lAngle) * dX
        dX = Math.Sin(lAngle) * dX
        I1 = L1
        I1.X = L1.X + dY
        I1.Y = L1.Y + dX
        I2 = L1
        I2.X = L1.X - dY
        I2.Y = L1.Y - dX

        Return 1


    End Function

    ''' <summary>
    ''' fObj must arrive with the fillet circle's Center and StartRadius set; the routine fills in
    ''' its endpoints and may flip its direction. Two lines, two arcs or a mixed pair each go to
    ''' their own routine, and a mixed pair is reordered so the line comes first while each pick
    ''' point stays with its entity. False means the fillet circle did not touch both once.
    ''' </summary>
    Public Function FilletEntities(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ByRef fObj As GeometryEntity) As Boolean
        ' gObj1 and Gobj2 are lines or arcs
        ' point values are where existing line and new fillet line intersect
        If gObj1.IsLine And gObj2.IsLine Then
            Return FilletLineLine(gObj1, pPt1, gObj2, pPt2, fObj)
        ElseIf gObj1.IsArc And gObj2.IsArc Then
            Return FilletArcArc(gObj1, pPt1, gObj2, pPt2, fObj)
        Else
            ' one of each...
            If gObj1.IsLine Then
                Return FilletLineArc(gObj1, pPt1, gObj2, pPt2, fObj)
            Else
                Return FilletLineArc(gObj2, pPt2, gObj1, pPt1, fObj)
            End If
        End If
    End Function

    ''' <summary>
    ''' Trims two lines to a fillet: each line must be tangent to the fillet circle, giving rPt1 and
    ''' rPt2, then each line is cut back to its tangent point and the fillet is laid from rPt1 to
    ''' rPt2.
    ''' </summary>
    Public Function FilletLineLine(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ByRef fObj As GeometryEntity) As Boolean
        Dim rv As Integer
        Dim I1 As dPoint
        Dim I2 As dPoint
        Dim rPt1 As dPoint
        Dim rPt2 As dPoint

        ' check for intersections
        rv = GetLAIntersect(gObj1, fObj, I1, I2)
        ' The fillet circle must touch each line at one point (code 2); a crossing or a miss
        ' returns False before anything is edited.
        If rv = 2 Then
            rPt1 = I1
        Else
            Return False
        End If
        rv = GetLAIntersect(gObj2, fObj, I1, I2)
        If rv = 2 Then
            rPt2 = I1
        Else
            Return False
        End If


        ' Decisions below read L1 and L2 while only gObj1 and gObj2 are written, and the corner
        ' iPt is where the two infinite lines meet.
        Dim L1 As GeometryEntity = gObj1
        Dim L2 As GeometryEntity = gObj2
        Dim iPt As dPoint
        If Not LineIntersect(L1, L2, iPt) Then Return False ' should not happen -- test, certainly

        ' move the endpoints...
        If IsPointOnLine(L1, iPt) Then
            ' If the corner lies on the segment, pPt1 says which part is kept: a pick nearer the
            ' start than the corner keeps the start side and moves the end to the tangent point.
            ' For (0, 0)–(10, 0) with the corner at (6, 0) and a pick at (2, 0), 2 < 6, so EndPt
            ' becomes rPt1.
            If L1.StartPt.DistanceTo(pPt1) < L1.StartPt.DistanceTo(iPt) Then
                ' closer to end
                gObj1.EndPt = rPt1
            Else
                ' close to start
                gObj1.StartPt = rPt1
            End If
        Else
            ' With the corner outside the segment, the endpoint nearer the corner moves and the
            ' pick is not used.
            If L1.StartPt.DistanceTo(iPt) < L1.EndPt.DistanceTo(iPt) Then
                ' closer to start
                gObj1.StartPt = rPt1
            Else
                ' closer to end
                gObj1.EndPt = rPt1
            End If
        End If
        ' The fillet arc runs from the first line's tangent point to the second's.
        fObj.StartPt = rPt1
        If IsPointOnLine(L2, iPt) Then
            If L2.StartPt.DistanceTo(pPt2) < L2.StartPt.DistanceTo(iPt) Then
                ' closer to end
                gObj2.EndPt = rPt2
            Else
                ' close to start
                gObj2.StartPt = rPt2
            End If
        Else
            If L2.StartPt.DistanceTo(iPt) < L2.EndPt.DistanceTo(iPt) Then
                ' closer to start
                gObj2.StartPt = rPt2
            Else
                ' closer to end
                gObj2.EndPt = rPt2
            End If
        End If
        fObj.EndPt = rPt2
        ' make sure we are using the right direction on the circle...
        If fObj.SweepAngle > PI Then
            ' Two endpoints allow two arcs on the fillet circle; flipping direction when the sweep
            ' exceeds π keeps the short one, so a CW sweep of 3π/2 becomes a CCW sweep of π/2.
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Line-and-arc fillet trim: the line must be tangent to the fillet circle (GetLAIntersect code
    ''' 2) and the arc must touch it once (GetAAIntersect code 2), else False with nothing changed.
    ''' </summary>
    Public Function FilletLineArc(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ByRef fObj As GeometryEntity) As Boolean
        ' pPt1 would typically be the start point of a path -- used to 
        ' figure out which end to move
        Dim I1 As dPoint
        Dim I2 As dPoint
        Dim rPt1 As dPoint
        Dim rPt2 As dPoint
        Dim rv As Integer

        Dim L1 As GeometryEntity = gObj1
        Dim A2 As GeometryEntity = gObj2
        rv = GetLAIntersect(gObj1, fObj, I1, I2)
        If rv = 2 Then
            rPt1 = I1
        Else
            Return False
        End If
        rv = GetAAIntersect(gObj2, fObj, I1, I2)
        If rv = 2 Then
            rPt2 = I1
        Else
            Return False
        End If

        Dim iPt As dPoint
        ' Corner between the original line and arc: with two crossings the one nearer the fillet
        ' center is used. With no crossing rv is 0 and the fallback branch below decides by the
        ' pick alone.
        rv = GetLAIntersect(L1, A2, iPt, I2)
        If rv = 1 Then
            If fObj.Center.DistanceTo(I2) < fObj.Center.DistanceTo(iPt) Then iPt = I2
        End If

        ' Corner on the line: the pick's position relative to the corner chooses the kept side, as
        ' in FilletLineLine; otherwise the end nearer pPt1 moves.
        If rv > 0 And IsPointOnLine(L1, iPt) Then
            If L1.StartPt.DistanceTo(pPt1) < L1.StartPt.DistanceTo(iPt) Then
                ' closer to end
                gObj1.EndPt = rPt1
            Else
                ' close to start
                gObj1.StartPt = rPt1
            End If
        Else
            If L1.StartPt.DistanceTo(pPt1) < L1.EndPt.DistanceTo(pPt1) Then
                ' closer to start
                gObj1.StartPt = rPt1
            Else
                ' closer to end
                gObj1.EndPt = rPt1
            End If
        End If
        fObj.StartPt = rPt1
        ' The arc end that moves is simply the one nearer pPt2 in straight-line distance.
        If gObj2.StartPt.DistanceTo(pPt2) < gObj2.EndPt.DistanceTo(pPt2) Then
            ' closer to start
            gObj2.StartPt = rPt2
        Else
            ' closer to end
            gObj2.EndPt = rPt2
        End If
        fObj.EndPt = rPt2
        ' make sure we are using the right direction on the circle...
        If fObj.SweepAngle > PI Then
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Arc-and-arc fillet trim: both arcs must touch the fillet circle once, then each arc is cut
    ''' back to its contact point, judged by sweep angles from its start instead of straight
    ''' distances.
    ''' </summary>
    Public Function FilletArcArc(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ByRef fObj As GeometryEntity) As Boolean

        ' pPt1 would typically be the start point of a path -- used to 
        ' figure out which end to move

        Dim I1 As dPoint
        Dim I2 As dPoint
        Dim rPt1 As dPoint
        Dim rPt2 As dPoint
        Dim rv As Integer

        Dim L1 As GeometryEntity = gObj1
        Dim A2 As GeometryEntity = gObj2
        rv = GetAAIntersect(gObj1, fObj, I1, I2)
        If rv = 2 Then
            rPt1 = I1
        Else
            Return False
        End If
        rv = GetAAIntersect(gObj2, fObj, I1, I2)
        If rv = 2 Then
            rPt2 = I1
        Else
            Return False
        End If

        Dim iPt As dPoint
        ' Corner between the original arcs; with two crossings the one nearer the fillet center is
        ' taken, as in FilletLineArc.
        rv = GetAAIntersect(L1, A2, iPt, I2)
        If rv = 1 Then
            If fObj.Center.DistanceTo(I2) < fObj.Center.DistanceTo(iPt) Then iPt = I2
        End If


        ' Corner on the arc: a pick swept less far from the start than the corner keeps the start
        ' side and moves the end.
        If (rv > 0) And IsPointOnArc(L1, iPt, 0.0002) Then
            If (GetSweepAngle(L1, pPt1) < GetSweepAngle(L1, iPt)) Then
                ' closer to end
                gObj1.EndPt = rPt1
            Else
                ' close to start
                gObj1.StartPt = rPt1
            End If
        Else
            ' Otherwise the pick's sweep is compared with half the arc's sweep: in the first half
            ' the start moves, in the second the end.
            If (GetSweepAngle(L1, pPt1) < gObj1.SweepAngle / 2) Then
                ' closer to start
                gObj1.StartPt = rPt1
            Else
                ' closer to end
                gObj1.EndPt = rPt1
            End If
        End If
        fObj.StartPt = rPt1
        If (rv > 0) And IsPointOnArc(A2, iPt, 0.0002) Then
            If (GetSweepAngle(A2, pPt2) < GetSweepAngle(A2, iPt)) Then
                ' closer to end
                gObj2.EndPt = rPt2
            Else
                ' close to start
                gObj2.StartPt = rPt2
            End If
        Else
            If (GetSweepAngle(A2, pPt2) < gObj2.SweepAngle / 2) Then
                ' closer to start
                gObj2.StartPt = rPt2
            Else
                ' closer to end
                gObj2.EndPt = rPt2
            End If
        End If
        fObj.EndPt = rPt2
        ' make sure we are using the right direction on the circle...
        If fObj.SweepAngle > PI Then
            ' Same short-way rule as FilletLineLine: a sweep above π has its direction flipped.
            If fObj.Type = entType.CWArc Then
                fObj.Type = entType.CCWArc
            Else
                fObj.Type = entType.CWArc
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Finds circles of radius dRadius tangent to two entities and returns how many were placed in
    ''' tObj(1..n), slot 0 unused. The comparisons assume line types order below CWArc and arc types
    ''' above Feed; for lines and arcs the middle test is True exactly when one is a line and the
    ''' other an arc, since two lines are taken first.
    ''' </summary>
    Public Function GetCircleTanTanRadius(gObj1 As GeometryEntity, gObj2 As GeometryEntity, dRadius As Double, ByRef tObj() As GeometryEntity) As Integer
        ' creates circles tangent to two other lines or arcs
        ' gObj1 is either a line or an arc of any type
        ' gObj2 is either a line or an arc of any type

        If gObj1.Type < entType.CWArc And gObj2.Type < entType.CWArc Then
            Return (GetCircleTanTanRadiusLL(gObj1, gObj2, dRadius, tObj))
        ElseIf (gObj1.Type < entType.CWArc) = (gObj2.Type > entType.Feed) Then
            ' one of each
            If gObj1.Type < entType.CWArc Then Return (GetCircleTanTanRadiusLA(gObj1, gObj2, dRadius, tObj)) Else Return (GetCircleTanTanRadiusLA(gObj2, gObj1, dRadius, tObj))
        ElseIf gObj1.Type > entType.Feed And gObj2.Type > entType.Feed Then
            Return (GetCircleTanTanRadiusAA(gObj1, gObj2, dRadius, tObj))
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Two-line case: each line is offset by +dRadius and −dRadius, and every pairing of an offset
    ''' of the first with an offset of the second that crosses gives a center, so up to four circles
    ''' result and parallel lines give none. Crossings are of infinite lines, so a tangency may fall
    ''' outside the segments.
    ''' </summary>
    Public Function GetCircleTanTanRadiusLL(gObj1 As GeometryEntity, gObj2 As GeometryEntity, dRadius As Double, ByRef tObj() As GeometryEntity) As Integer
        Dim tL1 As GeometryEntity ' offset line 1
        Dim tL2 As GeometryEntity ' offset line -1
        Dim tL3 As GeometryEntity ' offset line 2
        Dim tL4 As GeometryEntity ' offset line -2
        Dim iPt As dPoint

        ReDim tObj(0)
        tL1 = OffsetEntity(gObj1, dRadius)
        tL2 = OffsetEntity(gObj1, -dRadius)
        tL3 = OffsetEntity(gObj2, dRadius)
        tL4 = OffsetEntity(gObj2, -dRadius)

        If LineIntersect(tL1, tL3, iPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt, dRadius)
        End If

        If LineIntersect(tL1, tL4, iPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt, dRadius)
        End If

        If LineIntersect(tL2, tL3, iPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt, dRadius)
        End If

        If LineIntersect(tL2, tL4, iPt) Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = CreateCircle(iPt, dRadius)
        End If

        Return UBound(tObj)

    End Function

    ''' <summary>
    ''' Line-and-arc case: centers lie both on a line offset dRadius from gObj1 and on a circle
    ''' concentric with gObj2. TestCurrentEntities intersects each such pair and appends a circle
    ''' for each crossing found.
    ''' </summary>
    Public Function GetCircleTanTanRadiusLA(gObj1 As GeometryEntity, gObj2 As GeometryEntity, dRadius As Double, ByRef tObj() As GeometryEntity) As Integer
        'gObj1 is a line
        'gObj2 is an arc

        'r = dRadius
        'gObj1 side is objL1 or objL2
        'gObj2 side is Arc + dradius  or Arc - dRadius (or point)

        Dim tL1_1 As GeometryEntity
        Dim tA2 As GeometryEntity
        Dim pLine As dPoint
        Dim iPt As dPoint
        Dim tPt1 As dPoint
        Dim tPt2 As dPoint
        Dim ptDist As Double
        Dim r2 As Double

        ReDim tObj(0)
        pLine = PointPerp(gObj1, gObj2.Center)
        ptDist = gObj2.Center.DistanceTo(pLine)
        r2 = gObj2.StartRadius
        ' When the arc's center is farther from the line than its radius, a single offset, whose
        ' sign follows which side of the line the center is on, is paired with the outer
        ' concentric circle r2 + dRadius.
        If ptDist > r2 Then
            ' circle is to the left or right of the line
            If IsLeft(gObj1.StartPt, gObj1.EndPt, gObj2.Center) Then
                tL1_1 = OffsetEntity(gObj1, dRadius)
            Else
                tL1_1 = OffsetEntity(gObj1, -dRadius)
            End If
            tA2 = CreateCircle(gObj2.Center, r2 + dRadius)
            Call TestCurrentEntities(tObj, tA2, tL1_1, tPt1, tPt2, dRadius)
        Else
            ' center is within the radius point distance
            iPt = New dPoint(gObj2.Center.X + r2 + dRadius, gObj2.Center.Y, 0)
            ' When the line cuts the circle, a circle of radius r2 + dRadius is built directly and
            ' tried against both offsets; an inner circle r2 − dRadius is added only while that
            ' radius stays positive.
            tA2 = New GeometryEntity(entType.CWArc, iPt, iPt, gObj2.Center, 0, 0, -1)
            tL1_1 = OffsetEntity(gObj1, dRadius)
            Call TestCurrentEntities(tObj, tA2, tL1_1, tPt1, tPt2, dRadius)
            tL1_1 = OffsetEntity(gObj1, -dRadius)
            Call TestCurrentEntities(tObj, tA2, tL1_1, tPt1, tPt2, dRadius)
            If r2 - dRadius > 0 Then
                ' bigger circle
                tA2 = CreateCircle(gObj2.Center, r2 - dRadius)
                tL1_1 = OffsetEntity(gObj1, dRadius)
                Call TestCurrentEntities(tObj, tA2, tL1_1, tPt1, tPt2, dRadius)
                tL1_1 = OffsetEntity(gObj1, -dRadius)
                Call TestCurrentEntities(tObj, tA2, tL1_1, tPt1, tPt2, dRadius)
            End If
        End If

        Return UBound(tObj)

    End Function

    ''' <summary>
    ''' Appends one circle per crossing of oLine with oObj2: code 1 gives two circles, code 2 one,
    ''' code 0 none, each shaped as CreateCircle builds it. iPt1 and iPt2 are passed by value, so
    ''' the caller's tPt1 and tPt2 are not updated.
    ''' </summary>
    Private Sub TestCurrentEntities(ByRef tObj() As GeometryEntity, oObj2 As GeometryEntity, oLine As GeometryEntity, iPt1 As dPoint, iPt2 As dPoint, dRadius As Double)
        ' test if two entities intersect, calc new circle if so
        Dim I1 As Integer

        I1 = GetLAIntersect(oLine, oObj2, iPt1, iPt2)
        If I1 = 1 Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = New GeometryEntity(entType.CWArc, New dPoint(iPt1.X + dRadius, iPt1.Y, 0), New dPoint(iPt1.X + dRadius, iPt1.Y, 0), iPt1, 0, 0, -1)
            ' two solutions
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = New GeometryEntity(entType.CWArc, New dPoint(iPt2.X + dRadius, iPt2.Y, 0), New dPoint(iPt2.X + dRadius, iPt2.Y, 0), iPt2, 0, 0, -1)
        ElseIf I1 = 2 Then
            ReDim Preserve tObj(UBound(tObj) + 1)
            tObj(UBound(tObj)) = New GeometryEntity(entType.CWArc, New dPoint(iPt1.X + dRadius, iPt1.Y, 0), New dPoint(iPt1.X + dRadius, iPt1.Y, 0), iPt1, 0, 0, -1)
        End If

    End Sub

    ''' <summary>
    ''' Arc-and-arc case: each arc is offset by +dRadius and −dRadius, and all four pairings are
    ''' intersected with GetAAIntersect; each crossing becomes the center of a circle of radius
    ''' dRadius.
    ''' </summary>
    Public Function GetCircleTanTanRadiusAA(gObj1 As GeometryEntity, gObj2 As GeometryEntity, dRadius As Double, ByRef tObj() As GeometryEntity) As Integer
        Dim I1 As Integer
        Dim tA1 As GeometryEntity
        Dim tA2 As GeometryEntity
        Dim iPt1 As dPoint
        Dim iPt2 As dPoint

        ReDim tObj(0)

        tA1 = OffsetEntity(gObj1, dRadius)
        tA2 = OffsetEntity(gObj2, dRadius)
        ' alternate plus and minus radius offsets on gObj1 & gObj2
        ' 4 conditions to examine
        If (tA1.StartRadius > 0) And (tA2.StartRadius > 0) Then
            ' A pairing is skipped when either offset entity's StartRadius is not positive.
            I1 = GetAAIntersect(tA1, tA2, iPt1, iPt2)
            If I1 = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt2, dRadius)
            ElseIf I1 = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
            End If
        End If

        tA1 = OffsetEntity(gObj1, -dRadius)
        tA2 = OffsetEntity(gObj2, dRadius)
        If (tA1.StartRadius > 0) And (tA2.StartRadius > 0) Then
            I1 = GetAAIntersect(tA1, tA2, iPt1, iPt2)
            If I1 = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt2, dRadius)
            ElseIf I1 = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
            End If
        End If

        tA1 = OffsetEntity(gObj1, dRadius)
        tA2 = OffsetEntity(gObj2, -dRadius)
        If (tA1.StartRadius > 0) And (tA2.StartRadius > 0) Then
            I1 = GetAAIntersect(tA1, tA2, iPt1, iPt2)
            If I1 = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt2, dRadius)
            ElseIf I1 = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
            End If
        End If

        tA1 = OffsetEntity(gObj1, -dRadius)
        tA2 = OffsetEntity(gObj2, -dRadius)
        If (tA1.StartRadius > 0) And (tA2.StartRadius > 0) Then
            I1 = GetAAIntersect(tA1, tA2, iPt1, iPt2)
            If I1 = 1 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt2, dRadius)
            ElseIf I1 = 2 Then
                ReDim Preserve tObj(UBound(tObj) + 1)
                tObj(UBound(tObj)) = CreateCircle(iPt1, dRadius)
            End If
        End If

        Return UBound(tObj)

    End Function

    ''' <summary>
    ''' Looks for circles tangent to three entities and returns the count placed in tObj(1..n); −1
    ''' means three lines with a parallel pair, and 0 comes back for any point entity or for fewer
    ''' than two lines.
    ''' </summary>
    Public Function GetCircleTangent3(gObj1 As GeometryEntity, gObj2 As GeometryEntity, gObj3 As GeometryEntity, ByRef tObj() As GeometryEntity) As Integer
        ' Tangent circle to three entities
        Dim lCounter As Integer = 0 ' how many lines ?
        Dim aCounter As Integer = 0 ' how many arcs ?

        Dim gLine As GeometryEntity ' first line
        Dim iLine As GeometryEntity ' second line
        Dim objL2 As GeometryEntity ' tangent line
        Dim objL3 As GeometryEntity ' tangent line
        Dim objL4 As GeometryEntity ' bisector line for two intersecting lines
        Dim objL5 As GeometryEntity ' bisector line for two intersecting lines
        Dim objL6 As GeometryEntity ' line from line intersection to tangent line intersection
        Dim objL7 As GeometryEntity ' tangent line
        Dim objL8 As GeometryEntity ' tangent line
        Dim objL9 As GeometryEntity ' bisector line for two intersecting lines
        Dim objL10 As GeometryEntity ' bisector line for two intersecting lines
        Dim objL11 As GeometryEntity ' bisector line for two intersecting lines
        Dim objL12 As GeometryEntity ' bisector line for two intersecting lines
        Dim cLine1 As GeometryEntity ' line from arc center
        Dim cLine2 As GeometryEntity ' line from arc center
        Dim arcL As GeometryEntity
        Dim iPtE As dPoint
        Dim nCircles As Integer = 0
        Dim aLine As Boolean
        Dim I1 As Integer
        Dim rPt1 As dPoint
        Dim rPt2 As dPoint
        Dim oArc As GeometryEntity
        Dim rV As Double

        ReDim tObj(0)

        If gObj1.Type = entType.Point Or gObj2.Type = entType.Point Or gObj3.Type = entType.Point Then
            ' no points
            Return 0
        End If

        ' how many lines and how many arcs ?
        If gObj1.Type < entType.CWArc Then lCounter += 1 Else aCounter += 1
        ' Counting relies on line types ordering below CWArc; every other non-point type counts as
        ' an arc.
        If gObj2.Type < entType.CWArc Then lCounter += 1 Else aCounter += 1
        If gObj3.Type < entType.CWArc Then lCounter += 1 Else aCounter += 1

        Select Case lCounter
            ' For three lines the bisectors of each pair are needed; if any pair is parallel the
            ' call returns −1. objL4 and objL5 serve only as that third check.
            Case 3
                ' circle can either be inside the angle formed by two intersecting lines 
                ' or use the difference between the angles
                If GetBisectorLines(gObj1, gObj2, objL9, objL10) And GetBisectorLines(gObj1, gObj3, objL11, objL12) And GetBisectorLines(gObj2, gObj3, objL4, objL5) Then

                    If LineIntersect(objL9, objL11, iPtE) Then
                        rV = iPtE.DistanceTo(PointPerp(gObj1, iPtE))
                        oArc = New GeometryEntity(entType.CWArc, New dPoint(iPtE.X + rV, iPtE.Y, 0), New dPoint(iPtE.X + rV, iPtE.Y, 0), iPtE, 0, 0, -1)
                        nCircles += 1
                        ReDim Preserve tObj(nCircles)
                        tObj(nCircles) = oArc
                    End If
                    If LineIntersect(objL9, objL12, iPtE) Then
                        rV = iPtE.DistanceTo(PointPerp(gObj1, iPtE))
                        oArc = New GeometryEntity(entType.CWArc, New dPoint(iPtE.X + rV, iPtE.Y, 0), New dPoint(iPtE.X + rV, iPtE.Y, 0), iPtE, 0, 0, -1)
                        nCircles += 1
                        ReDim Preserve tObj(nCircles)
                        tObj(nCircles) = oArc
                    End If
                    If LineIntersect(objL10, objL11, iPtE) Then
                        rV = iPtE.DistanceTo(PointPerp(gObj1, iPtE))
                        oArc = New GeometryEntity(entType.CWArc, New dPoint(iPtE.X + rV, iPtE.Y, 0), New dPoint(iPtE.X + rV, iPtE.Y, 0), iPtE, 0, 0, -1)
                        nCircles += 1
                        ReDim Preserve tObj(nCircles)
                        tObj(nCircles) = oArc
                    End If
                    If LineIntersect(objL10, objL12, iPtE) Then
                        rV = iPtE.DistanceTo(PointPerp(gObj1, iPtE))
                        oArc = New GeometryEntity(entType.CWArc, New dPoint(iPtE.X + rV, iPtE.Y, 0), New dPoint(iPtE.X + rV, iPtE.Y, 0), iPtE, 0, 0, -1)
                        nCircles += 1
                        ReDim Preserve tObj(nCircles)
                        tObj(nCircles) = oArc
                    End If
                    Return nCircles
                End If
                Return -1
            ' One arc and two lines: arcL is the arc, gLine and iLine the lines, and objL9 the
            ' bisector of the two lines.
            Case 2
                ' get line perpendicular to arc, and compute bisector between that, and the line.
                ' circle can either be inside the angle formed by two intersecting lines 
                ' or use the difference between the angles
                ' just use the arcs and arc center
                ' need the vertex angle between arc endpoint, bisector/line intersection and 
                ' then compute tan line at that point and intersection with circle

                If (gObj1.Type > entType.Feed) Then
                    aLine = GetBisectorLine(gObj2, gObj3, objL9)
                    arcL = gObj1
                    gLine = gObj2
                    iLine = gObj3
                ElseIf (gObj2.Type > entType.Feed) Then
                    aLine = GetBisectorLine(gObj1, gObj3, objL9)
                    arcL = gObj2
                    gLine = gObj1
                    iLine = gObj3
                ElseIf (gObj3.Type > entType.Feed) Then
                    aLine = GetBisectorLine(gObj1, gObj2, objL9)
                    arcL = gObj3
                    gLine = gObj1
                    iLine = gObj2
                End If

                ' objL2 and objL8 are lines parallel to gLine through the arc's two points on the
                ' perpendicular from gLine through the arc center, objL2 through the one farther
                ' from gLine; objL3 and objL7 are built the same way for iLine.
                objL2.StartPt = PointPerp(gLine, arcL.Center)
                objL2.EndPt = arcL.Center

                ' this one is also passing through the center and perp to line 2
                I1 = GetLAIntersect(objL2, arcL, rPt1, rPt2)
                If objL2.StartPt.DistanceTo(rPt2) > objL2.StartPt.DistanceTo(rPt1) Then
                    objL2.StartPt = rPt2
                    objL8.StartPt = rPt1
                Else
                    objL2.StartPt = rPt1
                    objL8.StartPt = rPt2
                End If
                objL2.EndPt.X = objL2.StartPt.X + (gLine.EndPt.X - gLine.StartPt.X)
                objL2.EndPt.Y = objL2.StartPt.Y + (gLine.EndPt.Y - gLine.StartPt.Y)

                objL8.EndPt.X = objL8.StartPt.X + (gLine.EndPt.X - gLine.StartPt.X)
                objL8.EndPt.Y = objL8.StartPt.Y + (gLine.EndPt.Y - gLine.StartPt.Y)

                ' alternate offset for line3
                objL3.StartPt = PointPerp(iLine, arcL.Center)
                objL3.EndPt = arcL.Center
                I1 = GetLAIntersect(objL3, arcL, rPt1, rPt2)
                If objL3.StartPt.DistanceTo(rPt2) > objL3.StartPt.DistanceTo(rPt1) Then
                    objL3.StartPt = rPt2
                    objL7.StartPt = rPt1
                Else
                    objL3.StartPt = rPt1
                    objL7.StartPt = rPt2
                End If
                objL3.EndPt.X = objL3.StartPt.X + (iLine.EndPt.X - iLine.StartPt.X)
                objL3.EndPt.Y = objL3.StartPt.Y + (iLine.EndPt.Y - iLine.StartPt.Y)
                objL7.EndPt.X = objL7.StartPt.X + (iLine.EndPt.X - iLine.StartPt.X)
                objL7.EndPt.Y = objL7.StartPt.Y + (iLine.EndPt.Y - iLine.StartPt.Y)

                ' where do the two lines intersect ?
                Call LineIntersect(gLine, iLine, objL6.StartPt)

                ' move the point along the line to find intersect with other line
                Call LineIntersect(objL2, objL3, objL6.EndPt)

                ' get center point at intersect
                I1 = GetLAIntersect(objL6, arcL, rPt1, rPt2)
                ' objL6 runs from the crossing of the two lines to the crossing of objL2 and
                ' objL3; its crossings with the arc set two radial directions from the arc center,
                ' and where those radials meet the bisector become centers, with radius measured
                ' to gLine.
                cLine1.StartPt = arcL.Center
                cLine1.EndPt = rPt1
                cLine2.StartPt = arcL.Center
                cLine2.EndPt = rPt2
                Call LineIntersect(objL9, cLine1, rPt1)
                Call LineIntersect(objL9, cLine2, rPt2)
                ' perp to line - may intersect the arc ???
                rV = rPt1.DistanceTo(PointPerp(gLine, rPt1))
                oArc = New GeometryEntity(entType.CWArc, New dPoint(rPt1.X + rV, rPt1.Y, 0), New dPoint(rPt1.X + rV, rPt1.Y, 0), rPt1, 0, 0, -1)
                nCircles += 1
                ReDim Preserve tObj(nCircles)
                tObj(nCircles) = oArc
                rV = rPt2.DistanceTo(PointPerp(gLine, rPt2))
                oArc = New GeometryEntity(entType.CWArc, New dPoint(rPt2.X + rV, rPt2.Y, 0), New dPoint(rPt2.X + rV, rPt2.Y, 0), rPt2, 0, 0, -1)
                nCircles += 1
                ReDim Preserve tObj(nCircles)
                tObj(nCircles) = oArc
                ' now alternate line:
                Call LineIntersect(gLine, iLine, objL6.StartPt)
                ' The same steps repeat with the near-side parallels objL8 and objL7, so this
                ' branch appends four circles and returns 4.
                Call LineIntersect(objL8, objL7, objL6.EndPt)
                I1 = GetLAIntersect(objL6, arcL, rPt1, rPt2)
                cLine1.StartPt = arcL.Center
                cLine1.EndPt = rPt1
                cLine2.StartPt = arcL.Center
                cLine2.EndPt = rPt2
                Call LineIntersect(objL9, cLine1, rPt1)
                Call LineIntersect(objL9, cLine2, rPt2)
                rV = rPt1.DistanceTo(PointPerp(gLine, rPt1))
                oArc = New GeometryEntity(entType.CWArc, New dPoint(rPt1.X + rV, rPt1.Y, 0), New dPoint(rPt1.X + rV, rPt1.Y, 0), rPt1, 0, 0, -1)
                nCircles += 1
                ReDim Preserve tObj(nCircles)
                tObj(nCircles) = oArc
                rV = rPt2.DistanceTo(PointPerp(gLine, rPt2))
                oArc = New GeometryEntity(entType.CWArc, New dPoint(rPt2.X + rV, rPt2.Y, 0), New dPoint(rPt2.X + rV, rPt2.Y, 0), rPt2, 0, 0, -1)
                nCircles += 1
                ReDim Preserve tObj(nCircles)
                tObj(nCircles) = oArc

                Return nCircles
            ' One line or none has no construction here; both fall through to return 0.
            Case 1
            Case 0
        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Returns a unit segment from pVertex along the average of the two ray angles. When the rays
    ''' straddle angle 0 the average points into the opposite angle, but it differs by exactly π, so
    ''' the infinite line is the same either way.
    ''' </summary>
    Public Function GetBisectorLine(iPt1 As dPoint, pVertex As dPoint, iPt2 As dPoint) As GeometryEntity
        ' gets a bisector passing through the pVertex and the angle formed by iPt1 - pVertex - iPt2
        Dim iAngle1 As Double
        Dim iAngle2 As Double
        Dim bAngle As Double
        Dim objL1 As GeometryEntity

        objL1.StartPt = pVertex
        iAngle1 = GetAngle(pVertex, iPt1)
        iAngle2 = GetAngle(pVertex, iPt2)
        bAngle = (iAngle1 + iAngle2) / 2
        objL1.EndPt.X = objL1.StartPt.X + Cos(bAngle)
        objL1.EndPt.Y = objL1.StartPt.Y + Sin(bAngle)

        Return objL1

    End Function

    ''' <summary>
    ''' Bisects the angle at the crossing of two entities' infinite lines, opening toward each
    ''' segment's far end, and returns True with bLine running from the crossing along that
    ''' bisector; False when the lines are parallel.
    ''' </summary>
    Public Function GetBisectorLine(iObj1 As GeometryEntity, iObj2 As GeometryEntity, ByRef bLine As GeometryEntity) As Boolean
        ' test if two entities intersect -- if true, return the bisector 
        Dim gObjL1 As GeometryEntity
        Dim gObjL2 As GeometryEntity
        Dim iPt As dPoint
        Dim tPt As dPoint
        Dim gArc As GeometryEntity

        If LineIntersect(iObj1, iObj2, iPt) Then

            ' The endpoint farther from the crossing fixes which way along the segment the ray
            ' points.
            If iPt.DistanceTo(iObj1.StartPt) > iPt.DistanceTo(iObj1.EndPt) Then
                tPt = iObj1.StartPt
            Else
                tPt = iObj1.EndPt
            End If
            gObjL1 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing, 0, 0, -1)
            gObjL1.EndPt = tPt
            ' Rebuilds the end one unit from the crossing so both rays have equal length and the
            ' arc below is centered on the crossing.
            gObjL1.EndPt = GetPointOnLine(gObjL1, 1)

            If iPt.DistanceTo(iObj2.StartPt) > iPt.DistanceTo(iObj2.EndPt) Then
                tPt = iObj2.StartPt
            Else
                tPt = iObj2.EndPt
            End If
            gObjL2 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing, 0, 0, -1)
            gObjL2.EndPt = tPt
            gObjL2.EndPt = GetPointOnLine(gObjL2, 1)

            ' angle between two lines is half begtween two points
            gArc = New GeometryEntity(entType.CWArc, gObjL1.EndPt, gObjL2.EndPt, iPt, 0, 0, -1)
            ' An arc about the crossing joining the two unit points, flipped to CCW when the CW
            ' sweep exceeds π, spans the smaller angle; its MidPoint lies on the bisector.
            If gArc.SweepAngle > PI Then gArc.Type = entType.CCWArc

            bLine = New GeometryEntity(entType.Feed, iPt, gArc.MidPoint, Nothing, 0, 0, -1)

            Return True

        Else

            Return False

        End If


    End Function

    ''' <summary>
    ''' Returns both bisectors of two crossing lines: bLine1 along the average of the rays toward
    ''' each segment's far end and bLine2 turned −π/2 from it, each one unit long from the crossing.
    ''' For rays at 0 and π/2 they point at π/4 and −π/4.
    ''' </summary>
    Public Function GetBisectorLines(iObj1 As GeometryEntity, iObj2 As GeometryEntity, ByRef bLine1 As GeometryEntity, ByRef bLine2 As GeometryEntity) As Boolean
        ' test if two entities intersect -- if true, return two lines bisecting them
        Dim iPt As dPoint
        Dim tPt1 As dPoint
        Dim tPt2 As dPoint
        Dim I1 As Double
        Dim I2 As Double
        Dim IM As Double

        If LineIntersect(iObj1, iObj2, iPt) Then

            ' get lines from intersesct to entity start or endpoint that is
            ' farther away from the intersect
            If iPt.DistanceTo(iObj1.StartPt) > iPt.DistanceTo(iObj1.EndPt) Then
                tPt1 = iObj1.StartPt
            Else
                tPt1 = iObj1.EndPt
            End If
            If iPt.DistanceTo(iObj2.StartPt) > iPt.DistanceTo(iObj2.EndPt) Then
                tPt2 = iObj2.StartPt
            Else
                tPt2 = iObj2.EndPt
            End If
            bLine1 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing, 0, 0, -1)
            bLine2 = New GeometryEntity(entType.Feed, iPt, Nothing, Nothing, 0, 0, -1)

            ' get the angles for each line from iPT, then bisect
            I1 = GetAngle(iPt, tPt1)
            I2 = GetAngle(iPt, tPt2)
            IM = (I1 + I2) / 2
            bLine1.EndPt.X = iPt.X + Cos(IM)
            bLine1.EndPt.Y = iPt.Y + Sin(IM)
            bLine2.EndPt.X = iPt.X + Cos(IM - PI / 2)
            bLine2.EndPt.Y = iPt.Y + Sin(IM - PI / 2)

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Feed line of dLength from sPt in direction dAngle, given in radians.
    ''' </summary>
    Public Function CreateLineAtAngle(sPt As dPoint, dAngle As Double, dLength As Double) As GeometryEntity
        Dim iObj As GeometryEntity

        iObj = New GeometryEntity(entType.Feed, sPt, New dPoint(sPt.X + (Math.Cos(dAngle) * dLength), sPt.Y + (Math.Sin(dAngle) * dLength), 0), Nothing, 0, 0, -1)

        Return iObj
    End Function

    ''' <summary>
    ''' A full circle is stored as a CWArc whose start and end both sit at the angle-0 point, Center
    ''' + (dRadius, 0); start equal to end is what the circle tests in this module look for.
    ''' </summary>
    Public Function CreateCircle(cPt As dPoint, dRadius As Double) As GeometryEntity
        Dim iObj As GeometryEntity

        iObj = New GeometryEntity(entType.CWArc, New dPoint(cPt.X + dRadius, cPt.Y, 0), New dPoint(cPt.X + dRadius, cPt.Y, 0), cPt, 0, 0, -1)

        Return iObj
    End Function

    ''' <summary>
    ''' Finds where the two tangent lines from p touch iArc's circle: tDist = sqrt(d² − r²) is the
    ''' tangent length and dAngle = atan(r / tDist) the angle between the center line and each
    ''' tangent. For p (0, 0), center (5, 0), r 3: tDist 4, dAngle ≈ 0.6435, so T1 (3.2, 2.4) and T2
    ''' (3.2, −2.4).
    ''' </summary>
    Public Function GetLATangent(iArc As GeometryEntity, p As dPoint, ByRef T1 As dPoint, ByRef T2 As dPoint) As Boolean
        ' get tangent points T1 and T2
        ' assume there is only one line; the one connecting the points
        Dim pDist As Double ' distance from point to arc center
        Dim tDist As Double ' distance from arcs to T1 and T2
        Dim dAngle As Double ' angle to tangent line
        Dim cAngle As Double ' centerline angle
        Dim iRad As Double ' arc radius

        pDist = p.DistanceTo(iArc.Center)
        iRad = Math.Abs(iArc.StartRadius)
        ' Order matters: a point inside returns with outputs untouched; exactly on the circle sets
        ' both outputs to p; a zero radius is only reached with p away from the center and sets
        ' both to the center. All three return False; only computed tangents return True.
        If pDist < iRad Then
            ' point is inside circle radius
            Return False
        End If
        If pDist = iRad Then
            ' radius == distance
            ' T1 is the same as p; 
            ' same point, or maybe we'll make a point entity in the future...
            T1 = p
            T2 = T1
            Return False
        End If
        If iRad = 0 Then
            T1 = iArc.Center
            T2 = T1
            Return False
        End If

        ' Calc tangent
        tDist = Math.Sqrt(pDist ^ 2 - iRad ^ 2)
        dAngle = Math.Atan(iRad / tDist)
        cAngle = GetAngle(p, iArc.Center)
        T1.X = Math.Cos(cAngle + dAngle) * tDist + p.X
        T1.Y = Math.Sin(cAngle + dAngle) * tDist + p.Y
        T2.X = Math.Cos(cAngle - dAngle) * tDist + p.X
        T2.Y = Math.Sin(cAngle - dAngle) * tDist + p.Y

        Return True

    End Function

    ''' <summary>
    ''' Outer tangents: from the smaller circle's center a segment of length sqrt(D² − (R − r)²) is
    ''' aimed at the larger center's angle ± atan((R − r) / length), then offset sideways by the
    ''' smaller radius. For radii 1 and 3 with centers 4 apart, T1 = 2, T2 ≈ 3.464 and T3 = π/6.
    ''' Returns False for a zero radius, coincident centers or one circle inside the other.
    ''' </summary>
    Public Function GetAATangentO(iArc1 As GeometryEntity, iArc2 As GeometryEntity, ByRef oLine1 As GeometryEntity, ByRef oLine2 As GeometryEntity) As Boolean
        ' get outer tangent line between two arcs
        Dim A1 As Double
        Dim T1 As Double
        Dim T2 As Double
        Dim T3 As Double
        Dim D2 As Double


        ' first check the simple case -- equal radius
        D2 = iArc1.Center.DistanceTo(iArc2.Center)
        If iArc1.StartRadius = 0 Or iArc2.StartRadius = 0 Or D2 = 0 Then
            ' zero radius or too far apart
            Return False
        End If
        If (iArc1.StartRadius > (iArc2.StartRadius + D2)) Or (iArc2.StartRadius > iArc1.StartRadius + D2) Then Return False

        ' Equal radii, compared exactly, need no angle: the center line itself, offset both ways
        ' by the radius, gives the two tangents.
        If iArc1.StartRadius = iArc2.StartRadius Then
            oLine1.StartPt = iArc1.Center
            oLine1.EndPt = iArc2.Center
            oLine2.StartPt = iArc1.Center
            oLine2.EndPt = iArc2.Center
            oLine1 = OffsetEntity(oLine1, iArc1.StartRadius)
            oLine2 = OffsetEntity(oLine2, iArc1.StartRadius * -1)
            Return True
        End If

        ' if iArc1.StartRadius < iArc2.StartRadius then
        ' make triangle between two arc centers, increase radius of
        ' both arcs by difference between two radii, and find tangent direction
        ' if reverse, switch arcs
        If iArc1.StartRadius < iArc2.StartRadius Then
            oLine1.StartPt = iArc1.Center
            oLine2.StartPt = iArc1.Center
            A1 = GetAngle(iArc1.Center, iArc2.Center)
            T1 = iArc2.StartRadius - iArc1.StartRadius
            T2 = Math.Sqrt(D2 ^ 2 - T1 ^ 2)
            T3 = Math.Atan(T1 / T2)
            oLine1.EndPt.X = Math.Cos(A1 + T3) * T2 + iArc1.Center.X
            oLine1.EndPt.Y = Math.Sin(A1 + T3) * T2 + iArc1.Center.Y
            oLine2.EndPt.X = Math.Cos(A1 - T3) * T2 + iArc1.Center.X
            oLine2.EndPt.Y = Math.Sin(A1 - T3) * T2 + iArc1.Center.Y

            oLine1 = OffsetEntity(oLine1, iArc1.StartRadius)
            oLine2 = OffsetEntity(oLine2, iArc1.StartRadius * -1)
        Else
            oLine1.StartPt = iArc2.Center
            oLine2.StartPt = iArc2.Center
            A1 = GetAngle(iArc2.Center, iArc1.Center)
            T1 = iArc1.StartRadius - iArc2.StartRadius
            T2 = Math.Sqrt(D2 ^ 2 - T1 ^ 2)
            T3 = Math.Atan(T1 / T2)
            oLine1.EndPt.X = Math.Cos(A1 + T3) * T2 + iArc2.Center.X
            oLine1.EndPt.Y = Math.Sin(A1 + T3) * T2 + iArc2.Center.Y
            oLine2.EndPt.X = Math.Cos(A1 - T3) * T2 + iArc2.Center.X
            oLine2.EndPt.Y = Math.Sin(A1 - T3) * T2 + iArc2.Center.Y

            oLine1 = OffsetEntity(oLine1, iArc2.StartRadius)
            oLine2 = OffsetEntity(oLine2, iArc2.StartRadius * -1)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Inner (crossing) tangents: the same construction with the radii summed, T1 = r1 + r2, from
    ''' iArc1's center; radii 1 and 2 with centers 5 apart give T2 = 4 and T3 = atan(0.75). Circles
    ''' that touch or overlap, D ≤ r1 + r2, return False.
    ''' </summary>
    Public Function GetAATangentI(iArc1 As GeometryEntity, iArc2 As GeometryEntity, ByRef oLine1 As GeometryEntity, ByRef oLine2 As GeometryEntity) As Boolean
        ' get inner tangent line between two arcs

        Dim A1 As Double
        Dim T1 As Double
        Dim T2 As Double
        Dim T3 As Double
        Dim D2 As Double

        ' first check the simple case -- equal radius
        D2 = iArc1.Center.DistanceTo(iArc2.Center)
        If iArc1.StartRadius = 0 Or iArc2.StartRadius = 0 Or D2 = 0 Then
            ' zero radius or too far apart
            Return False
        End If
        If D2 <= (iArc1.StartRadius + iArc2.StartRadius) Then Return False

        A1 = GetAngle(iArc1.Center, iArc2.Center)
        T1 = iArc2.StartRadius + iArc1.StartRadius
        T2 = Math.Sqrt(D2 ^ 2 - T1 ^ 2)
        T3 = Math.Atan(T1 / T2)
        oLine1.StartPt = iArc1.Center
        oLine2.StartPt = iArc1.Center
        oLine1.EndPt.X = Math.Cos(A1 - T3) * T2 + iArc1.Center.X
        oLine1.EndPt.Y = Math.Sin(A1 - T3) * T2 + iArc1.Center.Y
        oLine2.EndPt.X = Math.Cos(A1 + T3) * T2 + iArc1.Center.X
        oLine2.EndPt.Y = Math.Sin(A1 + T3) * T2 + iArc1.Center.Y

        oLine1 = OffsetEntity(oLine1, iArc1.StartRadius)
        oLine2 = OffsetEntity(oLine2, iArc1.StartRadius * -1)


        Return True

    End Function

    ''' <summary>
    ''' Intersects the full circles of two arcs from Center and StartRadius, looking at endpoints
    ''' only in the concentric case. Returns 0 for none, 2 for one point in iPt1 and 1 for two
    ''' points in iPt1 and iPt2. Tests run in order: too far apart, same center and radius, internal
    ''' tangency, one inside the other, then the general solution.
    ''' </summary>
    Public Function GetAAIntersect(iArc1 As GeometryEntity, iArc2 As GeometryEntity, ByRef iPt1 As dPoint, ByRef iPt2 As dPoint) As Integer
        ' returns intersect point(s) 
        ' experimental solve -- still photshopped, but i think it works....

        Dim D1 As Double
        Dim D2 As Double
        Dim D3 As Double
        Dim A2 As Double
        Dim T1 As Double
        Dim C3 As Double
        Dim S3 As Double
        Dim o2 As dPoint
        Const distTol = 0.0001

        D1 = iArc1.Center.DistanceTo(iArc2.Center)
        D2 = iArc1.StartRadius
        D3 = iArc2.StartRadius

        T1 = D2 + D3 'sum of radi
        A2 = Math.Abs(D2 - D3) 'diff between radi
        ' Centers more than the radius sum plus 0.0001 apart cannot meet.
        If D1 - T1 > distTol Then
            ' circles too far apart
            Return 0
        End If

        ' Same center and same radius means the circles coincide, so only shared arc endpoints are
        ' reported; identical or reversed arcs report none.
        If D1 < distTol And A2 < distTol Then
            ' concentric circles, or circles with same center with one inside radius of another
            ' -- call it no intersect -- for now 
            If (iArc1.StartPt.DistanceTo(iArc2.StartPt) < distTol) And iArc1.EndPt.DistanceTo(iArc2.EndPt) < distTol Then
                Return 0
            ElseIf (iArc1.StartPt.DistanceTo(iArc2.EndPt) < distTol) And iArc1.EndPt.DistanceTo(iArc2.StartPt) < distTol Then
                Return 0
            ElseIf (iArc1.StartPt.DistanceTo(iArc2.StartPt) < distTol) Then
                If IsPointOnArc(iArc1, iArc2.StartPt, 0.0002) Then iPt1 = iArc2.StartPt
                If IsPointOnArc(iArc1, iArc2.EndPt, 0.0002) Then iPt1 = iArc2.EndPt
                If IsPointOnArc(iArc2, iArc1.StartPt, 0.0002) Then iPt1 = iArc1.StartPt
                If IsPointOnArc(iArc2, iArc1.EndPt, 0.0002) Then iPt1 = iArc1.EndPt
                Return 2
            ElseIf iArc1.EndPt.DistanceTo(iArc2.EndPt) < distTol Then
                If IsPointOnArc(iArc1, iArc2.StartPt, 0.0002) Then iPt1 = iArc2.StartPt
                If IsPointOnArc(iArc1, iArc2.EndPt, 0.0002) Then iPt1 = iArc2.EndPt
                If IsPointOnArc(iArc2, iArc1.StartPt, 0.0002) Then iPt1 = iArc1.StartPt
                If IsPointOnArc(iArc2, iArc1.EndPt, 0.0002) Then iPt1 = iArc1.EndPt
                Return 2
            ElseIf (iArc1.StartPt.DistanceTo(iArc2.EndPt) < distTol) Then
                If IsPointOnArc(iArc1, iArc2.StartPt, 0.0002) Then iPt1 = iArc2.StartPt
                If IsPointOnArc(iArc1, iArc2.EndPt, 0.0002) Then iPt1 = iArc2.EndPt
                If IsPointOnArc(iArc2, iArc1.StartPt, 0.0002) Then iPt1 = iArc1.StartPt
                If IsPointOnArc(iArc2, iArc1.EndPt, 0.0002) Then iPt1 = iArc1.EndPt
                Return 2
            ElseIf (iArc1.EndPt.DistanceTo(iArc2.StartPt) < distTol) Then
                If IsPointOnArc(iArc1, iArc2.StartPt, 0.0002) Then iPt1 = iArc2.StartPt
                If IsPointOnArc(iArc1, iArc2.EndPt, 0.0002) Then iPt1 = iArc2.EndPt
                If IsPointOnArc(iArc2, iArc1.StartPt, 0.0002) Then iPt1 = iArc1.StartPt
                If IsPointOnArc(iArc2, iArc1.EndPt, 0.0002) Then iPt1 = iArc1.EndPt
                Return 2

            Else

                ' more complex
                Dim iCnt As Integer = 0
                If IsPointOnArc(iArc1, iArc2.StartPt, 0.0002) Then
                    iPt1 = iArc2.StartPt
                    iCnt += 1
                End If
                If IsPointOnArc(iArc1, iArc2.EndPt, 0.0002) Then
                    If iCnt = 0 Then iPt1 = iArc2.EndPt Else iPt2 = iArc2.EndPt
                    iCnt += 1
                End If
                If IsPointOnArc(iArc2, iArc1.StartPt, 0.0002) Then
                    If iCnt = 0 Then iPt1 = iArc1.StartPt Else iPt2 = iArc1.StartPt
                    iCnt += 1
                End If
                If IsPointOnArc(iArc2, iArc1.EndPt, 0.0002) Then
                    If iCnt = 0 Then iPt1 = iArc1.EndPt Else iPt2 = iArc1.EndPt
                End If

                If A2 = 1.0# Then
                    Return 2
                Else
                    Return 1
                End If

            End If
        ElseIf Math.Abs(D1 - A2) < distTol Then
            ' Internal tangency: a center distance equal to the radius difference gives one point
            ' on the larger circle in the direction of the smaller one's center.
            If D2 > D3 Then
                iPt1 = GetPointOnCircle(iArc1, GetAngle(iArc1.Center, iArc2.Center))
            Else
                iPt1 = GetPointOnCircle(iArc2, GetAngle(iArc2.Center, iArc1.Center))
            End If
            Return 2
        ElseIf D1 - A2 < distTol Then
            Return 0
        End If

        ' C3 is the distance from iArc1's center along the center line to the chord's midpoint,
        ' (r1² − r2² + d²) / (2d). For radii 3 and 3 with centers (0, 0) and (4, 0): C3 = 16 / 8 =
        ' 2, so o2 is (2, 0).
        C3 = (D2 * D2 - D3 * D3 + D1 * D1) / (2 * D1)

        ' S3 is the half-chord; it stays 0 when r1 does not exceed |C3|, which puts both results
        ' on o2.
        If (Math.Abs(D2) > Math.Abs(C3)) Then S3 = Math.Sqrt(D2 * D2 - C3 * C3)

        o2.X = iArc1.Center.X + (C3 / D1) * (iArc2.Center.X - iArc1.Center.X)
        o2.Y = iArc1.Center.Y + (C3 / D1) * (iArc2.Center.Y - iArc1.Center.Y)

        ' External tangency: the single contact is o2 itself.
        If Math.Abs(D1 - T1) < distTol Then
            iPt1 = o2
            Return 2
        End If

        ' Dividing by d scales the center-line vector (dx, dy) so its perpendicular has length S3.
        ' In the example S3 = √5, giving (2, −√5) and (2, √5).
        S3 /= D1
        iPt1.X = o2.X + (S3 * (iArc2.Center.Y - iArc1.Center.Y))
        iPt1.Y = o2.Y - (S3 * (iArc2.Center.X - iArc1.Center.X))
        iPt2.X = o2.X - (S3 * (iArc2.Center.Y - iArc1.Center.Y))
        iPt2.Y = o2.Y + (S3 * (iArc2.Center.X - iArc1.Center.X))

        Return 1

    End Function

    ''' <summary>
    ''' Recomputes the extents of gFile, optionally for selected entities only, skipping entities on
    ''' disabled DXFLayers, and stores the box in gExtents. Arcs contribute their true bounds
    ''' through GetArcBBox, lines both endpoints and points their start.
    ''' </summary>
    Public Sub GetExtents(Optional SelectedOnly As Boolean = False)
        ' updates extents information in modGeometry.gExtents
        Dim I As Integer
        Dim eObj As GeometryEntity
        Dim lExtents As dExtents
        Dim aExtents As dExtents
        ' The box is seeded from the first qualifying entity's StartPt so the min/max tests start
        ' from a real point; if none qualifies the seed keeps its initial value. With no entities
        ' past slot 0, slot 0's start is used.
        If UBound(gFile) > 0 Then

            ' first go through and get a point
            For I = 1 To UBound(gFile)
                If Not SelectedOnly Or gFile(I).Selected Then
                    If DXFLayers(gFile(I).Layer).Enable Then
                        lExtents.mP = gFile(I).StartPt
                        Exit For
                    End If
                End If
            Next I

        Else
            lExtents.mP = gFile(0).StartPt ' shouldn't get this condition...
        End If
        lExtents.pP = lExtents.mP
        For I = 1 To UBound(gFile)
            eObj = gFile(I)
            If Not SelectedOnly Or gFile(I).Selected Then
                If DXFLayers(eObj.Layer).Enable Then
                    Select Case eObj.Type
                        Case entType.Rapid, entType.Feed
                            CheckPointExtents(eObj.StartPt, lExtents)
                            CheckPointExtents(eObj.EndPt, lExtents)
                        Case entType.CWArc, entType.CCWArc

                            aExtents = GetArcBBox(eObj)
                            CheckPointExtents(aExtents.mP, lExtents)
                            CheckPointExtents(aExtents.pP, lExtents)
                        Case entType.Point
                            CheckPointExtents(eObj.StartPt, lExtents)

                    End Select
                End If
            End If
        Next I

        gExtents.mP = lExtents.mP
        gExtents.pP = lExtents.pP


    End Sub

    ''' <summary>
    ''' Same extents pass over the array given, returned instead of stored; it still filters through
    ''' the shared DXFLayers.
    ''' </summary>
    Public Function GetExtents(iFile() As GeometryEntity, Optional SelectedOnly As Boolean = False) As dExtents

        ' returns extents information for iFile
        Dim I As Integer
        Dim eObj As GeometryEntity
        Dim lExtents As dExtents
        Dim aExtents As dExtents
        If UBound(iFile) > 0 Then

            ' first go through and get a point
            For I = 1 To UBound(iFile)
                If Not SelectedOnly Or iFile(I).Selected Then
                    If DXFLayers(iFile(I).Layer).Enable Then
                        lExtents.mP = iFile(I).StartPt
                        Exit For
                    End If
                End If
            Next I

        Else
            lExtents.mP = iFile(0).StartPt
        End If
        lExtents.pP = lExtents.mP
        For I = 1 To UBound(iFile)
            eObj = iFile(I)
            If Not SelectedOnly Or iFile(I).Selected Then
                If DXFLayers(eObj.Layer).Enable Then
                    Select Case eObj.Type
                        Case entType.Rapid, entType.Feed
                            CheckPointExtents(eObj.StartPt, lExtents)
                            CheckPointExtents(eObj.EndPt, lExtents)
                        Case entType.CWArc, entType.CCWArc

                            aExtents = GetArcBBox(eObj)
                            CheckPointExtents(aExtents.mP, lExtents)
                            CheckPointExtents(aExtents.pP, lExtents)
                        Case entType.Point
                            CheckPointExtents(eObj.StartPt, lExtents)
                    End Select
                End If
            End If
        Next I

        Return lExtents

    End Function

    ''' <summary>
    ''' Finds the rectangle at an angle that encloses the geometry: a clone is rotated by
    ''' RotateAngle degrees about the center of its axis-aligned box, its new axis-aligned box is
    ''' taken, and the four corners are rotated back by −RotateAngle so they land in the original
    ''' coordinates.
    ''' </summary>
    Public Function GetRotatedExtents(iFile() As GeometryEntity, RotateAngle As Double) As dRExtents
        ' returns actual corners of geometry rotated by angle
        Dim tFile() As GeometryEntity
        Dim gRectCenter As dPoint
        Dim gRExtents As dRExtents
        Dim gExtents As dExtents

        ' Working on a clone keeps RotateGeometry's writes out of the caller's array slots.
        tFile = iFile.Clone

        gExtents = GetExtents(tFile)

        gRectCenter = New dPoint((gExtents.mP.X + gExtents.pP.X) / 2, (gExtents.mP.Y + gExtents.pP.Y) / 2, 0)
        ' SelectedOnly is not set, so every entity in the clone rotates, and the extents below
        ' cover every entity on an enabled layer.
        RotateGeometry(tFile, gRectCenter, RotateAngle)

        gExtents = GetExtents(tFile)

        gRExtents.lL = gExtents.mP
        gRExtents.uR = gExtents.pP
        gRExtents.lR = New dPoint(gExtents.pP.X, gExtents.mP.Y, 0)
        gRExtents.uL = New dPoint(gExtents.mP.X, gExtents.pP.Y, 0)

        gRExtents.lL = RotatePoint(gRectCenter, gRExtents.lL, -RotateAngle)
        gRExtents.lR = RotatePoint(gRectCenter, gRExtents.lR, -RotateAngle)
        gRExtents.uL = RotatePoint(gRectCenter, gRExtents.uL, -RotateAngle)
        gRExtents.uR = RotatePoint(gRectCenter, gRExtents.uR, -RotateAngle)

        Return gRExtents

    End Function

    ''' <summary>
    ''' Adds the four sides lL→uL→uR→lR→lL of the rectangle at −iAngle degrees as Feed lines in a
    ''' new command group on the active layer, optionally marks its center, and returns the area
    ''' from two adjacent side lengths.
    ''' </summary>
    Public Function CreateBoundingRectangle(iFile() As GeometryEntity, ByRef iAngle As Double) As Double
        ' creates bounding rectangle of selected group rotated by angle
        ' returns area of rectangle
        Dim gRectExtents As dRExtents
        Dim gRectObj As GeometryEntity

        ' Opened before the first AddEntity so the four sides and the center mark share
        ' CommandGroup.
        Call NewCommandGroup()

        gRectExtents = GetRotatedExtents(iFile, -iAngle)

        ' One entity is reused for all four sides; each AddEntity call receives it with new
        ' endpoints.
        gRectObj = New GeometryEntity(entType.Feed, gRectExtents.lL, gRectExtents.uL, Nothing, ActiveLayer, CommandGroup, GetDefaultColor)
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.uL
        gRectObj.EndPt = gRectExtents.uR
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.uR
        gRectObj.EndPt = gRectExtents.lR
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.lR
        gRectObj.EndPt = gRectExtents.lL
        AddEntity(gRectObj)
        If CurCFG.MarkCenter Then MarkPoint(GetLineMidPoint(gRectExtents.lL, gRectExtents.uR), CommandGroup)

        Return gRectExtents.lL.DistanceTo(gRectExtents.uL) * gRectExtents.lL.DistanceTo(gRectExtents.lR)

    End Function

    ''' <summary>
    ''' Searches for the rotation with the smallest enclosing rectangle: a coarse pass over whole
    ''' degrees 0 to 90, since turning a box by 90° leaves its area unchanged, then a fine pass in
    ''' 0.001° steps within one degree either side. The best angle goes to iAngle, the rectangle is
    ''' added as in CreateBoundingRectangle, and its area returned.
    ''' </summary>
    Public Function CreateMinimumBoundingRectangle(iFile() As GeometryEntity, ByRef iAngle As Double) As Double
        ' creates smallest bounding rectangle of selected group rotated by angle
        ' returns area of rectangle
        Dim gRectExtents As dRExtents
        Dim gRectObj As GeometryEntity
        Dim rA As Double
        Dim minA As Boolean
        Dim minV As Double
        Dim minAngle As Double
        Dim tA As Double

        minA = True
        ' 91 coarse samples, each cloning and rotating the whole array through GetRotatedExtents.
        For tA = 0 To 90
            gRectExtents = GetRotatedExtents(iFile, -tA)
            rA = gRectExtents.lL.DistanceTo(gRectExtents.uL) * gRectExtents.lL.DistanceTo(gRectExtents.lR)
            If minA Or rA < minV Then
                minV = rA
                minAngle = tA
                minA = False
            End If
        Next tA
        ' Resetting minA makes the first fine sample replace the coarse minimum, so the fine pass,
        ' about 2001 samples from minAngle − 1 to minAngle + 1, keeps its own best.
        minA = True
        For tA = minAngle - 1 To minAngle + 1 Step 0.001
            gRectExtents = GetRotatedExtents(iFile, -tA)
            rA = gRectExtents.lL.DistanceTo(gRectExtents.uL) * gRectExtents.lL.DistanceTo(gRectExtents.lR)
            If minA Or rA < minV Then
                minV = rA
                minAngle = tA
                minA = False
            End If
        Next

        iAngle = minAngle
        gRectExtents = GetRotatedExtents(iFile, -minAngle)

        Call NewCommandGroup()

        ' The entity is filled field by field here rather than through the constructor; the four
        ' sides are then added exactly as in CreateBoundingRectangle.
        gRectObj.Type = entType.Feed
        gRectObj.StartPt = gRectExtents.lL
        gRectObj.EndPt = gRectExtents.uL
        gRectObj.Layer = ActiveLayer
        gRectObj.Color = GetDefaultColor
        gRectObj.Group = CommandGroup
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.uL
        gRectObj.EndPt = gRectExtents.uR
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.uR
        gRectObj.EndPt = gRectExtents.lR
        AddEntity(gRectObj)
        gRectObj.StartPt = gRectExtents.lR
        gRectObj.EndPt = gRectExtents.lL
        AddEntity(gRectObj)
        If CurCFG.MarkCenter Then MarkPoint(GetLineMidPoint(gRectExtents.lL, gRectExtents.uR), CommandGroup)

        Return gRectExtents.lL.DistanceTo(gRectExtents.uL) * gRectExtents.lL.DistanceTo(gRectExtents.lR)

    End Function

    ''' <summary>
    ''' Cuts an entity at the point nearest iPt: gObj keeps the first part and ends there, and
    ''' newObj takes gObj's value and starts there, so both share the cut point. Returns False with
    ''' gObj unchanged when the point falls outside a line's segment or an arc's sweep, or for other
    ''' types; newObj still receives gObj's value then.
    ''' </summary>
    Public Function SplitEntity(ByRef gObj As GeometryEntity, ByRef newObj As GeometryEntity, iPt As dPoint) As Boolean
        ' splits primary entity into gObj, creates new entity newObj from split point iPt
        ' Set iPt to closest point on entity
        ' modify current and previous entities to match
        Dim nObj As GeometryEntity
        Dim ePt As dPoint

        newObj = gObj

        Select Case gObj.Type
            Case entType.Rapid, entType.Feed
                nObj = gObj
                ' The nearest point on a line is the foot of the perpendicular, which must lie on
                ' the segment within the default tolerance.
                ePt = PointPerp(nObj, iPt)
                If IsPointOnLine(nObj, ePt) Then
                    gObj.EndPt = ePt
                    newObj.StartPt = ePt
                    Return True
                End If
            Case entType.CWArc, entType.CCWArc
                ' For an arc the cut lies at iPt's angle about Center, placed on the circle at
                ' StartRadius.
                If gObj.WithinSweep(GetAngle(gObj.Center, iPt)) Then
                    ePt = GetPointOnCircle(gObj, GetAngle(gObj.Center, iPt))
                    gObj.EndPt = ePt
                    newObj.StartPt = ePt
                    Return True
                End If
        End Select

        Return False

    End Function

    ''' <summary>
    ''' Extends or trims two entities so they meet, dispatching to the line/line, line/arc or
    ''' arc/arc routine; in the mixed case the line goes first and each pick point stays with its
    ''' entity. ppt3 chooses between two possible crossings.
    ''' </summary>
    Public Sub JoinEntities(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ppt3 As dPoint)
        ' join two entities together
        ' iPoint1 is close point -- used to reorient the entity directions
        If gObj1.Type < entType.CWArc And gObj2.Type < entType.CWArc Then
            Call JoinLines(gObj1, pPt1, gObj2, pPt2)
        ElseIf (gObj1.Type < entType.CWArc) = (gObj2.Type > entType.Feed) Then
            ' one of each
            If gObj1.Type < entType.CWArc Then
                Call JoinLineArc(gObj1, pPt1, gObj2, pPt2, ppt3)
            Else
                Call JoinLineArc(gObj2, pPt2, gObj1, pPt1, ppt3)
            End If
        ElseIf gObj1.Type > entType.Feed And gObj2.Type > entType.Feed Then
            Call JoinArcs(gObj1, pPt1, gObj2, pPt2, ppt3)
        End If
    End Sub

    ''' <summary>
    ''' Moves one end of each line to the crossing of their infinite lines. For (0, 0)–(4, 0) and
    ''' (6, 1)–(6, 5) the crossing (6, 0) lies on neither segment, so the nearer ends move: the
    ''' first line's end (2 away) and the second's start (1 away). Parallel lines are left
    ''' untouched.
    ''' </summary>
    Public Sub JoinLines(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint)
        ' join two lines 
        ' iPoint1 is close point -- used to reorient the entity directions
        Dim L1 As GeometryEntity
        Dim L2 As GeometryEntity
        Dim iPt As dPoint


        L1.StartPt = gObj1.StartPt
        L1.EndPt = gObj1.EndPt
        L2.StartPt = gObj2.StartPt
        L2.EndPt = gObj2.EndPt
        If Not LineIntersect(L1, L2, iPt) Then Exit Sub ' should not happen -- test, certainly

        ' When the crossing lies on a segment, the pick decides which side survives, as in
        ' FilletLineLine.
        If IsPointOnLine(L1, iPt) Then
            If L1.StartPt.DistanceTo(pPt1) < L1.StartPt.DistanceTo(iPt) Then
                ' closer to end
                gObj1.EndPt = iPt
            Else
                ' close to start
                gObj1.StartPt = iPt
            End If
        Else
            If L1.StartPt.DistanceTo(iPt) < L1.EndPt.DistanceTo(iPt) Then
                ' closer to start
                gObj1.StartPt = iPt
            Else
                ' closer to end
                gObj1.EndPt = iPt
            End If
        End If
        If IsPointOnLine(L2, iPt) Then
            If L2.StartPt.DistanceTo(pPt2) < L2.StartPt.DistanceTo(iPt) Then
                ' closer to end
                gObj2.EndPt = iPt
            Else
                ' close to start
                gObj2.StartPt = iPt
            End If
        Else
            If L2.StartPt.DistanceTo(iPt) < L2.EndPt.DistanceTo(iPt) Then
                ' closer to start
                gObj2.StartPt = iPt
            Else
                ' closer to end
                gObj2.EndPt = iPt
            End If
        End If

    End Sub

    ''' <summary>
    ''' Joins a line and an arc at their crossing. With a tangent contact only the line is adjusted,
    ''' as in JoinLines; with two crossings ppt3 chooses the crossing and both entities move an end
    ''' to it. No contact leaves both unchanged.
    ''' </summary>
    Private Sub JoinLineArc(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ppt3 As dPoint)
        ' join line and arc
        ' iPoint1 is close point -- used to reorient the entity directions
        Dim L1 As GeometryEntity = gObj1
        Dim A2 As GeometryEntity = gObj2
        Dim iPt As dPoint
        Dim iPt1 As dPoint
        Dim rv As Integer

        rv = GetLAIntersect(L1, A2, iPt, iPt1)
        If rv = 0 Then Exit Sub ' should not happen -- test, certainly

        If rv = 2 Then
            If IsPointOnLine(L1, iPt) Then
                If L1.StartPt.DistanceTo(pPt1) < L1.StartPt.DistanceTo(iPt) Then
                    ' closer to end
                    gObj1.EndPt = iPt
                Else
                    ' close to start
                    gObj1.StartPt = iPt
                End If
            Else
                If L1.StartPt.DistanceTo(iPt) < L1.EndPt.DistanceTo(iPt) Then
                    ' closer to start
                    gObj1.StartPt = iPt
                Else
                    ' closer to end
                    gObj1.EndPt = iPt
                End If
            End If
        Else
            ' Two crossings: the line end nearer pPt1 moves to whichever crossing is nearer ppt3,
            ' and rPt keeps that crossing for the arc.
            Dim rPt As dPoint
            'get the closer point to the startpoint
            If L1.StartPt.DistanceTo(pPt1) < L1.EndPt.DistanceTo(pPt1) Then
                ' closer to start
                If ppt3.DistanceTo(iPt) < ppt3.DistanceTo(iPt1) Then
                    gObj1.StartPt = iPt
                    rPt = iPt
                Else
                    gObj1.StartPt = iPt1
                    rPt = iPt1
                End If
            Else
                ' closer to end
                If ppt3.DistanceTo(iPt) < ppt3.DistanceTo(iPt1) Then
                    gObj1.EndPt = iPt
                    rPt = iPt
                Else
                    gObj1.EndPt = iPt1
                    rPt = iPt1
                End If
            End If
            ' By this point the line has already been adjusted, so a circle partner ends up with
            ' only the line changed.
            If A2.StartPt = A2.EndPt Then Exit Sub 'avoid problem with circle
            ' The arc end to move is chosen by whether pPt2 sits in the first half of the sweep
            ' from start to EndPt.
            If GetSweepAngle(A2, pPt2) < ((GetSweepAngle(A2, A2.EndPt)) / 2) Then
                gObj2.StartPt = rPt
            Else
                gObj2.EndPt = rPt
            End If
        End If

    End Sub

    ''' <summary>
    ''' Joins two arcs at a crossing of their circles; each arc moves its start if its pick lies in
    ''' the first half of its sweep and its end otherwise. A single contact is used directly; with
    ''' two, the one nearer ppt3 is taken.
    ''' </summary>
    Private Sub JoinArcs(ByRef gObj1 As GeometryEntity, pPt1 As dPoint, ByRef gObj2 As GeometryEntity, pPt2 As dPoint, ppt3 As dPoint)
        ' join two arcs
        ' iPoint1 is close point -- used to reorient the entity directions
        Dim L1 As GeometryEntity = gObj1
        Dim A2 As GeometryEntity = gObj2
        Dim iPt As dPoint
        Dim iPt1 As dPoint
        Dim rv As Integer

        rv = GetAAIntersect(L1, A2, iPt, iPt1)
        If rv = 0 Then Exit Sub ' should not happen -- test, certainly

        ' b1 and b2 are computed before any endpoint changes, from the original sweeps.
        Dim b1 As Boolean = (GetSweepAngle(L1, pPt1) < (gObj1.SweepAngle / 2))
        Dim b2 As Boolean = (GetSweepAngle(A2, pPt2) < (gObj2.SweepAngle / 2))

        If rv = 2 Then
            If b1 Then
                gObj1.StartPt = iPt
            Else
                gObj1.EndPt = iPt
            End If
            If b2 Then
                gObj2.StartPt = iPt
            Else
                gObj2.EndPt = iPt
            End If
            Return
        Else
            If ppt3.DistanceTo(iPt) < ppt3.DistanceTo(iPt1) Then
                ' closer to gobj1 start point
                If b1 Then
                    gObj1.StartPt = iPt
                Else
                    gObj1.EndPt = iPt
                End If
                If b2 Then
                    gObj2.StartPt = iPt
                Else
                    gObj2.EndPt = iPt
                End If
            Else
                If b1 Then
                    gObj1.StartPt = iPt1
                Else
                    gObj1.EndPt = iPt1
                End If
                If b2 Then
                    gObj2.StartPt = iPt1
                Else
                    gObj2.EndPt = iPt1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the end of gObj2 nearer the crossing of the two infinite lines onto it; gObj1 is not
    ''' ByRef and only supplies its line. Parallel lines leave gObj2 unchanged.
    ''' </summary>
    Public Sub ExtendEntity(gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity)
        ' extend line to meeting point
        Dim L1 As GeometryEntity
        Dim L2 As GeometryEntity
        Dim iPt As dPoint

        L1.StartPt = gObj1.StartPt
        L1.EndPt = gObj1.EndPt
        L2.StartPt = gObj2.StartPt
        L2.EndPt = gObj2.EndPt
        If Not LineIntersect(L1, L2, iPt) Then Exit Sub ' should not happen -- test, certainly

        If L2.StartPt.DistanceTo(iPt) < L2.EndPt.DistanceTo(iPt) Then
            ' closer to start
            gObj2.StartPt = iPt
        Else
            ' closer to end
            gObj2.EndPt = iPt
        End If

    End Sub

    ''' <summary>
    ''' Trims gObj2 against gObj1, with pick point pPt2 marking the part to remove; only gObj2 is
    ''' ever changed. The Boolean is True only when gObj2 had to be split, in which case newObj
    ''' holds the second piece; ordinary trims and failures both return False.
    ''' </summary>
    Public Function TrimEntity(ByRef gObj1 As GeometryEntity, ByRef gObj2 As GeometryEntity, ByRef newObj As GeometryEntity, pPt2 As dPoint) As Boolean
        ' trim two entities
        ' point values are where existing line and new fillet line intersect
        ' IMPORTANT -- one of two entities must have its start point picked first 
        ' -- order matters !
        ' pPt2 is nearest point to be used to see which part is used at intersection or trim
        Dim L1 As GeometryEntity
        Dim L2 As GeometryEntity
        Dim A1 As GeometryEntity
        Dim A2 As GeometryEntity
        Dim iPt1 As dPoint
        Dim iPt2 As dPoint
        Dim rv As Integer
        Dim iPtT As dPoint

        ' Two lines: the crossing must lie on gObj2; a pick between gObj2's start and the crossing
        ' removes the start side by moving the start there, otherwise the end moves there.
        If gObj1.Type < entType.CWArc And gObj2.Type < entType.CWArc Then
            L1 = gObj1
            L2 = gObj2
            If LineIntersect(L1, L2, iPtT) Then
                If IsPointOnLine(L2, iPtT) Then
                    ' clip the line
                    If L2.StartPt.DistanceTo(pPt2) < L2.StartPt.DistanceTo(iPtT) Then
                        gObj2.StartPt = iPtT

                    Else
                        gObj2.EndPt = iPtT
                    End If

                Else
                    Return False
                End If
            Else
                Return False ' no trim
            End If
        ElseIf (gObj1.Type < entType.CWArc) = (gObj2.Type > entType.Feed) Then
            ' one of each
            Dim b1 As Boolean
            Dim b2 As Boolean
            Dim sw1 As Double
            Dim sw2 As Double
            Dim sw3 As Double
            ' One line and one arc, in either order: L1 is the line and A1 the arc. Only
            ' two-crossing results (code 1) are trimmed; tangency or no contact returns False.
            If gObj1.Type < entType.CWArc Then
                ' line first
                L1 = gObj1
                A1 = gObj2
            Else
                ' arc first
                L1 = gObj2
                A1 = gObj1
            End If
            rv = GetLAIntersect(L1, A1, iPt1, iPt2)
            If rv <> 1 Then Return False ' 2 points, or no intersect
            ' one line and one arc
            ' now see if arc intersect is on arc -if so, have to test both intersections
            If gObj2.Type < entType.CWArc Then
                ' gObj2 is the line here; b1 and b2 keep only crossings lying on both the segment
                ' and the arc's sweep.
                b1 = IsPointOnLine(L1, iPt1) And IsPointOnArc(A1, iPt1)
                b2 = IsPointOnLine(L1, iPt2) And IsPointOnArc(A1, iPt2)
                If Not b1 And Not b2 Then
                    Return False
                ElseIf b1 And Not b2 Then
                    ' only need to test first intersection
                    If L1.StartPt.DistanceTo(pPt2) < L1.StartPt.DistanceTo(iPt1) Then
                        gObj2.StartPt = iPt1
                    Else
                        gObj2.EndPt = iPt1
                    End If
                ElseIf Not b1 And b2 Then
                    ' only need to test second intersection
                    If L1.EndPt.DistanceTo(pPt2) < L1.EndPt.DistanceTo(iPt2) Then
                        gObj2.EndPt = iPt2
                    Else
                        gObj2.StartPt = iPt2
                    End If
                Else
                    ' With both crossings valid, a pick before both, measured from the start,
                    ' moves the start to the nearer crossing; a pick past both, measured from the
                    ' end, moves the end; a pick between them splits the line.
                    If L1.StartPt.DistanceTo(pPt2) < L1.StartPt.DistanceTo(iPt1) And
                            L1.StartPt.DistanceTo(pPt2) < L1.StartPt.DistanceTo(iPt2) Then
                        ' pick closest intersection
                        If L1.StartPt.DistanceTo(iPt1) < L1.StartPt.DistanceTo(iPt2) Then
                            gObj2.StartPt = iPt1
                        Else
                            gObj2.StartPt = iPt2
                        End If
                    ElseIf L1.EndPt.DistanceTo(pPt2) < L1.EndPt.DistanceTo(iPt1) And
                            L1.EndPt.DistanceTo(pPt2) < L1.EndPt.DistanceTo(iPt2) Then
                        'easiest one here..
                        If L1.EndPt.DistanceTo(iPt1) < L1.EndPt.DistanceTo(iPt2) Then
                            gObj2.EndPt = iPt1
                        Else
                            gObj2.EndPt = iPt2
                        End If
                    Else
                        ' have to split gObj2
                        If L1.StartPt.DistanceTo(iPt1) < L1.StartPt.DistanceTo(iPt2) Then
                            ' The split keeps gObj2 from its start to the crossing nearer the
                            ' start and gives newObj the rest from the other crossing, removing
                            ' the middle piece.
                            newObj = gObj2
                            gObj2.EndPt = iPt1
                            newObj.StartPt = iPt2
                        Else
                            newObj = gObj2
                            gObj2.EndPt = iPt2
                            newObj.StartPt = iPt1
                        End If
                        Return True
                    End If
                End If
            Else

                ' arc first

                b1 = IsPointOnArc(A1, iPt1) And IsPointOnLine(L1, iPt1)
                ' gObj2 is the arc here, so sweeps from its start order the crossings and the
                ' pick.
                b2 = IsPointOnArc(A1, iPt2) And IsPointOnLine(L1, iPt2)
                If Not b1 And Not b2 Then
                    Return False
                ElseIf b1 And Not b2 Then
                    ' only need to test first intersection
                    If A1.StartPt = A1.EndPt Then Return False ' circle
                    If A1.Type = entType.CWArc Then
                        If GetSweepAngle(A1, pPt2) < GetSweepAngle(A1, iPt1) Then
                            gObj2.StartPt = iPt1
                        Else
                            gObj2.EndPt = iPt1
                        End If
                    Else
                        If GetSweepAngle(A1, pPt2) < GetSweepAngle(A1, iPt1) Then
                            gObj2.EndPt = iPt1
                        Else
                            gObj2.StartPt = iPt1
                        End If
                    End If
                ElseIf Not b1 And b2 Then
                    ' only need to test second intersection
                    If A1.StartPt = A1.EndPt Then Return False ' circle
                    If A1.Type = entType.CWArc Then
                        If GetSweepAngle(A1, pPt2) < GetSweepAngle(A1, iPt2) Then
                            gObj2.StartPt = iPt2
                        Else
                            gObj2.EndPt = iPt2
                        End If
                    Else
                        If GetSweepAngle(A1, pPt2) < GetSweepAngle(A1, iPt2) Then
                            gObj2.EndPt = iPt2
                        Else
                            gObj2.StartPt = iPt2
                        End If
                    End If
                Else
                    ' sw1, sw2 and sw3 are the sweeps from the arc's start to each crossing and to
                    ' the pick.
                    sw1 = GetSweepAngle(A1, iPt1)
                    sw2 = GetSweepAngle(A1, iPt2)
                    sw3 = GetSweepAngle(A1, pPt2)
                    ' A full circle becomes an arc between the two crossings, with StartPt and
                    ' EndPt ordered by where the pick falls relative to sw1 and sw2.
                    If A1.StartPt = A1.EndPt Then
                        ' circle
                        b1 = False
                        If sw1 < sw2 Then
                            If Not (sw1 < sw3 And sw3 < sw2) Then b1 = True
                        Else
                            If sw2 < sw3 And sw3 < sw1 Then b1 = True
                        End If
                        If b1 Then
                            gObj2.StartPt = iPt1
                            gObj2.EndPt = iPt2
                        Else
                            gObj2.StartPt = iPt2
                            gObj2.EndPt = iPt1
                        End If
                    Else
                        ' arc
                        If sw1 < sw2 Then
                            ' For an arc, a pick before the first crossing moves the start to it,
                            ' a pick past the last moves the end, and a pick between splits the
                            ' arc into gObj2 ending at one crossing and newObj starting at the
                            ' other.
                            If sw3 < sw1 Then
                                ' closer to start
                                gObj2.StartPt = iPt1
                            ElseIf sw3 > sw2 Then
                                ' closer to end
                                gObj2.EndPt = iPt2
                            Else
                                ' split arc
                                If sw1 < sw2 Then
                                    newObj = gObj2
                                    gObj2.EndPt = iPt1
                                    newObj.StartPt = iPt2
                                Else
                                    newObj = gObj2
                                    gObj2.EndPt = iPt2
                                    newObj.StartPt = iPt1
                                End If
                                Return True

                            End If

                        Else
                            If sw3 < sw2 Then
                                ' closer to start
                                gObj2.StartPt = iPt2
                            ElseIf sw3 > sw1 Then
                                ' closer to end
                                gObj2.EndPt = iPt1
                            Else
                                If sw1 < sw2 Then
                                    newObj = gObj2
                                    gObj2.EndPt = iPt1
                                    newObj.StartPt = iPt2
                                Else
                                    newObj = gObj2
                                    gObj2.EndPt = iPt2
                                    newObj.StartPt = iPt1
                                End If
                                Return True
                            End If

                        End If
                    End If
                End If
            End If

        ElseIf gObj1.Type > entType.Feed And gObj2.Type > entType.Feed Then
            ' arc / arc
            A1 = gObj1
            ' Two arcs: gObj2 is trimmed against gObj1 with the same crossing tests and sweep
            ' ordering as the arc case above, applied to A2.
            A2 = gObj2
            rv = GetAAIntersect(A1, A2, iPt1, iPt2)
            If rv <> 1 Then Return False ' 2 points, or no intersect
            Dim b1 As Boolean
            Dim b2 As Boolean
            Dim sw1 As Double
            Dim sw2 As Double
            Dim sw3 As Double

            ' Each crossing counts only if it lies within both arcs' sweeps.
            b1 = IsPointOnArc(A1, iPt1) And IsPointOnArc(A2, iPt1)
            b2 = IsPointOnArc(A1, iPt2) And IsPointOnArc(A2, iPt2)
            If Not b1 And Not b2 Then
                Return False
            ElseIf b1 And Not b2 Then
                ' only need to test first intersection
                If A2.StartPt = A2.EndPt Then Return False ' circle
                If A2.Type = entType.CWArc Then
                    If GetSweepAngle(A2, pPt2) < GetSweepAngle(A2, iPt1) Then
                        gObj2.StartPt = iPt1
                    Else
                        gObj2.EndPt = iPt1
                    End If
                Else
                    If GetSweepAngle(A2, pPt2) < GetSweepAngle(A2, iPt1) Then
                        gObj2.EndPt = iPt1
                    Else
                        gObj2.StartPt = iPt1
                    End If
                End If
            ElseIf Not b1 And b2 Then
                ' only need to test second intersection
                If A2.StartPt = A2.EndPt Then Return False ' circle
                If A2.Type = entType.CWArc Then
                    If GetSweepAngle(A2, pPt2) < GetSweepAngle(A2, iPt2) Then
                        gObj2.StartPt = iPt2
                    Else
                        gObj2.EndPt = iPt2
                    End If
                Else
                    If GetSweepAngle(A2, pPt2) < GetSweepAngle(A2, iPt2) Then
                        gObj2.EndPt = iPt2
                    Else
                        gObj2.StartPt = iPt2
                    End If
                End If
            Else
                sw1 = GetSweepAngle(A2, iPt1)
                sw2 = GetSweepAngle(A2, iPt2)
                sw3 = GetSweepAngle(A2, pPt2)
                If A2.StartPt = A2.EndPt Then
                    ' circle
                    b1 = False
                    If sw1 < sw2 Then
                        If Not (sw1 < sw3 And sw3 < sw2) Then b1 = True
                    Else
                        If sw2 < sw3 And sw3 < sw1 Then b1 = True
                    End If
                    If b1 Then
                        gObj2.StartPt = iPt1
                        gObj2.EndPt = iPt2
                    Else
                        gObj2.StartPt = iPt2
                        gObj2.EndPt = iPt1
                    End If
                Else
                    ' arc
                    If sw1 < sw2 Then
                        If sw3 < sw1 Then
                            ' closer to start
                            gObj2.StartPt = iPt1
                        ElseIf sw3 > sw2 Then
                            ' closer to end
                            gObj2.EndPt = iPt2
                        Else
                            ' split arc
                            If sw1 < sw2 Then
                                newObj = gObj2
                                gObj2.EndPt = iPt1
                                newObj.StartPt = iPt2
                            Else
                                newObj = gObj2
                                gObj2.EndPt = iPt2
                                newObj.StartPt = iPt1
                            End If
                            Return True

                        End If

                    Else
                        If sw3 < sw2 Then
                            ' closer to start
                            gObj2.StartPt = iPt2
                        ElseIf sw3 > sw1 Then
                            ' closer to end
                            gObj2.EndPt = iPt1
                        Else
                            If sw1 < sw2 Then
                                newObj = gObj2
                                gObj2.EndPt = iPt1
                                newObj.StartPt = iPt2
                            Else
                                newObj = gObj2
                                gObj2.EndPt = iPt2
                                newObj.StartPt = iPt1
                            End If
                            Return True
                        End If

                    End If
                End If
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Sets iArc.Center for a radius through StartPt and EndPt: the center sits on the chord's
    ''' perpendicular bisector at sqrt(r² − h²) from the midpoint, h being half the chord, and the
    ''' radius sign and type choose the side. For start (0, 0), end (4, 0), radius +5 on a CW arc: h
    ''' = 2, offset √21 ≈ 4.583, center (2, −4.583).
    ''' </summary>
    Public Function GetArcCenterP(ByRef iArc As GeometryEntity, dRadius As Double) As Boolean
        ' get center point for a given radius and entity 
        ' passed in iArc contains start and end points
        ' dradius and type: + = cw; - ccw
        Dim iPt As dPoint
        Dim dSeg As Double
        Dim dPerp As dPoint
        Dim nPt1 As dPoint
        Dim nPt2 As dPoint

        iPt.X = (iArc.StartPt.X + iArc.EndPt.X) / 2
        iPt.Y = (iArc.StartPt.Y + iArc.EndPt.Y) / 2

        ' distance between start and end points
        dSeg = Math.Sqrt((iArc.StartPt.X - iArc.EndPt.X) ^ 2 + (iArc.StartPt.Y - iArc.EndPt.Y) ^ 2) / 2
        ' A radius shorter than half the chord cannot reach both points; the chord midpoint
        ' becomes the center and the call still returns True.
        If dSeg > Math.Abs(dRadius) Then
            ' radius must be at least as large as the distance between start and end points
            iArc.Center = iPt
            Return True
        End If
        ' Coincident endpoints give no chord direction, so the center is set to StartPt and False
        ' is returned.
        If dSeg < 0.000001 Then
            iArc.Center = iArc.StartPt
            Return False
        End If
        ' we have a notion of radius; force radius to line (constraint line)
        ' we now have a triangle and sides for all 3 values
        dPerp.X = iPt.X + (iArc.EndPt.Y - iArc.StartPt.Y)
        ' dPerp is the midpoint moved along the chord direction turned 90° clockwise; dReal, its
        ' distance from the midpoint, equals the full chord length and normalises that offset.
        dPerp.Y = iPt.Y + (iArc.StartPt.X - iArc.EndPt.X)
        Dim dReal As Double
        Dim dSrc As Double = Math.Sqrt(Math.Abs(dRadius ^ 2 - dSeg ^ 2))
        dReal = Math.Sqrt((dPerp.X - iPt.X) ^ 2 + (dPerp.Y - iPt.Y) ^ 2)
        nPt1.X = iPt.X + dSrc * (dPerp.X - iPt.X) / dReal
        nPt1.Y = iPt.Y + dSrc * (dPerp.Y - iPt.Y) / dReal
        nPt2.X = iPt.X - dSrc * (dPerp.X - iPt.X) / dReal
        nPt2.Y = iPt.Y - dSrc * (dPerp.Y - iPt.Y) / dReal
        ' A non-negative radius on a CW arc, or a negative one on a CCW arc, takes nPt1; every
        ' other combination, non-arc types included, takes nPt2. This is the sign convention
        ' MovePoint and MoveEndPoint use for sweeps above π.
        If (dRadius >= 0 And iArc.Type = entType.CWArc) Or (dRadius < 0 And iArc.Type = entType.CCWArc) Then
            iArc.Center = nPt1
        Else
            iArc.Center = nPt2
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rotates p about c by Angle degrees, counterclockwise for positive values; (1, 0) about the
    ''' origin by 90 gives (0, 1) up to rounding.
    ''' </summary>
    Public Function RotatePoint(c As dPoint, p As dPoint, Angle As Double) As dPoint
        ' rotate point p (or really any point angle) about center point (x,y) by angle (degrees)
        Dim iPt As dPoint
        Dim Rangle As Double
        Rangle = Angle * (PI / 180)
        iPt.X = c.X + ((p.X - c.X) * Math.Cos(Rangle) - (p.Y - c.Y) * Math.Sin(Rangle))
        iPt.Y = c.Y + ((p.X - c.X) * Math.Sin(Rangle) + (p.Y - c.Y) * Math.Cos(Rangle))

        Return iPt

    End Function

    ''' <summary>
    ''' Returns the entity with start, end and Center rotated about c by Angle degrees, computing
    ''' cosine and sine once; other fields carry over.
    ''' </summary>
    Public Function RotateEntity(c As dPoint, gObj As GeometryEntity, Angle As Double) As GeometryEntity
        ' rotate entity literally by rotating startpt and endpt
        ' just creates a new simple entity that can be added to the format
        Dim iObj As GeometryEntity
        Dim Rangle As Double
        Dim sX As Double
        Dim sY As Double
        iObj = gObj
        Rangle = Angle * (PI / 180)
        sX = Math.Cos(Rangle)
        sY = Math.Sin(Rangle)
        iObj.StartPt.X = c.X + ((gObj.StartPt.X - c.X) * sX - (gObj.StartPt.Y - c.Y) * sY)
        iObj.StartPt.Y = c.Y + ((gObj.StartPt.X - c.X) * sY + (gObj.StartPt.Y - c.Y) * sX)
        iObj.EndPt.X = c.X + ((gObj.EndPt.X - c.X) * sX - (gObj.EndPt.Y - c.Y) * sY)
        iObj.EndPt.Y = c.Y + ((gObj.EndPt.X - c.X) * sY + (gObj.EndPt.Y - c.Y) * sX)
        iObj.Center.X = c.X + ((gObj.Center.X - c.X) * sX - (gObj.Center.Y - c.Y) * sY)
        iObj.Center.Y = c.Y + ((gObj.Center.X - c.X) * sY + (gObj.Center.Y - c.Y) * sX)
        Return iObj

    End Function

    ''' <summary>
    ''' Scales a point about cP with separate factors in sFactor.X and sFactor.Y; cP itself stays
    ''' fixed.
    ''' </summary>
    Public Function ScalePoint2(iPoint As dPoint, cP As dPoint, sFactor As dPoint) As dPoint
        Dim sPoint As dPoint
        sPoint.X = cP.X + ((iPoint.X - cP.X) * sFactor.X)
        sPoint.Y = cP.Y + ((iPoint.Y - cP.Y) * sFactor.Y)

        Return sPoint
    End Function

    ''' <summary>
    ''' Applies ScalePoint2 to start, end and Center, carrying the other fields over.
    ''' </summary>
    Public Function ScaleEntity(gObj As GeometryEntity, ScalePt As dPoint, ScaleFactor As dPoint) As GeometryEntity
        Dim iObj As GeometryEntity
        iObj = gObj
        iObj.StartPt = ScalePoint2(gObj.StartPt, ScalePt, ScaleFactor)
        iObj.EndPt = ScalePoint2(gObj.EndPt, ScalePt, ScaleFactor)
        iObj.Center = ScalePoint2(gObj.Center, ScalePt, ScaleFactor)
        Return iObj
    End Function

    ''' <summary>
    ''' Sorts dList(1..UBound) ascending with repeated bubble passes until a pass makes no swap;
    ''' slot 0 is not touched, and arrays with fewer than two slots past it return at once.
    ''' </summary>
    Public Sub SortValArray(ByRef dList() As Double)
        Dim I As Integer
        Dim S As Boolean
        Dim T As Double
        If UBound(dList) < 2 Then Exit Sub
Sortstart:
        S = False
        For I = 1 To UBound(dList) - 1
            If dList(I + 1) < dList(I) Then
                T = dList(I)
                dList(I) = dList(I + 1)
                dList(I + 1) = T
                S = True
            End If
        Next I
        If S Then GoTo Sortstart
    End Sub


    ''' <summary>
    ''' Fits a line through dPts(1..UBound), leaving slot 0 out, then makes it a Feed with default
    ''' properties.
    ''' </summary>
    Public Function ObjBestFit(dPts() As dPoint) As GeometryEntity
        Dim iObj As GeometryEntity
        iObj = CreateBestFitLine(dPts, 1, UBound(dPts))
        iObj.Type = entType.Feed
        iObj.SetDefaultProperties()
        Return iObj

    End Function

    ''' <summary>
    ''' Least-squares line through dPts(sIndex..eIndex), regressing along whichever axis spans more,
    ''' which keeps the slope finite for vertical spreads; endpoints span that axis's minimum to
    ''' maximum. For (0, 0), (1, 1), (2, 2) the spans tie, so x is regressed on y: slope 2/2 = 1,
    ''' intercept 0, giving (0, 0)–(2, 2). An empty range divides by zero counts.
    ''' </summary>
    Public Function CreateBestFitLine(ByRef dPts() As dPoint, sIndex As Integer, eIndex As Integer) As GeometryEntity
        Dim R As Integer
        Dim NP As Integer = 0
        Dim XMn As Double
        Dim XAvg As Double
        Dim XMx As Double
        Dim YMn As Double
        Dim YAvg As Double
        Dim YMx As Double
        Dim Difx As Double
        Dim Dify As Double
        Dim SumMult As Double
        Dim SumXsqd As Double
        Dim A1 As Double
        Dim B1 As Double
        Dim iLine As New GeometryEntity

        For R = sIndex To eIndex
            If R = sIndex Or dPts(R).X < XMn Then XMn = dPts(R).X
            If R = sIndex Or dPts(R).X > XMx Then XMx = dPts(R).X
            XAvg = XAvg + dPts(R).X
            If R = sIndex Or dPts(R).Y < YMn Then YMn = dPts(R).Y
            If R = sIndex Or dPts(R).Y > YMx Then YMx = dPts(R).Y
            YAvg = YAvg + dPts(R).Y
            NP = NP + 1
        Next R

        XAvg = XAvg / NP
        YAvg = YAvg / NP

        ' Identical x values give a vertical line at the mean x from the lowest to the highest y;
        ' a single point gives a zero-length line there.
        If XMn = XMx Then
            iLine.StartPt.X = XAvg
            iLine.StartPt.Y = YMn
            iLine.EndPt.X = XAvg
            iLine.EndPt.Y = YMx

        ElseIf Math.Abs(XMx - XMn) > Math.Abs(YMx - YMn) Then
            ' points spread mostly horizontal
            For R = sIndex To eIndex
                Difx = dPts(R).X - XAvg
                Dify = dPts(R).Y - YAvg
                SumMult = SumMult + Difx * Dify
                SumXsqd = SumXsqd + Difx * Difx
            Next
            ' The slope is Σ(dx·dy) / Σ(dx²), and the intercept makes the line pass through the
            ' mean point.
            A1 = SumMult / SumXsqd
            B1 = YAvg - A1 * XAvg

            iLine.StartPt.X = XMn
            iLine.StartPt.Y = (XMn * A1) + B1
            iLine.EndPt.X = XMx
            iLine.EndPt.Y = (XMx * A1) + B1

        Else
            ' vertical line (or something like that)
            For R = sIndex To eIndex
                Dify = dPts(R).Y - YAvg
                Difx = dPts(R).X - XAvg
                SumMult = SumMult + Dify * Difx
                SumXsqd = SumXsqd + Dify * Dify
            Next
            ' In this branch SumXsqd holds Σ(dy²), so A1 is the change in x per unit y and the
            ' line is built from y.
            A1 = SumMult / SumXsqd
            B1 = XAvg - (A1 * YAvg)

            iLine.StartPt.Y = YMn
            iLine.StartPt.X = (YMn * A1) + B1
            iLine.EndPt.Y = YMx
            iLine.EndPt.X = (YMx * A1) + B1

        End If

        Return iLine

    End Function

    ''' <summary>
    ''' Turns dAngle1 by π and returns the counterclockwise distance from it to dAngle2, in [0, 2π)
    ''' for inputs in that range. For dAngle1 0 and dAngle2 π/2: dAngle1 becomes π, and the
    ''' difference −π/2 wraps to 3π/2.
    ''' </summary>
    Public Function GetAngleDiff(dAngle1 As Double, dAngle2 As Double) As Double
        ' offset angle1 by 180degrees (pi). angle 2 is defined to angle 1
        ' returns right rotational distance from angle2 to angle1 (always >= 0)
        dAngle1 += PI
        If dAngle1 > PI * 2 Then dAngle1 -= PI * 2
        GetAngleDiff = dAngle2 - dAngle1
        If GetAngleDiff < 0 Then GetAngleDiff += PI * 2
    End Function

    ''' <summary>
    ''' Tangent heading at the arc's start: a quarter turn clockwise from the start angle for CW
    ''' arcs and counterclockwise for any other type, wrapped to [0, 2π). A CW arc starting at π/2,
    ''' the top of its circle, heads along 0, that is +X.
    ''' </summary>
    Public Function GetArcDirectionAtStart(gObj As GeometryEntity) As Double
        ' gets direction tangent to arc START point, and  90 deg to center point
        Dim dAngle As Double
        Dim cAngle As Double

        If gObj.Type = entType.CWArc Then
            ' cw
            cAngle = gObj.StartAngle - (PI / 2)
            If cAngle < 0 Then cAngle += PI * 2
        Else
            cAngle = gObj.StartAngle + (PI / 2)
            If cAngle >= PI * 2 Then cAngle -= PI * 2
        End If
        dAngle = cAngle

        Return dAngle
    End Function

    ''' <summary>
    ''' Tangent heading at the arc's end by the same quarter-turn rule applied to EndAngle; a CCW
    ''' arc ending at angle 0 heads along π/2.
    ''' </summary>
    Public Function GetArcDirectionAtEnd(gObj As GeometryEntity) As Double
        ' gets direction tangent to arc END point, and  90 deg to center point
        Dim dAngle As Double
        Dim cAngle As Double

        If gObj.Type = entType.CWArc Then
            ' cw
            cAngle = gObj.EndAngle - (PI / 2)
            If cAngle < 0 Then cAngle += PI * 2
        Else
            cAngle = gObj.EndAngle + (PI / 2)
            If cAngle >= PI * 2 Then cAngle -= PI * 2
        End If
        dAngle = cAngle

        Return dAngle
    End Function
End Module
