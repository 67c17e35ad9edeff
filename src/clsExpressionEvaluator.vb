' Evaluates text expressions such as "2*[3+4]" or "SIN[30] GT 0.4" to a number, with square
' brackets for grouping and "#n" for numbered variables held as strings in a shared store. DoCalc
' drives the work: ParseExp turns the text into a flat token list in ExpOp, then Evaluate
' collapses that list in place, innermost bracket group first and by four precedence levels, until
' one operand remains. ParseExp and Evaluate share ExpOp, NumOps and LastOp, so Evaluate must run
' right after the ParseExp whose tokens it should use, and only once, because it overwrites them.
' Variable values live in the parallel arrays XSysVarNum and XSysVarVal, written through
' SetExtendedSysVar and AddExtendedSysVar and read through GetVariable, while NamedVars keeps a
' separate number-to-name list.
Option Compare Text
Option Explicit On
Option Strict Off

''' <summary>
''' Under Option Compare Text, string comparisons and Select Case on strings ignore case; Option
''' Strict Off lets the code return Err.Number as an ExpErrEnum and store Long bitwise results in a
''' Double without casts.
''' </summary>
Public Class clsExpressionEvaluator
#Region "Variable Declations"
    Public Const MAXVarNum = 99999
    ''' <summary>
    ''' One token of a parsed expression. Op codes: 1 operand, 2 "[", 3 "]", 11–29 one-argument
    ''' functions (29 is the indirect variable read), 31–35 ^ * / MOD AND, 41–44 + - OR XOR, 51–56
    ''' EQ NE LT LE GT GE; the tens digit is the precedence level Evaluate uses. OpVal holds an
    ''' operand's value, OpNull marks an empty variable, OpLp is the token's 1-based input position.
    ''' </summary>
    Private Structure OpType
        Dim Op As Integer
        Dim OpVal As Double
        Dim OpNull As Boolean
        Dim OpLp As Integer
    End Structure

    ''' <summary>
    ''' A name must start with one of these letters.
    ''' </summary>
    Private Const AlphaString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Characters that may continue a name once it has started.
    ''' </summary>
    Private Const VarNameSring As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ_0123456789"
    ''' <summary>
    ''' Pattern handed to RegionalFormat for results; read as a numeric format pattern it keeps at
    ''' least one digit before and after the decimal point and shows further decimals only when
    ''' present.
    ''' </summary>
    Private Const lvf As String = "##############0.0##############"
    ''' <summary>
    ''' Codes returned by DoCalc, ParseExp and Evaluate; GetMsgString turns each into the text
    ''' DoCalc reports.
    ''' </summary>
    Public Enum ExpErrEnum
        ERR_NONE = 0
        ERR_EXPRESSION_SYTAX_ERROR = 1
        ERR_GROUPING_MISMATCH = 2
        ERR_MISSING_OPERATOR = 3
        ERR_INVALID_VARIABLE_NUMBER = 4
        ERR_SQR_OPERAND_IS_NEGATIVE = 5
        ERR_LN_OPERAND_IS_NEGATIVE = 6
        ERR_DIVISION_BY_ZERO = 7
        ERR_MOD_DIVISION_BY_ZERO = 8
        ERR_INVALID_CHARACTER = 9
        ERR_INVALID_CHARACTER_IN_EXPRESSION = 10
        ERR_CANNOT_ASSIGN_VARIABLE0 = 11
        ERR_EXPECTED_VARIABLE_NUMBER = 12
        ERR_EXPECTED_EXPRESSION = 13
        ERR_ATAN_FORMAT_ERROR = 14
        ERR_OPERAND_OUT_OF_RANGE = 15
    End Enum

    ''' <summary>
    ''' Pairs a name with a variable number for the NamedVars list.
    ''' </summary>
    Public Structure NVarType
        Dim vName As String
        Dim vNumber As Integer
    End Structure

    ''' <summary>
    ''' The trig functions take and return degrees, so SIN[30] multiplies 30 by this factor before
    ''' calling Math.Sin.
    ''' </summary>
    Private Const Deg2Rad As Double = Math.PI / 180.0#
    Private Const Rad2Deg As Double = 180.0# / Math.PI
    Public ComVar(1000), SysVar(5400) As String
    ''' <summary>
    ''' Parallel arrays used from index 1; index 0 is unused. Both must hold an array before
    ''' AddExtendedSysVar or GetExtendedSysVar touches them.
    ''' </summary>
    Public XSysVarVal() As String
    Public XSysVarNum() As Integer
    ''' <summary>
    ''' Used from index 1; slot 0 is unused.
    ''' </summary>
    Public NamedVars() As NVarType
    ''' <summary>
    ''' Token list filled by ParseExp from index 0 and collapsed in place by Evaluate.
    ''' </summary>
    Private ExpOp(100) As OpType
    ''' <summary>
    ''' NumOps counts the tokens and LastOp is the index of the last one (NumOps - 1); Evaluate
    ''' lowers both as it reduces.
    ''' </summary>
    Private NumOps, LastOp As Integer
    ''' <summary>
    ''' Set by ParseExp when ATN or ATAN appears, and cleared at the start of each ParseExp.
    ''' </summary>
    Private ATANPresent As Boolean
    Private pLvl As Integer = 0
#End Region

#Region "Main Routines"
    ''' <summary>
    ''' Evaluates ExpCalc and puts the formatted value, "&lt;empty&gt;" for a result that came from
    ''' an empty variable, or an error message into strResult; returns ERR_NONE or the error code.
    ''' An empty input yields an empty result.
    ''' </summary>
    Public Function DoCalc(ByVal ExpCalc As String, ByRef strResult As String) As ExpErrEnum
        Dim CharNo, StartChar As Integer
        Dim TmpStr, InputExpression As String
        Dim Cx As Double
        Dim IsNull As Boolean
        Dim errCode As ExpErrEnum
        Dim Res As String = ""
        On Error GoTo EvalErr
        CharNo = 1
        StartChar = 1
        ' Uppercasing once lets function and operator words match in any case.
        InputExpression = UCase(ExpCalc)

        If Len(InputExpression) = 0 Then
            strResult = ""
            Return ExpErrEnum.ERR_NONE
        End If

        ' Each pass parses one expression starting at CharNo and moves CharNo past it; parsing
        ' stops where a token cannot continue the expression, and the next pass starts there. Only
        ' the last value is kept: "1 #2" evaluates "1", then "#2", and returns the value of
        ' variable 2.
        While CharNo <= Len(InputExpression)
            StartChar = CharNo
            errCode = ParseExp(InputExpression, CharNo)
            ' Evaluate runs only on a clean parse and reports its own math errors through the same
            ' errCode.
            If errCode = ExpErrEnum.ERR_NONE Then Cx = Evaluate(IsNull, errCode)
            If errCode > 0 Then
                strResult = GetMsgString(errCode)
                Return errCode
            End If
            ' A pass that consumed nothing means the text starts with a character ParseExp cannot
            ' use, such as ","; without this check the loop would never end.
            If CharNo = StartChar Then
                strResult = "Invalid character in expression"
                Return ExpErrEnum.ERR_INVALID_CHARACTER_IN_EXPRESSION
            Else
                ' IsNull is set when the whole expression reduced to an empty variable, e.g. "#5"
                ' with nothing stored for 5.
                If IsNull Then
                    Res = "<empty>"
                Else
                    Res = RegionalFormat(Cx, lvf)
                End If
            End If
        End While
        strResult = Res
        Return ExpErrEnum.ERR_NONE
' Reached on any runtime error during parsing or evaluation, for example CLng overflowing in AND;
' the error is logged and its number returned as the code, which can fall outside ExpErrEnum.
EvalErr:
        TmpStr = "Error in modEvalExpression::DoCalc!  " & CStr(Err.Number) & ", " & Err.Description
        AddToErrorLog(TmpStr)
        strResult = Err.Description
        Return Err.Number
    End Function

    ''' <summary>
    ''' Tokenizes one expression of iString, starting at the 1-based position Lp, into ExpOp and
    ''' sets NumOps and LastOp for Evaluate. On return Lp points just past the last character used,
    ''' ExpStr holds the consumed text, and the result is ERR_NONE, ERR_GROUPING_MISMATCH or
    ''' ERR_EXPRESSION_SYTAX_ERROR.
    ''' </summary>
    Public Function ParseExp(ByVal iString As String, ByRef Lp As Integer, Optional ByRef ExpStr As String = "") As ExpErrEnum
        Dim OpNo As Integer
        Dim w1, w2 As Boolean
        Dim sq1, sq2 As Integer
        Dim Op1, Op2 As String
        Dim OpNum As Integer
        Dim LpStart As Integer
        Dim ErrCode As ExpErrEnum: ErrCode = ExpErrEnum.ERR_NONE
        OpNo = -1
        ' Cleared first so an early return on empty text leaves Evaluate nothing to reduce.
        NumOps = 0
        LpStart = Lp
        ExpStr = ""
        ATANPresent = False
        If iString = "" Then Return ExpErrEnum.ERR_NONE

        iString = UCase(iString)

        ' A leading "=" is skipped, so "=2+3" works and "=" can separate expressions within
        ' DoCalc's loop.
        If Mid(iString, Lp, 1) = "=" Then Lp += 1

        Do
            OpNo += 1
            ExpOp(OpNo).OpNull = False
            ' Spaces and control characters (codes below 33) are skipped; reaching the end of the
            ' text ends the expression normally.
            Do
                ExpOp(OpNo).OpLp = Lp
                If Lp > Len(iString) Then GoTo parse_End
                Op1 = Mid(iString, Lp, 1)
                If AscW(Op1) >= 33 Then Exit Do
                Lp += 1
            Loop
            ' A digit or decimal-point character, including those in _DP, starts a number that
            ' GetValue reads while moving Lp past it.
            If InStr(1, "0123456789." + _DP, Op1, CompareMethod.Text) <> 0 Then
                '---- Operand ---
                ExpOp(OpNo).Op = 1
                ExpOp(OpNo).OpVal = GetValue(iString, Lp, w1)
            Else
                '---- Operator ---
                Dim OpStr As String = "1"
                Dim mCnt As Integer
                Select Case Op1
                    '-------- Left Parenthesis --------
                    Case "["
                        ' An "[" right after an operand ends this expression, so "2[3]" becomes
                        ' the expressions "2" and "[3]".
                        If OpNo > 0 AndAlso ExpOp(OpNo - 1).Op = 1 Then GoTo parse_End
                        ExpOp(OpNo).Op = 2
                        ExpOp(OpNo).OpVal = 0.0#
                        Lp += 1
                        ' sq1 and sq2 count opening and closing brackets, including the opening
                        ' bracket implied by each function name.
                        sq1 += 1
                        GoTo next_ParseExpLoop
                        '-------- Right Parenthesis --------
                    Case "]"
                        ExpOp(OpNo).Op = 3
                        ExpOp(OpNo).OpVal = 0.0#
                        Lp += 1
                        sq2 += 1
                        ' A closing bracket with no open one before it fails at once, e.g. "1]".
                        If sq2 > sq1 Then
                            ErrCode = ExpErrEnum.ERR_GROUPING_MISMATCH
                            GoTo parse_Exit
                        End If
                        GoTo next_ParseExpLoop
                    Case "+"
                        OpNum = 41
                        ' A sign at the very start gets a zero operand in front and is then stored
                        ' as a binary operator by fct_end: "-5" becomes 0, -, 5.
                        If OpNo = 0 Then
                            ExpOp(OpNo).Op = 1
                            ExpOp(OpNo).OpVal = 0.0#
                            ExpOp(OpNo).OpLp = Lp
                            OpNo += 1
                        Else
                            Select Case ExpOp(OpNo - 1).Op
                                ' After "[" a sign also gets a zero operand
                                ' in front. GoTo fct_end then stores the sign as the operator in
                                ' the next entry.
                                Case 2
                                    ExpOp(OpNo).Op = 1
                                    ExpOp(OpNo).OpVal = 0.0#
                                    ExpOp(OpNo).OpLp = Lp
                                    OpNo += 1
                                    GoTo fct_end
                            End Select
                            ' After a comparison the sign also becomes binary on a zero operand:
                            ' "1 EQ -2" becomes 1 EQ 0 - 2, which works because subtraction is
                            ' reduced before EQ.
                            If ExpOp(OpNo - 1).Op > 50 Then
                                ExpOp(OpNo).Op = 1
                                ExpOp(OpNo).OpVal = 0.0#
                                ExpOp(OpNo).OpLp = Lp
                                OpNo += 1
                            ElseIf ExpOp(OpNo - 1).Op > 3 Then
                                ExpOp(OpNo).Op = 1
                                ExpOp(OpNo).OpVal = GetValue(iString, Lp, w1)
                                GoTo next_ParseExpLoop
                            End If
                        End If
                    ' Handled exactly like "+", with the subtraction code.
                    Case "-"
                        OpNum = 42
                        If OpNo = 0 Then
                            ExpOp(OpNo).Op = 1
                            ExpOp(OpNo).OpVal = 0.0#
                            ExpOp(OpNo).OpLp = Lp
                            OpNo += 1
                        Else
                            Select Case ExpOp(OpNo - 1).Op
                                Case 2
                                    ExpOp(OpNo).Op = 1
                                    ExpOp(OpNo).OpVal = 0.0#
                                    ExpOp(OpNo).OpLp = Lp
                                    OpNo += 1
                                    GoTo fct_end
                            End Select
                            If ExpOp(OpNo - 1).Op > 50 Then
                                ExpOp(OpNo).Op = 1
                                ExpOp(OpNo).OpVal = 0.0#
                                ExpOp(OpNo).OpLp = Lp
                                OpNo += 1
                            ElseIf ExpOp(OpNo - 1).Op > 3 Then
                                ExpOp(OpNo).Op = 1
                                ExpOp(OpNo).OpVal = GetValue(iString, Lp, w1)
                                GoTo next_ParseExpLoop
                            End If
                        End If
                    Case "*"
                        OpNum = 32
                    Case "/"
                        OpNum = 33
                    ' ^ shares the level of * and / and is reduced left to right with them, so
                    ' "2*3^2" gives 36 and "2^3^2" gives 64.
                    Case "^"
                        OpNum = 31
                        '-------- Functions or variables --------
                    Case Else
                        ' For words OpStr collects the whole name so fct_end or fct_next can step
                        ' Lp over it; symbol operators keep the initial "1", whose length moves Lp
                        ' past the one character.
                        OpStr = ""
                        mCnt = Lp
                        ' Anything not starting with a letter is checked as "#" or ends the
                        ' expression.
                        If InStr(AlphaString, Op1, CompareMethod.Text) = 0 Then GoTo chk_symbols
                        ' mCnt is 1-based like Lp, hence the -1 for Substring. A name runs over
                        ' letters, digits and "_", so "SIN2" is read whole and then rejected.
                        While mCnt <= iString.Length
                            Op1 = iString.Substring(mCnt - 1, 1)
                            If InStr(VarNameSring, Op1, CompareMethod.Text) <> 0 Then
                                OpStr += Op1
                                mCnt += 1
                            Else
                                Exit While
                            End If
                        End While

                        ' Operator words fall through to fct_end like symbol operators, and
                        ' function words go to fct_next. ATN/ATAN, SQR/SQRT and RND/ROUND are two
                        ' spellings of the same code. Any other name, such as "X" in "X+1", is a
                        ' syntax error.
                        Select Case OpStr
                            Case "OR"
                                OpNum = 43
                            Case "XOR"
                                OpNum = 44
                            Case "MOD"
                                OpNum = 34
                            Case "AND"
                                OpNum = 35
                            Case "EQ"
                                OpNum = 51
                            Case "NE"
                                OpNum = 52
                            Case "LT"
                                OpNum = 53
                            Case "LE"
                                OpNum = 54
                            Case "GT"
                                OpNum = 55
                            Case "GE"
                                OpNum = 56
                            Case "LN"
                                OpNum = 23
                                GoTo fct_next
                            Case "ATN"
                                OpNum = 14
                                ATANPresent = True
                                GoTo fct_next
                            Case "ATAN"
                                OpNum = 14
                                ATANPresent = True
                                GoTo fct_next
                            Case "ACOS"
                                OpNum = 15
                                GoTo fct_next
                            Case "ASIN"
                                OpNum = 25
                                GoTo fct_next
                            Case "SQR"
                                OpNum = 16
                                GoTo fct_next
                            Case "SQRT"
                                OpNum = 16
                                GoTo fct_next
                            Case "SIN"
                                OpNum = 11
                                GoTo fct_next
                            Case "COS"
                                OpNum = 12
                                GoTo fct_next
                            Case "TAN"
                                OpNum = 13
                                GoTo fct_next
                            Case "ABS"
                                OpNum = 17
                                GoTo fct_next
                            Case "BIN"
                                OpNum = 18
                                GoTo fct_next
                            Case "BCD"
                                OpNum = 19
                                GoTo fct_next
                            Case "RND"
                                OpNum = 20
                                GoTo fct_next
                            Case "FIX"
                                OpNum = 21
                                GoTo fct_next
                            Case "FUP"
                                OpNum = 22
                                GoTo fct_next
                            Case "EXP"
                                OpNum = 24
                                GoTo fct_next
                            Case "ROUND"
                                OpNum = 20
                                GoTo fct_next
                            Case Else
                                ErrCode = ExpErrEnum.ERR_EXPRESSION_SYTAX_ERROR
                                GoTo parse_Exit
                        End Select
                        GoTo fct_end

chk_symbols:
                        If Op1 = "#" Then
                            '-------- Variables --------
                            If OpNo > 0 AndAlso (ExpOp(OpNo - 1).Op = 3 Or ExpOp(OpNo - 1).Op = 1) Then GoTo parse_End
                            If Lp < Len(iString) Then
                                Op2 = Mid(iString, Lp + 1, 1)
                                If Op2 >= "0" And Op2 <= "9" Then
                                    ' The number after "#" names the variable, and its value is
                                    ' the operand.
                                    Lp += 1
                                    ' GetValue runs first and clears w2, then GetVariable sets it,
                                    ' so OpNull ends up marking an empty variable; "#12" reads
                                    ' variable 12.
                                    ExpOp(OpNo).OpVal = GetVariable(GetValue(iString, Lp, w2), w2)
                                    ExpOp(OpNo).Op = 1
                                    ExpOp(OpNo).OpNull = w2
                                    GoTo next_ParseExpLoop
                                ElseIf Op2 = "[" Or Op2 = "#" Then
                                    ExpOp(OpNo).Op = 29
                                    ExpOp(OpNo).OpVal = 0.0#
                                    Lp += 1
                                    GoTo next_ParseExpLoop
                                End If
                            End If
                            ' A "#" at the end of the text or before any other character is a
                            ' syntax error.
                            ErrCode = ExpErrEnum.ERR_EXPRESSION_SYTAX_ERROR
                            GoTo parse_Exit
                        End If
                        ' Any other character ends the expression without being consumed, and
                        ' DoCalc decides whether it separates expressions or is an error.
                        GoTo parse_End
                End Select
fct_end:
                ' Stores a binary operator in the current slot and moves Lp past its symbol or
                ' word.
                ExpOp(OpNo).OpLp = Lp
                Lp += OpStr.Length
                ExpOp(OpNo).Op = OpNum
                ExpOp(OpNo).OpVal = 0.0#
                GoTo next_ParseExpLoop
fct_next:
                '-------- Functions --------
                ExpOp(OpNo).Op = OpNum
                Lp += OpStr.Length
                OpNo += 1
                ExpOp(OpNo).Op = 2
                ExpOp(OpNo).OpLp = Lp
                sq1 += 1

                If Lp > iString.Length Then Exit Do
                If iString.Substring(Lp - 1, 1) <> "[" Then Exit Do
                Lp = Lp + 1
            End If
next_ParseExpLoop:
        Loop
        ErrCode = ExpErrEnum.ERR_EXPRESSION_SYTAX_ERROR
        GoTo parse_Exit
parse_End:
        ' OpNo is the slot being filled when parsing stopped, so it equals the number of finished
        ' tokens.
        NumOps = OpNo
        LastOp = OpNo - 1
        ' Unclosed brackets, including a function's implied one, are reported after the tokens are
        ' recorded.
        If sq1 > sq2 Then ErrCode = ExpErrEnum.ERR_GROUPING_MISMATCH
parse_Exit:
        ' ExpStr receives exactly the consumed characters, whatever the outcome.
        ExpStr = Mid(iString, LpStart, Lp - LpStart)
        Return ErrCode
    End Function

    ''' <summary>
    ''' Collapses the tokens left by ParseExp in place to one value and returns it. IsNull is set
    ''' when that value came from an empty variable; on the first math error errCode is set and 0 is
    ''' returned. Each round applies functions and operators level by level inside the innermost
    ''' group, then removes the brackets around the single remaining operand.
    ''' </summary>
    Public Function Evaluate(ByRef IsNull As Boolean, ByRef errCode As ExpErrEnum) As Double
        Dim Ty As Double
        errCode = ExpErrEnum.ERR_NONE
        IsNull = False
        Dim N1 As Boolean = False
        Dim w4, w5 As Boolean
        Dim s1, F1 As Double
        Dim VbFct As Integer
        Dim ScanStart, ScanEnd, OpNo As Integer
        Dim Tx As Integer
        ' With no tokens, as after an empty expression, the result is 0 and not null.
        If NumOps = 0 Then Return 0

        Do
            If errCode <> ExpErrEnum.ERR_NONE Then Return 0.0#

            ' Finishes once everything has collapsed to one operand.
            If NumOps = 1 And ExpOp(0).Op = 1 Then
                IsNull = ExpOp(0).OpNull
                Return ExpOp(0).OpVal
            End If

            ' VbFct is the precedence level: 1 functions (codes 11–29), 2 ^ * / MOD AND, 3 + - OR
            ' XOR, 4 comparisons.
            For VbFct = 1 To 4
                ScanStart = 0
                ScanEnd = LastOp
                ' The scan range is the innermost group's content: just after the last "[" before
                ' the first "]". For 2 * [ 3 + 4 ] at indices 0..6 that is 3..5; with no brackets
                ' it is the whole list.
                For OpNo = 0 To LastOp
                    If ExpOp(OpNo).Op = 2 Then ScanStart = OpNo + 1
                    If ExpOp(OpNo).Op = 3 Then
                        ScanEnd = OpNo - 1
                        Exit For
                    End If
                Next
scan_Restart:
                Do
                    F1 = 0.0#
                    For OpNo = ScanStart To ScanEnd
                        ' And binds tighter than Or, so this is four alternatives, one per level.
                        If VbFct = 1 And ExpOp(OpNo).Op > 10 And ExpOp(OpNo).Op < 30 Or VbFct = 2 And ExpOp(OpNo).Op > 30 And ExpOp(OpNo).Op < 40 Or VbFct = 3 And ExpOp(OpNo).Op > 40 And ExpOp(OpNo).Op < 50 Or VbFct = 4 And ExpOp(OpNo).Op > 50 And ExpOp(OpNo).Op < 60 Then
                            ' The right operand is always the next entry; the left one is F1 and
                            ' N1, carried over from the previous entry of the scan.
                            w4 = ExpOp(OpNo + 1).OpNull
                            s1 = ExpOp(OpNo + 1).OpVal
                            w5 = False
                            '******* do function calculations *********
                            Select Case ExpOp(OpNo).Op
                                '--------------------- Monadic Functions ---------------------
                                Case 11
                                    Ty = Math.Sin(s1 * Deg2Rad)
                                Case 12
                                    Ty = Math.Cos(s1 * Deg2Rad)
                                Case 13
                                    Ty = Math.Tan(s1 * Deg2Rad)
                                Case 14
                                    ' ATN returns degrees: ATN[1] gives 45.
                                    Ty = Math.Atan(s1) * Rad2Deg
                                Case 15
                                    ' ACOS in degrees through arctangent: for 0.5,
                                    ' atan(-0.5/0.866) is -30, plus 90 gives 60. The ends ±1 are
                                    ' set directly because the square root would be zero there.
                                    If s1 = 1.0# Then
                                        Ty = 0.0#
                                    ElseIf s1 = -1.0# Then
                                        Ty = 180.0#
                                    ElseIf s1 < -1.0# Or s1 > 1.0# Then
                                        errCode = ExpErrEnum.ERR_OPERAND_OUT_OF_RANGE
                                        Return 0.0#
                                    Else
                                        Ty = Math.Atan(-s1 / Math.Sqrt(-s1 * s1 + 1.0#)) * Rad2Deg + 90.0#
                                    End If
                                Case 25
                                    ' ASIN likewise: 0.5 gives atan(0.5/0.866) = 30, and ±1 are
                                    ' set directly to avoid dividing by zero.
                                    If s1 = 1.0# Then
                                        Ty = 90.0#
                                    ElseIf s1 = -1.0# Then
                                        Ty = -90.0#
                                    ElseIf s1 < -1.0# Or s1 > 1.0# Then
                                        errCode = ExpErrEnum.ERR_OPERAND_OUT_OF_RANGE
                                        Return 0.0#
                                    Else
                                        Ty = Math.Atan(s1 / Math.Sqrt(-s1 * s1 + 1.0#)) * Rad2Deg
                                    End If
                                Case 16
                                    If s1 < 0.0# Then
                                        errCode = ExpErrEnum.ERR_SQR_OPERAND_IS_NEGATIVE
                                        Return 0.0#
                                    End If
                                    Ty = Math.Sqrt(s1)
                                Case 17
                                    Ty = Math.Abs(s1)
                                Case 18
                                    Ty = Val(Base10To16(s1, 8))
                                Case 19
                                    Ty = Base16To10(Trim(Str(s1)))
                                Case 20
                                    ' RND and ROUND use Math.Round's default round-half-to-even:
                                    ' 2.5 gives 2 and 3.5 gives 4.
                                    Ty = Math.Round(s1)
                                Case 21
                                    ' FIX truncates toward zero: -2.7 gives -2.
                                    Ty = Fix(s1)
                                Case 22
                                    ' FUP moves away from zero: 2.1 gives 3, 2.0 stays 2, and -2.7
                                    ' gives -3 through Int.
                                    If s1 > 0.0# Then
                                        Ty = s1
                                        If s1 > Fix(s1) Then Ty = Fix(s1 + 1.0#)
                                    Else
                                        Ty = Int(s1)
                                    End If
                                Case 23
                                    ' LN rejects negative and zero operands with different codes.
                                    If s1 < 0.0# Then
                                        errCode = ExpErrEnum.ERR_LN_OPERAND_IS_NEGATIVE
                                        Return 0.0#
                                    End If
                                    If s1 = 0.0# Then
                                        errCode = ExpErrEnum.ERR_OPERAND_OUT_OF_RANGE
                                        Return 0.0#
                                    End If
                                    Ty = Math.Log(s1)
                                Case 24
                                    Ty = Math.Exp(s1)
                                ' "#[n]" and "##n" read the variable whose number is the value
                                ' that follows.
                                Case 29
                                    Ty = GetVariable(s1, w5)
                                    '--------------------- Dyadic Functions ---------------------
                                Case 31
                                    Ty = Math.Pow(F1, s1)
                                Case 32
                                    Ty = F1 * s1
                                Case 33
                                    If s1 = 0.0# Then
                                        errCode = ExpErrEnum.ERR_DIVISION_BY_ZERO
                                        Return 0.0#
                                    End If
                                    Ty = F1 / s1
                                Case 34
                                    If s1 = 0.0# Then
                                        errCode = ExpErrEnum.ERR_MOD_DIVISION_BY_ZERO
                                        Return 0.0#
                                    End If
                                    ' Mod keeps the sign of the left operand and accepts
                                    ' fractions: -7 MOD 3 gives -1 and 7.5 MOD 2 gives 1.5.
                                    Ty = F1 Mod s1
                                Case 35
                                    ' AND, OR and XOR first round both sides to Long with CLng,
                                    ' halves to even (2.5 becomes 2), then combine bits: 6 AND 3
                                    ' gives 2. A value outside the Long range raises a runtime
                                    ' error that DoCalc's handler reports.
                                    Ty = CLng(F1) And CLng(s1)
                                Case 41
                                    Ty = F1 + s1
                                Case 42
                                    Ty = F1 - s1
                                Case 43
                                    Ty = CLng(F1) Or CLng(s1)
                                Case 44
                                    Ty = CLng(F1) Xor CLng(s1)
                                ' With a null flag on either side, EQ gives 1 only when both are
                                ' null, and NE gives the reverse. LT, LE, GT and GE ignore the
                                ' flags. w5 stays False, so only an empty variable read by op 29
                                ' carries the null flag.
                                Case 51
                                    Ty = 0.0#
                                    If N1 Or w4 Then
                                        If N1 And w4 Then
                                            Ty = 1.0#
                                        End If
                                    ElseIf F1 = s1 Then
                                        Ty = 1.0#
                                    End If
                                Case 52
                                    Ty = 0.0#
                                    If N1 Or w4 Then
                                        If N1 And w4 Then
                                            Ty = 0.0#
                                        Else
                                            Ty = 1.0#
                                        End If
                                    Else
                                        If F1 <> s1 Then
                                            Ty = 1.0#
                                        End If
                                    End If
                                Case 53
                                    ' An empty variable takes part in these four comparisons as 0.
                                    If F1 < s1 Then
                                        Ty = 1.0#
                                    Else
                                        Ty = 0.0#
                                    End If
                                Case 54
                                    If F1 <= s1 Then
                                        Ty = 1.0#
                                    Else
                                        Ty = 0.0#
                                    End If
                                Case 55
                                    If F1 > s1 Then
                                        Ty = 1.0#
                                    Else
                                        Ty = 0.0#
                                    End If
                                Case 56
                                    If F1 >= s1 Then
                                        Ty = 1.0#
                                    Else
                                        Ty = 0.0#
                                    End If
                            End Select
                            ' A function, or an operator at the very start of the range, turns
                            ' into the result operand and only its argument is removed: with SIN
                            ' at 0 and 30 at 1, entry 0 becomes 0.5. Otherwise the result goes
                            ' into the left operand and the operator and right operand are
                            ' removed: 3 * 4 at 2..4 leaves 12 at 2.
                            If OpNo = ScanStart Or ExpOp(OpNo).Op > 10 And ExpOp(OpNo).Op < 30 Then
                                ExpOp(OpNo).Op = 1
                                ExpOp(OpNo).OpVal = Ty
                                ExpOp(OpNo).OpNull = w5
                                For Tx = OpNo + 1 To LastOp
                                    ExpOp(Tx) = ExpOp(Tx + 1)
                                    ExpOp(Tx).OpVal = ExpOp(Tx + 1).OpVal
                                    ExpOp(Tx).OpNull = ExpOp(Tx + 1).OpNull
                                Next
                                NumOps -= 1
                                LastOp -= 1
                                ScanEnd -= 1
                                ' Rescanning from ScanStart after every reduction makes each level
                                ' reduce strictly left to right.
                                GoTo scan_Restart
                            Else
                                ExpOp(OpNo - 1).OpVal = Ty
                                ExpOp(OpNo - 1).OpNull = w5
                                For Tx = OpNo To LastOp - 2
                                    ExpOp(Tx) = ExpOp(Tx + 2)
                                    ExpOp(Tx).OpVal = ExpOp(Tx + 2).OpVal
                                    ExpOp(Tx).OpNull = ExpOp(Tx + 2).OpNull
                                Next
                                NumOps -= 2
                                LastOp -= 2
                                ScanEnd -= 2
                                GoTo scan_Restart
                            End If
                        End If
                        ' This entry becomes the left operand for an operator that follows it.
                        N1 = ExpOp(OpNo).OpNull
                        F1 = ExpOp(OpNo).OpVal
                    Next
                    Exit Do
                Loop
            Next
            ' After all four levels the innermost group should hold one operand; it is copied onto
            ' the "[" slot and its old slot and the "]" are removed. "SIN [ 30 ]", stored as 11,
            ' 2, 1, 3, becomes 11, 1(30), which level 1 reduces in the next round.
            If NumOps <> 1 Then
                ' An operand directly before a group means two values with no operator: "[1][2]"
                ' becomes 1 [ 2 ] and fails here.
                If ScanStart > 1 AndAlso ExpOp(ScanStart - 2).Op = 1 Then errCode = ExpErrEnum.ERR_MISSING_OPERATOR : Return 0.0#
                If ScanStart > 0 Then
                    ExpOp(ScanStart - 1) = ExpOp(ScanStart)
                    ExpOp(ScanStart - 1).OpVal = ExpOp(ScanStart).OpVal
                    ExpOp(ScanStart - 1).OpNull = ExpOp(ScanStart).OpNull
                    For OpNo = ScanStart To LastOp - 2
                        ExpOp(OpNo).Op = ExpOp(OpNo + 2).Op
                        ExpOp(OpNo).OpVal = ExpOp(OpNo + 2).OpVal
                        ExpOp(OpNo).OpNull = ExpOp(OpNo + 2).OpNull
                    Next
                    NumOps -= 2
                    LastOp -= 2
                Else
                    ' No brackets remain but more than one token does, as with "2 3" from two
                    ' adjacent numbers.
                    errCode = ExpErrEnum.ERR_EXPRESSION_SYTAX_ERROR : Return 0.0#
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Reads a number with an optional sign at Lp and moves Lp past it; returns 0 when no digits
    ''' follow and always clears IsNull.
    ''' </summary>
    Private Function GetValue(ByVal InpStr As String, ByRef Lp As Integer, ByRef IsNull As Boolean) As Double
        Dim RetVal As Double
        Dim sNum As String = ""
        Dim Symb As String
        Dim NegFlag As Boolean = False
        IsNull = False
        If Lp > Len(InpStr) Then GoTo value_End

        Symb = Mid(InpStr, Lp, 1)
        If Symb = "+" Or Symb = "-" Then
            If Symb = "-" Then NegFlag = True
            Lp += 1
            If Lp > Len(InpStr) Then GoTo value_End
            Symb = Mid(InpStr, Lp, 1)
        End If
        ' Accepts digits and at most one decimal point: this loop stops right after a point
        ' character and the next takes digits only, so "12.5.3" yields 12.5 with Lp left on the
        ' second point.
        While Lp <= Len(InpStr)
            Symb = Mid(InpStr, Lp, 1)
            If InStr(1, "0123456789." + _DP, Symb, CompareMethod.Text) = 0 Then Exit While
            sNum = sNum + Symb
            Lp += 1
            If InStr(1, "." + _DP, Symb, CompareMethod.Text) <> 0 Then Exit While
        End While

        While Lp <= Len(InpStr)
            Symb = Mid(InpStr, Lp, 1)
            If InStr(1, "0123456789", Symb, CompareMethod.Text) = 0 Then Exit While
            sNum = sNum + Symb
            Lp += 1
        End While

value_End:
        If sNum <> "" Then
            RetVal = Val(sNum)
        Else
            RetVal = 0.0#
        End If

        If NegFlag Then RetVal = -RetVal
        Return RetVal
    End Function

    ''' <summary>
    ''' The value of variable vNum in the store that SetExtendedSysVar fills. A variable that was
    ''' never set, or was set to "", is empty: it yields 0 with IsNull set.
    ''' </summary>
    Private Function GetVariable(ByVal vNum As Double, ByRef IsNull As Boolean) As Double
        Dim sVal As String = ""
        ' With no store allocated yet every variable is empty. CInt rounds half to even, so #[2.5]
        ' reads variable 2, and Val takes the leading number of the stored text, so "12abc" gives
        ' 12.
        If Not IsNothing(XSysVarNum) Then sVal = GetExtendedSysVar(CInt(vNum))
        IsNull = (sVal = "")
        Return Val(sVal)
    End Function

    ''' <summary>
    ''' Returns ast uppercased with every character of code 32 or below removed: " a b" gives "AB".
    ''' </summary>
    Public Function RemoveWhiteSpace(ByVal ast As String) As String
        Dim x As Integer
        Dim Res As String = ""
        For x = 1 To Len(ast)
            If AscW(Mid(ast, x, 1)) > 32 Then Res = Res + ast.Substring(x - 1, 1).ToUpper
        Next
        Return Res
    End Function

    ''' <summary>
    ''' Stores VVal under vNum and mirrors three ranges onto linked numbers. 7000–7999 also writes
    ''' vNum+7000 and vNum+63000 (7005 to 14005 and 70005). 14000–19999 also writes vNum+56000 and,
    ''' below 14950, vNum-7000 (14005 to 70005 and 7005). 70000–75999 also writes vNum-63000 when
    ''' that is below 7950 (70005 to 7005). Other numbers are stored once.
    ''' </summary>
    Public Sub SetExtendedSysVar(ByVal vNum As Integer, ByVal VVal As String)
        Dim TVar As Integer
        If vNum >= 7000 And vNum < 8000 Then
            AddExtendedSysVar(vNum, VVal)
            vNum += 7000
            AddExtendedSysVar(vNum, VVal)
            vNum += 56000
            AddExtendedSysVar(vNum, VVal)
        ElseIf vNum >= 14000 And vNum < 20000 Then
            AddExtendedSysVar(vNum, VVal)
            vNum += 56000
            AddExtendedSysVar(vNum, VVal)
            TVar = vNum - 63000
            If TVar < 7950 Then AddExtendedSysVar(TVar, VVal)
        ElseIf vNum >= 70000 And vNum < 76000 Then
            AddExtendedSysVar(vNum, VVal)
            TVar = vNum - 56000
            TVar = TVar - 7000
            If TVar < 7950 Then AddExtendedSysVar(TVar, VVal)
        Else
            AddExtendedSysVar(vNum, VVal)
        End If
    End Sub

    ''' <summary>
    ''' Sets or adds one entry in XSysVarNum and XSysVarVal. XSysVarNum must already hold an array,
    ''' since UBound of Nothing fails, and XSysVarVal must have the same bound.
    ''' </summary>
    Public Sub AddExtendedSysVar(ByVal vNum As Integer, ByVal vVal As String)
        Dim x, UB As Integer
        UB = UBound(XSysVarNum)
        ' An upper bound of 0 means no entries yet, so both arrays are rebuilt with one used slot
        ' at index 1.
        If UB = 0 Then
            ReDim XSysVarNum(1)
            ReDim XSysVarVal(1)
            XSysVarNum(1) = vNum
            XSysVarVal(1) = vVal
            Exit Sub
        End If
        ' Linear search; a repeated number overwrites its value, so each number appears only once.
        For x = 1 To UB
            If XSysVarNum(x) = vNum Then
                XSysVarVal(x) = vVal
                Exit Sub
            End If
        Next
        ' A new number is appended, growing both arrays by one.
        ReDim Preserve XSysVarNum(UB + 1)
        ReDim Preserve XSysVarVal(UB + 1)
        XSysVarNum(UB + 1) = vNum
        XSysVarVal(UB + 1) = vVal
    End Sub

    ''' <summary>
    ''' Returns the stored text for vNum, or "" when absent, so a missing variable and one set to ""
    ''' look the same to GetVariable. XSysVarNum must hold an array.
    ''' </summary>
    Public Function GetExtendedSysVar(ByVal vNum As Integer) As String
        Dim x As Integer
        If UBound(XSysVarNum) = 0 Then GetExtendedSysVar = "" : Exit Function

        For x = 1 To UBound(XSysVarNum)
            If XSysVarNum(x) = vNum Then
                Return XSysVarVal(x)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Gives variable vNum the name vName, renaming an existing entry or appending a new one. Index
    ''' 0 is unused, and NamedVars must already hold an array, which IsNamedVariable creates when
    ''' missing.
    ''' </summary>
    Public Sub SetNamedVariable(ByVal vNum As Integer, ByVal vName As String)
        Dim x As Integer
        For x = 1 To UBound(NamedVars)
            If NamedVars(x).vNumber = vNum Then Exit For
        Next

        ' When the search finds nothing, x ends at UBound+1, which selects the append path.
        If x > UBound(NamedVars) Then
            ReDim Preserve NamedVars(UBound(NamedVars) + 1)
            NamedVars(UBound(NamedVars)).vNumber = vNum
            NamedVars(UBound(NamedVars)).vName = vName
        Else
            NamedVars(x).vName = vName
        End If
    End Sub

    ''' <summary>
    ''' Checks case-insensitively whether any entry from index 1 has the name vName, first creating
    ''' NamedVars with only slot 0 if it is Nothing.
    ''' </summary>
    Public Function IsNamedVariable(ByVal vName As String) As Boolean
        Dim i As Integer
        If IsNothing(NamedVars) Then ReDim NamedVars(0)
        For i = 1 To UBound(NamedVars)
            If NamedVars(i).vName.ToUpper = vName.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps a code to the message DoCalc reports; any value outside the enum gives the fallback
    ''' text.
    ''' </summary>
    Public Function GetMsgString(ByVal MsgCode As ExpErrEnum) As String
        Select Case MsgCode
            Case ExpErrEnum.ERR_NONE : Return "No Error"
            Case ExpErrEnum.ERR_EXPRESSION_SYTAX_ERROR : Return "Expression Syntax Error"
            Case ExpErrEnum.ERR_GROUPING_MISMATCH : Return "Grouping Mismatch"
            Case ExpErrEnum.ERR_MISSING_OPERATOR : Return "Missing Operator"
            Case ExpErrEnum.ERR_INVALID_VARIABLE_NUMBER : Return "Invalid Variable Number"
            Case ExpErrEnum.ERR_SQR_OPERAND_IS_NEGATIVE : Return "Sqr Operand Is Negative"
            Case ExpErrEnum.ERR_LN_OPERAND_IS_NEGATIVE : Return "LN Operand Is Negative"
            Case ExpErrEnum.ERR_DIVISION_BY_ZERO : Return "Division by Zero"
            Case ExpErrEnum.ERR_MOD_DIVISION_BY_ZERO : Return "MOD Division by Zero"
            Case ExpErrEnum.ERR_INVALID_CHARACTER : Return "Invalid Character"
            Case ExpErrEnum.ERR_INVALID_CHARACTER_IN_EXPRESSION : Return "Invalid Character in Expression"
            Case ExpErrEnum.ERR_CANNOT_ASSIGN_VARIABLE0 : Return "Cannot Assign Variable #0"
            Case ExpErrEnum.ERR_EXPECTED_VARIABLE_NUMBER : Return "Expected Variable Number"
            Case ExpErrEnum.ERR_EXPECTED_EXPRESSION : Return "Expected Expression"
            Case ExpErrEnum.ERR_ATAN_FORMAT_ERROR : Return "ATAN Format Error"
            Case ExpErrEnum.ERR_OPERAND_OUT_OF_RANGE : Return "Operand Out Of Range"
            Case Else : Return "Unknow Error"
        End Select
    End Function
#End Region

End Class
