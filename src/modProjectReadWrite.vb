' Saves and loads the program's project text file: a [Header] section, then [G-Code Settings], one
' [Layer] block per layer, [Work Zero] and a [Drawing] list of entities, written as "KEY = value"
' lines. WriteProjectFile writes every section from PosT, DXFLayers, WorkZeroPt and gFile on the
' calling thread. ReadProjectFile stores the path and the open-or-insert flag in module fields,
' then runs ReadProjectFile_Thread on a background thread while the calling thread copies
' dProgressVal into frmProgress until the worker clears myThreadRunning or the user cancels. The
' reader matches keys against the exact text the writer emits, so a key renamed in one must be
' renamed in the other. Option Compare Text makes plain string comparisons in this module
' case-insensitive.
Option Compare Text
Imports System.IO

Module modProjectReadWrite
    ''' <summary>
    ''' Percentage of lines read so far; the reader thread writes it and the polling loop in
    ''' ReadProjectFile copies it into frmProgress.
    ''' </summary>
    Dim dProgressVal As Single
    ''' <summary>
    ''' Set True before the reader thread starts and False as its last step; the polling loop runs
    ''' until it drops.
    ''' </summary>
    Dim myThreadRunning As Boolean
    ''' <summary>
    ''' Path and insert flag handed from ReadProjectFile to the thread procedure, which takes no
    ''' arguments.
    ''' </summary>
    Dim myFilePath As String
    Dim myInsert As Boolean

    ''' <summary>
    ''' Loads a project from fPath; bInsert True adds its layers and entities to the current
    ''' drawing, False treats it as an open. It returns without showing anything when the path is
    ''' empty or the file does not exist.
    ''' </summary>
    Public Sub ReadProjectFile(fPath As String, bInsert As Boolean)

        If fPath = "" Then Exit Sub
        If Not File.Exists(fPath) Then Exit Sub
        myFilePath = fPath
        myInsert = bInsert

        'set time interval for replotting
        Dim iRePlotInterval As Integer = 100

        ' The timer limits progress updates and DoEvents to one every 100 ms; the loop spins
        ' between them.
        Dim myTimer As New Stopwatch
        myTimer.Start()
        frmProgress.Message = "Loading ... %"
        ShowForm(frmProgress)
        dProgressVal = 0
        ' Cleared so a cancel left over from an earlier operation does not end the loop at once.
        CancelOperation = False

        myThreadRunning = True
        Dim dThread As Threading.Thread
        ' As a background thread it does not keep the process alive if the application exits
        ' during a load.
        dThread = New Threading.Thread(AddressOf ReadProjectFile_Thread) With {
            .IsBackground = True
        }
        dThread.Start()
        ' DoEvents keeps the progress form responsive, so it can set CancelOperation while this
        ' thread waits.
        Do
            If myTimer.ElapsedMilliseconds > iRePlotInterval Then
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                myTimer.Restart()
            End If
        Loop While myThreadRunning And Not CancelOperation
        ' Waits for the reader to return, also when the loop ended through CancelOperation; the
        ' reader does not check that flag, so the form closes only after the whole file has been
        ' read.
        dThread.Join()
        frmProgress.Value = 100
        frmProgress.Close()
    End Sub

    ''' <summary>
    ''' Parses myFilePath line by line into PosT, WorkZeroPt, DXFLayers and gFile. lyr and tempGeom
    ''' gather the fields of one layer or entity until a commit point stores them.
    ''' </summary>
    Public Sub ReadProjectFile_Thread()
        ' i is the last filled slot of gFile, so read entities are appended after the existing
        ' ones.
        Dim i As Integer = UBound(gFile)
        Dim sFile As String
        Dim sActiveGroup As String = ""
        Dim sActiveLayer As String = ""
        Dim sParam As String
        Dim iLayer As Integer
        Dim iEq As Integer
        Dim dVal As Double
        Dim iCnt As Integer = 0
        Dim bActive As Boolean
        Dim tempGeom As GeometryEntity
        Dim lyr As DXFLayerType = Nothing
        Dim myPost As POST_SETTINGS = Nothing
        Dim iCount As Integer
        Dim iRecordCount As Integer = 0

        ' lyr starts as an empty, disabled layer with the default G-code settings and is reset to
        ' the same values after each commit.
        lyr.Enable = False
        lyr.Name = ""
        lyr.GSettings = defLayer
        ' Work zero is reset on open and insert alike; a file without a [Work Zero] section leaves
        ' it at the origin.
        WorkZeroPt = New dPoint(0, 0, 0)
        ' An open lets the file's first new layer take the place of the one Default layer that
        ' LoadProject leaves; an insert keeps the drawing's layers and adds new ones after them.
        If myInsert Then iCnt = UBound(DXFLayers) + 1

        ' The count only scales progress; an empty file never enters the loop, so the division
        ' below never sees a zero count.
        iCount = File.ReadAllLines(myFilePath).Count
        Dim vLine As String
        For Each vLine In File.ReadAllLines(myFilePath)
            iRecordCount += 1
            dProgressVal = CSng(iRecordCount / iCount * 100)

            ' Keys are matched on this trimmed, upper-cased copy; text values are cut from vLine
            ' so they keep their case.
            sFile = vLine.Trim.ToUpper
            If sFile = "" Then Continue For

            ' A trailing ']' is stripped, so "[Layer]" becomes "LAYER". The header line then
            ' passes through the Select below, but it has no '=' and no leading '*', so no case
            ' acts on it.
            If Left(sFile, 1) = "[" Then    'section break
                sActiveGroup = Mid(sFile, 2)
                If Right(sActiveGroup, 1) = "]" Then sActiveGroup = Left(sActiveGroup, Len(sActiveGroup) - 1)
            End If
            ' Lines in [Header] and in any unknown section are ignored.
            Select Case sActiveGroup
                Case "HEADER"
                Case "G-CODE SETTINGS"
                    ' A key whose '=' is the last character gets sParam cleared, so an empty value
                    ' sets nothing; the Work Zero and Layer sections do the same. Val gives 0 for
                    ' text it cannot read, such as "abc".
                    iEq = InStr(1, sFile, "=", CompareMethod.Text)
                    If iEq > 0 Then
                        sParam = Trim(Left(sFile, iEq - 1))
                        If iEq < Len(sFile) Then
                            dVal = Val(Trim(Mid(sFile, iEq + 1)))
                        Else
                            sParam = ""
                        End If
                        Select Case sParam
                            Case "DECIMALS" : myPost.Decimals = CInt(dVal)
                            ' The writer stores flags as CLng of a Boolean, -1 or 0; any nonzero
                            ' value counts as True.
                            Case "THREE AXIS OUTPUT" : myPost.ThreeAxisOutput = (dVal <> 0)
                            Case "INCREMENTAL OUTPUT" : myPost.IncrementalOutput = (dVal <> 0)
                            Case "ARC CENTER ABSOLUTE" : myPost.CenterAbsolute = (dVal <> 0)
                            Case "ARC CENTER AS R" : myPost.CenterAsR = (dVal <> 0)
                            Case "OUTPUT RAPID AS G00" : myPost.RapidAsG00 = (dVal <> 0)
                            Case "FAST FEED RATE" : myPost.FastFeedRate = Val(dVal)
                            Case "BLOCK NUMBERING STYLE" : myPost.NumStyle = CInt(dVal)
                            Case "NUMBER START BLOCK" : myPost.NumFirstBlock = CInt(dVal)
                            Case "NUMBER BLOCK INCREMENT" : myPost.NumBlockInc = CInt(dVal)
                            Case "NUMBER MAX DIGITS" : myPost.NumMaxDigits = CInt(dVal)
                            Case "NUMBER COMMENT BLOCKS" : myPost.NumComments = (dVal <> 0)
                            Case "INSERT SPACES" : myPost.AddSpaces = (dVal <> 0)
                            ' Code strings are taken after the first '=' of the raw line, so they
                            ' may contain '=' themselves and keep their case and trailing spaces.
                            Case "CUT START CODE" : myPost.CutStartCode = LTrim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "CUT END CODE" : myPost.CutEndCode = LTrim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "G-CODE HEADER" : myPost.GHeader = LTrim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "G-CODE FOOTER" : myPost.GFooter = LTrim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "TOOL CHANGE CODE" : myPost.ToolChangeCode = LTrim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                        End Select
                    End If
                Case "WORK ZERO"
                    iEq = InStr(1, sFile, "=", CompareMethod.Text)
                    If iEq > 0 Then
                        sParam = Trim(Left(sFile, iEq - 1))
                        If iEq < Len(sFile) Then
                            dVal = Val(Trim(Mid(sFile, iEq + 1)))
                        Else
                            sParam = ""
                        End If
                        Select Case sParam
                            Case "WORK ZERO X" : WorkZeroPt.X = dVal
                            Case "WORK ZERO Y" : WorkZeroPt.Y = dVal
                        End Select
                    End If
                ' Fields gather in lyr and the block is stored only at its Cutting Feed Rate line,
                ' which the writer puts last in each [Layer] block; a block with no name or no
                ' such line is dropped.
                Case "LAYER"
                    iEq = InStr(1, sFile, "=", CompareMethod.Text)
                    If iEq > 0 Then
                        sParam = Trim(Left(sFile, iEq - 1))
                        If iEq < Len(sFile) Then
                            dVal = Val(Trim(Mid(sFile, iEq + 1)))
                        Else
                            sParam = ""
                        End If
                        Select Case sParam
                            Case "NAME" : lyr.Name = Trim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "ENABLED" : lyr.Enable = (dVal <> 0)
                            ' Colors are written as "&H" hex, which Val parses, e.g. "&H000000FF"
                            ' gives 255; the "&" type character keeps "&H0000FF00" at 65280, not
                            ' the Short -256.
                            Case "COLOR" : lyr.Color = CInt(Val(Trim(Mid(sFile, iEq + 1)) & "&"))
                            Case "ENABLE Z STEP" : lyr.GSettings.EnableZStep = (dVal <> 0)
                            Case "Z LEVEL MACHINING" : lyr.GSettings.ZLevelOutput = (dVal <> 0)
                            Case "Z RETRACT" : lyr.GSettings.ZRetract = dVal
                            Case "Z APPROACH" : lyr.GSettings.ZApproach = dVal
                            Case "Z TOP OF MATERIAL" : lyr.GSettings.ZTop = dVal
                            Case "Z STEP AMOUNT" : lyr.GSettings.ZStep = dVal
                            Case "Z FINAL DEPTH" : lyr.GSettings.ZDepth = dVal
                            Case "DRILLING OP CODE" : lyr.GSettings.DrillingCode = Trim(Mid(vLine, InStr(1, vLine, "=", CompareMethod.Text) + 1))
                            Case "PLUNGE FEED RATE" : lyr.GSettings.PlungeR = dVal
                            ' Names match case-insensitively. A match overwrites that layer in
                            ' place and moves iCnt past the end; a new name goes to iCnt. Example:
                            ' inserting into three layers (UBound 2) sets iCnt to 3, so a new
                            ' layer "CUT" becomes DXFLayers(3) and iCnt becomes 4. On an open iCnt
                            ' starts at 0, so ReDim Preserve DXFLayers(0) keeps one slot and the
                            ' first new layer replaces it.
                            Case "CUTTING FEED RATE"
                                lyr.GSettings.FeedR = dVal
                                If lyr.Name <> "" Then
                                    For iLayer = 0 To UBound(DXFLayers)
                                        If UCase(DXFLayers(iLayer).Name) = UCase(lyr.Name) Then Exit For
                                    Next iLayer
                                    If iLayer > UBound(DXFLayers) Then
                                        ReDim Preserve DXFLayers(iCnt)
                                        DXFLayers(iCnt) = lyr
                                        iCnt += 1
                                    Else
                                        DXFLayers(iLayer) = lyr
                                        iCnt = UBound(DXFLayers) + 1
                                    End If
                                    ' Resetting lyr keeps the fields of this block from leaking
                                    ' into the next one.
                                    lyr.Enable = False
                                    lyr.Name = ""
                                    lyr.GSettings = defLayer
                                End If
                        End Select
                    End If
                ' Fields go into tempGeom, which is stored into gFile only when the next '*' line
                ' or the end of the file arrives.
                Case "DRAWING"
                    If Left(sFile, 1) = "*" Then    'new entity
                        If bActive Then 'feed last entity
                            ' gFile grows with 500 spare slots at a time rather than by one per
                            ' entity; the spares are trimmed after the loop.
                            i += 1
                            If i > UBound(gFile) Then
                                ReDim Preserve gFile(i + 500)
                            End If
                            gFile(i) = tempGeom
                            bActive = False
                            ' Clearing tempGeom keeps the layer, group, color and points of one
                            ' entity from carrying into the next.
                            tempGeom = Nothing
                        End If

                        ' LINE always loads as Feed, since the writer saves Rapid and Feed lines
                        ' alike as *LINE. An unknown type leaves bActive False, so no entity is
                        ' stored for it.
                        Select Case Mid(sFile, 2)   'type of entity 
                            Case "LINE"
                                tempGeom.Type = entType.Feed
                                bActive = True
                            Case "ARC_CW"
                                tempGeom.Type = entType.CWArc
                                bActive = True
                            Case "ARC_CCW"
                                tempGeom.Type = entType.CCWArc
                                bActive = True
                            Case "POINT"
                                tempGeom.Type = entType.Point
                                bActive = True
                        End Select
                    End If
                    ' The name is looked up case-insensitively among the layers built from the
                    ' [Layer] blocks earlier in the file, and an unknown name falls back to layer
                    ' 0. A "LAYER =" line with nothing after '=' leaves sActiveLayer at the
                    ' previous entity's name.
                    If Left(sFile, 5) = "LAYER" Then            'layer name                 
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            If Len(vLine) > iEq Then sActiveLayer = Trim(Mid(vLine, iEq + 1))
                        Else
                            sActiveLayer = ""
                        End If
                        For iLayer = 0 To UBound(DXFLayers)
                            If UCase(sActiveLayer) = UCase(DXFLayers(iLayer).Name) Then Exit For
                        Next
                        If iLayer <= UBound(DXFLayers) Then
                            tempGeom.Layer = iLayer
                        Else    'failed to find layer
                            tempGeom.Layer = 0
                        End If

                    ElseIf Left(sFile, 5) = "GROUP" Then        'group name                 
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            If Len(vLine) > iEq Then
                                ' Val reads the leading number after '=', so " 3" gives 3.
                                tempGeom.Group = CInt(Val(Mid(vLine, iEq + 1)))
                            End If
                        End If
                    ElseIf Left(sFile, 5) = "COLOR" Then        'entity color
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            If Len(vLine) > iEq Then
                                ' Entity colors are plain decimal numbers, unlike the hex layer
                                ' colors.
                                tempGeom.Color = CLng(Val(Mid(vLine, iEq + 1)))
                            End If
                        End If
                    ElseIf Left(sFile, 5) = "START" Then        'entity start point
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            ' The writer gives "X, Y" and adds ", Z" only when Z is non-zero; arcs
                            ' and points never carry Z. The point copy below relies on the *POINT
                            ' line, which sets Type, coming before START.
                            tempGeom.StartPt.X = GetValue(sFile, iEq)
                            tempGeom.StartPt.Y = GetValue(sFile, iEq)
                            tempGeom.StartPt.Z = GetValue(sFile, iEq)
                            ' A point ends where it starts, as one drawn in the program does.
                            If tempGeom.Type = entType.Point Then tempGeom.EndPt = tempGeom.StartPt
                        End If

                    ElseIf Left(sFile, 3) = "END" Then        'entity end
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            tempGeom.EndPt.X = GetValue(sFile, iEq)
                            tempGeom.EndPt.Y = GetValue(sFile, iEq)
                            tempGeom.EndPt.Z = GetValue(sFile, iEq)
                        End If

                    ElseIf Left(sFile, 6) = "CENTER" Then        'entity center
                        iEq = InStr(1, vLine, "=", CompareMethod.Text)
                        If iEq > 0 Then
                            ' Only X and Y of the center are read, matching the two values the
                            ' writer emits for arcs.
                            tempGeom.Center.X = GetValue(sFile, iEq)
                            tempGeom.Center.Y = GetValue(sFile, iEq)
                        End If
                    End If
            End Select
        Next
        ' The last entity has no following '*' line, so it is stored here; ReDim Preserve gFile(i)
        ' also drops the spare slots, leaving an exact upper bound.
        If bActive Then 'feed last entity
            i += 1
            ReDim Preserve gFile(i)
            gFile(i) = tempGeom
        Else
            ReDim Preserve gFile(i)
        End If
        ' The G-code settings are replaced as a whole, on insert too; a setting missing from the
        ' file keeps the value myPost started with, not the one in the previous PosT.
        PosT = myPost
        ' Cleared last, after every shared array and setting is written, so the polling loop in
        ' ReadProjectFile ends only once the data is complete.
        myThreadRunning = False
    End Sub

    'writes the project information to a file
    Public Sub WriteProjectFile(fPath As String, Optional bSelectedOnly As Boolean = False)

        'set time interval for replotting
        Dim iRePlotInterval As Integer = 100

        Dim gTemp As GeometryEntity
        Dim k As Integer
        Dim j As Integer

        Dim myTimer As New Stopwatch
        myTimer.Start()

        ' With no path it returns before the progress form is shown.
        If fPath = "" Then Exit Sub

        frmProgress.Message = "Saving project ... %"
        ShowForm(frmProgress)

        ' FileOpen in Output mode creates the file or overwrites it; each PrintLine adds one line.
        Dim iFile As Integer = FreeFile()
        FileOpen(iFile, fPath, OpenMode.Output)

        PrintLine(iFile, "[Header]")
        PrintLine(iFile, "Sketch NC Project File")
        PrintLine(iFile, "")

        'Post info
        With PosT
            ' Flags are written as CLng of a Boolean, -1 for True and 0 for False, which the
            ' reader turns back with a nonzero test. The reader matches these keys by name, so
            ' their order may change.
            PrintLine(iFile, "[G-Code Settings]")
            PrintLine(iFile, " Decimals = " & .Decimals)
            PrintLine(iFile, " Three Axis Output = " & CLng(.ThreeAxisOutput))
            PrintLine(iFile, " Incremental Output = " & CLng(.IncrementalOutput))
            PrintLine(iFile, " Arc Center Absolute = " & CLng(.CenterAbsolute))
            PrintLine(iFile, " Arc Center As R = " & CLng(.CenterAsR))
            PrintLine(iFile, " Output Rapid as G00 = " & CLng(.RapidAsG00))
            PrintLine(iFile, " Fast Feed Rate = " & RegionalFormat(.FastFeedRate, pVF))
            PrintLine(iFile, " Block Numbering Style = " & .NumStyle)
            PrintLine(iFile, " Number Comment Blocks = " & CLng(.NumComments))
            PrintLine(iFile, " Number Start Block = " & .NumFirstBlock)
            PrintLine(iFile, " Number Block Increment = " & .NumBlockInc)
            PrintLine(iFile, " Number Max Digits = " & .NumMaxDigits)
            PrintLine(iFile, " Insert Spaces = " & CLng(.AddSpaces))
            PrintLine(iFile, " Cut Start Code = " & .CutStartCode)
            PrintLine(iFile, " Cut End Code = " & .CutEndCode)
            PrintLine(iFile, " G-Code Header = " & .GHeader)
            PrintLine(iFile, " G-Code Footer = " & .GFooter)
            PrintLine(iFile, " Tool Change Code = " & .ToolChangeCode)
            PrintLine(iFile, "")
        End With
        ' Every layer is written, even when bSelectedOnly is set. Cutting Feed Rate must stay the
        ' last key of each block, since the reader stores the layer when it reaches that key.
        For j = 0 To UBound(DXFLayers)
            PrintLine(iFile, "[Layer]")
            PrintLine(iFile, " Name = " & DXFLayers(j).Name)
            PrintLine(iFile, " Enabled = " & CLng(DXFLayers(j).Enable))
            ' Written as "&H" followed by Base10To16 of the color, called with 8; the reader
            ' parses this form with Val.
            PrintLine(iFile, " Color = &H" & Base10To16(DXFLayers(j).Color, 8))
            With DXFLayers(j).GSettings
                PrintLine(iFile, " Enable Z Step = " & CLng(.EnableZStep))
                PrintLine(iFile, " Z Level Machining = " & CLng(.ZLevelOutput))
                PrintLine(iFile, " Z Retract = " & RegionalFormat(.ZRetract, pVF))
                PrintLine(iFile, " Z Approach = " & RegionalFormat(.ZApproach, pVF))
                PrintLine(iFile, " Z Top Of Material = " & RegionalFormat(.ZTop, pVF))
                PrintLine(iFile, " Z Step Amount = " & RegionalFormat(.ZStep, pVF))
                PrintLine(iFile, " Z Final Depth = " & RegionalFormat(.ZDepth, pVF))
                PrintLine(iFile, " Drilling Op Code = " & .DrillingCode)
                PrintLine(iFile, " Plunge Feed Rate = " & RegionalFormat(.PlungeR, pVF))
                PrintLine(iFile, " Cutting Feed Rate = " & RegionalFormat(.FeedR, pVF))
                PrintLine(iFile, "")
            End With
        Next     'next layer 
        PrintLine(iFile, "[Work Zero]")
        PrintLine(iFile, " Work Zero X = " & RegionalFormat(WorkZeroPt.X, pVF))
        PrintLine(iFile, " Work Zero Y = " & RegionalFormat(WorkZeroPt.Y, pVF))
        PrintLine(iFile, "")
        PrintLine(iFile, "[Drawing]")
        Dim uBoundFile As Integer = UBound(gFile)
        ' Slot 0 of gFile is not written; the reader appends after the last filled slot, so the
        ' layout holds across a save and load.
        For k = 1 To uBoundFile
            If myTimer.ElapsedMilliseconds > iRePlotInterval Then
                ' Progress is the share of slots passed, such as k = 50 of 200 giving 25, and is
                ' set at most once per 100 ms.
                frmProgress.Value = CSng(Fix(k / UBound(gFile) * 100))
                myTimer.Restart()
            End If
            gTemp = gFile(k)
            ' Skips the entity only when bSelectedOnly is set and the entity is not selected;
            ' otherwise every entity is written.
            If Not ((Not bSelectedOnly) Or gTemp.Selected) Then Continue For
            ' Entity types other than Rapid, Feed, CWArc, CCWArc and Point are not written.
            Select Case gTemp.Type
                ' Rapid and Feed both become *LINE and read back as Feed. Z is added only when
                ' non-zero, so a flat line keeps two values.
                Case entType.Rapid, entType.Feed    'line
                    PrintLine(iFile, "*LINE")
                    PrintLine(iFile, "LAYER = " & DXFLayers(gTemp.Layer).Name)
                    PrintLine(iFile, "GROUP = " & CStr(gTemp.Group))
                    PrintLine(iFile, "COLOR = " & gTemp.Color)
                    If gTemp.StartPt.Z <> 0 Then
                        PrintLine(iFile, "START = " & Format(gTemp.StartPt.X, pVF) & ", " & Format(gTemp.StartPt.Y, pVF) & ", " & Format(gTemp.StartPt.Z, pVF))
                    Else
                        PrintLine(iFile, "START = " & Format(gTemp.StartPt.X, pVF) & ", " & Format(gTemp.StartPt.Y, pVF))
                    End If
                    If gTemp.EndPt.Z <> 0 Then
                        PrintLine(iFile, "END = " & Format(gTemp.EndPt.X, pVF) & ", " & Format(gTemp.EndPt.Y, pVF) & ", " & Format(gTemp.EndPt.Z, pVF))
                    Else
                        PrintLine(iFile, "END = " & Format(gTemp.EndPt.X, pVF) & ", " & Format(gTemp.EndPt.Y, pVF))
                    End If
                    PrintLine(iFile, "")
                ' Arcs keep only X and Y of start, end and center.
                Case entType.CWArc, entType.CCWArc      'arc
                    If gTemp.Type = entType.CWArc Then
                        PrintLine(iFile, "*ARC_CW")
                    Else
                        PrintLine(iFile, "*ARC_CCW")
                    End If
                    PrintLine(iFile, "LAYER = " & DXFLayers(gTemp.Layer).Name)
                    PrintLine(iFile, "GROUP = " & CStr(gTemp.Group))
                    PrintLine(iFile, "COLOR = " & gTemp.Color)
                    PrintLine(iFile, "START = " & Format(gTemp.StartPt.X, pVF) & ", " & Format(gTemp.StartPt.Y, pVF))
                    PrintLine(iFile, "END = " & Format(gTemp.EndPt.X, pVF) & ", " & Format(gTemp.EndPt.Y, pVF))
                    PrintLine(iFile, "CENTER = " & Format(gTemp.Center.X, pVF) & ", " & Format(gTemp.Center.Y, pVF))
                    PrintLine(iFile, "")
                ' A point writes only its start; the reader copies it to the end point.
                Case entType.Point      'point
                    PrintLine(iFile, "*POINT")
                    PrintLine(iFile, "LAYER = " & DXFLayers(gTemp.Layer).Name)
                    PrintLine(iFile, "GROUP = " & CStr(gTemp.Group))
                    PrintLine(iFile, "COLOR = " & gTemp.Color)
                    PrintLine(iFile, "START = " & Format(gTemp.StartPt.X, pVF) & ", " & Format(gTemp.StartPt.Y, pVF))
                    PrintLine(iFile, "")
            End Select
        Next
        ' The file is closed before the progress form and status bar are updated.
        FileClose(iFile)
        frmProgress.Value = 100
        frmProgress.Close()
        frmMain.SetStatusBarMessage("Project writing was successful")
    End Sub
End Module
