' Converts text into line and arc geometry using single-stroke fonts stored as *.chr files.
' GetFontList and CheckFontFolders build the list of font names from the configured folders.
' LoadCharacters fills the CFont table with one encoded stroke string per character code.
' CharToGeometry decodes one character into the module-level CharFile array, scaled to the
' requested height, and sets charWidth. StringToGeometry and StringAlongProfile then place those
' entities along a straight baseline or along a profile. LoadCharacters must run before any
' conversion, and each CharToGeometry call overwrites CharFile and charWidth, so callers copy the
' entities out before decoding the next character.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO

Module modStickFont
    ''' <summary>
    ''' Font names without folder or extension, 1-based with slot 0 left empty; GetFontList fills it
    ''' and SearchFont reads it.
    ''' </summary>
    Public FontFiles() As String
    ''' <summary>
    ''' Encoded stroke data indexed by character code, with 257 slots (0 to 256); LoadCharacters
    ''' fills it, and an empty entry produces a character with no entities.
    ''' </summary>
    Dim CFont(256) As String
    ''' <summary>
    ''' Entities of the character decoded most recently, 1-based, replaced on every CharToGeometry
    ''' call and moved in place by TranslateChar or TranslateCharVector.
    ''' </summary>
    Dim CharFile() As GeometryEntity
    ''' <summary>
    ''' Raw width from the font data, before scaling by height / 21.
    ''' </summary>
    Dim CellWidth As Integer
    ''' <summary>
    ''' charWidth is the scaled advance width of the current character; the layout routines use it
    ''' to step the pen along.
    ''' </summary>
    Dim charWidth, CharHeight As Double
    ''' <summary>
    ''' Lowest and highest Y reached by the current character's entities, reset to 9999 and -9999
    ''' before each decode.
    ''' </summary>
    Dim CharMinY As Double
    Dim CharMaxY As Double
    ''' <summary>
    ''' Scratch entity that the decoders share, holding the current polyline segment or the bounding
    ''' box returned by GetArcBBox.
    ''' </summary>
    Dim ELine As GeometryEntity

    '-------------------------------------------------------------------------------
    Public Sub GetFontList()

        '-------------------------------------------------------------------------------
        ' fill relevant variables...
        Dim Font As String, aFile As String, aVal As String
        Dim F As Integer

        ' F counts the names found so far, so slot 0 of FontFiles stays empty.
        F = 0
        ReDim FontFiles(0)

        ' default folder...
        If UBound(CurCFG.FontFolders) = 0 Then
            ' When no font folder is configured, the Fonts folder under the data folder becomes
            ' slot 1.
            ReDim CurCFG.FontFolders(1)
            CurCFG.FontFolders(1) = myDataFolder & "\Fonts"
        End If

        ' Folders that no longer exist are removed before the scan, so Directory.GetFiles only
        ' sees existing paths.
        CheckFontFolders()

        ' get list of font files...
        For Each Font In CurCFG.FontFolders
            If Font <> "" Then
                For Each aFile In Directory.GetFiles(Font, "*.chr")
                    F += 1
                    ReDim Preserve FontFiles(F)
                    ' The name is upper-cased first so that Replace, which compares
                    ' case-sensitively, removes the extension in any case, and ProperCase then
                    ' rebuilds it, e.g. "ROMAN.CHR" gives "Roman".
                    aVal = Replace(GetFileName(aFile).ToUpper, ".CHR", "")
                    FontFiles(F) = ProperCase(aVal)
                Next
            End If
        Next Font

        ' remove duplicate fonts...
        RemoveDuplicateStrings(FontFiles)

        ' sort it into order...
        SortStringArray(FontFiles)

    End Sub
    '-------------------------------------------------------------------------------
    Public Sub CheckFontFolders()
        '-------------------------------------------------------------------------------
        ' purpose: remove any folder names that don't exist

        Dim Loop2 As Boolean, Count As Integer

        ' RemoveArrayItem shifts the later entries down and shrinks the array, which would
        ' invalidate the running For bound. The scan therefore restarts after each removal and
        ' ends only after a full pass removes nothing.
        Do
            Loop2 = False
            For Count = 1 To UBound(CurCFG.FontFolders)
                If Not Directory.Exists(CurCFG.FontFolders(Count)) Then
                    RemoveArrayItem(CurCFG.FontFolders, Count)
                    Loop2 = True
                    Exit For
                End If
            Next Count
        Loop While Loop2

    End Sub
    '-------------------------------------------------------------------------------
    Public Function StringToGeometry(tObj As TextObject) As GeometryEntity()

        '-------------------------------------------------------------------------------
        Dim NewGeo() As GeometryEntity, Xlen As Double
        Dim Loop1 As Integer, Loop2 As Integer, Idx As Integer
        Dim NewPt As dPoint, Error_Renamed As String
        Dim sWatch As New Stopwatch

        On Error GoTo ErrorHandler

        ' Output is 1-based. Idx starts at its default 0 and is the last slot filled.
        ReDim NewGeo(0)
        Xlen = 0

        sWatch.Start()
        NewPt.X = 0
        NewPt.Y = 0
        ' NewPt is the pen position. Each character is decoded at the origin and then shifted to
        ' the pen's X, with no rotation.
        For Loop1 = 1 To Len(tObj.Text)
            CharToGeometry(Mid$(tObj.Text, Loop1, 1), tObj.Height)
            TranslateChar(NewPt, 0)

            For Loop2 = 1 To UBound(CharFile)
                ' When grouping is off, each entity's group number is cleared so that the
                ' characters are not linked.
                If Not PREFS.CreateAsGroup Then CharFile(Loop2).Group = 0
                Idx += 1
                ' The array grows in blocks of 250 slots, and the spare slots are trimmed after
                ' the loop.
                If Idx > UBound(NewGeo) Then ReDim Preserve NewGeo(Idx + 250)
                NewGeo(Idx) = CharFile(Loop2)
            Next Loop2

            ' Xlen is the full text length, the last character's pen X plus its own width. Spacing
            ' between characters does not add to it.
            If Loop1 = Len(tObj.Text) Then Xlen = NewPt.X + charWidth
            ' Spacing scales the advance: with charWidth 10 and Spacing 1.2, the next character
            ' starts 12 units to the right.
            NewPt.X += (charWidth * tObj.Spacing)
        Next Loop1
        ReDim Preserve NewGeo(Idx)

        ' Mirror 1 flips about X = 0 and then shifts right by Xlen, so the text again spans 0 to
        ' Xlen. Mirror 2 flips about Y = 0 and then shifts up by the text height.
        Select Case tObj.Mirror
            Case 1
                MirrorGeometryX(NewGeo)
                NewPt.X = Xlen
                NewPt.Y = 0
                ShiftGeometry(NewGeo, NewPt)
            Case 2
                MirrorGeometryY(NewGeo, 0)
                NewPt.X = 0
                NewPt.Y = tObj.Height
                ShiftGeometry(NewGeo, NewPt)
        End Select

        ' Mirroring works around the origin, so the move to the text's location is the last step.
        NewPt = tObj.Location
        ShiftGeometry(NewGeo, NewPt)

        sWatch.Stop()

        Return NewGeo

' After an error is logged the function assigns no value, so it returns Nothing.
ErrorHandler:
        Error_Renamed = "Error in modStickFont::StringToGeometry!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(Error_Renamed)
    End Function
    '-------------------------------------------------------------------------------
    Public Function StringAlongProfile(tObj As TextObject, iFile() As GeometryEntity) As GeometryEntity()
        '-------------------------------------------------------------------------------
        ' purpose: wrapper for CharAlongProfile to perform lettering
        ' along a profile.

        Dim NewGeo() As GeometryEntity
        Dim Loop1 As Integer, Loop2 As Integer, Distance As Double
        Dim gLoc1 As dVector, gLoc2 As dVector, Height As Double
        Dim Error_Renamed As String, NewIdx As Integer

        On Error GoTo ErrorHandler

        ReDim NewGeo(0)
        Distance = 0
        ' An empty profile (only slot 0) gives an empty result right away.
        If UBound(iFile) = 0 Then Return NewGeo

        Height = tObj.Height
        For Loop1 = 1 To Len(tObj.Text)
            CharToGeometry(Mid$(tObj.Text, Loop1, 1), tObj.Height)

            ' Distance is the running position along the profile. gLoc1 is where the character
            ' starts, and gLoc2 is half a character width further on, so the direction can be
            ' compared across the character's span.
            gLoc1 = GetPointOnProfile(iFile, Distance)
            gLoc2 = GetPointOnProfile(iFile, Distance + (charWidth / 2))

            ' Equal directions mean a straight stretch: the character's origin goes on gLoc1 and
            ' it is rotated by the direction (dDir / RadCnvt) less 90 so that it stands on the
            ' path.
            If Not gLoc1.dDir = gLoc2.dDir Then
                ' When the direction changes and the element at the start is below CWArc in
                ' entType, the start-point placement is still used. Otherwise TranslateCharVector
                ' centers the character on the half-width point and turns it to that point's
                ' direction.
                If gLoc1.gType < entType.CWArc Then
                    TranslateChar(gLoc1.Pt, ((gLoc1.dDir / RadCnvt) - 90))
                Else
                    TranslateCharVector(gLoc2, charWidth)
                End If
            Else
                TranslateChar(gLoc1.Pt, ((gLoc1.dDir / RadCnvt) - 90))
            End If

            For Loop2 = 1 To UBound(CharFile)
                NewIdx += 1
                If NewIdx > UBound(NewGeo) Then
                    ReDim Preserve NewGeo(NewIdx + 250)
                End If
                NewGeo(NewIdx) = CharFile(Loop2)
            Next Loop2

            ' The advance follows the profile, so on curves the spacing is measured along the path
            ' rather than in a straight line.
            Distance += (charWidth * tObj.Spacing)
        Next Loop1

        ReDim Preserve NewGeo(NewIdx)

        StringAlongProfile = NewGeo
        frmMain.SetStatusBarMessage("")
        Exit Function

' As in StringToGeometry, a logged error leaves the function returning Nothing.
ErrorHandler:
        Error_Renamed = "Error in modStickFont::StringAlongProfile!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(Error_Renamed)
    End Function

    '-------------------------------------------------------------------------------
    Public Sub CharToGeometry(nChar As String, sHeight As Double)
        '-------------------------------------------------------------------------------
        ReDim CharFile(0)
        ' CharFile is emptied first, so an empty input leaves no entities and callers' loops over
        ' CharFile do nothing.
        If nChar = "" Then Exit Sub
        Dim aChar As String

        If Len(nChar) = 1 Then aChar = nChar Else aChar = Left$(nChar, 1)
        ' aChar is replaced by that character's font data. Codes 0 and 256 or higher keep the
        ' character itself.
        If AscW(aChar) > 0 And AscW(aChar) < 256 Then aChar = CFont(AscW(aChar))

        ' Font data containing "S" (any case under Option Compare Text) uses the start/line/arc
        ' format. Anything else is read as plain coordinate lists.
        If InStr(1, aChar, "S", CompareMethod.Text) Then CharToGeometryV2(nChar, sHeight) Else CharToGeometryV1(nChar, sHeight)

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub CharToGeometryV1(nChar As String, sHeight As Double)
        '-------------------------------------------------------------------------------
        ' purpose: Take one character and convert it to a geometry array.  Since these
        ' are 2D vectors, create as a profile.

        Dim CollectedString As String, dLen As Integer, Error_Renamed As String
        Dim isLine As Boolean, EntityCount As Integer, dScale As Double
        Dim tHeight As Double

        On Error GoTo ErrorHandler

        ReDim CharFile(0)

        EntityCount = 0
        ' Font units assume a 21-unit cell height, e.g. sHeight 10 gives dScale about 0.476, so a
        ' cell width of 21 becomes charWidth 10.
        dScale = sHeight / 21
        CharMinY = 9999
        CharMaxY = -9999
        CellWidth = 0
        charWidth = 0

        If (nChar = "") Then Exit Sub

        If Len(nChar) = 1 Then CollectedString = nChar Else CollectedString = Left$(nChar, 1)

        ' Unlike CharToGeometry, this test includes code 0 and reads CFont by Asc rather than
        ' AscW.
        If (Asc(CollectedString) >= 0 And Asc(CollectedString) < 256) Then
            CollectedString = CFont(Asc(CollectedString))
            dLen = 1

            isLine = True
            ' The first number in the data is the cell width. The loop then relies on each
            ' GetValue call moving dLen past the number it reads.
            CellWidth = GetValue(CollectedString, dLen)
            charWidth = (CellWidth * dScale)
            CharHeight = (tHeight)

            ' The data is read as polylines. A new polyline takes four numbers (start X, Y and end
            ' X, Y), and each further pair continues from the previous end point.
            Do While dLen < Len(CollectedString)
                If isLine Then
                    ELine.StartPt.X = (GetValue(CollectedString, dLen) * dScale)
                    ELine.StartPt.Y = (GetValue(CollectedString, dLen) * dScale)
                    ELine.EndPt.X = (GetValue(CollectedString, dLen) * dScale)
                    ELine.EndPt.Y = (GetValue(CollectedString, dLen) * dScale)
                    EntityCount += 1
                    ReDim Preserve CharFile(EntityCount)
                    CharFile(EntityCount).StartPt = ELine.StartPt
                    CharFile(EntityCount).EndPt = ELine.EndPt

                    If ELine.StartPt.Y < CharMinY Then CharMinY = (ELine.StartPt.Y)
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = (ELine.StartPt.Y)
                    If ELine.EndPt.Y < CharMinY Then CharMinY = (ELine.EndPt.Y)
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = (ELine.EndPt.Y)

                    isLine = False
                Else
                    ' Continuation segment: the previous end becomes the new start, so consecutive
                    ' pairs form a connected stroke.
                    ELine.StartPt = ELine.EndPt
                    ELine.EndPt.X = (GetValue(CollectedString, dLen) * dScale)
                    ELine.EndPt.Y = (GetValue(CollectedString, dLen) * dScale)

                    EntityCount += 1
                    ReDim Preserve CharFile(EntityCount)
                    CharFile(EntityCount).StartPt = ELine.StartPt
                    CharFile(EntityCount).EndPt = ELine.EndPt

                    If ELine.StartPt.Y < CharMinY Then CharMinY = (ELine.StartPt.Y)
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = (ELine.StartPt.Y)
                    If ELine.EndPt.Y < CharMinY Then CharMinY = (ELine.EndPt.Y)
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = (ELine.EndPt.Y)
                End If
                ' A ";" at the read position ends the current polyline, so the next four numbers
                ' start a separate stroke.
                If Mid$(CollectedString, dLen, 1) = ";" Then isLine = True
            Loop
        End If
        Exit Sub

ErrorHandler:
        Error_Renamed = "Error in modStickFont::CharToGeometryV1!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(Error_Renamed)
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub CharToGeometryV2(nChar As String, sHeight As Double)
        '-------------------------------------------------------------------------------
        ' purpose: Take one character and convert it to a geometry array.  Since these
        ' are 2D vectors, create as a profile.

        Dim oLine As GeometryEntity, dLen As Integer, aChar As String
        Dim profIdx As Integer, isLine As Boolean, dScale As Double
        Dim Error_Renamed As String, tHeight As Double

        On Error GoTo ErrorHandler

        ReDim CharFile(0)

        profIdx = 0
        ' Same 21-unit cell scaling as the plain format.
        dScale = sHeight / 21
        CharMinY = 9999
        CharMaxY = -9999
        CellWidth = 0
        charWidth = 0

        If (nChar = "") Then Exit Sub

        If Len(nChar) = 1 Then aChar = nChar Else aChar = Left$(nChar, 1)

        ' CFont data is trimmed here, so leading or trailing spaces do not affect the token scan
        ' or the loop bound.
        If AscW(aChar) > 0 And AscW(aChar) < 256 Then
            aChar = Trim(CFont(AscW(aChar)))

            dLen = 1

            isLine = True
            CellWidth = GetValue(aChar, dLen)
            charWidth = (CellWidth * dScale)
            CharHeight = (tHeight)

            ' Tokens are tested at dLen after every read. dLen also moves up by one per pass, so
            ' any character that is not a token is skipped.
            Do While dLen < Len(aChar)
                ' S sets the pen position without producing an entity, so the next L or arc starts
                ' from this point.
                If Mid$(aChar, dLen, 1) = "S" Then
                    oLine.StartPt.X = (GetValue(aChar, dLen) * dScale)
                    oLine.StartPt.Y = (GetValue(aChar, dLen) * dScale)
                    oLine.EndPt = oLine.StartPt
                End If

                ' L draws a straight feed line from the pen to the next X, Y pair, and that end
                ' becomes the new pen position.
                If Mid$(aChar, dLen, 1) = "L" Then
                    oLine.Type = entType.Feed
                    oLine.StartPt = oLine.EndPt
                    oLine.EndPt.X = (GetValue(aChar, dLen) * dScale)
                    oLine.EndPt.Y = (GetValue(aChar, dLen) * dScale)
                    profIdx += 1
                    If profIdx > UBound(CharFile) Then ReDim Preserve CharFile(profIdx + 250)
                    CharFile(profIdx) = oLine
                    ' GetArcBBox writes the entity's extent into ELine, and the Y range is taken
                    ' from that box for lines and arcs alike.
                    GetArcBBox(oLine, ELine.StartPt, ELine.EndPt)
                    If ELine.StartPt.Y < CharMinY Then CharMinY = (ELine.StartPt.Y)
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = (ELine.StartPt.Y)
                    If ELine.EndPt.Y < CharMinY Then CharMinY = (ELine.EndPt.Y)
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = (ELine.EndPt.Y)
                End If

                ' AC gives a clockwise arc and AW a counter-clockwise one. Each reads the end X, Y
                ' and then the center X, Y, and the arc starts at the current pen position.
                If Mid$(aChar, dLen, 2) = "AC" Or Mid$(aChar, dLen, 2) = "AW" Then
                    If Mid$(aChar, dLen, 2) = "AC" Then oLine.Type = entType.CWArc Else oLine.Type = entType.CCWArc

                    oLine.StartPt = oLine.EndPt
                    oLine.EndPt.X = (GetValue(aChar, dLen) * dScale)
                    oLine.EndPt.Y = (GetValue(aChar, dLen) * dScale)

                    oLine.Center.X = (GetValue(aChar, dLen) * dScale)
                    oLine.Center.Y = (GetValue(aChar, dLen) * dScale)

                    profIdx += 1
                    If profIdx > UBound(CharFile) Then ReDim Preserve CharFile(profIdx + 250)
                    CharFile(profIdx) = oLine
                    GetArcBBox(oLine, ELine.StartPt, ELine.EndPt)
                    If ELine.StartPt.Y < CharMinY Then CharMinY = (ELine.StartPt.Y)
                    If ELine.StartPt.Y > CharMaxY Then CharMaxY = (ELine.StartPt.Y)
                    If ELine.EndPt.Y < CharMinY Then CharMinY = (ELine.EndPt.Y)
                    If ELine.EndPt.Y > CharMaxY Then CharMaxY = (ELine.EndPt.Y)
                End If

                ' This extra step lets the scan move past separators between tokens.
                dLen += 1
            Loop
        End If

        ' Spare growth slots are dropped so that UBound(CharFile) equals the number of entities
        ' decoded.
        ReDim Preserve CharFile(profIdx)

        Exit Sub

ErrorHandler:
        Error_Renamed = "Error in modStickFont::CharToGeometryV2!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(Error_Renamed)

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub TranslateChar(sPoint As dPoint, tAngle As Double)
        '-------------------------------------------------------------------------------
        Dim Loop1 As Integer, sPt As dPoint

        ' Center is moved along with the end points, so arcs keep their shape. For lines the field
        ' is moved even though it may not be used.
        For Loop1 = 1 To UBound(CharFile)
            With CharFile(Loop1)
                .StartPt.X = CharFile(Loop1).StartPt.X + sPoint.X
                .StartPt.Y = CharFile(Loop1).StartPt.Y + sPoint.Y

                .EndPt.X = CharFile(Loop1).EndPt.X + sPoint.X
                .EndPt.Y = CharFile(Loop1).EndPt.Y + sPoint.Y

                .Center.X = CharFile(Loop1).Center.X + sPoint.X
                .Center.Y = CharFile(Loop1).Center.Y + sPoint.Y
            End With
        Next Loop1

        ' Rotation is about sPoint, the character's new origin, so the character pivots on its
        ' bottom-left corner. An angle of 0 leaves it as a plain shift.
        If tAngle <> 0 Then
            ' rotate entire profile at once...
            sPt.X = sPoint.X
            sPt.Y = sPoint.Y
            For Loop1 = 1 To UBound(CharFile)
                CharFile(Loop1).StartPt = RotatePoint(sPt, CharFile(Loop1).StartPt, tAngle)
                CharFile(Loop1).EndPt = RotatePoint(sPt, CharFile(Loop1).EndPt, tAngle)
                CharFile(Loop1).Center = RotatePoint(sPt, CharFile(Loop1).Center, tAngle)
            Next Loop1
        End If

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub TranslateCharVector(iVector As dVector, charWidth As Double)

        '-------------------------------------------------------------------------------
        Dim Loop1 As Integer, Adjust As Double
        Dim sAngle As Double, Loop2 As Integer

        ' The charWidth parameter hides the module field of the same name. With width 10, X values
        ' from 0 to 10 end up from Pt.X - 5 to Pt.X + 5, which centers the character on the
        ' profile point.
        Adjust = (charWidth / 2) ' half the character width...

        For Loop1 = 1 To UBound(CharFile)
            With CharFile(Loop1)
                .StartPt.X = .StartPt.X + iVector.Pt.X - Adjust
                .StartPt.Y += iVector.Pt.Y
                .EndPt.X = .EndPt.X + iVector.Pt.X - Adjust
                .EndPt.Y += iVector.Pt.Y
                .Center.X = .Center.X + iVector.Pt.X - Adjust
                .Center.Y += iVector.Pt.Y
            End With
        Next Loop1

        ' Same angle conversion as TranslateChar, but the pivot is the profile point at the
        ' character's middle, so on arcs the character is turned about its center.
        sAngle = (iVector.dDir / RadCnvt) - 90

        ' rotate entire profile at once...
        For Loop2 = 1 To UBound(CharFile)
            CharFile(Loop2).StartPt = RotatePoint(iVector.Pt, CharFile(Loop2).StartPt, sAngle)
            CharFile(Loop2).EndPt = RotatePoint(iVector.Pt, CharFile(Loop2).EndPt, sAngle)
            CharFile(Loop2).Center = RotatePoint(iVector.Pt, CharFile(Loop2).Center, sAngle)
        Next Loop2

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub RotateGeometry(ByRef iFile() As GeometryEntity, rCenter As dPoint, Rangle As Double)
        '-------------------------------------------------------------------------------
        ' purpose: rotate passed geometry via radius angle...

        Dim Loop1 As Integer

        ' Every entity from slot 1 up has its start, end and center rotated about rCenter, keeping
        ' lines and arcs consistent.
        For Loop1 = 1 To UBound(iFile)
            With iFile(Loop1)
                .StartPt = RotatePoint(rCenter, .StartPt, Rangle)
                .EndPt = RotatePoint(rCenter, .EndPt, Rangle)
                .Center = RotatePoint(rCenter, .Center, Rangle)
            End With
        Next Loop1

    End Sub
    '-------------------------------------------------------------------------------
    Private Sub ShiftGeometry(ByRef iFile() As GeometryEntity, sShift As dPoint)
        '-------------------------------------------------------------------------------
        ' purpose: shift the passed geometry..

        Dim Loop1 As Integer

        ' Slot 0 is skipped, following the 1-based layout of every geometry array in this module.
        For Loop1 = 1 To UBound(iFile)
            With iFile(Loop1)

                .StartPt.X = .StartPt.X + sShift.X
                .StartPt.Y = .StartPt.Y + sShift.Y
                .EndPt.X = .EndPt.X + sShift.X
                .EndPt.Y = .EndPt.Y + sShift.Y
                .Center.X = .Center.X + sShift.X
                .Center.Y = .Center.Y + sShift.Y
            End With
        Next Loop1

    End Sub

    '----------------------------------------------------------
    Private Sub MirrorGeometryX(ByRef iFile() As GeometryEntity)
        '----------------------------------------------------------
        ' purpose: mirror the iFile for the X origin..

        Dim Loop1 As Integer

        For Loop1 = 1 To UBound(iFile)
            With iFile(Loop1)
                .StartPt.X = -.StartPt.X
                .EndPt.X = -.EndPt.X
                ' Only entities whose type is above Feed (the arcs) have their centers mirrored.
                ' Their direction is swapped, because a reflection reverses the sense of rotation.
                If .Type > entType.Feed Then
                    .Center.X = (-.Center.X)
                    If .Type = entType.CWArc Then .Type = entType.CCWArc Else .Type = entType.CWArc
                End If
            End With
        Next Loop1

    End Sub

    '----------------------------------------------------------
    Private Sub MirrorGeometryY(ByRef iFile() As GeometryEntity, yMirrorPoint As Double)
        '----------------------------------------------------------
        ' purpose: mirror the iFile for the Y origin...

        Dim Loop1 As Integer

        For Loop1 = 1 To UBound(iFile)
            With iFile(Loop1)
                .StartPt.Y = -.StartPt.Y
                ' With yMirrorPoint 0, as StringToGeometry passes, both start and end Y are simply
                ' negated.
                .EndPt.Y = (yMirrorPoint * 2) - .EndPt.Y

                If .Type > entType.Feed Then
                    .Center.Y = (-.Center.Y)
                    If .Type = entType.CWArc Then .Type = entType.CCWArc Else .Type = entType.CWArc
                End If
            End With
        Next Loop1

    End Sub
    '-------------------------------------------------------------------------------
    Public Sub LoadCharacters(strFontPath As String)
        '-------------------------------------------------------------------------------
        '  purpose: scan file, load char array with data, used by "CharToGeometry"
        '
        Dim cCount As Integer, fName As String, fRealPath As String = "", Error_Renamed As String
        Dim fBase As String = "", pFile As String

        On Error GoTo ErrorHandler

        ' Missing folders are removed first, so the search below only checks folders that exist.
        CheckFontFolders()

        ' When the given path does not exist, the base name (without .chr) is looked up in each
        ' font folder in order and the first match wins. If none matches, the default font under
        ' the application's Fonts folder is used.
        If Not File.Exists(strFontPath) Then
            fBase = GetFileName(strFontPath).ToLower
            fBase = Replace(fBase, ".chr", "")
            ' search the specified folders for this file...
            For Each pFile In CurCFG.FontFolders
                fName = pFile & "\" & fBase & ".chr"
                If File.Exists(fName) Then
                    fRealPath = fName
                    Exit For
                End If
            Next pFile

            If fRealPath = "" Then fRealPath = AppPath & "\Fonts\default.chr"
        Else
            fRealPath = strFontPath
        End If

        ' The table is cleared so that no characters from a previously loaded font remain.
        Array.Clear(CFont, 0, CFont.Length)
        For Each fName In File.ReadAllLines(fRealPath)
            ' Option Compare Text makes these prefix tests case-insensitive. Two hex digits after
            ' the prefix give the code, e.g. "CHR_41" goes to slot 65, and the stroke data starts
            ' right after them.
            If Left(fName, 4) = "CHR_" Then
                ' When a code appears more than once, the later line overwrites the earlier one.
                cCount = Val("&H" & Mid(fName, 5, 2))
                If cCount >= 0 And cCount <= 255 Then CFont(cCount) = Mid$(fName, 7)
            ElseIf Left(fName, 5) = "NCHR_" Then
                cCount = Val("&H" & Mid(fName, 6, 2))
                If cCount >= 0 And cCount <= 255 Then CFont(cCount) = Mid$(fName, 8)
            End If
        Next fName
        Exit Sub

ErrorHandler:
        Error_Renamed = "Error in modStickFont::LoadCharacters!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(Error_Renamed)

        ' On any read error every entry is blanked, so no partly loaded font stays in use.
        For cCount = 0 To 256
            CFont(cCount) = ""
        Next cCount
    End Sub
    '-------------------------------------------------------------------------------
    Public Function ProperCase(iString As String) As String
        '-------------------------------------------------------------------------------
        ' purpose: change the name of the iString to proper case...

        Dim Loop1 As Integer, Loop2 As Integer, Idx As Integer
        Dim cString As String, BigChar As String
        Dim tString As String = ""

        ' Only letters a-z count as letters. A letter is upper-cased only when the character
        ' before it was not a letter, e.g. "MY FONT-2B" becomes "My Font-2B", because the digit
        ' before the "b" starts a new word.
        cString = iString.ToLower
        For Loop1 = 1 To cString.Length
            BigChar = Mid(cString, Loop1, 1)
            ' Loop2 keeps the previous character's position in the alphabet, with 0 for a
            ' non-letter or the first character.
            Loop2 = Idx
            Idx = InStr("abcdefghijklmnopqrstuvwxyz", BigChar, CompareMethod.Text)
            If Idx > 0 And Loop2 = 0 Then ' only first letter must be capitol...
                tString &= BigChar.ToUpper
            Else
                tString &= BigChar.ToLower
            End If
        Next Loop1

        Return tString

    End Function
    '-------------------------------------------------------------------------------
    Public Function SearchFont(fName As String) As String
        '-------------------------------------------------------------------------------
        ' purpose: returns a full font filepath + name

        Dim bName As String, fCount As Long

        ' A blank name and a name with no match both resolve to the default font's full path.
        bName = fName.ToLower.Trim
        If bName = "" Then Return AppPath & "\Fonts\default.chr"
        bName = Replace(GetFileName(bName), ".chr", "")

        ' On a match the stored font name is returned, not a full path.
        For fCount = 1 To UBound(FontFiles)
            If bName = GetFileName(FontFiles(fCount)).ToLower Then Return FontFiles(fCount)
        Next fCount

        Return AppPath & "\Fonts\default.chr"

    End Function

    '-------------------------------------------------------------------------------
    Public Sub RemoveDuplicateStrings(ByRef sAry() As String)
        '-------------------------------------------------------------------------------

        Dim outAry(UBound(sAry)) As String, Idx As Integer, Loop1 As Integer
        Dim Loop2 As Integer

        Idx = 0
        ' An entry is kept only if no later entry equals it ignoring case, so the last of each
        ' duplicate group survives in place. For example, Arial, Sans, arial gives Sans, arial.
        For Loop1 = 1 To UBound(sAry)
            For Loop2 = Loop1 To UBound(sAry)
                If Loop1 <> Loop2 Then
                    If sAry(Loop1).ToUpper = sAry(Loop2).ToUpper Then Exit For
                End If
            Next Loop2

            ' Loop2 goes past the upper bound only when the inner loop finished without finding a
            ' later match.
            If Loop2 > UBound(sAry) Then
                Idx += 1
                outAry(Idx) = sAry(Loop1)
            End If
        Next Loop1
        ' The output keeps slot 0 empty, and an input with only slot 0 gives an output with only
        ' slot 0.
        ReDim Preserve outAry(Idx)
        sAry = CType(outAry.Clone, String())

    End Sub
    '------------------------------------------------------------------------------
    Private Sub SortStringArray(vAry() As String)

        Dim Loop1 As Long, Switch As String
        Dim noSwitch As Boolean

        Do
            noSwitch = True
            ' Bubble sort over slots 1 to UBound, repeated until a full pass makes no swap. The
            ' array is passed by reference value, so the caller's elements are reordered.
            For Loop1 = 1 To UBound(vAry) - 1
                If CompareStrings(vAry(Loop1 + 1), vAry(Loop1)) Then
                    Switch = vAry(Loop1)
                    vAry(Loop1) = vAry(Loop1 + 1)
                    vAry(Loop1 + 1) = Switch
                    noSwitch = False
                End If
            Next Loop1
        Loop While Not noSwitch

    End Sub
    '-----------------------------------------------------------------------------
    Private Function CompareStrings(String1 As String, String2 As String) As Boolean
        '-----------------------------------------------------------------------------
        Dim Loop1 As Long, Test1 As Long, Test2 As Long

        ' Returns True when String1 sorts before String2. Characters are compared by their
        ' upper-cased codes up to the shorter length.
        If Len(String1) < Len(String2) Then
            For Loop1 = 1 To Len(String1)
                Test1 = AscW(UCase$(Mid$(String1, Loop1, 1)))
                Test2 = AscW(UCase$(Mid$(String2, Loop1, 1)))
                If Test1 < Test2 Then
                    Return True
                ElseIf Test2 < Test1 Then
                    Return False
                End If
            Next

            ' When String1 is a prefix of the longer String2 it sorts first, e.g. "AB" before
            ' "ABC".
            Return True
        ElseIf Len(String2) < Len(String1) Then
            For Loop1 = 1 To Len(String2)
                Test1 = AscW(UCase$(Mid$(String1, Loop1, 1)))
                Test2 = AscW(UCase$(Mid$(String2, Loop1, 1)))
                If Test1 < Test2 Then
                    Return True
                ElseIf Test2 < Test1 Then
                    Return False
                End If
            Next Loop1

            ' Equal strings return False, so the sort never swaps them and its loop can end.
            Return False
        Else
            For Loop1 = 1 To Len(String1)
                Test1 = AscW(UCase$(Mid$(String1, Loop1, 1)))
                Test2 = AscW(UCase$(Mid$(String2, Loop1, 1)))
                If Test1 < Test2 Then
                    Return True
                ElseIf Test2 < Test1 Then
                    Return False
                End If
            Next Loop1
            Return False ' they are equal
        End If

    End Function
    '------------------------------------------------------------------------------
    Public Function IsDuplicate(iString As String, sAry() As String) As Boolean
        '------------------------------------------------------------------------------
        Dim Loop1 As Integer, Count As Integer, sUpper As String

        sUpper = iString.ToUpper
        Count = 0
        For Loop1 = 1 To UBound(sAry)
            If sAry(Loop1).ToUpper = sUpper Then Count += 1
        Next Loop1

        ' Returns True only when at least two entries in slots 1 and up match, ignoring case. A
        ' string found once, or not at all, gives False.
        Return (Count > 1)

    End Function
    '-------------------------------------------------------------------------------
    Public Sub RemoveArrayItem(ByRef iArray() As String, i As Integer)
        '-------------------------------------------------------------------------------
        Dim Loop1 As Integer

        ' An array holding only slot 0 is left unchanged.
        If UBound(iArray) = 0 Then Exit Sub
        If i = UBound(iArray) Then
            ReDim Preserve iArray(i - 1)
        Else
            For Loop1 = i To UBound(iArray) - 1
                iArray(Loop1) = iArray(Loop1 + 1)
            Next Loop1
            ' After the shift Loop1 equals the old upper bound, so the array shrinks by one, e.g.
            ' bound 4 with item 2 removed becomes bound 3.
            ReDim Preserve iArray(Loop1 - 1)
        End If
    End Sub

End Module
