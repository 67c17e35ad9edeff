Option Compare Text
Imports System.IO

Module modFormat
#Region "Formatting routines"

   Sub Format_RemovesSpaces(iRTB As RichTextBox)
      ' GetTempFileName creates both files. The edited text goes to the second file, so the source
      ' is never overwritten while it is being read.
      Dim _TempFilename As String = Path.GetTempFileName
      Dim _RenamedTempFilename As String = Path.GetTempFileName
      iRTB.SaveFile(_TempFilename, RichTextBoxStreamType.PlainText)
      Dim _FileNumber As Integer = FreeFile()
      FileOpen(_FileNumber, _RenamedTempFilename, OpenMode.Output)
      Dim _ReadLine As String
      ' ReadAllLines accepts CR, LF or CRLF, and PrintLine ends every output line with CRLF.
      For Each _ReadLine In File.ReadAllLines(_TempFilename, System.Text.Encoding.Default)
         PrintLine(_FileNumber, RemoveSpaces(_ReadLine))
      Next
      FileClose(_FileNumber)
      ' Loading plain text replaces the control's contents and formatting, so the colouring is
      ' applied again afterwards.
      iRTB.LoadFile(_RenamedTempFilename, RichTextBoxStreamType.PlainText)
      ColorizeProgram(iRTB)
      ' Both temp files are deleted only after the reload has read them.
      File.Delete(_TempFilename)
      File.Delete(_RenamedTempFilename)
   End Sub

   Sub Format_AddSpaces(iRTB As RichTextBox)
      Dim _TempFilename As String = Path.GetTempFileName
      Dim _RenamedTempFilename As String = Path.GetTempFileName
      iRTB.SaveFile(_TempFilename, RichTextBoxStreamType.PlainText)
      Dim _FileNumber As Integer = FreeFile()
      FileOpen(_FileNumber, _RenamedTempFilename, OpenMode.Output)
      Dim _ReadLine As String
      For Each _ReadLine In File.ReadAllLines(_TempFilename, System.Text.Encoding.Default)
         PrintLine(_FileNumber, AddSpaces(_ReadLine))
      Next
      FileClose(_FileNumber)
      iRTB.LoadFile(_RenamedTempFilename, RichTextBoxStreamType.PlainText)
      ColorizeProgram(iRTB)
      File.Delete(_TempFilename)
      File.Delete(_RenamedTempFilename)
   End Sub

   Sub Format_RemoveComments(iRTB As RichTextBox)
      Dim _TempFilename As String = Path.GetTempFileName
      Dim _RenamedTempFilename As String = Path.GetTempFileName
      iRTB.SaveFile(_TempFilename, RichTextBoxStreamType.PlainText)
      Dim _FileNumber As Integer = FreeFile()
      FileOpen(_FileNumber, _RenamedTempFilename, OpenMode.Output)
      Dim _ReadLine As String
      For Each _ReadLine In File.ReadAllLines(_TempFilename, System.Text.Encoding.Default)
         PrintLine(_FileNumber, RemoveComments(_ReadLine))
      Next
      FileClose(_FileNumber)
      iRTB.LoadFile(_RenamedTempFilename, RichTextBoxStreamType.PlainText)
      ColorizeProgram(iRTB)
      File.Delete(_TempFilename)
      File.Delete(_RenamedTempFilename)
   End Sub

   Sub Format_AllCaps(iRTB As RichTextBox)
      Dim _TempFilename As String = Path.GetTempFileName
      Dim _RenamedTempFilename As String = Path.GetTempFileName
      iRTB.SaveFile(_TempFilename, RichTextBoxStreamType.PlainText)
      Dim _FileNumber As Integer = FreeFile()
      FileOpen(_FileNumber, _RenamedTempFilename, OpenMode.Output)
      Dim _ReadLine As String
      For Each _ReadLine In File.ReadAllLines(_TempFilename, System.Text.Encoding.Default)
         PrintLine(_FileNumber, ToUpperCase(_ReadLine))
      Next
      FileClose(_FileNumber)
      iRTB.LoadFile(_RenamedTempFilename, RichTextBoxStreamType.PlainText)
      ColorizeProgram(iRTB)
      File.Delete(_TempFilename)
      File.Delete(_RenamedTempFilename)
   End Sub

   Function AddSpaces(ast As String) As String
      ' Spacing is rebuilt from scratch, so running this twice gives the same result as running it
      ' once.
      Dim _Temp As String = RemoveSpaces(ast) 'First remove all spaces
      If Len(_Temp) < 2 Then Return _Temp 'Less than 2 characters can't have spaces added
      Dim _Result As String
      Dim _ltmp As String
      Dim _SkipChars As Boolean = False
      Dim _ThisChar, _ThisUpper As String
      Dim _KeyWordLen As Integer
      _Result = ""
      _ltmp = UCase(_Temp) & Space(5) 'Find functions & Keywords ignoring case
      Dim N As Integer = 1
      Do While N <= Len(_Temp)
         _ThisChar = Mid(_Temp, N, 1)
         _ThisUpper = UCase(_ThisChar)
         'A comment line starting with ; or a comment in () is copied unchanged
         If _ThisChar = ";" And _Result = "" Then
            _SkipChars = True
            GoTo SpaceAndChar
         ElseIf _ThisChar = "(" Then
            _SkipChars = True
            GoTo SpaceAndChar
         End If
         ' The ")" itself falls through and is appended as an ordinary character.
         If _ThisChar = ")" Then _SkipChars = False
         If _SkipChars Then 'Don't change anything inside ()
            _Result = _Result & _ThisChar
            N = N + 1
            Continue Do
         End If
         If _ThisChar = "," Then
            ' A comma at the end of the line gets no trailing space.
            If N < Len(_Temp) Then
               _Result = _Result & ", "
               N = N + 1
               Continue Do
            End If
         End If
         If Mid(_ltmp, N, 1) = "#" And N > 1 Then
            Dim _PreviousChar As String = Mid(_ltmp, N - 1, 1)
            If (_PreviousChar >= "0" And _PreviousChar <= "9") Or _PreviousChar = "]" Then GoTo SpaceAndChar 'Space before the # after D++[0], D--[0], or CX[0]
         End If
         If InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", _ThisUpper) Then
            _KeyWordLen = 5 'WHILE POPEN PCLOS DPRNT BPRNT
            ' Each test looks up the next few characters in a pipe-separated list, uppercased, so
            ' matching ignores case. The output copies the original case from _Temp.
            If InStr(1, "WHILE|POPEN|PCLOS|DPRNT|BPRNT", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo SpacedKeyword
            _KeyWordLen = 4 'GOTO THEN
            If InStr(1, "GOTO|THEN", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo SpacedKeyword
            _KeyWordLen = 3 'END XOR AND
            If InStr(1, "END|XOR|AND", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo SpacedKeyword
            _KeyWordLen = 2 'IF DO OR TH WH
            If InStr(1, "IF|DO|OR|TH|WH", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo SpacedKeyword
            ' Function names and operators are appended with no space before them. Without this,
            ' the rule for other letters would split "SQRT" into separate words.
            _KeyWordLen = 5 'SETVN ROUND FALSE
            If InStr(1, "SETVN|ROUND|FALSE", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo Keyword
            _KeyWordLen = 4 'ATAN ACOS ASIN SQRT TRUE
            If InStr(1, "ATAN|ACOS|ASIN|SQRT|TRUE", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo Keyword
            _KeyWordLen = 3 'ATN SQR MOD SIN COS TAN ABS BIN BCD RND FIX FUP EXP
            If InStr(1, "ATN|SQR|MOD|SIN|COS|TAN|ABS|BIN|BCD|RND|FIX|FUP|EXP", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo Keyword
            _KeyWordLen = 2 'LN EQ NE LT GT LE GE
            If InStr(1, "LN|EQ|NE|LT|GT|LE|GE", Mid(_ltmp, N, _KeyWordLen), vbTextCompare) Then GoTo Keyword
            'All other letters
            If Right(_Result, 1) <> " " Then _Result = _Result & " " 'Add a space before the character unless there is already one
         End If
         _Result = _Result & _ThisChar
         N = N + 1
         Continue Do
SpaceAndChar:
         If Right(_Result, 1) <> " " Then _Result = _Result & " " 'Add a space before the character unless there is already one
         _Result = _Result & _ThisChar
         N = N + 1
         Continue Do
SpacedKeyword:
         ' For example, "IF[#1GT0]GOTO5" becomes " IF [#1GT0] GOTO 5": the spaced keywords are
         ' padded, while "GT" is joined to its neighbours.
         _Result = _Result & " " & Mid(_Temp, N, _KeyWordLen) & " " 'Add spaces before and after
         N = N + _KeyWordLen
         Continue Do
Keyword:
         _Result = _Result & Mid(_Temp, N, _KeyWordLen)
         N = N + _KeyWordLen
      Loop
      ' The first letter always gets a leading space, which is trimmed here. "G01X1.5Y2" gives
      ' "G01 X1.5 Y2".
      Return LTrim(_Result)
   End Function

   Function RemoveSpaces(iString As String) As String
      Dim _Temp As String = iString
      Dim _Result As String = ""
      Dim _SkipSpacesForComment As Boolean
      For N As Integer = 1 To Len(_Temp)
         'A leading ";" or a "(" starts a comment, where spaces are kept until the closing ")"
         Dim _Letter As String = Mid(_Temp, N, 1)
         If _SkipSpacesForComment = False Then
            If (_Letter = ";" And _Result = "") Then
               '(comment line), set the skip flag on
               _SkipSpacesForComment = True
            End If
            If _Letter = "(" Then
               '(has a comment delimiter), set the skip flag on
               _SkipSpacesForComment = True
            End If
         End If
         ' Control characters, including tabs, are dropped even inside comments. Spaces are kept
         ' only inside comments.
         If AscW(_Letter) > 31 Then
            If AscW(_Letter) > 32 Or _SkipSpacesForComment Then _Result = _Result & _Letter
         End If
         If _SkipSpacesForComment Then
            If _Letter = ")" Then _SkipSpacesForComment = False                            '(we are past the comment)
         End If
      Next
      Return _Result
   End Function

   Function ToUpperCase(iString As String) As String
      Dim _Temp As String = iString
      Dim _Result As String = ""
      Dim _SkipSpaces As Boolean
      For N As Integer = 1 To Len(_Temp)
         Dim _Letter As String = Mid(_Temp, N, 1)
         If _SkipSpaces = False Then
            If (_Letter = ";" And _Result = "") Then '(comment line), set the skip flag on
               _SkipSpaces = True
            End If
            If _Letter = "(" Then _SkipSpaces = True '(has a comment delimiter), set the skip flag on
         End If
         If _SkipSpaces Then
            _Result = _Result & _Letter
         Else
            ' Code outside comments is uppercased. Text from ";" or "(" up to ")" keeps its case.
            _Result = _Result & _Letter.ToUpper
         End If
         If _SkipSpaces Then
            If _Letter = ")" Then _SkipSpaces = False 'Have we passed the comment.
         End If
      Next
      Return _Result
   End Function

   Function FixEOL(iString As String) As String
      'If the program has mixed EOL characters, this will change them all to be the ones expected for the Windows OS
      Dim _Temp As String = iString
      ' Text with any CR has its LFs removed, then each CR becomes CRLF. Text with only LFs turns
      ' each LF into CRLF.
      If InStr(_Temp, vbCr) Then '^M
         _Temp = Replace(_Temp, vbLf, "")    '^J
         _Temp = Replace(_Temp, vbCr, vbCrLf)
      ElseIf InStr(_Temp, vbLf) Then
         _Temp = Replace(_Temp, vbCr, "")    '^M
         _Temp = Replace(_Temp, vbLf, vbCrLf)  '^J
      End If
      ' Chr(18) is removed and Chr(20) becomes a line break.
      If InStr(_Temp, Chr(18)) Or InStr(_Temp, Chr(20)) Then
         _Temp = Replace(_Temp, Chr(18), "")
         _Temp = Replace(_Temp, Chr(20), vbCrLf)
      End If
      Return _Temp
   End Function

#End Region
End Module
