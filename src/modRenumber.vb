' Renumbers the N block numbers of a program held in a RichTextBox and rewrites GOTO targets to
' match. RenumberFile makes three passes over temporary text files. The first pass collects each
' distinct number that follows a GOTO into the module-level RefList. The second writes each line
' with a new, removed or unchanged block number and records in RefList the new number given to
' each referenced block. The third replaces the first GOTO target on each line with its mapped
' number, so RefList must be filled by the earlier passes before it is read.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms

Module modRenumber

    ''' <summary>
    ''' One old-to-new block mapping; both fields are strings but are compared with and assigned
    ''' from integers, which Option Strict Off allows through implicit conversion.
    ''' </summary>
    Structure RenumType
        Dim OldBlockNum As String
        Dim NewBlockNum As String
    End Structure
    ''' <summary>
    ''' Slot 0 is never used: every lookup runs from 1 to UBound, and RenumberFile resets the array
    ''' to that single empty slot on each call.
    ''' </summary>
    Private RefList() As RenumType

    ''' <summary>
    ''' RStyle 0 strips numbers from unreferenced lines and keeps referenced ones; 1 numbers every
    ''' line, blanks included; 2 numbers all but unreferenced blank or comment-only lines; 3 numbers
    ''' only referenced lines; 4 numbers only lines that already carry a block number.
    ''' </summary>
    Public Sub RenumberFile(ByVal iRTB As System.Windows.Forms.RichTextBox,
                            ByVal StartBlock As Integer, ByVal BlockInc As Integer, ByVal MaxDigits As Integer,
                            ByVal RStyle As Integer, ByVal AddSpc As Boolean)
        Dim OutFil1 As Integer = 0
        Dim OutFil As Integer = 0
        Dim OutTempFile As String = ""

        Dim iStr As String
        Dim xStr As String
        Dim tStr As String
        Dim ast As String = ""
        Dim cast As String = ""
        Dim newnum As String
        Dim iblock As Integer
        Dim MaxBlk As Integer
        Dim i As Integer
        Dim k As Integer
        Dim FoundBlock As Boolean
        Dim PrCount As Integer
        Dim InTempFile As String
        Dim OutTempFile2 As String = ""
        Dim LastZ As Integer
        Dim GotoPos As Integer
        Dim BlkLen As Integer
        Dim Prefix As String
        Dim Sufix As String

        If Plotting Then Exit Sub

        If StartBlock = 0 Then StartBlock = 1
        If BlockInc = 0 Then BlockInc = 1
        If MaxDigits > 6 Then MaxDigits = 6
        If MaxDigits < 2 Then MaxDigits = 2
        ' MaxDigits is clamped to 2..6, so MaxBlk lies between 100 and 1000000 and is the first
        ' value a new number may not reach.
        MaxBlk = Math.Pow(10, MaxDigits)

        ReDim RefList(0)

        InTempFile = Path.GetTempFileName
        ' Saving as plain text makes each line of the control one line of the temp file, which all
        ' three passes read back.
        iRTB.SaveFile(InTempFile, System.Windows.Forms.RichTextBoxStreamType.PlainText)
        For Each iStr In IO.File.ReadAllLines(InTempFile, System.Text.Encoding.Default)
            tStr = iStr
            ' Searching the cleaned line means spaces are gone and leading zeros are stripped, so
            ' "goto 020" is read as GOTO20 and records 20, while a GOTO inside a parenthesised
            ' comment is ignored.
            xStr = CleanupSearchBlock(tStr)
            k = InStr(xStr, "GOTO", CompareMethod.Text)
            If k > 0 Then
                k += 4
                If k <= Len(xStr) Then
                    If (DigitsOnly(Mid(xStr, k, 1))) Then
                        iblock = GetValue(xStr, k)
                        AddToList(iblock)

                    End If
                End If
            End If
            PrCount += 1
            ' DoEvents keeps the form responsive and gives the user a chance to set
            ' CancelOperation, which is checked right after.
            If PrCount Mod 200 = 0 Then Application.DoEvents()
            If CancelOperation Then GoTo Finish
        Next iStr

        OutFil1 = FreeFile()
        OutTempFile = Path.GetTempFileName
        FileOpen(OutFil1, OutTempFile, OpenMode.Output)
        ' k holds the next new block number to hand out.
        k = StartBlock
        For Each iStr In IO.File.ReadAllLines(InTempFile, System.Text.Encoding.Default)
            tStr = iStr
            xStr = CleanupSearchBlock(tStr)
            ' True when the line holds nothing but whitespace, a leading slash with digits, and
            ' parenthesised comments.
            Dim blkFound As Boolean = (CleanupSearchBlock(iStr) = "")
            iblock = GetBlockNumber(xStr)
            FoundBlock = False
            If iblock >= 0 Then
                For i = 1 To UBound(RefList)
                    If RefList(i).OldBlockNum = iblock Then
                        ' The referenced block is given the number this line is about to receive;
                        ' the list holds no duplicates, so the first match is the only one.
                        RefList(i).NewBlockNum = k
                        FoundBlock = True
                        Exit For
                    End If
                Next i
            End If
            If RStyle > 0 Then
                cast = RemoveBlockNumbers(iStr)

                If FoundBlock = False And RStyle = 2 Then
                    If Trim(cast) = "" Then
                        ast = ""
                        ' Jumping straight to WriteLine skips the increment below, so skipped
                        ' lines do not use up a number.
                        GoTo WriteLine
                    End If

                    If blkFound Then
                        'Comment line - don't change it.
                        ast = cast
                        GoTo WriteLine
                    End If
                End If

                'leave non-referenced block numbers alone
                If RStyle = 3 And FoundBlock = False Then
                    ast = iStr
                    GoTo WriteLine
                End If

                'leave lines without a block number alone
                If RStyle = 4 And iblock < 0 Then
                    ast = iStr
                    GoTo WriteLine
                End If

                ast = cast
                newnum = "N" & VB.Format(k, "#####0")
                If AddSpc Then newnum = newnum & " "

                ' A block-delete prefix stays in front: with k=30, cast "/1G01X5" becomes
                ' "/1N30G01X5", or "/1 N30 G01X5" when AddSpc is set.
                If Left(ast, 1) = "/" Then
                    If AddSpc Then
                        ast = Mid(ast, 2)
                        ast = "/" & GetLeadingValues(ast) & " " & newnum & LTrim(RemoveLeadingValues(ast))
                    Else
                        ast = Mid(ast, 2)
                        ast = "/" & GetLeadingValues(ast) & newnum & LTrim(RemoveLeadingValues(ast))
                    End If
                Else
                    ast = newnum & ast
                End If

                k += BlockInc
                ' With MaxDigits 3, StartBlock 10 and BlockInc 10, numbering runs up to 990, then
                ' 1000 reaches MaxBlk and the next line gets N10 again.
                If k >= MaxBlk Then k = StartBlock
            Else
                ' RStyle 0 keeps referenced lines intact, so their old numbers still match the
                ' GOTO targets, which the third pass leaves alone in this style.
                If FoundBlock = False Then
                    ast = RemoveBlockNumbers(iStr)
                Else
                    ast = iStr
                End If
            End If
WriteLine:
            PrintLine(OutFil1, ast)
            PrCount += 1
            If PrCount Mod 50 = 0 Then Application.DoEvents()
            If CancelOperation Then GoTo Finish
        Next iStr
        FileClose(OutFil1)

        OutFil = FreeFile()
        OutTempFile2 = Path.GetTempFileName
        FileOpen(OutFil, OutTempFile2, OpenMode.Output)
        ' The third pass reads the second pass's output, so block numbers are already new and only
        ' GOTO targets remain to be mapped.
        For Each iStr In IO.File.ReadAllLines(OutTempFile, System.Text.Encoding.Default)
            tStr = iStr
            xStr = CleanupSearchBlock(iStr)
            If RStyle = 0 Then
                ast = iStr
            Else    'Update references to blocknumbers
                ' The raw line is searched here, so only the first GOTO on a line is rewritten,
                ' wherever it sits.
                GotoPos = InStr(1, UCase(iStr), "GOTO", 1)
                If GotoPos > 0 Then
                    GotoPos += 4
                    ' Skips the spaces between GOTO and its number; stops at the end of the line
                    ' if only spaces follow.
                    Do Until (Mid(iStr, GotoPos, 1) <> " " Or GotoPos > Len(iStr)) : GotoPos += 1 : Loop
                    LastZ = GotoPos
                    If LastZ <= Len(iStr) Then
                        If (DigitsOnly(Mid(iStr, LastZ, 1))) Then
                            'get block number
                            iblock = GetValue(iStr, LastZ)
                            BlkLen = GotoPos
                            Do While BlkLen <= Len(iStr) AndAlso DigitsOnly(Mid(iStr, BlkLen, 1)) : BlkLen += 1 : Loop
                            ' For "GOTO 20X", GotoPos is 6 and the digit scan stops at 8, so
                            ' BlkLen becomes 1; the suffix length 8-6-1 then picks up just "X".
                            BlkLen = BlkLen - GotoPos - 1
                            'find its new block number
                            For i = 1 To UBound(RefList)
                                ' A target with no mapping keeps its old value.
                                If RefList(i).OldBlockNum = iblock Then
                                    iblock = RefList(i).NewBlockNum
                                    Exit For
                                End If
                            Next i

                            'reconstruct the line
                            'Get everything in front of the block number
                            Prefix = Left(iStr, GotoPos - 1)
                            'Get everything behind the block number
                            If GotoPos > Len(iStr) Then
                                Sufix = ""
                            Else
                                Sufix = Right(iStr, Len(iStr) - GotoPos - BlkLen)
                            End If

                            Print(OutFil, Prefix)
                            ' The "#####0" format drops leading zeros, so an unmapped "GOTO 020"
                            ' is still written back as "GOTO 20".
                            Print(OutFil, VB.Format(iblock, "#####0"))
                            PrintLine(OutFil, Sufix)

                            ' The line was already written piecewise above, so the PrintLine below
                            ' must be skipped.
                            GoTo NextLine
                        End If
                    End If
                End If

                ast = iStr
            End If
            PrintLine(OutFil, ast)
NextLine:
            PrCount += 1
            If PrCount Mod 50 = 0 Then Application.DoEvents()
            If CancelOperation Then Exit For
        Next iStr
Finish:
        FileClose(OutFil)

        If CancelOperation = False Then
            ' The control's text is replaced only when no cancel occurred; a cancelled run leaves
            ' the original program untouched.
            iRTB.LoadFile(OutTempFile2, System.Windows.Forms.RichTextBoxStreamType.PlainText)
            ColorizeProgram(iRTB)
        End If
        ' Temp files are removed whether or not the run was cancelled.
        If InTempFile <> "" And IO.File.Exists(InTempFile) Then Kill(InTempFile)
        If OutTempFile <> "" And IO.File.Exists(OutTempFile) Then Kill(OutTempFile)
        If OutTempFile2 <> "" And IO.File.Exists(OutTempFile2) Then Kill(OutTempFile2)

    End Sub

    ''' <summary>
    ''' Linear search; when nothing matches, the For loop leaves i at UBound+1, which is the test
    ''' for appending a new entry.
    ''' </summary>
    Private Sub AddToList(ByVal blNum As Integer)
        Dim i As Integer
        Dim NewInd As Integer

        For i = 1 To UBound(RefList)
            If RefList(i).OldBlockNum = blNum Then Exit For
        Next i

        If i > UBound(RefList) Then

            NewInd = UBound(RefList) + 1
            ReDim Preserve RefList(NewInd)
            RefList(NewInd).OldBlockNum = blNum

        End If


    End Sub


#Region "Text functions"

    Public Function CleanupSearchBlock(ByVal ast As String) As String
        'Removes excess spaces, all characters with ascii values
        '<33 are removed, remove all comments too.

        'The value of the block number, eg "N020" compares as "N20"
        'so those zeroes need to be removed during searches.

        Dim xt As String = ""
        Dim tt As String
        Dim lelast As String = ""
        Dim ll As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim ast2 As String
        Dim inRemark As Boolean
        Dim inSlash As Boolean
        Dim inWord As Boolean
        Dim spos As Long

        'Uppercase and remove all extraneous whitespace and comments
        tt = UCase(ast)
        ' First loop: outside comments, drops control characters and spaces, and drops a slash
        ' that comes before any kept character along with the digits that follow it; everything
        ' inside parentheses is dropped too. For example, "/1 N020 G01 X(HOME) Y5" becomes
        ' "N020G01XY5".
        spos = 1
        Do While spos <= Len(tt)
            ll = Mid(tt, spos, 1)
            If inRemark = False Then
                If VB.AscW(ll) < 33 Then ll = ""
                'replace slash and digits following with nothing
                If inSlash = True Then
                    If ll >= "0" And ll <= "9" Then
                        ll = ""
                    Else
                        inSlash = False
                    End If
                End If
                If ll = "/" And xt = "" Then
                    ll = ""
                    inSlash = True
                End If
            End If
            ' p1 counts opening and p2 closing parentheses, so nested comments such as "(A(B)C)"
            ' end only at the matching outer bracket.
            If ll = "(" Then
                If inRemark = False Then
                    p1 = 1
                    p2 = 0
                    inRemark = True
                Else
                    p1 = p1 + 1
                End If
            End If
            spos += 1


            If inRemark = True Then
                If ll = ")" Then
                    p2 = p2 + 1
                    If p2 = p1 Then inRemark = False
                End If
            Else
                xt = xt + ll
            End If
        Loop

        'Remove leading zeroes to numbers in "word" values
        spos = 1
        ' Second loop: a number right after a letter or a colon has its leading zeros removed.
        Do While spos <= Len(xt)
            ll = Mid(xt, spos, 1)
            If Left(ll, 1) >= "0" And Left(ll, 1) <= "9" And inWord Then
                ast2 = GetValueAsString(xt, spos)
                spos -= 1
                p1 = 1
                ' The scan stops one character short of the end, so at least one digit survives:
                ' "020" gives "20" and "000" gives "0".
                Do Until p1 >= Len(ast2) Or Mid(ast2, p1, 1) <> "0" : p1 = p1 + 1 : Loop
                ll = Mid(ast2, p1)
                inWord = False
            Else
                inWord = False
            End If

            If ll >= "A" And ll <= "Z" Then inWord = True
            If ll = ":" Then inWord = True     'Tool selection follows
            spos += 1

            lelast = lelast + ll
        Loop

        CleanupSearchBlock = lelast

    End Function

    ''' <summary>
    ''' Parentheses are not nested here: the first ")" ends a comment.
    ''' </summary>
    Public Function GetBlockNumber(ByVal ast As String) As Integer
        'This function returns the block number if one
        'is found, else it returns -1.  It assumes there is only
        'one possible block # in the block and that any
        'slash codes come before the block number.
        Dim tt As String
        Dim xt As String = ""
        Dim ll As String
        Dim inRemark As Boolean
        Dim spos As Long = 1

        tt = UCase(ast)
        Do While spos <= Len(tt)
            ll = Mid(tt, spos, 1)
            If inRemark = False Then
                If VB.AscW(ll) < 33 Then ll = ""
                'Ignore block where N char is part of a word
                If ll = "N" And (xt = "" Or Left(xt, 1) = "/") Then
                    Return GetValue(tt, spos)
                End If
                If ll = "/" Then
                    If xt = "" Then
                        'replace leading slash with nothing
                        ll = ""
                    End If
                End If
                If ll = "(" Then inRemark = True
            End If
            spos += 1

            If inRemark = False Then
                xt = xt & ll
            ElseIf ll = ")" Then
                inRemark = False
            End If
        Loop

        Return -1
    End Function

    Public Function RemoveBlockNumbers(ByVal ast As String) As String
        'Removes the block number
        Dim n As Long
        Dim newpre As String
        Dim iast As String

        ' Text comparison makes a lowercase "n" match as well.
        n = InStr(1, ast, "N", CompareMethod.Text)
        If n = 0 Then
            RemoveBlockNumbers = LTrim(ast)
            Exit Function
        End If
        If n > 1 Then
            newpre = Left(ast, n - 1)
        Else
            newpre = ""
        End If

        If newpre <> "" Then
            ' Only an empty prefix, "/" alone, or "/" followed by digits such as "/1" is treated
            ' as a block-number position; any other text, including leading spaces, returns the
            ' line merely left-trimmed.
            If Left(newpre, 1) <> "/" Then RemoveBlockNumbers = LTrim(ast) : Exit Function
            If Len(Trim(newpre)) > 1 Then
                If Not DigitsOnly(Trim(Mid(newpre, 2))) Then RemoveBlockNumbers = LTrim(ast) : Exit Function
            End If
        End If

        'now chop out the number
        If Len(ast) > n Then
            iast = GetValueAsString(ast, n)
            ast = newpre & Mid(ast, n)
        End If

        RemoveBlockNumbers = LTrim(ast)
    End Function

    ''' <summary>
    ''' An empty string returns True because the loop never runs.
    ''' </summary>
    Public Function DigitsOnly(ByVal ast As String) As Boolean
        Dim i As Integer
        Dim Digits As String = "0123456789"

        For i = 1 To Len(ast)
            If InStr(Digits, Mid(ast, i, 1), CompareMethod.Text) = 0 Then DigitsOnly = False : Exit Function
        Next

        DigitsOnly = True
    End Function

    ''' <summary>
    ''' For example, "12G01" gives "12", and a string starting with a letter gives "".
    ''' </summary>
    Public Function GetLeadingValues(ByVal ast As String) As String
        'Returns all characters before the first "word" character
        Dim mph As Long
        Dim cCode As String
        Dim tph As String = ""

        For mph = 1 To Len(ast)
            cCode = Mid(ast, mph, 1)
            If cCode < "0" Or cCode > "9" Then Exit For
            tph = tph & cCode
        Next

        GetLeadingValues = tph
    End Function

    ''' <summary>
    ''' The counterpart of GetLeadingValues: "12G01" gives "G01", and an all-digit or empty string
    ''' gives "".
    ''' </summary>
    Public Function RemoveLeadingValues(ByVal ast As String) As String
        Dim mph As Long
        Dim cCode As String

        For mph = 1 To Len(ast)
            cCode = Mid(ast, mph, 1)
            If cCode < "0" Or cCode > "9" Then Exit For
        Next

        'If all values stripped...
        If mph > Len(ast) Then
            RemoveLeadingValues = ""
        Else
            RemoveLeadingValues = Mid(ast, mph)
        End If
    End Function

#End Region

End Module
