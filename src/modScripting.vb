' Runs user VBScript inside the drawing program on a ClearScript VBScriptEngine and supplies the
' word lists that go with it. ExecuteVBScript strips comments and blank lines with
' CleanupScriptCode, then rewrites host calls with TagScriptCodeUpdate and UpdateScriptLine, so
' that a bare command name such as Draw_Line becomes SNC.Draw_Line. It then runs the result on one
' engine kept in a module field across calls. ParseScriptAlpha cuts identifiers out for
' UpdateScriptLine, and SketchNCKeywords supplies the names that get the prefix. Script errors are
' logged to a file and shown in a message box, and any drawing or layer change becomes one undo
' step. Option Compare Text makes string = and <> comparisons here ignore case.
Option Compare Text

Imports System.IO
Imports Microsoft.ClearScript
Imports Microsoft.ClearScript.Windows


Module modScripting

    ''' <summary>
    ''' Created on the first script run and then kept, so later runs reuse the same engine and the
    ''' SNC and GEO objects already added to it.
    ''' </summary>
    Private myScript As VBScriptEngine
    ''' <summary>
    ''' Host object that scripts reach as SNC; UpdateScriptLine rewrites keyword names from
    ''' SketchNCKeywords into calls on it.
    ''' </summary>
    Private ScriptInterfaceObject As ClsVBScriptInterface
    ''' <summary>
    ''' Host object that scripts reach as GEO; no name is prefixed with GEO automatically, so
    ''' scripts write GEO. themselves.
    ''' </summary>
    Private ScriptGeometryObject As ClsGeometryObjects
    Private scrTagList() As String              'variable tag list for script window (temporary)


    ''' <summary>
    ''' Prepares and runs one script, then records any drawing change for undo. The text goes
    ''' through CleanupScriptCode first and TagScriptCodeUpdate second. An empty or whitespace-only
    ''' result returns before the engine is touched, so no engine is created and no undo step is
    ''' pushed. A script error does not propagate: it is caught, logged and shown to the user, and
    ''' the undo check after the Try block still runs.
    ''' </summary>
    Friend Sub ExecuteVBScript(ByVal VBScriptCode As String)
        'This is called by SketchNC
        ' A script is passed for execution
        '
        Dim sText As String = VBScriptCode
        ' Log of the most recent script error; each new error overwrites the previous contents.
        Dim sPath As String = myDataFolder & "\script_error.txt"

        If IsNothing(sText) Then sText = ""
        sText = CleanupScriptCode(sText)
        ' CleanupScriptCode has already turned each {n} into CR/LF, so the {n} split inside
        ' TagScriptCodeUpdate finds none and the whole script reaches UpdateScriptLine as one
        ' string.
        sText = TagScriptCodeUpdate(sText)
        If IsNothing(Replace(sText, vbCrLf, "")) Then Exit Sub
        If sText.Trim() = "" Then Exit Sub

        Try
            ' The engine and its two host objects are built only once and then reused, so
            ' variables a script defines at top level remain visible to later scripts.
            If IsNothing(myScript) Then
                ' Create a new instance of the VBScriptEngine class
                myScript = New VBScriptEngine()

                'Add host object to script environment
                ScriptInterfaceObject = New ClsVBScriptInterface()
                ' The names SNC and GEO are what rewritten scripts call, so renaming SNC here also
                ' means changing the SNC entry in SketchNCKeywords and the SNC. prefix written by
                ' UpdateScriptLine.
                myScript.AddHostObject("SNC", ScriptInterfaceObject)

                'Add geometry object interface to script environment
                ScriptGeometryObject = New ClsGeometryObjects()
                myScript.AddHostObject("GEO", ScriptGeometryObject)
            End If

            'Run the script
            myScript.DisableTypeRestriction = True
            ' A compile or runtime error in the script surfaces here as an exception, which skips
            ' the log cleanup below.
            myScript.Execute(sText)
            ' After a successful run, an old error log is deleted. A log last written 50 hours ago
            ' is removed; one written 10 hours ago is kept until a later successful run.
            If File.Exists(sPath) Then
                'only keep log file for a short time after error occurs
                If DateDiff(DateInterval.Hour, File.GetLastWriteTime(sPath), Now()) >= 48 Then File.Delete(sPath)
            End If
        Catch ex As Exception
            Dim sExMsg As String = ex.ToString
            Dim MySplit() As String          'array of split strings
            Dim iStr As Integer
            Dim iLen As Integer
            Dim iPtr As Integer
            Dim inum As Integer
            Dim value As String = ""
            Dim sMsg As String

            ' Removing CR lets a split on LF alone give one element per line, whether the
            ' exception text used CR/LF or LF.
            sExMsg = Replace(sExMsg, vbCr, "")

            MySplit = Split(sExMsg, vbLf)

            value = value & "Script error:  "
            ' The search starts at element 1, so the exception's first line is never taken as the
            ' marker. On the marker line, the next line becomes the error text and the line after
            ' that is parsed for the line number. If no line holds the marker, the message is just
            ' the Script error prefix.
            For iStr = 1 To UBound(MySplit)
                iLen = InStr(MySplit(iStr), "--- Script error")
                If iLen > 0 Then
                    value = value & MySplit(iStr + 1).Trim & ", "
                    iPtr = 1
                    ' GetDblValue reads a number from that line starting at position iPtr, here
                    ' its first character, and CInt turns it into the reported line number.
                    inum = CInt(GetDblValue(MySplit(iStr + 2), iPtr, True))
                    value = value & "Line " & inum
                    Exit For
                End If
            Next iStr

            ' The summary comes first, then the full exception text; the same text is written to
            ' the log file and shown in the message box.
            sMsg = value & vbCrLf & vbCrLf & ex.ToString() & vbCrLf & vbCrLf
            File.WriteAllText(sPath, sMsg)
            MsgBox(sMsg, vbExclamation, "SketchNC")
        End Try
        ' What the script changed, up to an error, is one undo step, as a command's is.
        If DrawingChanged() Or LayersChanged() Then
            PushToUndoStack(cmdType.CMD_INSERT_DRAWING)
            ' Or, not OrElse, calls both change checks every time. A script that changes neither
            ' the drawing nor the layers leaves the edit flag and the undo stack as they were.
            frmMain.SetEditFlag(True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the script with each unquoted apostrophe comment cut off, whitespace-only lines
    ''' dropped, and every kept line ending in CR/LF. The {n} and {t} escapes are expanded first, so
    ''' a {n} inside a string literal also splits the line there. Quote state restarts at each line,
    ''' and only the apostrophe form counts as a comment, so a Rem statement is kept. Example: "A =
    ''' 1 ' set{n}{n}B = 2" becomes "A = 1 " &amp; vbCrLf &amp; "B = 2" &amp; vbCrLf.
    ''' </summary>
    Function CleanupScriptCode(ByVal iString As String) As String
        Dim i As Integer
        Dim strout As String = ""
        Dim lineout As String
        Dim data As String
        Dim chr As String
        Dim sLists() As String
        Dim bInQuotes As Boolean
        'procedure:
        '     all comments are removed
        '     all lines separated by CR/LF
        '     empty lines are removed

        data = FixEOL(iString)
        data = Replace(data, "{n}", vbCrLf)
        data = Replace(data, "{t}", vbTab)
        sLists = Split(data, vbCrLf)
        For Each data In sLists
            bInQuotes = False
            lineout = ""
            For i = 1 To data.Length
                chr = Mid(data, i, 1)
                ' bInQuotes is True while inside a string literal. A doubled quote toggles it
                ' twice, so the state stays correct. Example: x = "it's" ' note keeps x = "it's"
                ' with its trailing space.
                If chr = """" Then
                    'leading quote - stop character filtering for lines until next quote
                    lineout = lineout & chr
                    If bInQuotes Then
                        bInQuotes = False
                    Else
                        bInQuotes = True
                    End If
                Else
                    ' An apostrophe outside quotes drops itself and the rest of this line; inside
                    ' quotes it is kept as text.
                    If chr = "'" Then
                        'start of comment section - just exit loop
                        If Not bInQuotes Then Exit For
                        lineout = lineout & chr
                    Else
                        lineout = lineout & chr
                    End If
                End If
            Next i
            'only add to list if non-empty line
            If lineout.Trim <> "" Then strout &= lineout & vbCrLf
        Next data

        ' A script made only of comments and blank lines comes back with no lines, which makes
        ' ExecuteVBScript return early.
        Return strout
    End Function

    ''' <summary>
    ''' Splits the text on {n}, runs each non-empty piece through UpdateScriptLine and ends it with
    ''' CR/LF; empty pieces add nothing, and {t} becomes a space first. Example:
    ''' "Draw_Line{n}{n}File_Save" gives "SNC.Draw_Line" &amp; vbCrLf &amp; "SNC.File_Save" &amp;
    ''' vbCrLf.
    ''' </summary>
    Private Function TagScriptCodeUpdate(ByVal iString As String) As String
        Dim data As String = iString
        Dim outstring As String = ""
        Dim sParts() As String

        data = Replace(data, "{t}", " ")
        sParts = Split(data, "{n}")
        For Each data In sParts
            If data <> "" Then data = UpdateScriptLine(data) & vbCrLf
            outstring &= data
        Next

        Return outstring

    End Function

    ''' <summary>
    ''' Walks the text one character at a time and copies it to the result, rewriting only
    ''' identifiers. A name found in SketchNCKeywords, in any case, is written in the list's
    ''' spelling with an SNC. prefix unless a dot comes just before it. A name beginning SV_ becomes
    ''' a SaveVar call. String literals and everything after an unquoted apostrophe are copied
    ''' unchanged. Example: "draw_line 1,2" becomes "SNC.Draw_Line  1,2".
    ''' </summary>
    Private Function UpdateScriptLine(ByVal iString As String) As String
        Dim value As String = ""
        Dim lastType As Integer = -1
        Dim i As Integer
        Dim ptr As Integer = 1
        Dim prevChr As String = ""
        Dim chr As String
        Dim sAlpha As String
        Dim keyList() As String
        Const alphaChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Const numChars As String = "0123456789"
        Dim bSNC_flag As Boolean = False
        Dim bInComment As Boolean = False
        '
        '   lastType / Character type
        '   -1 = invalid/unknown
        '    1 = numeric constant
        '    3 = parameter
        '    5 = text constant
        '    6 = comment (synchronized text)
        '
        '  -statement user parameter (variable)
        '
        keyList = SketchNCKeywords()
        If IsNothing(iString) Then Return ("")
        Do While ptr <= iString.Length
            ' At the start of an identifier, prevChr is the character just before the name, which
            ' is what the dot test below checks.
            If ptr > 1 Then prevChr = Mid(iString, ptr - 1, 1)
            chr = Mid(iString, ptr, 1)
            If bInComment Then
                'just copy rest of line as is
            Else
                ' A letter starts an identifier. ParseScriptAlpha moves ptr past its letters,
                ' digits and underscores, and both branches end with Continue Do, so the copy step
                ' at the bottom is skipped for the name.
                If InStr(1, alphaChars, chr.ToUpper, CompareMethod.Text) Then
                    sAlpha = ParseScriptAlpha(iString, ptr)
                    ' This is a linear, case-insensitive search. When nothing matches, i ends at
                    ' UBound + 1, which the next test relies on.
                    For i = 0 To UBound(keyList)
                        If sAlpha.ToUpper = keyList(i).ToUpper Then Exit For
                    Next i
                    If i <= UBound(keyList) Then
                        If lastType <> 3 Then lastType = 3 'parameter command
                        'add SNC. prefix for all but selected functions and handle consecutive SNC functions
                        If bSNC_flag = False Then
                            ' bSNC_flag stays set until the next word is consumed, whatever
                            ' lies between, so that keyword gets no prefix. Example: "SNC.
                            ' File_Save" stays as written even though the character before
                            ' File_Save is a space.
                            If keyList(i) = "SNC" Then
                                bSNC_flag = True
                            Else
                                ' A name right after a dot belongs to some other object, as in
                                ' obj.File_Save, and is left without a prefix.
                                If prevChr <> "." Then value = value & "SNC."
                            End If
                        End If
                        ' The list's spelling replaces the script's, so file_save is written as
                        ' File_Save.
                        value = value & keyList(i)
                        If bSNC_flag And keyList(i) <> "SNC" Then bSNC_flag = False
                        Continue Do
                    End If
                    ' Any other word clears the flag, so an SNC followed by a plain name does not
                    ' keep a later keyword from being prefixed.
                    bSNC_flag = False
                    'this is where variable name can be checked for SV_ prefix
                    If Left(sAlpha, 3).ToUpper = "SV_" Then
                        ' Example: SV_Total becomes SNC.SaveVar("Total"); the rest of the name
                        ' keeps the script's case.
                        sAlpha = "SNC.SaveVar(""" & Mid(sAlpha, 4) & """)"
                    End If
                    value = value & sAlpha
                    ' After a plain name lastType is 1, so a digit that follows gets no added
                    ' space.
                    If lastType <> 1 Then lastType = 1 'numeric constant
                    Continue Do
                End If
                If chr = """" Then
                    If lastType <> 5 Then lastType = 5 'text constant
                    value = value & """"
                    ptr = ptr + 1
                    ' Text up to the closing quote is copied as it is instead of going through the
                    ' keyword scan, so string literals reach the engine unchanged; the closing quote
                    ' is copied at the bottom of the loop ("" closes and reopens the literal).
                    i = InStr(ptr, iString, """")
                    ' With no closing quote, the rest of the text is copied as the literal's
                    ' content.
                    If i = 0 Then i = iString.Length + 1
                    value = value & Mid(iString, ptr, i - ptr)
                    ptr = i
                Else
                    ' Once bInComment is set it is never cleared, so every remaining character of
                    ' the string passed in, including any later lines, is copied without keyword
                    ' handling.
                    If chr = "'" Then
                        lastType = 6
                        bInComment = True
                    Else
                        If chr = " " Then
                            'skip over spaces
                        Else
                            ' A digit gets a leading space only when the last thing classified was
                            ' not type 1: at the very start of the text, after a keyword, or after
                            ' a string literal. Example: in "Draw_Point 5" the 5 gets an extra
                            ' space, but in "Draw_Point(5" the parenthesis sets type 1 first, so
                            ' the 5 does not.
                            If lastType <> 1 Then
                                lastType = 1 'numeric constant
                                'if number, preceded by 1 (signfies unary minus) add space
                                If InStr(1, numChars, chr, CompareMethod.Text) Then value = value & " "
                            End If
                        End If
                    End If
                End If
            End If
            ' Copies the current character on every path that did not Continue Do: spaces,
            ' symbols, digits, comment text and a literal's closing quote.
            value = value & Mid(iString, ptr, 1)
            ptr += 1
        Loop

        Return value

    End Function

    ''' <summary>
    ''' Returns the first run of letters, digits and underscores at or after iPtr, and leaves iPtr
    ''' on the first character after that run or one past the end. Characters before the run are
    ''' skipped. Example: ("  ab1 c", 1) returns "ab1" with iPtr at 6. An iPtr outside 1 to Len
    ''' returns at once with iPtr unchanged, and text with no such run returns with iPtr at Len + 1.
    ''' </summary>
    Function ParseScriptAlpha(ByVal iString As String, ByRef iPtr As Integer) As String
        'get sequence of alpha characters
        Dim sOut As String
        Dim sNext As String

        If iPtr < 1 Or iPtr > Len(iString) Then Return ""
        sOut = ""
        Do
            sNext = (Mid(iString, iPtr, 1))
            If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ_0123456789", sNext.ToUpper, CompareMethod.Text) Then
                sOut &= sNext
            Else
                ' Non-word characters are passed over until a run begins, and they end the run
                ' once it has begun.
                If sOut <> "" Then Exit Do
            End If
            iPtr += 1
        Loop Until iPtr > Len(iString)

        Return sOut
    End Function

    ''' <summary>
    ''' Names that UpdateScriptLine treats as host commands, which a script may call without the
    ''' SNC. prefix. A name missing here is passed through as written, so scripts must then add SNC.
    ''' themselves. bSortOrder goes to SortStringsByLength to choose the order; matching in
    ''' UpdateScriptLine does not depend on that order.
    ''' </summary>
    Function SketchNCKeywords(Optional ByVal bSortOrder As Boolean = False) As String()
        Dim sOut As String = ""
        sOut = sOut & "File_New,"
        sOut = sOut & "File_Open,"
        sOut = sOut & "File_Insert,"
        sOut = sOut & "File_Save,"
        sOut = sOut & "File_SaveAs,"
        sOut = sOut & "File_SaveSelectedAs,"
        sOut = sOut & "File_Print,"
        sOut = sOut & "Edit_Cut,"
        sOut = sOut & "Edit_Copy,"
        sOut = sOut & "Edit_Paste,"
        sOut = sOut & "Edit_Delete,"
        sOut = sOut & "Edit_Group,"
        sOut = sOut & "Edit_Ungroup,"
        sOut = sOut & "Edit_SelectAll,"
        sOut = sOut & "Edit_SelectChain,"
        sOut = sOut & "Edit_SelectLayer,"
        sOut = sOut & "Edit_SelectInsideProfile,"
        sOut = sOut & "Edit_SelectIntersecting,"
        sOut = sOut & "Edit_SelectOpenEnded,"
        sOut = sOut & "Edit_SelectByColor,"
        sOut = sOut & "Edit_SelectByIndex,"
        sOut = sOut & "Edit_SelectWindow,"
        sOut = sOut & "Edit_InvertSelection,"
        sOut = sOut & "Cleanup_HealGaps,"
        sOut = sOut & "Cleanup_JoinColinear,"
        sOut = sOut & "Cleanup_JoinCocircular,"
        sOut = sOut & "Cleanup_RemoveZeroLength,"
        sOut = sOut & "Cleanup_RemoveDuplicate,"
        sOut = sOut & "Cleanup_Chain,"
        sOut = sOut & "Draw_Point,"
        sOut = sOut & "Draw_PointAtCenter,"
        sOut = sOut & "Draw_PointAtEnd,"
        sOut = sOut & "Draw_PointsOnEntity,"
        sOut = sOut & "Draw_Line,"
        sOut = sOut & "Draw_LinePerpendicular,"
        sOut = sOut & "Draw_LineTangent,"
        sOut = sOut & "Draw_LineBisector,"
        sOut = sOut & "Draw_LineBestFit,"
        sOut = sOut & "Draw_Rectangle,"
        sOut = sOut & "Draw_Rectangle3Point,"
        sOut = sOut & "Draw_RectangleFromCenter,"
        sOut = sOut & "Draw_RectangleFromEnd,"
        sOut = sOut & "Draw_RectangleBounding,"
        sOut = sOut & "Draw_Polygon,"
        sOut = sOut & "Draw_StraightSlot,"
        sOut = sOut & "Draw_CircularSlot,"
        sOut = sOut & "Draw_DimLeader,"
        sOut = sOut & "Draw_DimHorizontal,"
        sOut = sOut & "Draw_DimVertical,"
        sOut = sOut & "Draw_DimParallel,"
        sOut = sOut & "Draw_DimRadius,"
        sOut = sOut & "Draw_DimDiameter,"
        sOut = sOut & "Draw_DimAngle,"
        sOut = sOut & "Draw_Circle,"
        sOut = sOut & "Draw_CircleDiameter,"
        sOut = sOut & "Draw_Circle3Point,"
        sOut = sOut & "Draw_CircleTangent2,"
        sOut = sOut & "Draw_CircleInsideProfile,"
        sOut = sOut & "Draw_EllipseFromCenter,"
        sOut = sOut & "Draw_EllipseFromCorner,"
        sOut = sOut & "Draw_ArcCW,"
        sOut = sOut & "Draw_ArcCW3Point,"
        sOut = sOut & "Draw_ArcCCW,"
        sOut = sOut & "Draw_ArcCCW3Point,"
        sOut = sOut & "Draw_ArcThroughPoints,"
        sOut = sOut & "Draw_Text,"
        sOut = sOut & "Draw_RasterFill,"
        sOut = sOut & "Draw_PocketToolpath,"
        sOut = sOut & "Draw_VCarveToolpath,"
        sOut = sOut & "Tools_ReverseChain,"
        sOut = sOut & "Tools_MoveChainStart,"
        sOut = sOut & "Tools_JoinEntities,"
        sOut = sOut & "Tools_FilletEntities,"
        sOut = sOut & "Tools_ExtendEntity,"
        sOut = sOut & "Tools_AdjustRadius,"
        sOut = sOut & "Tools_TrimEntity,"
        sOut = sOut & "Tools_SplitEntity,"
        sOut = sOut & "Tools_SplitAtMidPoint,"
        sOut = sOut & "Tools_BreakArcs,"
        sOut = sOut & "Tools_MovePoint,"
        sOut = sOut & "Tools_BooleanUnion,"
        sOut = sOut & "Tools_BooleanIntersection,"
        sOut = sOut & "Tools_BooleanDifference,"
        sOut = sOut & "Tools_UnifyChainDirection,"
        sOut = sOut & "Translate_Move,"
        sOut = sOut & "Translate_Copy,"
        sOut = sOut & "Translate_Offset,"
        sOut = sOut & "Translate_Mirror,"
        sOut = sOut & "Translate_Rotate,"
        sOut = sOut & "Translate_Scale,"
        sOut = sOut & "View_ZoomExtents,"
        sOut = sOut & "View_ZoomWindow,"
        sOut = sOut & "View_ZoomSelected,"
        sOut = sOut & "View_ZoomIn,"
        sOut = sOut & "View_ZoomOut,"
        sOut = sOut & "View_Pan,"
        sOut = sOut & "NC_FileNew,"
        sOut = sOut & "NC_FileSave,"
        sOut = sOut & "NC_FileSaveAs,"
        sOut = sOut & "NC_EditFind,"
        sOut = sOut & "NC_EditFindNext,"
        sOut = sOut & "NC_EditReplace,"
        sOut = sOut & "NC_EditCut,"
        sOut = sOut & "NC_EditCopy,"
        sOut = sOut & "NC_EditPaste,"
        sOut = sOut & "NC_FormatRenumber,"
        sOut = sOut & "NC_FormatAddSpaces,"
        sOut = sOut & "NC_FormatRemoveSpaces,"
        sOut = sOut & "NC_FormatAllCaps,"
        sOut = sOut & "NC_FormatRemoveComments,"
        sOut = sOut & "NC_GCodeSettings,"
        sOut = sOut & "NC_GCodeConvertAll,"
        sOut = sOut & "NC_GCodeConvertActiveLayer,"
        sOut = sOut & "NC_GCodeConvertSelected,"
        sOut = sOut & "File_Exists,"
        sOut = sOut & "File_Size,"
        sOut = sOut & "File_Read,"
        sOut = sOut & "File_Write,"
        sOut = sOut & "File_Append,"
        sOut = sOut & "File_AppendLine,"
        sOut = sOut & "File_AddToLog,"
        sOut = sOut & "File_GetList,"
        sOut = sOut & "File_List,"
        sOut = sOut & "File_SortList,"
        sOut = sOut & "File_Copy,"
        sOut = sOut & "File_Move,"
        sOut = sOut & "File_Rename,"
        sOut = sOut & "File_Delete,"
        sOut = sOut & "File_GetPath,"
        sOut = sOut & "File_GetName,"
        sOut = sOut & "File_GetExt,"
        sOut = sOut & "File_RemoveExt,"
        sOut = sOut & "File_NameFromDate,"
        sOut = sOut & "Folder_Exists,"
        sOut = sOut & "Folder_Create,"
        sOut = sOut & "Folder_Cleanup,"
        sOut = sOut & "SaveVar,"
        sOut = sOut & "RegSetting,"
        sOut = sOut & "RegValue,"
        sOut = sOut & "ComputerName,"
        sOut = sOut & "HDDFreeSpace,"
        sOut = sOut & "AppVersion,"
        sOut = sOut & "ApplicationPath,"
        sOut = sOut & "Bit,"
        sOut = sOut & "Bool,"
        sOut = sOut & "InvBool,"
        sOut = sOut & "ValueFormat,"
        sOut = sOut & "ByteFormat,"
        sOut = sOut & "StrVal,"
        sOut = sOut & "ParseVal,"
        sOut = sOut & "ShellExecute,"
        sOut = sOut & "SplitItem,"
        sOut = sOut & "SplitItemCount,"
        sOut = sOut & "PadString,"
        sOut = sOut & "PadStringAfter,"
        sOut = sOut & "PadStringBefore,"
        sOut = sOut & "CenterString,"
        sOut = sOut & "SecondsToTime,"
        sOut = sOut & "TimeToSeconds,"
        sOut = sOut & "TimeOfDay,"
        sOut = sOut & "CurrentDate,"
        sOut = sOut & "CurrentTime,"
        sOut = sOut & "FormatTime,"
        sOut = sOut & "DayOfWeek,"
        sOut = sOut & "DecimalToHex,"
        sOut = sOut & "Base10To16,"
        sOut = sOut & "HexToDecimal,"
        sOut = sOut & "Base16To10,"
        sOut = sOut & "DecimalToOctal,"
        sOut = sOut & "Base10To8,"
        sOut = sOut & "OctalToDecimal,"
        sOut = sOut & "Base8To10,"
        sOut = sOut & "SnapVal,"
        sOut = sOut & "StatsAverage,"
        sOut = sOut & "StatsStdDev,"
        sOut = sOut & "StatsRMS,"
        sOut = sOut & "StatsMedian,"
        sOut = sOut & "StatsMode,"
        sOut = sOut & "StatsMin,"
        sOut = sOut & "StatsMax,"
        sOut = sOut & "StatsRange,"
        sOut = sOut & "TimerStart,"
        sOut = sOut & "TimerStop,"
        sOut = sOut & "TimerPause,"
        sOut = sOut & "TimerResume,"
        sOut = sOut & "TimerIsRunning,"
        sOut = sOut & "TimerIsPaused,"
        sOut = sOut & "TimerValue,"
        ' SNC comes last with no trailing comma, so Split yields no empty entry. UpdateScriptLine
        ' treats this entry specially instead of prefixing it.
        sOut = sOut & "SNC"

        Dim slist() As String = Split(sOut, ",")

        SortStringsByLength(slist, bSortOrder)

        Return slist
    End Function

    ''' <summary>
    ''' Returns the VBScript string constant names, split from one comma list and ordered by
    ''' SortStringsByLength with False.
    ''' </summary>
    Function VBLanguageConstants() As String()
        Dim sOut As String = ""
        sOut = sOut & "vbCrLf,vbCr,vbLf,vbNewLine,vbNullChar,vbNullString,vbObjectError,vbTab,vbBack,vbFormFeed,vbVerticalTab"
        Dim slist() As String = Split(sOut, ",")
        SortStringsByLength(slist, False)

        Return slist
    End Function

    ''' <summary>
    ''' Returns VBScript keywords and built-in function names, ordered by SortStringsByLength with
    ''' False. Every fragment but the last ends with a comma, so each element after Split is a word.
    ''' </summary>
    Function VBScriptKeywords() As String()
        Dim sOut As String = ""

        sOut = sOut & "FormatCurrency,FormatDateTime,FormatPercent,FormatNumber,WeekdayName,DateSerial,StrReverse,TimeSerial,CreateObject,DateValue,GetLocale,"
        sOut = sOut & "GetObject,IsNumeric,MonthName,SetLocale,TimeValue,Randomize,DateDiff,DatePart,Function,Inputbox,InStrRev,IsObject,TypeName,UnEscape,"
        sOut = sOut & "Explicit,Property,DateAdd,IsArray,IsEmpty,Replace,StrComp,VarType,Weekday,Nothing,Preserve,Escape,Filter,GetRef,IsDate,IsNull,LBound,"
        sOut = sOut & "Minute,MsgBox,Second,Select,String,UBound,Option,ElseIf,Array,CBool,CByte,CDate,InStr,LCase,LTrim,RTrim,Month,Right,Round,Space,Split,"
        sOut = sOut & "Timer,UCase,Const,Empty,False,ReDim,While,Until,CCur,Case,CDbl,CInt,CLng,CSng,CStr,Date,Eval,Hour,Join,Left,Trim,Time,Year,Call,Loop,"
        sOut = sOut & "Each,Exit,Next,Step,Then,Else,With,True,Null,Abs,And,Asc,Atn,Dim,Chr,Cos,Day,Dir,End,Exp,Hex,Int,Fix,Len,Log,Mid,Not,Now,Oct,Rnd,Sgn,"
        sOut = sOut & "Sin,Sqr,Tan,For,Rem,Set,Sub,Val,Do,If,In,Or,To"

        Dim slist() As String = Split(sOut, ",")
        SortStringsByLength(slist, False)

        Return slist
    End Function

    ''' <summary>
    ''' Returns host function signatures such as File_Open(filepath), one per element, with square
    ''' brackets marking an optional argument. Entries are separated by a bar because the parameter
    ''' lists themselves contain commas.
    ''' </summary>
    Function SketchNCFunctionList() As String()
        'list of functions supported in SketchNC interface
        '
        Dim sOut As String = ""
        Dim slist() As String
        Dim sDefaultList() As String

        sOut = sOut & "File_New|"
        sOut = sOut & "File_Open(filepath)|"
        sOut = sOut & "File_Insert(filepath)|"
        sOut = sOut & "File_Save|"
        sOut = sOut & "File_SaveAs(filepath)|"
        sOut = sOut & "File_SaveSelectedAs(filepath)|"
        sOut = sOut & "File_Print|"
        sOut = sOut & "Edit_Cut|"
        sOut = sOut & "Edit_Copy|"
        sOut = sOut & "Edit_Paste|"
        sOut = sOut & "Edit_Delete|"
        sOut = sOut & "Edit_Group|"
        sOut = sOut & "Edit_Ungroup|"
        sOut = sOut & "Edit_SelectAll|"
        sOut = sOut & "Edit_SelectChain|"
        sOut = sOut & "Edit_SelectLayer|"
        sOut = sOut & "Edit_SelectInsideProfile|"
        sOut = sOut & "Edit_SelectIntersecting|"
        sOut = sOut & "Edit_SelectOpenEnded|"
        sOut = sOut & "Edit_SelectByColor|"
        sOut = sOut & "Edit_SelectByIndex|"
        sOut = sOut & "Edit_SelectWindow|"
        sOut = sOut & "Edit_InvertSelection|"
        sOut = sOut & "Cleanup_HealGaps|"
        sOut = sOut & "Cleanup_JoinColinear|"
        sOut = sOut & "Cleanup_JoinCocircular|"
        sOut = sOut & "Cleanup_RemoveZeroLength|"
        sOut = sOut & "Cleanup_RemoveDuplicate|"
        sOut = sOut & "Cleanup_Chain|"
        sOut = sOut & "Draw_Point|"
        sOut = sOut & "Draw_PointAtCenter|"
        sOut = sOut & "Draw_PointAtEnd|"
        sOut = sOut & "Draw_PointsOnEntity|"
        sOut = sOut & "Draw_Line|"
        sOut = sOut & "Draw_LinePerpendicular|"
        sOut = sOut & "Draw_LineTangent|"
        sOut = sOut & "Draw_LineBisector|"
        sOut = sOut & "Draw_LineBestFit|"
        sOut = sOut & "Draw_Rectangle|"
        sOut = sOut & "Draw_Rectangle3Point|"
        sOut = sOut & "Draw_RectangleFromCenter|"
        sOut = sOut & "Draw_RectangleFromEnd|"
        sOut = sOut & "Draw_RectangleBounding|"
        sOut = sOut & "Draw_Polygon|"
        sOut = sOut & "Draw_StraightSlot|"
        sOut = sOut & "Draw_CircularSlot|"
        sOut = sOut & "Draw_DimLeader|"
        sOut = sOut & "Draw_DimHorizontal|"
        sOut = sOut & "Draw_DimVertical|"
        sOut = sOut & "Draw_DimParallel|"
        sOut = sOut & "Draw_DimRadius|"
        sOut = sOut & "Draw_DimDiameter|"
        sOut = sOut & "Draw_DimAngle|"
        sOut = sOut & "Draw_Circle|"
        sOut = sOut & "Draw_CircleDiameter|"
        sOut = sOut & "Draw_Circle3Point|"
        sOut = sOut & "Draw_CircleTangent2|"
        sOut = sOut & "Draw_CircleInsideProfile|"
        sOut = sOut & "Draw_EllipseFromCenter|"
        sOut = sOut & "Draw_EllipseFromCorner|"
        sOut = sOut & "Draw_ArcCW|"
        sOut = sOut & "Draw_ArcCW3Point|"
        sOut = sOut & "Draw_ArcCCW|"
        sOut = sOut & "Draw_ArcCCW3Point|"
        sOut = sOut & "Draw_ArcThroughPoints|"
        sOut = sOut & "Draw_Text|"
        sOut = sOut & "Draw_RasterFill|"
        sOut = sOut & "Draw_PocketToolpath|"
        sOut = sOut & "Draw_VCarveToolpath|"
        sOut = sOut & "Tools_ReverseChain|"
        sOut = sOut & "Tools_MoveChainStart|"
        sOut = sOut & "Tools_JoinEntities|"
        sOut = sOut & "Tools_FilletEntities|"
        sOut = sOut & "Tools_ExtendEntity|"
        sOut = sOut & "Tools_AdjustRadius|"
        sOut = sOut & "Tools_TrimEntity|"
        sOut = sOut & "Tools_SplitEntity|"
        sOut = sOut & "Tools_SplitAtMidPoint|"
        sOut = sOut & "Tools_BreakArcs|"
        sOut = sOut & "Tools_MovePoint|"
        sOut = sOut & "Tools_BooleanUnion|"
        sOut = sOut & "Tools_BooleanIntersection|"
        sOut = sOut & "Tools_BooleanDifference|"
        sOut = sOut & "Tools_UnifyChainDirection|"
        sOut = sOut & "Translate_Move|"
        sOut = sOut & "Translate_Copy|"
        sOut = sOut & "Translate_Offset|"
        sOut = sOut & "Translate_Mirror|"
        sOut = sOut & "Translate_Rotate|"
        sOut = sOut & "Translate_Scale|"
        sOut = sOut & "View_ZoomExtents|"
        sOut = sOut & "View_ZoomWindow|"
        sOut = sOut & "View_ZoomSelected|"
        sOut = sOut & "View_ZoomIn|"
        sOut = sOut & "View_ZoomOut|"
        sOut = sOut & "View_Pan|"
        sOut = sOut & "NC_FileNew|"
        sOut = sOut & "NC_FileSave|"
        sOut = sOut & "NC_FileSaveAs|"
        sOut = sOut & "NC_EditFind|"
        sOut = sOut & "NC_EditFindNext|"
        sOut = sOut & "NC_EditReplace|"
        sOut = sOut & "NC_EditCut|"
        sOut = sOut & "NC_EditCopy|"
        sOut = sOut & "NC_EditPaste|"
        sOut = sOut & "NC_FormatRenumber|"
        sOut = sOut & "NC_FormatAddSpaces|"
        sOut = sOut & "NC_FormatRemoveSpaces|"
        sOut = sOut & "NC_FormatAllCaps|"
        sOut = sOut & "NC_FormatRemoveComments|"
        sOut = sOut & "NC_GCodeSettings|"
        sOut = sOut & "NC_GCodeConvertAll|"
        sOut = sOut & "NC_GCodeConvertActiveLayer|"
        sOut = sOut & "NC_GCodeConvertSelected|"

        sOut = sOut & "ApplicationPath|"
        sOut = sOut & "AppVersion|"
        sOut = sOut & "Base8To10(value)|"
        sOut = sOut & "Base10To8(value,length)|"
        sOut = sOut & "Base10To16(value,length)|"
        sOut = sOut & "Base16To10(hexstring)|"
        sOut = sOut & "Bit(value,bitnumber)|"
        sOut = sOut & "Bool(value)|"
        sOut = sOut & "ByteFormat(value)|"
        sOut = sOut & "CenterString(string,length,padchar)|"
        sOut = sOut & "ComputerName|"
        sOut = sOut & "CurrentDate|"
        sOut = sOut & "CurrentTime|"
        sOut = sOut & "DayOfWeek|"
        sOut = sOut & "DecimalToHex(value,length)|"
        sOut = sOut & "DecimalToOctal(value,length)|"
        sOut = sOut & "File_AddToLog(filepath,messagestring)|"
        sOut = sOut & "File_Append(filepath,filedata)|"
        sOut = sOut & "File_AppendLine(filepath,filedata)|"
        sOut = sOut & "File_Copy(sourcepath,destpath)|"
        sOut = sOut & "File_Delete(filepath)|"
        sOut = sOut & "File_Exists(filepath)|"
        sOut = sOut & "File_GetExt(filepath)|"
        sOut = sOut & "File_GetList(folderpath,filterstring)|"
        sOut = sOut & "File_GetName(filepath)|"
        sOut = sOut & "File_GetPath(filepath)|"
        sOut = sOut & "File_List(index)|"
        sOut = sOut & "File_Move(sourcepath,destpath)|"
        sOut = sOut & "File_NameFromDate|"
        sOut = sOut & "File_Read(filepath)|"
        sOut = sOut & "File_RemoveExt(filepath)|"
        sOut = sOut & "File_Rename(sourcefile,destfile)|"
        sOut = sOut & "File_Size(filepath)|"
        sOut = sOut & "File_SortList|"
        sOut = sOut & "File_Write(filepath,filedata)|"
        sOut = sOut & "Folder_Cleanup(folderpath,filterstring,maxfiles)|"
        sOut = sOut & "Folder_Create(folderpath)|"
        sOut = sOut & "Folder_Exists(folderpath)|"
        sOut = sOut & "FormatTime(time,as24hour)|"
        sOut = sOut & "HDDFreeSpace|"
        sOut = sOut & "HexToDecimal(hexstring)|"
        sOut = sOut & "InvBool(value)|"
        sOut = sOut & "OctalToDecimal(value)|"
        sOut = sOut & "PadString(string,length,padchar)|"
        sOut = sOut & "PadStringAfter(string,length,padchar)|"
        sOut = sOut & "PadStringBefore(string,length,padchar)|"
        sOut = sOut & "ParseVal(valuestring,iptr)|"
        sOut = sOut & "RegSetting(appname,keyname,valuename)|"
        sOut = sOut & "RegValue(keyname,valuename,value)|"
        sOut = sOut & "SaveVar(varname)|"
        sOut = sOut & "SecondsToTime(value)|"
        sOut = sOut & "Setting(settingname)|"
        sOut = sOut & "ShellExecute(pathstring,[arguments])|"
        sOut = sOut & "SnapVal(value,increment)|"
        sOut = sOut & "SplitItem(string,delimiter,index)|"
        sOut = sOut & "SplitItemCount(string,delimeter)|"
        sOut = sOut & "StatsAverage(liststring)|"
        sOut = sOut & "StatsMax(liststring)|"
        sOut = sOut & "StatsMedian(liststring)|"
        sOut = sOut & "StatsMin(liststring)|"
        sOut = sOut & "StatsMode(liststring)|"
        sOut = sOut & "StatsRange(liststring)|"
        sOut = sOut & "StatsRMS(liststring)|"
        sOut = sOut & "StatsStdDev(liststring)|"
        sOut = sOut & "StrVal(string)|"
        sOut = sOut & "TimeOfDay|"
        sOut = sOut & "TimerIsPaused(index)|"
        sOut = sOut & "TimerIsRunning(index)|"
        sOut = sOut & "TimerPause(index)|"
        sOut = sOut & "TimerResume(index)|"
        sOut = sOut & "TimerStart(index)|"
        sOut = sOut & "TimerStop(index)|"
        sOut = sOut & "TimerValue(index)|"
        sOut = sOut & "TimeToSeconds(timestring)|"
        sOut = sOut & "ValueFormat(value,formatstring)"

        slist = Split(sOut, "|")
        ' ReDim with slist.Length makes Length + 1 slots and CopyTo starts at index 1, so slot 0
        ' begins as Nothing. With 3 entries the array has 4 slots, 1 to 3 filled, before
        ' SortStringArray reorders it.
        ReDim sDefaultList(slist.Length)
        slist.CopyTo(sDefaultList, 1)

        SortStringArray(sDefaultList, True)

        Return sDefaultList
    End Function
End Module
