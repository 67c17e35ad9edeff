Option Compare Text
Option Strict On
Imports System.IO
Imports Microsoft.ClearScript.JavaScript
Imports System.Text.RegularExpressions
Imports System.Reflection.Emit

Module modGCodeToGeometry
    'Class for G/M Code Subroutines
    Structure SubInfo
        Public Path As String   'Subroutine path & name
        Public Fn As Integer    'File containing the subroutine
        Public Fp As Integer    'File pointer to beginning of subroutine
        Public pNum As Integer  'Number of valid parameters in the sub
        Public RepCnt As Integer    'Number of times to repeat
        Public RepPntr As Integer   'Pointer to location where repeat begins
        Public LocVar As String()   'Subroutine Param. values
        Public KeepLocals As Boolean
        Public WhileP() As Integer
        Public WhileS() As String
    End Structure

    Public Subs As SubInfo()    'Array of all G/M Code subroutine paths found in files
    Public Fixp As SubInfo  'Subroutine info for the Fix Point Subroutine. Fp = find the beginning pos.
    Public MTSub As SubInfo 'Subroutine info for the Tool Change Subroutine. Fp = find the beginning pos.
    Public Group00 As Short
    Public Group02 As Short
    Public G90Mode As Boolean
    Public EType As Short
    Public MType As Short
    ''' <summary>
    ''' The base that G91 relative coordinates are added to. It is updated after every move that is
    ''' read.
    ''' </summary>
    Private LastPoint As dPoint
    Private lCnt As Integer     'Current line (global)
    Private lSize As Integer    'Total # of lines in the G File (Global)

    ''' <summary>
    ''' Converts a CNC GCode file into an array of geometry entities
    ''' </summary>
    ''' <param name="GFile">Array of GeometryEntities to overwite with the GCode file</param>
    ''' <param name="fPath">Full path to the GCode file</param>
    Public Sub GCodeToGeometry(ByRef GFile As GeometryEntity(), ByVal fPath As String)
        Dim Obj As GeometryEntity
        Dim Pt As dPoint
        Dim Fn As Integer
        Dim eCnt As Integer
        Dim sW As New Stopwatch

        Fn = 0  'This keeps compiler happy
        ' New entities are added after the existing last index, and elements already in GFile are
        ' kept.
        eCnt = UBound(GFile)

        sW.Start()

        ' Any runtime error jumps to EndImport, which closes the file and the progress form and
        ' logs the error. GFile is then left untrimmed.
        On Error GoTo EndImport

        'first count all the rows 
        lSize = File.ReadAllLines(fPath).Count
        lCnt = 0

        'display the progress form
        frmProgress.Message = "Importing G-Code file ... %"
        ShowForm(frmProgress)

        'open the file
        Fn = FreeFile()
        FileOpen(Fn, fPath, OpenMode.Input)

        'first set default Group Codes in case file doesn't specify them
        G90Mode = True  'true = absolute POS mode (default), false - relative POS mode
        Group02 = 17    'default plane is XY
        ' The first block that has coordinates only sets the starting position. It is never stored
        ' in GFile.
        If GetNextBlock(CShort(Fn), Obj) Then

            If EType = entType.Rapid Or EType = entType.Feed Then
                Obj.StartPt = Obj.EndPt
                Pt = Obj.EndPt
            End If

            ' The loop ends at end of file or when GetNextBlock returns False.
            Do While Not EOF(Fn)

                If sW.ElapsedMilliseconds > 100 Then
                    'update the progress bar
                    frmProgress.Value = CSng(Fix((lCnt / lSize) * 100))
                    sW.Restart()
                End If

                ' Start, center and end are reset to the previous end point because GetNextBlock
                ' only overwrites the axes named on the line. An axis that is left out keeps its
                ' last value, and each entity begins where the last one ended.
                Obj.StartPt = Pt
                Obj.Center = Pt
                Obj.EndPt = Pt

                'get Obj from next line in G file
                If Not GetNextBlock(CShort(Fn), Obj) Then Exit Do
                Pt = Obj.EndPt
                Obj.Type = CType(EType, entType)
                ' G00 rapid moves (Group00 = 0) move Pt forward but are not stored. Only feeds and
                ' arcs are added to GFile.
                If Group00 > 0 Then
                    'put the resulting geometry objedt into the array
                    eCnt += 1
                    If eCnt > UBound(GFile) Then
                        ' The array grows in blocks of 200 extra slots instead of once per entity.
                        ' For example, eCnt 10 with UBound 9 becomes UBound 210. The unused tail
                        ' is trimmed after the loop.
                        ReDim Preserve GFile(eCnt + 200)
                    End If
                    GFile(eCnt) = Obj
                End If
            Loop
        End If

        'close the file
        FileClose(Fn)

        'resize the GFile array to eCnt so all empty geometry objects are removed
        ReDim Preserve GFile(eCnt)

        frmProgress.Value = 100
        frmProgress.Close()
        Exit Sub

EndImport:
        'close the file
        FileClose(Fn)
        If IsFormLoaded(frmProgress) Then
            frmProgress.Value = 0
            frmProgress.Close()
        End If

        Const modName As String = "Error in modGCodeToGeometry::GCodeToGeometry!  "
        Dim errMsg As String = modName & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errMsg)

    End Sub

    ''' <summary>
    ''' Fills an Object with data from the G-Code file
    ''' </summary>
    ''' <param name="Fn">File point to the G-Code file</param>
    ''' <param name="eObj">New Geometry Object from the G-Code file</param>
    ''' <returns>True if a line of G-Code was read from file</returns>
    Public Function GetNextBlock(ByVal Fn As Short, ByRef eObj As GeometryEntity) As Boolean
        Dim LineIn As String    'One line of data from the G file
        Dim Pos As Short        'Position of various commands in LineIn
        Dim X As Short          'Position of X in the LineIn string
        Dim Y As Short          'Position of Y in the LineIn string
        Dim Z As Short          'Position of Z in the LineIn string
        Dim R As Double         'arc radius
        Dim aLen As Double      'half the StartPoint to EndPt distance
        Dim rtnVal As Boolean = False 'default return value

        ' Reads lines until one yields a move with coordinates. Returns False at end of file or at
        ' M02/M30.
        Do While Not EOF(Fn)
            'get the next line from file
            LineIn = LineInput(Fn)
            lCnt += 1
            'remove spaces from string
            LineIn = Replace(LineIn.ToUpper, " ", "", 1, -1, CompareMethod.Text)
            'take out the comment
            If InStr(1, LineIn, "(") <> 0 Then LineIn = RemoveComments(LineIn)
            ' Blank and comment-only lines are skipped but still count toward lCnt for progress.
            If LineIn = "" Then Continue Do
            'look for group 00 & group 02 commands
            Pos = CShort(InStr(1, LineIn, "G", CompareMethod.Text))
            While Pos > 0
                ' Every G word on the line is read, so "G91G01" sets both the mode and the motion.
                ' EType is overwritten by any G number here, including mode codes like 90, and is
                ' set back to Group00 before returning.
                EType = CShort(GetValue(LineIn, Pos + 1))
                Select Case EType
                    Case 0, 1, 2, 3     'Group 00 commands
                        Group00 = EType
                    Case 17
                        Group02 = 17
                    Case 18
                        Group02 = 18
                    Case 19
                        Group02 = 19
                    Case 90    'absolute coordinate mode (default)
                        G90Mode = True
                    Case 91    'incremental coordinate mode   X=40  is 40 right off current X = ?
                        G90Mode = False
                End Select
                Pos = CShort(InStr(Pos + 1, LineIn, "G", CompareMethod.Text))
            End While
            'look for end of file commands (M02 - M30)
            Pos = CShort(InStr(1, LineIn, "M", CompareMethod.Text))
            ' Only M02 and M30 are acted on; other M codes are ignored. Either one returns False,
            ' which makes the caller stop reading the rest of the file.
            While Pos > 0
                MType = CShort(GetValue(LineIn, Pos + 1))
                If MType = 2 Then  'end of program
                    rtnVal = False
                    Exit Do
                End If
                If MType = 30 Then  'end of file, must rewind
                    rtnVal = False
                    Exit Do
                End If

                Pos = CShort(InStr(Pos + 1, LineIn, "M", CompareMethod.Text))
            End While

            If Group00 = 2 Or Group00 = 3 Then  'G02 - G03 arc cw/ccw
                eObj.Type = CType(Group00, entType)
                'find location of the x coordinate if it exists
                X = CShort(InStr(1, LineIn, "X", CompareMethod.Text))
                If X > 0 Then
                    If G90Mode Then
                        eObj.EndPt.X = Val(Mid(LineIn, X + 1))
                    Else
                        ' In G91 mode the value is added to LastPoint. For example, LastPoint.X 10
                        ' and X5 give 15.
                        eObj.EndPt.X = LastPoint.X + Val(Mid(LineIn, X + 1))
                    End If
                End If
                'find location of the y coordinate if it exists
                Y = CShort(InStr(1, LineIn, "Y", CompareMethod.Text))
                If Y > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Y = Val(Mid(LineIn, Y + 1))
                    Else
                        eObj.EndPt.Y = LastPoint.Y + Val(Mid(LineIn, Y + 1))
                    End If
                End If
                'find location of the z coordinate if it exists
                Z = CShort(InStr(1, LineIn, "Z", CompareMethod.Text))
                If Z > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Z = Val(Mid(LineIn, Z + 1))
                    Else
                        eObj.EndPt.Z = LastPoint.Z + Val(Mid(LineIn, Z + 1))
                    End If
                End If
                ' A line with no X, Y or Z (for example a mode change or feed word alone) makes no
                ' entity, and the next line is read.
                If X = 0 And Y = 0 And Z = 0 Then Continue Do
                'are we defining the arc with center point or 
                'the radius? If R is present, then via the radius
                Pos = CShort(InStr(1, LineIn, "R", CompareMethod.Text))
                If Pos > 0 Then    'R is present, via radius
                    R = Val(Mid(LineIn, Pos + 1))
                    aLen = eObj.StartPt.DistanceTo(eObj.EndPt) / 2
                    ' No arc exists when the radius is shorter than half the chord, so the radius
                    ' is raised to half the chord, which gives a half circle. For example, start
                    ' (0,0), end (10,0) and R3 give aLen 5, so R becomes 5. A negative R that is
                    ' too short also comes out positive.
                    If Math.Abs(R) < aLen Then R = aLen
                    GetArcCenterP(eObj, R)
                Else   'via center point
                    'get I, J, K if present
                    Pos = CShort(InStr(1, LineIn, "I", CompareMethod.Text))
                    If Pos > 0 Then
                        ' With AbsoluteArcCenter, I/J/K are read as absolute coordinates.
                        ' Otherwise they are offsets from the start point. For example, start X 10
                        ' with I-5 puts the center at X 5.
                        If PREFS.AbsoluteArcCenter Then
                            eObj.Center.X = Val(Mid(LineIn, Pos + 1))
                        Else
                            eObj.Center.X = eObj.StartPt.X + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                    Pos = CShort(InStr(1, LineIn, "J", CompareMethod.Text))
                    If Pos > 0 Then
                        If PREFS.AbsoluteArcCenter Then
                            eObj.Center.Y = Val(Mid(LineIn, Pos + 1))
                        Else
                            eObj.Center.Y = eObj.StartPt.Y + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                    Pos = CShort(InStr(1, LineIn, "K", CompareMethod.Text))
                    If Pos > 0 Then
                        If PREFS.AbsoluteArcCenter Then
                            eObj.Center.Z = Val(Mid(LineIn, Pos + 1))
                        Else
                            eObj.Center.Z = eObj.StartPt.Z + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                End If
                ' LastPoint is updated only after the arc is built. The next relative move is
                ' measured from this end point.
                LastPoint = eObj.EndPt

            Else    'G00 -  G01 move up/down (straight line)
                'G02/G03 commands processed above. 
                'All other G-Code commands are ignored and we move to the next block

                'find location of the x coordinate if it exists
                X = CShort(InStr(1, LineIn, "X", CompareMethod.Text))
                If X > 0 Then
                    If G90Mode Then
                        eObj.EndPt.X = Val(Mid(LineIn, X + 1))
                    Else
                        eObj.EndPt.X = LastPoint.X + Val(Mid(LineIn, X + 1))
                    End If
                End If
                'find location of the y coordinate if it exists
                Y = CShort(InStr(1, LineIn, "Y", CompareMethod.Text))
                If Y > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Y = Val(Mid(LineIn, Y + 1))
                    Else
                        eObj.EndPt.Y = LastPoint.Y + Val(Mid(LineIn, Y + 1))
                    End If
                End If
                'find location of the z coordinate if it exists
                Z = CShort(InStr(1, LineIn, "Z", CompareMethod.Text))
                If Z > 0 Then
                    If G90Mode Then
                        eObj.EndPt.Z = Val(Mid(LineIn, Z + 1))
                    Else
                        eObj.EndPt.Z = LastPoint.Z + Val(Mid(LineIn, Z + 1))
                    End If
                End If
                LastPoint = eObj.EndPt
                If X = 0 And Y = 0 And Z = 0 Then Continue Do
            End If
            ' Resets EType to the motion code, since the G loop may have left it at a mode number
            ' such as 90.
            EType = Group00
            rtnVal = True
            Exit Do
        Loop

        Return rtnVal

    End Function

    ''' <summary>
    ''' Converts a CNC GCode file into an array of geometry entities
    ''' </summary>
    ''' <param name="GFile">Array of GeometryEntities to overwite with the GCode file</param>
    ''' <param name="fPath">Full path to the GCode file</param>
    Public Sub GCodeToGeometry_new(ByRef GFile() As GeometryEntity, ByVal fPath As String)
        On Error GoTo EndImport

        Dim Obj As GeometryEntity     'a new, blank or temp GEometry object
        Dim LineIn As String    'One line of data from the G file
        Dim Pos As Integer      'Position of various commands in LineIn
        Dim X As Integer          'Position of X in the LineIn string
        Dim Y As Integer          'Position of Y in the LineIn string
        Dim Z As Integer          'Position of Z in the LineIn string
        Dim R As Double         'arc radius
        Dim aLen As Double      'half the StartPoint to EndPt distance
        ' Hides the module-level EType. This routine keeps its modes in locals only.
        Dim EType As Integer 'Group 00 gcode value
        Dim Grp2 As Integer  'Group 2 gcode value (G17 - G19)
        Dim Grp90 As Boolean 'Holds the absolute(true)/relative(false) # mode
        Dim isInProgram As Boolean
        Dim eCnt As Integer 'Number of entities in the GFile array
        Dim sW As New Stopwatch
        Dim curPt As dPoint
        ' These locals hide the module-level lCnt and lSize, so the module values are not changed
        ' by this routine.
        Dim lCnt As Integer 'Current line number
        Dim lSize As Integer 'total # of lines in file

        'initialize
        Obj = New GeometryEntity
        eCnt = UBound(GFile)
        EType = 0
        Grp2 = 17
        Grp90 = True
        lCnt = 0
        curPt = New dPoint(0, 0, 0)

        'first count all the rows 
        lSize = File.ReadAllLines(fPath).Count

        sW.Start()

        'display the progress form
        frmProgress.Message = "Importing G-Code file ... %"
        ShowForm(frmProgress)

        'main loop
        For Each LineIn In File.ReadAllLines(fPath)

            ' A fresh entity is made for every line and starts at the current position. Motion,
            ' plane and absolute/relative modes carry over from earlier lines through EType, Grp2
            ' and Grp90.
            Obj = New GeometryEntity(CType(EType, entType), curPt, New dPoint(curPt.X, curPt.Y, curPt.Z), New dPoint(curPt.X, curPt.Y, curPt.Z), 0, 0, -1)
            lCnt += 1

            'remove spaces from string and convert to all uppercase
            LineIn = Replace(LineIn.ToUpper, " ", "", 1, -1, CompareMethod.Text)
            If InStr(1, LineIn, "(") <> 0 Then LineIn = RemoveComments(LineIn)
            If LineIn = "" Then GoTo nxtLine

            'Look for G commands (comment already removed).
            Pos = InStr(1, LineIn, "G", CompareMethod.Text)
            Do While Pos > 0
                ' Any G number is cast to entType. Only 0 to 3 change EType; 17, 18, 19, 90 and 91
                ' set the modes; all others are ignored.
                Obj.Type = CType(CInt(GetValue(LineIn, Pos + 1)), entType)
                Select Case Obj.Type
                    Case entType.Rapid, entType.Feed, entType.CWArc, entType.CCWArc
                        'Rapid = 0, Feed = 1, CWArc = 2, CCWArc = 3
                        EType = CInt(Obj.Type)

                    Case CType(17, entType)
                        Grp2 = 17    'default plane is always XY
                    Case CType(18, entType)
                        Grp2 = 18
                    Case CType(19, entType)
                        Grp2 = 19
                    Case CType(90, entType) 'G90 absolute POS mode
                        Grp90 = True
                    Case CType(91, entType) 'G91 relative POS mode
                        Grp90 = False
                End Select
                Pos = InStr(Pos + 1, LineIn, "G", CompareMethod.Text)
            Loop

            'look for end of file commands (M02 - M30)
            Pos = InStr(1, LineIn, "M", CompareMethod.Text)
            While Pos > 0
                Select Case CInt(GetValue(LineIn, Pos + 1))
                    Case 2, 30  'end of program or file
                        ' Leaves the line loop at once. The array is still trimmed and the
                        ' progress form closed.
                        Exit For
                End Select
                Pos = InStr(Pos + 1, LineIn, "M", CompareMethod.Text)
            End While

            'If Any X, Y or Z  coordinates, put them into entity Obj.
            If EType = 2 Or EType = 3 Then  'G02 - G03 arc cw/ccw
                Obj.Type = CType(EType, entType)
                'find location of the x coordinate if it exists
                X = InStr(1, LineIn, "X", CompareMethod.Text)
                If X > 0 Then
                    If Grp90 Then
                        Obj.EndPt.X = Val(Mid(LineIn, X + 1))
                    Else
                        Obj.EndPt.X = curPt.X + Val(Mid(LineIn, X + 1))
                    End If
                End If
                'find location of the y coordinate if it exists
                Y = InStr(1, LineIn, "Y", CompareMethod.Text)
                If Y > 0 Then
                    If Grp90 Then
                        Obj.EndPt.Y = Val(Mid(LineIn, Y + 1))
                    Else
                        Obj.EndPt.Y = curPt.Y + Val(Mid(LineIn, Y + 1))
                    End If
                End If
                'find location of the z coordinate if it exists
                Z = InStr(1, LineIn, "Z", CompareMethod.Text)
                If Z > 0 Then
                    If Grp90 Then
                        Obj.EndPt.Z = Val(Mid(LineIn, Z + 1))
                    Else
                        Obj.EndPt.Z = curPt.Z + Val(Mid(LineIn, Z + 1))
                    End If
                End If
                ' Skips storing the entity but still goes through the progress update.
                If X = 0 And Y = 0 And Z = 0 Then GoTo nxtLine
                'are we defining the arc with center point or 
                'the radius? If R is present, then via the radius
                Pos = InStr(1, LineIn, "R", CompareMethod.Text)
                If Pos > 0 Then    'R is present, via radius
                    R = Val(Mid(LineIn, Pos + 1))
                    aLen = Obj.StartPt.DistanceTo(Obj.EndPt) / 2
                    If Math.Abs(R) < aLen Then R = aLen
                    GetArcCenterP(Obj, R)
                Else   'via center point
                    'get I, J, K if present
                    Pos = InStr(1, LineIn, "I", CompareMethod.Text)
                    If Pos > 0 Then
                        If PREFS.AbsoluteArcCenter Then
                            Obj.Center.X = Val(Mid(LineIn, Pos + 1))
                        Else
                            Obj.Center.X = Obj.StartPt.X + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                    Pos = InStr(1, LineIn, "J", CompareMethod.Text)
                    If Pos > 0 Then
                        If PREFS.AbsoluteArcCenter Then
                            Obj.Center.Y = Val(Mid(LineIn, Pos + 1))
                        Else
                            Obj.Center.Y = Obj.StartPt.Y + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                    Pos = InStr(1, LineIn, "K", CompareMethod.Text)
                    If Pos > 0 Then
                        If PREFS.AbsoluteArcCenter Then
                            Obj.Center.Z = Val(Mid(LineIn, Pos + 1))
                        Else
                            Obj.Center.Z = Obj.StartPt.Z + Val(Mid(LineIn, Pos + 1))
                        End If
                    End If
                    R = Obj.StartRadius
                    If R > 5000 Then R = 5000
                    GetArcCenterP(Obj, R)
                End If
                curPt = Obj.EndPt

            Else    'G00 -  G01 move up/down (straight line)
                'G02/G03 commands processed above. 
                'All other G-Code commands are ignored and we move to the next block

                'find location of the x coordinate if it exists
                X = InStr(1, LineIn, "X", CompareMethod.Text)
                If X > 0 Then
                    If Grp90 Then
                        Obj.EndPt.X = Val(Mid(LineIn, X + 1))
                    Else
                        Obj.EndPt.X = curPt.X + Val(Mid(LineIn, X + 1))
                    End If
                End If
                'find location of the y coordinate if it exists
                Y = InStr(1, LineIn, "Y", CompareMethod.Text)
                If Y > 0 Then
                    If Grp90 Then
                        Obj.EndPt.Y = Val(Mid(LineIn, Y + 1))
                    Else
                        Obj.EndPt.Y = curPt.Y + Val(Mid(LineIn, Y + 1))
                    End If
                End If
                'find location of the z coordinate if it exists
                Z = InStr(1, LineIn, "Z", CompareMethod.Text)
                If Z > 0 Then
                    If Grp90 Then
                        Obj.EndPt.Z = Val(Mid(LineIn, Z + 1))
                    Else
                        Obj.EndPt.Z = curPt.Z + Val(Mid(LineIn, Z + 1))
                    End If
                End If
                If X = 0 And Y = 0 And Z = 0 Then GoTo nxtLine
                curPt = Obj.EndPt
            End If


            Obj.Type = CType(EType, entType)

            ' Same rule as the older routine: G00 moves advance curPt but are not stored.
            If EType > 0 Then
                'put the resulting geometry objedt into the array
                eCnt += 1
                If eCnt > UBound(GFile) Then
                    ReDim Preserve GFile(eCnt + 200)
                End If
                GFile(eCnt) = Obj
            End If

nxtLine:
            ' Same progress throttle as the older routine, here 150 ms.
            If sW.ElapsedMilliseconds > 150 Then
                'update the progress bar
                frmProgress.Value = CSng(Fix((lCnt / lSize) * 100))
                sW.Restart()
            End If

        Next


        'resize the GFile array to eCnt so all empty geometry objects are removed
        ReDim Preserve GFile(eCnt)

        frmProgress.Value = 100
        frmProgress.Close()
        Exit Sub

EndImport:
        If IsFormLoaded(frmProgress) Then
            frmProgress.Value = 0
            frmProgress.Close()
        End If

        Const modName As String = "Error in modGCodeToGeometry::GCodeToGeometry!  "
        Dim errMsg As String = modName & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(errMsg)

    End Sub

    ''' <summary>
    ''' Removes everything between a set of parantheses, including 
    ''' nested parantheses
    ''' </summary>
    ''' <param name="ast">String containing GCode command</param>
    ''' <returns>String with paranthetic comments removed</returns>
    Public Function RemoveComments(ByVal ast As String) As String
        Dim s2 As String = ast
        Dim s1 As String = ""
        Dim oParen, cParen As Short
        Dim b As Boolean
        Dim i As Integer
        Dim c As String

        ' Copies only the characters outside parentheses. Nesting is counted, so "G01(A(B)C)X5"
        ' becomes "G01X5". An opening parenthesis with no match drops the rest of the line.
        i = 1
        Do While i <= Len(s2)
            c = Mid(s2, i, 1)
            If c = "(" Then 'comment start
                If Not b Then
                    oParen = 1
                    cParen = 0
                    b = True
                Else
                    oParen += 1S
                End If
            End If
            i += 1
            ' The closing ")" is not copied because b is still True here. The flag is cleared only
            ' after the character is handled.
            If Not b Then
                s1 &= c
            End If
            If c = ")" Then  'comment ended
                cParen += 1S
                ' The comment ends only when the closing count matches the opening count.
                If cParen = oParen Then b = False
            End If

        Loop
        Return s1
    End Function

End Module
