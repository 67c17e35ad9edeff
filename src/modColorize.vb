' Turns the plain text of a RichTextBox into RTF in which each address letter, keyword, comment,
' parameter and punctuation mark gets its own color, or into RTF in a single color.
' GetAddressColors fills the shared editColors array. ColorizeProgram writes the first 30 entries
' as the RTF color table and passes each text line through ColorizeLine, whose \cfN codes index
' that table. SetFontColor is the fallback when coloring is turned off or the text is over the
' configured size. Option Compare Text makes the "=" character tests below case-insensitive.
Option Compare Text

#Region "Imports"

Imports System.IO
#End Region

Module modColorize

    ''' <summary>
    ''' Used only as a membership test: a character counts as an address letter when InStr finds it
    ''' in this string.
    ''' </summary>
    Private Const AlphaString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    ' Our  master color arrays
    Public editColors(68) As Long

    ''' <summary>
    ''' Must run before ColorizeProgram, because until then every entry is zero and every color in
    ''' the table comes out as red 0, green 0, blue 0.
    ''' </summary>
    Public Sub GetAddressColors()
        ' Fancy convert from ARGB to BGR....
        ' For best results, make sure this table
        ' conforms to Buttons using #showAddress
        Dim BGRColorTable = New Integer() {255, 255, 255,
                                            4227200, 4227200, 57311,
                                            16744448, 4227200, 255, 255, 255,
                                            32768, 8388608, 51712, 33023, 32768,
                                            32768, 32768, 8388608, 8388608, 255,
                                            255, 255, 255, 255, 16711680,
                                            8355711, 8388863, 8388863, 0, 16711680,
                                            255, 65280, 16744448, 255, 65280,
                                            16744448, 255, 16711680, 65280, 16744448,
                                            65280, 16744448, 255, 65280, 16744448,
                                            255, 65280, 16744448, 65280, 16744448,
                                            65280, 16744512, 255, 65280, 16744448,
                                            8388863, 65535, 8388608, 16711680, 65280,
                                            16744512, 65280, 16744448, 65280, 16744448,
                                            65280, 16744448}

        'This conforms with the #ShowAddress in the colorTableBtns
        For I = 1 To 68
            editColors(I) = BGRColorTable(I - 1)
        Next

    End Sub

    ''' <summary>
    ''' Saves the control's text to a temp file and writes a complete RTF document, line by line, to
    ''' a second temp file. It then loads that file back through the Rtf property. Any existing
    ''' formatting is lost; the font name, bold, italic and size are taken from the control's Font.
    ''' </summary>
    Public Sub ColorizeProgram(ByRef iRTB As RichTextBox)

        Dim curLine As String
        Dim tempRTF As String, tempRTF2 As String, str As String
        Dim totLen As Integer
        Dim fileNum As Integer
        Dim iCount As Integer
        Dim I As Integer

        totLen = 0
        ' Are we going to bother with color?
        If CurCFG.Editor_ColorizeEnable Then
            ' Yup, but is the file too big?
            If CurCFG.Editor_ColorizeSizeLimit > 0 Then
                ' The limit is in kilobytes but is compared with the character count, so a limit
                ' of 64 falls back to one color above 65536 characters.
                If iRTB.Text.Length > CurCFG.Editor_ColorizeSizeLimit * 1024 Then
                    ' File is too big, just set the default color
                    SetFontColor(iRTB, CurCFG.Editor_FontColor)
                    Exit Sub
                End If
            End If
        Else
            SetFontColor(iRTB, CurCFG.Editor_FontColor)
            Exit Sub
        End If

        frmMain.stMessage.Text = "Coloring Program...  0%"
        ' We almost have to use a file to do the color work
        ' as it takes much, much longer to do with the RTB object.
        ' Fortunately, it is pretty fast...
        tempRTF = Path.GetTempFileName()
        ' An empty value means the second file has not been created yet, so the Finally block
        ' deletes it only after GetTempFileName has run.
        tempRTF2 = ""
        Try
        iRTB.SaveFile(tempRTF, RichTextBoxStreamType.PlainText)

        ' fileNum stays 0 until this point, which lets the Finally block skip FileClose when
        ' SaveFile fails first.
        fileNum = FreeFile()

        tempRTF2 = Path.GetTempFileName()
        FileOpen(fileNum, tempRTF2, OpenMode.Output)

        ' Write a basic RTF header...
        Print(fileNum, "{\rtf1\ansi\ansicpg1252\deff0\deflang1033")
        ' Write in the Default font and the Alternate (could also put other fonts in here too)
        Print(fileNum, "{\fonttbl{\f0\fnil\fcharset0 ") : Print(fileNum, iRTB.Font.Name & ";}")
        Print(fileNum, "{\f1\fnil\fcharset0 ") : PrintLine(fileNum, iRTB.Font.Name & ";}}")

        ' Color table
        Print(fileNum, "{\colortbl ;") ' First one is set to empty (auto?)

        ' Loop through our color colections...
        For I = 1 To 30
            ' Each value is split by masks into its high, middle and low bytes, written as red,
            ' green and blue. For example, 3*65536 + 2*256 + 1 gives \red3\green2\blue1. The masks
            ' make each division exact, so no fraction is printed.
            str = "\red" & (editColors(I) And 16711680) / 65536
            str = str & "\green" & (editColors(I) And 65280) / 256
            str = str & "\blue" & (editColors(I) And 255)
            Print(fileNum, str & ";")
        Next

        ' The empty entry written before the loop is index 0, so these 30 entries become \cf1 to
        ' \cf30.
        PrintLine(fileNum, "}")

        'Beginning of document
        Print(fileNum, "\viewkind4\uc1\pard")

        If iRTB.Font.Bold Then Print(fileNum, "\b")
        If iRTB.Font.Italic Then Print(fileNum, "\i")

        Print(fileNum, "\f0\fs")
        ' RTF font sizes are in half-points, and Fix drops any fraction, so a 10.25 pt font gives
        ' \fs20.
        PrintLine(fileNum, Trim(Fix(iRTB.Font.Size * 2)))

        iCount = 0
        Dim prog As Integer, fLen As Integer
        fLen = FileLen(tempRTF)

        ' ReadAllLines splits on CR, LF or CRLF, so each source line gets its own \par in the
        ' output.
        Dim rtf() As String = File.ReadAllLines(tempRTF, System.Text.Encoding.Default)
        For Each curLine In rtf
            PrintLine(fileNum, ColorizeLine(curLine) & "\par")
            ' Progress adds two bytes per line for the line ending, to approach the file's byte
            ' length, and the status text updates every 200 lines. An empty file yields no lines,
            ' so the division by fLen never runs.
            totLen = totLen + (curLine.Length + 2)
            iCount = iCount + 1
            If iCount Mod 200 = 0 Then
                prog = CInt(Fix(CDbl(totLen) / CDbl(fLen) * 100))
                frmMain.stMessage.Text = "Coloring Program...  " & prog & "%"
            End If
        Next

        ' After the last line, the trailer switches to font 1 at 10 pt (\fs20) in automatic color
        ' 0, ends the paragraph and closes the document.
        frmMain.stMessage.Text = "Coloring Complete, Loading..."
        ' Default narrator text
        PrintLine(fileNum, "\f1\fs20\cf0\par")

        ' Bottom of document
        PrintLine(fileNum, "}")

        FileClose(fileNum)

        ' Read our rtf into the control
        iRTB.Rtf = File.ReadAllText(tempRTF2, System.Text.Encoding.Default)

        Finally
        ' Runs on success and on failure, so both temp files are removed either way.
        If fileNum > 0 Then FileClose(fileNum)
        ' Kill our temp rtf files.
        File.Delete(tempRTF)
        If tempRTF2 <> "" Then File.Delete(tempRTF2)
        End Try

        ' All done...
        frmMain.stMessage.Text = ""

    End Sub

    ''' <summary>
    ''' Converts one line into an RTF fragment with no \par, choosing colors in a single
    ''' left-to-right scan. Every test uses the upper-cased ss, while output characters come from
    ''' ast, so the original case is kept. prevColor holds the last color written, so a run of the
    ''' same letter does not repeat its \cf code.
    ''' </summary>
    Public Function ColorizeLine(ByVal ast As String) As String

        Dim ss As String
        Dim tempStr As String
        Dim inParen As Boolean
        Dim iColor As Integer, prevColor As Integer
        Dim iCount As Integer

        ColorizeLine = ""
        inParen = False

        ' The five trailing spaces pad keyword windows near the end of the line with spaces. The
        ' keyword lists contain no spaces, so a short tail such as "WH" cannot match inside
        ' "WHILE" on the five-character test.
        ss = UCase(ast) & Space(5)
        tempStr = ""

        iColor = -1

        iCount = 1
        Do While iCount <= Len(ast)
            Dim tastChar As String = Mid(ss, iCount, 1)

            ' Inside a comment, each character up to and including ")" is copied with RTF escaping
            ' and stays in color 27. Digits right after the ")" also stay in color 27, because no
            ' new \cf code is written until a letter or punctuation mark appears.
            If inParen Then
                ' We are already in a comment, ignore all
                tempStr = tempStr & RtfChar(Mid(ast, iCount, 1))
                iCount = iCount + 1
                If tastChar = ")" Then
                    inParen = False
                End If
            Else
                ' Applies only when "/" is the first character, since anything already scanned
                ' leaves tempStr non-empty.
                If tastChar = "/" And tempStr = "" Then
                    ' Special case
                    tempStr = tempStr & "\cf29 " & tastChar
                    iCount = iCount + 1

                ElseIf InStr(1, AlphaString, tastChar, vbTextCompare) Then
                    ' Keywords are tried longest first, so WHILE is not split into WH plus ILE.
                    ' Matching is a substring search at any letter position, with no word-boundary
                    ' test. Each keyword always writes \cf29, even when 29 is already the current
                    ' color.
                    If InStr(1, "WHILE|ROUND|POPEN|PCLOS|DPRNT|BPRNT|SETVN", Mid(ss, iCount, 5), vbTextCompare) Then
                        tempStr = tempStr & "\cf29 " & Mid(ast, iCount, 5)
                        prevColor = 29
                        iCount = iCount + 5
                    ElseIf InStr(1, "GOTO|THEN|ATAN|ACOS|ASIN|SQRT", Mid(ss, iCount, 4), vbTextCompare) Then
                        tempStr = tempStr & "\cf29 " & Mid(ast, iCount, 4)
                        prevColor = 29
                        iCount = iCount + 4
                    ElseIf InStr(1, "END|XOR|MOD|AND|SIN|COS|TAN|ATN|SQR|ABS|BIN|BCD|RND|FIX|FUP|EXP", Mid(ss, iCount, 3), vbTextCompare) Then
                        tempStr = tempStr & "\cf29 " & Mid(ast, iCount, 3)
                        prevColor = 29
                        iCount = iCount + 3
                    ElseIf InStr(1, "IF|DO|OR|LN|TH|WH", Mid(ss, iCount, 2), vbTextCompare) Then
                        tempStr = tempStr & "\cf29 " & Mid(ast, iCount, 2)
                        prevColor = 29
                        iCount = iCount + 2
                    ElseIf InStr(1, "EQ|NE|LT|GT|LE|GE", Mid(ss, iCount, 2), vbTextCompare) Then
                        If iColor <> 28 Then
                            tempStr = tempStr & "\cf28 " & Mid(ast, iCount, 2)
                        End If
                        prevColor = 28
                        iCount = iCount + 2
                    Else
                        If Not inParen Then
                            ' Format for RTF
                            iColor = AscW(tastChar) - 64
                            ' Letters map A to 1 through Z to 26 using the upper-cased character,
                            ' so g and G both give 7. Digits that follow keep this color, so "G01"
                            ' becomes \cf7 G01.
                            If iColor <> prevColor Then
                                tempStr = tempStr & "\cf" & iColor & " "
                                prevColor = iColor
                            End If
                            tempStr = tempStr & Mid(ast, iCount, 1)
                            iCount = iCount + 1
                        End If
                    End If

                Else
                    ' For non-letters, "(" starts a comment that ends at ")". A ";" as the very
                    ' first character starts one as well, which runs to the end of the line unless
                    ' a ")" appears.
                    If Not inParen Then
                        If tastChar = "(" Then
                            tempStr = tempStr & "\cf27 "
                            prevColor = 27
                            inParen = True
                        ElseIf tastChar = ";" And tempStr = "" Then
                            'Set commented out line
                            tempStr = tempStr & "\cf27 "
                            inParen = True
                        'Parameters
                        ElseIf tastChar = "#" Or tastChar = "[" Or tastChar = "]" Then
                            ' "#", "[" and "]" switch to color 28, and the digits after them keep
                            ' it, so "#100" becomes \cf28 #100.
                            If iColor <> 28 Then
                                tempStr = tempStr & "\cf28 "
                            End If
                            prevColor = 28
                        Else
                            ' The listed codes are punctuation such as "!", ",", ":" and "<".
                            ' Anything else, including digits, spaces, "." and "=", is copied in
                            ' the current color.
                            Select Case AscW(tastChar)
                                Case 33, 34, 36, 37, 38, 39, 44, 58, 59, 60, 62, 63, 64, 92, 95, 96, 124, 126
                                    'Math/logic (except for =, *, -, +) and single quote (apostrophe)
                                    iColor = 30
                                    If iColor <> prevColor Then
                                        tempStr = tempStr & "\cf30 "
                                        prevColor = iColor
                                    End If
                                Case Else
                            End Select
                        End If
                    End If
                    ' Each non-letter is appended here, after any color code it needed, so a \cf
                    ' code always comes before the character it colors.
                    tempStr = tempStr & RtfChar(Mid(ast, iCount, 1))
                    iCount = iCount + 1
                End If
            End If
        Loop

        ColorizeLine = tempStr

    End Function

    ''' <summary>
    ''' Backslash and braces are RTF control characters, and a backslash in front makes each one
    ''' literal text.
    ''' </summary>
    Private Function RtfChar(ByVal ch As String) As String
        If ch = "\" Or ch = "{" Or ch = "}" Then Return "\" & ch
        Return ch
    End Function

    ''' <summary>
    ''' Replaces the control's contents with RTF in one color. The color table holds only iColor, so
    ''' \cf1 selects it for the whole text.
    ''' </summary>
    Public Sub SetFontColor(ByVal iRTB As RichTextBox, ByVal iColor As Long)

        Dim tempRTF As String, tempRTF2 As String
        Dim curStr As String

        ' Backslashes are escaped before braces, because otherwise the backslash added in front of
        ' each brace would be doubled. All escaping also happens before the \par insertion, for
        ' the same reason.
        curStr = iRTB.Text

        ' Sanitize our text....
        curStr = Replace(curStr, "\", "\\")
        curStr = Replace(curStr, "{", "\{")
        curStr = Replace(curStr, "}", "\}")

        ' Write a basic RTF header...
        tempRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033"
        ' Write in the Default font and the Alternate (could also put other fonts in here too)
        tempRTF = tempRTF & "{\fonttbl{\f0\fnil\fcharset0 " & iRTB.Font.Name & ";}"
        tempRTF = tempRTF & "{\f1\fnil\fcharset0 " & iRTB.Font.Name & ";}}" & vbCrLf

        ' Color table
        tempRTF = tempRTF & "{\colortbl ;" ' First one is set to empty (auto?)

        ' Do it backwards....
        tempRTF = tempRTF & "\red" & (iColor And 16711680) / 65536
        ' Uses the same byte split as ColorizeProgram: high byte to red, middle to green, low byte
        ' to blue.
        tempRTF = tempRTF & "\green" & (iColor And 65280) / 256
        tempRTF = tempRTF & "\blue" & (iColor And 255)

        tempRTF = tempRTF & ";}" & vbCrLf

        'Beginning of document
        tempRTF = tempRTF & "\viewkind4\uc1\pard"

        If iRTB.Font.Bold Then
            tempRTF = tempRTF & "\b"
        End If
        If iRTB.Font.Italic Then
            tempRTF = tempRTF & "\i"
        End If

        tempRTF = tempRTF & "\f0\fs"

        tempRTF = tempRTF & Trim(Fix(iRTB.Font.Size * 2)) & vbCrLf

        ' Default text color
        tempRTF = tempRTF & "\cf1 "

        tempRTF2 = "\f1\fs20\cf0\par" & vbCrLf & "}" & vbCrLf

        ' Each LF becomes CRLF followed by \par, so "A", LF, "B" turns into A, CRLF, "\par B".
        curStr = Replace(curStr, vbLf, vbCrLf & "\par ")
        iRTB.Rtf = tempRTF & curStr & tempRTF2

    End Sub

End Module
