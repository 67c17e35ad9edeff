' Evaluates arithmetic expressions written as text, such as "#1+SIN[30]", and keeps the numbered
' variable store those expressions read from. DoCalc drives the work. ParseExp turns one
' expression into tokens in the shared ExpOp list and sets NumOps, LastOp and ATANPresent.
' Evaluate then reduces that same list in place, innermost bracket group first, through four
' precedence levels, so the two must run in that order for every expression. SetExtendedSysVar and
' AddExtendedSysVar keep values in the parallel XSysVarNum and XSysVarVal arrays, and "#n"
' operands read them back through GetVariable. GetMsgString turns every step's error code into
' text.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Math

Module modEvalExpression

    ''' <summary>
    ''' These numbers match the literal codes that ParseExp, Evaluate and DoCalc return, and
    ''' GetMsgString maps each one to its message, so a code must keep its number for that mapping
    ''' to hold.
    ''' </summary>
    Public Enum ExpErr
        Expression_Sytax_Error = 1
        Grouping_Mismatch = 2
        Missing_Operator = 3
        Invalid_Variable_Number = 4
        Sqr_Operand_Is_Negative = 5
        LN_Operand_Is_Negative = 6
        Division_by_Zero = 7
        MOD_Division_by_Zero = 8
        Invalid_Character = 9
        Invalid_Character_in_Expression = 10
        Cannot_Assign_Variable_0 = 11
        Expected_Variable_Number = 12
        Expected_Expression = 13

        ATAN_Format_Error = 15

        Operand_Out_Of_Range = 18
    End Enum

    ''' <summary>
    ''' Only these letters may start a word in ParseExp; any other character that is not an operator
    ''' ends the current expression without being consumed.
    ''' </summary>
    Private Const AlphaString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Characters that may continue a word once it has started, so a name runs on to the first
    ''' character outside this set: "1 AND3" reads the word "AND3", which is unknown and gives error
    ''' 1.
    ''' </summary>
    Private Const VarNameSring As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ_0123456789"
    ''' <summary>
    ''' Pattern that DoCalc passes to RegionalFormat for each result; read as a numeric format it
    ''' keeps at least one digit on each side of the point and allows up to 15 fraction digits.
    ''' </summary>
    Private Const lvf As String = "##############0.0##############"
    Public Const MAXVarNum As Integer = 99999
    ''' <summary>
    ''' Trigonometry works in degrees: SIN, COS and TAN scale their argument by Deg2Rad, and ATAN,
    ''' ACOS and ASIN scale their result by Rad2Deg.
    ''' </summary>
    Private Const Deg2Rad As Double = PI / 180
    Private Const Rad2Deg As Double = 180.0 / PI

    ''' <summary>
    ''' One token of a parsed expression. Op is 1 for an operand, 2 for "[", 3 for "]", 11 to 29 for
    ''' single-operand functions, and 31 to 35, 41 to 44 or 51 to 56 for binary operators, one band
    ''' per precedence level. OpVal and OpNull carry an operand's value and empty flag, and OpLp the
    ''' input position the token was read at.
    ''' </summary>
    Public Structure OpType
        Public Op As Integer
        Public OpVal As Double
        Public OpNull As Boolean
        Public OpLp As Integer
    End Structure

    ''' <summary>
    ''' Token list shared by ParseExp, CheckATANFormat and Evaluate. ParseExp fills it from slot 0
    ''' and Evaluate collapses it in place, so each evaluation needs a fresh parse; an index past
    ''' slot 100 raises an exception that DoCalc's handler reports.
    ''' </summary>
    Private ExpOp(100) As OpType
    ''' <summary>
    ''' NumOps is the token count and LastOp the index of the last token; both shrink as Evaluate
    ''' merges tokens and grow as CheckATANFormat inserts brackets.
    ''' </summary>
    Private NumOps As Integer
    Private LastOp As Integer
    ''' <summary>
    ''' Set by ParseExp when ATN or ATAN appears; Evaluate reads it to decide on the bracket rewrite
    ''' and on the sign cases in division.
    ''' </summary>
    Private ATANPresent As Boolean
    ''' <summary>
    ''' Pairs a variable number with a name; NamedVars holds these from index 1, and slot 0 is only
    ''' a placeholder.
    ''' </summary>
    Public Structure NVarType
        Public vName As String
        Public vNumber As Integer
    End Structure

    ''' <summary>
    ''' Parallel arrays: XSysVarVal(i) is the text value of variable XSysVarNum(i). Index 0 is never
    ''' used, so a UBound of 0 means the store is empty.
    ''' </summary>
    Public XSysVarNum() As Integer
    Public XSysVarVal() As String
    Public NamedVars() As NVarType

    Public ComVar(1000) As String
    Public SysVar(5400) As String
    Private pLvl As Integer = 0

    ''' <summary>
    ''' Returns True once it meets a second character that is not a digit or decimal mark, or a "+"
    ''' or "-" past the first position. So "-5" and "#5" give False, while "5-3", "#5+1" and "AB"
    ''' give True; an empty string gives False.
    ''' </summary>
    Public Function IsExpression(ByVal xStr As String) As Boolean
        '--Test to determine if an expression needs to be evaluated
        Dim Temp As String
        Dim Lp As Integer
        Dim FoundNonNumeric As Boolean = False

        For Lp = 1 To Len(xStr)
            Temp = Mid(xStr, Lp, 1)
            If InStr(1, "0123456789." & _DP, Temp, vbTextCompare) = 0 Then
                If InStr(1, "-+", Temp, vbTextCompare) > 0 Then
                    If Lp > 1 Then Return True
                End If
                ' The first non-numeric character is allowed, so a single leading "#" or sign
                ' still counts as a plain value.
                If FoundNonNumeric Then Return True
                FoundNonNumeric = True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Parses and evaluates expression after expression from the same text until the position
    ''' passes its end. It returns 0 with strResult holding the last value, or "&lt;empty&gt;" when
    ''' that value came from an empty variable. For "#1=5" the first pass reads variable 1 and stops
    ''' at "=", and the second skips "=" and reads 5, so the result is 5 formatted.
    ''' </summary>
    Public Function DoCalc(ByVal ExpCalc As String, ByRef strResult As String) As Integer
        '--The main expression parsing function.
        '- ExpCalc can contain an expression, or a series of expressions.
        '--Returns the value of the last expression if there are several following expression.
        '-- All errors are reported using strResult as a return variable and DoCalc function value

        Dim Temp As String = ""
        Dim CalcStr As String
        Dim OutVal As Double, ErrCode As Integer, IsNull As Boolean
        Dim Lp As Integer = 1, LL As Integer = 1

        On Error GoTo HandleError
        ' Uppercasing once lets the keyword and function tables compare against capitals only.
        CalcStr = UCase(ExpCalc)
        If Len(CalcStr) = 0 Then
            strResult = ""
            Return 0
        End If

        Do
            ' LL keeps where this pass started, so the check below can catch a pass that consumed
            ' nothing.
            LL = Lp
            If Lp <= Len(CalcStr) Then
                ErrCode = ParseExp(CalcStr, Lp)

                ' Evaluate runs only after a clean parse, because every failed parse leaves NumOps
                ' at 0 and the token list incomplete.
                If ErrCode = 0 Then OutVal = Evaluate(IsNull, ErrCode)
            Else
                ' The text is used up, and Temp holds the formatted value of the last expression.
                strResult = Temp
                Return 0
            End If

            If ErrCode > 0 Then
                strResult = GetMsgString(ErrCode)
                Return ErrCode
            End If

            ' ParseExp stops without moving at a character that cannot start a token, such as "@";
            ' without this check the loop would parse the same spot forever. For "5 @" the first
            ' pass yields 5 and stops at "@", and the second consumes nothing and returns 10.
            If Lp = LL Then
                strResult = "Invalid character in expression"
                Return 10
            End If

            If IsNull Then
                Temp = "<empty>"
            Else
                Temp = RegionalFormat(OutVal, lvf)
            End If
        Loop

' Any runtime exception in the loop, including one raised inside ParseExp or Evaluate, lands here;
' it is logged and its number becomes the return value.
HandleError:
        Temp = "Error in modEvalExpression::DoCalc!  " & Err.Number & ", " & Err.Description

        AddToErrorLog(Temp)
        strResult = Err.Description

        DoCalc = Err.Number

    End Function

    ''' <summary>
    ''' Reads one expression starting at Lp into ExpOp, one token per slot. It stops at the end of
    ''' the input or at the first character that cannot continue the expression: a "[" or "#" after
    ''' an operand, or a symbol it does not know. That character is left unconsumed so DoCalc can
    ''' start the next expression there. Unknown words, a stray "#" and a function name without "["
    ''' give 1; unbalanced brackets give 2.
    ''' </summary>
    Public Function ParseExp(ByVal iString As String, ByRef Lp As Integer, Optional ByRef ExpStr As String = "") As Integer
        '--The parser module.
        '- Accepts the complete input string and the point on the string to start evaluating
        '-- from, as well as an optional string to hold the parsed expression.
        '--Returns 0 if no errors have occured, otherwise an error code.
        '-- On exit Lp points to the start of the next expression and
        '-- ExpStr will contain the equation that was just parsed

        Dim CloseDepth As Integer, j As Integer
        Dim Op As Integer, StartLp As Integer
        Dim C1 As String, C2 As String
        Dim FNCDepth As Integer, ArrayDepth As Integer

        ParseExp = 0
        ' FNCDepth is the write index into ExpOp, not a nesting depth: it starts at -1 so the
        ' increment at the top of each pass writes slot 0 first.
        FNCDepth = -1
        ' NumOps stays 0 on every error exit, so a failed parse leaves nothing for Evaluate to
        ' reduce.
        NumOps = 0
        StartLp = Lp
        ExpStr = ""
        ATANPresent = False


        If iString = "" Then Return 0

        iString = UCase(iString)
        ' A leading "=" is skipped, so the text after an "=" that ended the previous expression
        ' parses as a new expression.
        If Mid(iString, Lp, 1) = "=" Then Lp += 1

        Do
            FNCDepth += 1
            ExpOp(FNCDepth).OpNull = False

            Do
                ExpOp(FNCDepth).OpLp = Lp
                If Lp > Len(iString) Then GoTo Lp3

                C1 = Mid(iString, Lp, 1)
                ' Spaces and control characters (codes below 33) are skipped, and reaching the end
                ' here is a normal finish.
                If AscW(C1) >= 33 Then Exit Do
                Lp += 1
            Loop

            ' A digit or decimal mark starts an unsigned number; the characters of _DP are
            ' accepted as decimal marks alongside ".".
            If InStr(1, "0123456789." & _DP, C1, vbTextCompare) <> 0 Then
                ExpOp(FNCDepth).Op = 1
                ExpOp(FNCDepth).OpVal = GetValue(iString, Lp, ExpOp(FNCDepth).OpNull)
                GoTo Lp1
            Else
                '--Determine operand or operator value
                C2 = "1"
                j = Lp
                Select Case C1
                    Case "["
                        ' A "[" directly after an operand starts a new expression instead: "2[3]"
                        ' is read as the two expressions 2 and [3], with Lp left on the "[".
                        If FNCDepth > 0 Then
                            If ExpOp(FNCDepth - 1).Op = 1 Then GoTo Lp3
                        End If

                        ExpOp(FNCDepth).Op = 2
                        ExpOp(FNCDepth).OpVal = 0
                        Lp += 1
                        ' ArrayDepth and CloseDepth count every "[" and "]" met so far. A "]" that
                        ' makes the closes exceed the opens fails at once with 2, and opens still
                        ' unclosed at the end also give 2.
                        ArrayDepth += 1
                        GoTo Lp1
                    Case "]"
                        ExpOp(FNCDepth).Op = 3
                        ExpOp(FNCDepth).OpVal = 0
                        Lp += 1
                        CloseDepth += 1
                        If CloseDepth > ArrayDepth Then ParseExp = 2 : GoTo HandleExit
                        GoTo Lp1
                    Case "+"
                        Op = 41
                        ' A sign that is the first token gets an inserted 0 operand before it, so
                        ' "-5" becomes "0-5" and the sign is stored at Lp2 as a binary operator.
                        If FNCDepth = 0 Then
                            ExpOp(FNCDepth).Op = 1
                            ExpOp(FNCDepth).OpVal = 0
                            ExpOp(FNCDepth).OpLp = Lp
                            FNCDepth += 1
                        Else
                            Select Case ExpOp(FNCDepth - 1).Op
                                ' After "[", the sign becomes a binary operator on an inserted
                                ' zero, so "[-2]" is read as "[0-2]".
                                Case 2
                                    ExpOp(FNCDepth).Op = 1
                                    ExpOp(FNCDepth).OpVal = 0
                                    ExpOp(FNCDepth).OpLp = Lp
                                    FNCDepth += 1
                                    GoTo Lp2
                            End Select

                            ' After a comparison the sign also gets an inserted 0 and stays
                            ' binary, so "#1 GT -2" becomes "#1 GT 0-2". Subtraction has a higher
                            ' precedence level than comparison, so 0-2 is reduced first.
                            If ExpOp(FNCDepth - 1).Op > 50 Then
                                ExpOp(FNCDepth).Op = 1
                                ExpOp(FNCDepth).OpVal = 0
                                ExpOp(FNCDepth).OpLp = Lp
                                FNCDepth += 1
                            ElseIf ExpOp(FNCDepth - 1).Op > 3 Then
                                ExpOp(FNCDepth).Op = 1
                                ExpOp(FNCDepth).OpVal = GetValue(iString, Lp, ExpOp(FNCDepth).OpNull)
                                GoTo Lp1
                            End If
                        End If

                    ' Handled exactly as "+" above, with the subtraction code 42.
                    Case "-"
                        Op = 42
                        If FNCDepth = 0 Then
                            ExpOp(FNCDepth).Op = 1
                            ExpOp(FNCDepth).OpVal = 0
                            ExpOp(FNCDepth).OpLp = Lp
                            FNCDepth += 1
                        Else
                            Select Case ExpOp(FNCDepth - 1).Op
                                Case 2
                                    ExpOp(FNCDepth).Op = 1
                                    ExpOp(FNCDepth).OpVal = 0
                                    ExpOp(FNCDepth).OpLp = Lp
                                    FNCDepth += 1
                                    GoTo Lp2
                            End Select

                            If ExpOp(FNCDepth - 1).Op > 50 Then
                                ExpOp(FNCDepth).Op = 1
                                ExpOp(FNCDepth).OpVal = 0
                                ExpOp(FNCDepth).OpLp = Lp
                                FNCDepth += 1
                            ElseIf ExpOp(FNCDepth - 1).Op > 3 Then
                                ExpOp(FNCDepth).Op = 1
                                ExpOp(FNCDepth).OpVal = GetValue(iString, Lp, ExpOp(FNCDepth).OpNull)
                                GoTo Lp1
                            End If
                        End If

                    ' Power shares precedence level 2 with *, / and MOD, and Evaluate applies each
                    ' level left to right, so "2*3^2" gives 36 and "2^3^2" gives 64.
                    Case "*"
                        Op = 32
                    Case "/"
                        Op = 33
                    Case "^"
                        Op = 31

                    Case "#"
                        If FNCDepth > 0 Then
                            ' A "#" right after "]" or an operand starts a new expression, as "["
                            ' does.
                            If ExpOp(FNCDepth - 1).Op = 3 Or ExpOp(FNCDepth - 1).Op = 1 Then GoTo Lp3
                        End If

                        '--Is this variable being declared?
                        If Lp < Len(iString) Then
                            C2 = Mid(iString, Lp + 1, 1)
                            If C2 >= "0" And C2 <= "9" Then
                                ' The number after "#" names the variable, and its value is the
                                ' operand.
                                Lp += 1
                                ' GetValue reads the number after "#", and GetVariable turns it
                                ' into that variable's value and empty flag, so "#12" becomes a
                                ' single operand token.
                                ExpOp(FNCDepth).OpVal = GetVariable(GetValue(iString, Lp, ExpOp(FNCDepth).OpNull), ExpOp(FNCDepth).OpNull)
                                ExpOp(FNCDepth).Op = 1
                                GoTo Lp1
                            ElseIf C2 = "[" Or C2 = "#" Then
                                ExpOp(FNCDepth).Op = 29
                                ExpOp(FNCDepth).OpVal = 0
                                Lp += 1
                                GoTo Lp1
                            End If
                        End If

                        ' A "#" at the end of the text, or followed by anything else, is a syntax
                        ' error.
                        ParseExp = 1 : GoTo HandleExit

                    Case Else
                        C2 = ""
                        ' A character that is neither an operator symbol nor a letter ends the
                        ' expression without being consumed.
                        If InStr(AlphaString, C1, vbTextCompare) = 0 Then GoTo Lp3

                        ' j starts at Lp and gathers the longest run of name characters into C2,
                        ' which is then matched as a whole word.
                        While j <= iString.Length
                            C1 = iString.Substring(j - 1, 1)
                            If InStr(VarNameSring, C1, vbTextCompare) Then
                                C2 = C2 & C1
                                j += 1
                            Else
                                Exit While
                            End If
                        End While

                        ' Binary keywords fall through to Lp2; function names jump to Lp4, which
                        ' needs a "[" straight after the name.
                        Select Case C2
                            Case "OR"
                                Op = 43
                            Case "XOR"
                                Op = 44
                            Case "MOD"
                                Op = 34
                            Case "AND"
                                Op = 35
                            Case "EQ"
                                Op = 51
                            Case "NE"
                                Op = 52
                            Case "LT"
                                Op = 53
                            Case "LE"
                                Op = 54
                            Case "GT"
                                Op = 55
                            Case "GE"
                                Op = 56
                            Case "LN"
                                Op = 23
                                GoTo Lp4
                            Case "ATN"
                                Op = 14
                                ATANPresent = True
                                GoTo Lp4
                            Case "ATAN"
                                Op = 14
                                ATANPresent = True
                                GoTo Lp4
                            Case "ACOS"
                                Op = 15
                                GoTo Lp4
                            Case "ASIN"
                                Op = 25
                                GoTo Lp4
                            Case "SQR"
                                Op = 16
                                GoTo Lp4
                            Case "SQRT"
                                Op = 16
                                GoTo Lp4
                            Case "SIN"
                                Op = 11
                                GoTo Lp4
                            Case "COS"
                                Op = 12
                                GoTo Lp4
                            Case "TAN"
                                Op = 13
                                GoTo Lp4
                            Case "ABS"
                                Op = 17
                                GoTo Lp4
                            Case "BIN"
                                Op = 18
                                GoTo Lp4
                            Case "BCD"
                                Op = 19
                                GoTo Lp4
                            Case "RND"
                                Op = 20
                                GoTo Lp4
                            Case "FIX"
                                Op = 21
                                GoTo Lp4
                            Case "FUP"
                                Op = 22
                                GoTo Lp4
                            Case "EXP"
                                Op = 24
                                GoTo Lp4
                            ' ROUND is a second spelling of RND, both code 20, just as ATN/ATAN
                            ' and SQR/SQRT share their codes.
                            Case "ROUND"
                                Op = 20
                                GoTo Lp4

                            ' Any other word, including a name with digits run into it such as
                            ' "SIN30", is a syntax error.
                            Case Else
                                ParseExp = 1
                                GoTo HandleExit
                        End Select
                End Select
            End If

Lp2:        '--Binary operator
            ExpOp(FNCDepth).OpLp = Lp
            ' C2 is "1" for one-character symbols and the keyword itself for words, so its length
            ' is how far Lp moves past the operator.
            Lp += C2.Length
            ExpOp(FNCDepth).Op = Op
            ExpOp(FNCDepth).OpVal = 0
            GoTo Lp1

Lp4:        'Equation that is expected to begin a function
            ' A function stores its own token and then an automatic "[" token, counted in
            ' ArrayDepth, so the user's "]" closes its argument like any other group.
            ExpOp(FNCDepth).Op = Op
            Lp += C2.Length
            FNCDepth = FNCDepth + 1
            ExpOp(FNCDepth).Op = 2
            ExpOp(FNCDepth).OpLp = Lp
            ArrayDepth += 1

            If Lp > iString.Length Then Exit Do
            ' The "[" must follow the name with no space between: "SIN [30]" leaves the loop here
            ' and returns 1.
            If iString.Substring(Lp - 1, 1) <> "[" Then Exit Do

            ' Lp moves past the "[" that the automatic token already stands for.
            Lp += 1
Lp1:
        Loop


        '-- An error exit
        ParseExp = 1
        GoTo HandleExit
Lp3:    '-- Normal exit
        ' FNCDepth is the slot that was being filled when the expression ended, so it equals the
        ' token count.
        NumOps = FNCDepth
        LastOp = FNCDepth - 1
        If ArrayDepth > CloseDepth Then ParseExp = 2

HandleExit:
        ' ExpStr receives the text consumed, including any leading "=" and spaces.
        ExpStr = Mid(iString, StartLp, Lp - StartLp)
    End Function

    ''' <summary>
    ''' Reduces the ExpOp list left by ParseExp to one operand. Each pass takes the innermost
    ''' bracket group and applies four levels inside it, each left to right: functions; ^ * / MOD
    ''' AND; + - OR XOR; then comparisons. It then replaces the group's brackets with its single
    ''' value. For "2+[3*4]" the group gives 12, its brackets collapse, and the next pass gives 14.
    ''' </summary>
    Public Function Evaluate(ByRef IsNull As Boolean, ByRef errCode As Integer) As Double
        '--Actually does the work of the evaluator after the expression has been acquired from the
        '-- ParseExp function.
        '- Accepts IsNull boolean variable to return if the expression has no value (just a variable
        '- declaration).  Also accepts the bare ErrCode byte called by DoCalc.
        '--Returns the expression value or zero if IsNull was true.  Also returns ErrCode value
        '-- indicating errors.  All errors are serious; causing entire code execution to stop.

        Dim Tmp As Double, ATANRes As Integer
        Dim CnxtOp As Integer, TMPOp As Integer
        Dim i As Integer, j As Integer, TMPIp As Integer
        Dim pLeft As Double, pRight As Double
        Dim TmpNull As Boolean = False, TmpIsNull As Boolean
        Dim lft As Boolean

        errCode = 0
        IsNull = False

        If NumOps = 0 Then Return 0

        ' With the FanucATAN preference on, each ATAN must take the form ATAN[y]/[x].
        ' CheckATANFormat rewrites it as ATAN[[y]/[x]] so the division is reduced inside the
        ' function's own group; any other shape gives error 15.
        If ATANPresent And PREFS.FanucATAN Then
            If Not CheckATANFormat() Then
                errCode = 15
                Return 0
            Else
                ' CheckATANFormat adds two tokens per ATAN, so LastOp is derived again from the
                ' new count.
                LastOp = NumOps - 1
            End If
        End If

        While True
            If errCode > 0 Then Return 0
            ' The expression is finished once a single operand is left, and its empty flag goes
            ' back through IsNull.
            If NumOps = 1 And ExpOp(0).Op = 1 Then
                IsNull = ExpOp(0).OpNull
                Evaluate = ExpOp(0).OpVal
                Exit Function
            End If

            ' CnxtOp walks the four precedence levels from tightest to loosest.
            For CnxtOp = 1 To 4
                TMPOp = 0
                TMPIp = LastOp
                ' TMPOp and TMPIp bound the innermost group: the first "]" from the left ends it,
                ' and the last "[" before that "]" opens it. With no brackets the range is the
                ' whole list.
                For i = 0 To LastOp
                    If ExpOp(i).Op = 2 Then TMPOp = i + 1
                    If ExpOp(i).Op = 3 Then
                        TMPIp = i - 1
                        Exit For
                    End If
                Next

                While True
                    pLeft = 0
                    For i = TMPOp To TMPIp
                        ' Code 29 falls in the function band, so an indirect variable read happens
                        ' at level 1.
                        If (CnxtOp = 1 And (ExpOp(i).Op > 10 And ExpOp(i).Op < 30)) _
                          Or (CnxtOp = 2 And (ExpOp(i).Op > 30 And ExpOp(i).Op < 40)) _
                          Or (CnxtOp = 3 And (ExpOp(i).Op > 40 And ExpOp(i).Op < 50)) _
                          Or (CnxtOp = 4 And (ExpOp(i).Op > 50 And ExpOp(i).Op < 60)) Then

                            ' The right operand is the token after the operator; the left one is
                            ' pLeft, the last token scanned that did not match.
                            TmpNull = ExpOp(i + 1).OpNull
                            pRight = ExpOp(i + 1).OpVal
                            ' Every computed result is marked as a non-empty value, except an
                            ' empty variable read by code 29.
                            TmpIsNull = False

                            Select Case ExpOp(i).Op
                                '--Single Operand Functions
                                Case 11  '--SIN
                                    Tmp = Math.Sin(pRight * Deg2Rad)
                                Case 12  '--COS
                                    Tmp = Math.Cos(pRight * Deg2Rad)
                                Case 13  '--TAN
                                    Tmp = Math.Tan(pRight * Deg2Rad)
                                Case 14  '--ATAN
                                    Tmp = Math.Atan(pRight) * Rad2Deg
                                    If PREFS.FanucATAN Then
                                        ' ATANRes was set by the division step inside ATAN's
                                        ' group, which is reduced before the ATAN token itself. It
                                        ' picks an angle from 0 up to below 360 by the signs of y
                                        ' and x: ATAN[1]/[-1] is case 3, giving 180 - 45 = 135.
                                        Select Case ATANRes
                                            Case 0     '--Y is positive, X is zero
                                                Tmp = 0
                                            Case 1     '--Y and X are positive
                                                Tmp = Atan(Abs(pRight)) * Rad2Deg
                                            Case 2     '--Y is zero, X is positive
                                                Tmp = 90
                                            Case 3     '--Y is negative, X is positive
                                                Tmp = 180 - Atan(Abs(pRight)) * Rad2Deg
                                            Case 4     '--Y is negative, X is zero
                                                Tmp = 180
                                            Case 5     '--Y and X are negative
                                                Tmp = Atan(Abs(pRight)) * Rad2Deg + 180
                                            Case 6     '--Y is zero, X is negative
                                                Tmp = 270
                                            Case 7     '--Y is positive, X is negative
                                                Tmp = 360 - Atan(Abs(pRight)) * Rad2Deg
                                        End Select
                                    End If
                                Case 15  '--ACOS
                                    ' Inputs of 1 and -1 are answered directly because the formula
                                    ' below divides by sqrt(1 - x²), which is 0 there; values
                                    ' outside [-1, 1] give error 18.
                                    If pRight = 1 Then
                                        Tmp = 0
                                    ElseIf pRight = -1 Then
                                        Tmp = 180
                                    ElseIf pRight < -1 Or pRight > 1 Then
                                        errCode = 18
                                        Return 0
                                    Else
                                        ' Computes 90 minus asin(x), with asin built as atan(x /
                                        ' sqrt(1 - x²)); for x = 0.5 this gives -30 + 90 = 60.
                                        Tmp = Math.Atan(-pRight / Math.Sqrt(-pRight * pRight + 1)) * Rad2Deg + 90
                                    End If
                                Case 25  '--ASIN
                                    If pRight = 1 Then
                                        Tmp = 90
                                    ElseIf pRight = -1 Then
                                        Tmp = -90
                                    ElseIf pRight < -1 Or pRight > 1 Then
                                        errCode = 18
                                        Return 0
                                    Else
                                        Tmp = Math.Atan(pRight / Math.Sqrt(-pRight * pRight + 1)) * Rad2Deg
                                    End If
                                Case 16  '--SQR
                                    If pRight < 0 Then errCode = 5 : Return 0
                                    Tmp = Math.Sqrt(pRight)
                                Case 17  '--ABS
                                    Tmp = Math.Abs(pRight)
                                Case 18  '--BIN
                                    ' BIN writes the value as 8 hexadecimal digits and reads them
                                    ' back as a decimal number, so 25 becomes "00000019" and then
                                    ' 19.
                                    Tmp = Val(Base10To16(pRight, 8))
                                Case 19  '--BCD
                                    ' BCD works the other way: the value's decimal digits are read
                                    ' as hexadecimal, so 19 becomes 25.
                                    Tmp = Base16To10(Trim(Str(pRight)))
                                Case 20  '--RND
                                    ' Math.Round with no mode sends halves to the even neighbour,
                                    ' so 2.5 gives 2 and 3.5 gives 4.
                                    Tmp = Math.Round(pRight)
                                Case 21  '--FIX
                                    ' Fix truncates toward zero: -2.7 gives -2.
                                    Tmp = Fix(pRight)
                                Case 22  '--FUP
                                    ' Positive values with a fraction round up, so 2.1 gives 3;
                                    ' zero and negative values go through Int, which rounds down,
                                    ' so -2.5 gives -3.
                                    If Not pRight > 0 Then
                                        Tmp = Int(pRight)
                                    Else
                                        Tmp = pRight
                                        If pRight > Fix(pRight) Then Tmp = Fix(pRight + 1)
                                    End If
                                Case 23  '--LN
                                    If pRight < 0 Then errCode = 6 : Return 0
                                    ' Zero is rejected on its own with code 18, since the
                                    ' logarithm of 0 has no finite value.
                                    If pRight = 0 Then errCode = 18 : Return 0
                                    Tmp = Math.Log(pRight)
                                Case 24  '--EXP
                                    Tmp = Exp(pRight)
                                Case 29  '--"#[n]" and "##n" read the variable numbered by the value after them
                                    ' GetVariable rounds the number with CInt, so "#[1.6]" reads
                                    ' variable 2.
                                    Tmp = GetVariable(pRight, TmpIsNull)

                                    '--2 Operand Functions
                                Case 31  '--Power
                                    Tmp = pLeft ^ pRight
                                Case 32  '--Multiply
                                    Tmp = pLeft * pRight
                                Case 33  '--Divide
                                    ' The sign cases apply only when the tokens read ATAN [ y / x
                                    ' ] with y and x already single operands, that is, when the
                                    ' division is the whole of ATAN's rewritten group; any other
                                    ' division is ordinary.
                                    If ATANPresent And PREFS.FanucATAN And i > 2 Then
                                        If ExpOp(i - 3).Op = 14 And ExpOp(i - 2).Op = 2 And ExpOp(i - 1).Op = 1 And ExpOp(i + 1).Op = 1 And ExpOp(i + 2).Op = 3 Then
                                            ' In the ATAN pattern pLeft is y and pRight is x. Tmp
                                            ' becomes y/x, or 0 where either is 0, and ATANRes
                                            ' records the sign case for the ATAN step. Both being
                                            ' zero is a format error, not a division error.
                                            If pLeft = 0 And pRight = 0 Then errCode = 15 : Return 0
                                            If pLeft = 0 And pRight > 0 Then
                                                '--Y is positive, X is zero
                                                ATANRes = 0
                                                Tmp = 0
                                            ElseIf pLeft > 0 And pRight > 0 Then
                                                '--Y and X are positive
                                                ATANRes = 1
                                                Tmp = pLeft / pRight
                                            ElseIf pLeft > 0 And pRight = 0 Then
                                                '--Y is zero, X is positive
                                                ATANRes = 2
                                                Tmp = 0
                                            ElseIf pLeft > 0 And pRight < 0 Then
                                                '--Y is negative, X is positive
                                                ATANRes = 3
                                                Tmp = pLeft / pRight
                                            ElseIf pLeft = 0 And pRight < 0 Then
                                                '--Y is negative, X is zero
                                                ATANRes = 4
                                                Tmp = 0
                                            ElseIf pLeft < 0 And pRight < 0 Then
                                                '--Y and X are negative
                                                ATANRes = 5
                                                Tmp = pLeft / pRight
                                            ElseIf pLeft < 0 And pRight = 0 Then
                                                '--Y is zero, X is negative
                                                ATANRes = 6
                                                Tmp = 0
                                            ElseIf pLeft < 0 And pRight > 0 Then
                                                '--Y is positive, X is negative
                                                ATANRes = 7
                                                Tmp = pLeft / pRight
                                            End If
                                        Else
                                            If pRight = 0 Then errCode = 7 : Return 0
                                            Tmp = pLeft / pRight
                                        End If
                                    Else
                                        If pRight = 0 Then
                                            errCode = 7
                                            Return 0
                                        End If
                                        Tmp = pLeft / pRight
                                    End If
                                Case 34  '--Modulus
                                    If pRight = 0 Then errCode = 8 : Return 0
                                    ' VB Mod on doubles keeps the sign of the dividend and allows
                                    ' fractions: 7.5 MOD 2 gives 1.5 and -7 MOD 3 gives -1.
                                    Tmp = pLeft Mod pRight
                                Case 35  '--AND
                                    ' AND, OR and XOR are bitwise: CLng first rounds each side to
                                    ' a whole number, so 6.4 AND 3 gives 2.
                                    Tmp = CLng(pLeft) And CLng(pRight)
                                Case 41  '--Addition
                                    Tmp = pLeft + pRight
                                Case 42  '--Subtract
                                    Tmp = pLeft - pRight
                                Case 43  '--OR
                                    Tmp = CLng(pLeft) Or CLng(pRight)
                                Case 44  '--XOR
                                    Tmp = CLng(pLeft) Xor CLng(pRight)
                                Case 51  '--Equal
                                    Tmp = 0
                                    ' lft and TmpNull are the empty flags of the two sides. If
                                    ' either side is empty, EQ is 1 only when both are, so an
                                    ' unset variable compared with 0 gives 0; otherwise the values
                                    ' are compared.
                                    If lft Or TmpNull Then
                                        If (lft And TmpNull) Then Tmp = 1
                                    Else
                                        If pLeft = pRight Then Tmp = 1
                                    End If
                                Case 52  '--Not Equal
                                    Tmp = 0
                                    ' NE is the reverse: with an empty side it is 1 exactly when
                                    ' only one side is empty.
                                    If lft Or TmpNull Then
                                        If (lft And TmpNull) Then
                                            Tmp = 0
                                        Else
                                            Tmp = 1
                                        End If
                                    Else
                                        If pLeft <> pRight Then Tmp = 1
                                    End If
                                Case 53  '--Less Than
                                    ' The ordering comparisons ignore empty flags, so an empty
                                    ' variable compares as 0.
                                    If pLeft < pRight Then Tmp = 1 Else Tmp = 0
                                Case 54  '--Less than or equal
                                    If pLeft <= pRight Then Tmp = 1 Else Tmp = 0
                                Case 55  '--Greater that
                                    If pLeft > pRight Then Tmp = 1 Else Tmp = 0
                                Case 56  '--Greater than or equal
                                    If pLeft >= pRight Then Tmp = 1 Else Tmp = 0
                            End Select

                            ' A function, or an operator that comes first in its group with no
                            ' left operand, replaces its own token with the result and drops the
                            ' operand after it. A binary operator writes into the left operand's
                            ' slot and drops itself and the right operand. Either way the scan
                            ' restarts at the start of the group.
                            If i = TMPOp Or (ExpOp(i).Op > 10 And ExpOp(i).Op < 30) Then
                                '--Single Operand Function
                                ExpOp(i).Op = 1
                                ExpOp(i).OpVal = Tmp
                                ExpOp(i).OpNull = TmpIsNull

                                For j = i + 1 To LastOp
                                    ExpOp(j) = ExpOp(j + 1)
                                    ExpOp(j).OpVal = ExpOp(j + 1).OpVal
                                    ExpOp(j).OpNull = ExpOp(j + 1).OpNull
                                Next

                                NumOps = NumOps - 1
                                LastOp = LastOp - 1
                                ' TMPIp moves with the shrinking list so the group's end stays on
                                ' its last token.
                                TMPIp = TMPIp - 1
                                GoTo Lp0
                            Else
                                '--Two Operand Function
                                ExpOp(i - 1).OpVal = Tmp
                                ExpOp(i - 1).OpNull = TmpIsNull

                                For j = i To LastOp - 2
                                    ExpOp(j) = ExpOp(j + 2)
                                    ExpOp(j).OpVal = ExpOp(j + 2).OpVal
                                    ExpOp(j).OpNull = ExpOp(j + 2).OpNull
                                Next

                                NumOps = NumOps - 2
                                LastOp = LastOp - 2
                                TMPIp = TMPIp - 2
                                GoTo Lp0
                            End If
                        Else
                            ' Every token not applied at this level becomes the left-operand
                            ' candidate, so when an operator matches, pLeft and lft describe the
                            ' token just before it.
                            lft = ExpOp(i).OpNull
                            pLeft = ExpOp(i).OpVal
                        End If
                    Next

                    ' No operator of this level is left in the group, so the next level begins.
                    Exit While
Lp0:                '--For loop return here to check for more
                End While
            Next

            ' After all four levels a bracketed group should hold one operand. This step replaces
            ' its "[" with that value and removes the value's old slot and the "]".
            If NumOps <> 1 Then
                '--If this expression is in a function, it should break up here
                '--If this expression is a parameter, it should return
                If TMPOp > 1 Then
                    ' An operand two slots before the group would leave two values side by side
                    ' once the brackets go: "[2][3]" reduces the first group to 2, then fails here
                    ' on the second with 3.
                    If ExpOp(TMPOp - 2).Op = 1 Then errCode = 3 : Return 0
                End If

                If TMPOp > 0 Then
                    ExpOp(TMPOp - 1) = ExpOp(TMPOp)
                    ExpOp(TMPOp - 1).OpVal = ExpOp(TMPOp).OpVal
                    ExpOp(TMPOp - 1).OpNull = ExpOp(TMPOp).OpNull
                    For i = TMPOp To LastOp - 2
                        ExpOp(i).Op = ExpOp(i + 2).Op
                        ExpOp(i).OpVal = ExpOp(i + 2).OpVal
                        ExpOp(i).OpNull = ExpOp(i + 2).OpNull
                    Next
                    NumOps = NumOps - 2
                    LastOp = LastOp - 2
                Else
                    ' More than one token left with no bracket group to collapse means the tokens
                    ' cannot be combined, as in "2 3", which gives error 1.
                    errCode = 1
                    Return 0
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Rewrites each ATAN[y]/[x] in ExpOp as ATAN[[y]/[x]] by inserting a "[" after the ATAN token
    ''' and a "]" after x's closing bracket, raising NumOps by 2 for each ATAN. It returns False
    ''' when an ATAN is not followed by a bracket group, a "/" and a second bracket group. Tokens
    ''' ATAN [ 1 ] / [ 2 ] become ATAN [ [ 1 ] / [ 2 ] ].
    ''' </summary>
    Private Function CheckATANFormat() As Boolean
        Dim i As Integer, j As Integer, ArrayCnt As Integer, ClosedArrayCnt As Integer
        Dim TMPOps As Integer

        TMPOps = 0
        While True
            If TMPOps = NumOps Then Return True

            If ExpOp(TMPOps).Op = 14 Then
                TMPOps += 1
                ' Every token from the new slot onward moves one place right to make room for the
                ' inserted "[".
                For i = NumOps To TMPOps + 1 Step -1
                    ExpOp(i) = ExpOp(i - 1)
                    ExpOp(i).OpVal = ExpOp(i - 1).OpVal
                    ExpOp(i).OpNull = ExpOp(i - 1).OpNull
                Next
                NumOps = NumOps + 1

                ExpOp(TMPOps).Op = 2
                ExpOp(TMPOps).OpVal = 0
                ExpOp(TMPOps).OpNull = False

                'Find end of array and put ] there
                TMPOps += 1
                ArrayCnt = 0
                ClosedArrayCnt = 0
                ' Counting "[" and "]" from y's opening bracket finds its matching "]"; if none
                ' matches, i ends at NumOps and the checks below return False.
                For i = TMPOps To NumOps - 1
                    If ExpOp(i).Op = 2 Then ArrayCnt += 1
                    If ExpOp(i).Op = 3 Then
                        ClosedArrayCnt += 1
                        If ArrayCnt = ClosedArrayCnt Then Exit For
                    End If
                Next

                ' The token after y's group must be "/", and the one after that must open x's
                ' group.
                i += 1
                If i >= NumOps Then Return False
                If ExpOp(i).Op <> 33 Then Return False
                i += 1
                If i >= NumOps Then Return False
                If ExpOp(i).Op <> 2 Then Return False

                ArrayCnt = 0
                ClosedArrayCnt = 0
                For i = i To NumOps - 1
                    If ExpOp(i).Op = 2 Then ArrayCnt += 1
                    If ExpOp(i).Op = 3 Then
                        ClosedArrayCnt += 1
                        If ArrayCnt = ClosedArrayCnt Then Exit For
                    End If
                Next

                ' i now sits just after x's matching "]", and the closing "]" for the inserted "["
                ' is placed there.
                i += 1
                For j = NumOps To i + 1 Step -1
                    ExpOp(j) = ExpOp(j - 1)
                    ExpOp(j).OpVal = ExpOp(j - 1).OpVal
                    ExpOp(j).OpNull = ExpOp(j - 1).OpNull
                Next
                NumOps = NumOps + 1

                ExpOp(i).Op = 3
                ExpOp(i).OpVal = 0
                ExpOp(i).OpNull = False
            End If
            ' Scanning carries on through the rewritten argument, so an ATAN nested inside y or x
            ' is rewritten too.
            TMPOps += 1
        End While
    End Function

    ''' <summary>
    ''' Reads a number at Lp: an optional sign, digits up to and including one decimal mark, then
    ''' digits only, leaving Lp on the first character not taken. "-1.25x" gives -1.25 with Lp on
    ''' "x", and a second point ends the number, so "1.2.3" stops after "1.2". A lone sign or
    ''' nothing read gives 0, and IsNull is always cleared.
    ''' </summary>
    Private Function GetValue(ByVal InpStr As String, ByRef Lp As Integer, ByRef IsNull As Boolean) As Double
        Dim TmpSet As String = ""
        Dim Tmp As String = ""
        Dim NegVal As Boolean = False

        IsNull = False
        If Lp > Len(InpStr) Then Exit Function

        Tmp = Mid(InpStr, Lp, 1)

        If Tmp = "+" Or Tmp = "-" Then
            If Tmp = "-" Then NegVal = True
            Lp = Lp + 1
            If Lp > Len(InpStr) Then GoTo Lp1
            Tmp = Mid(InpStr, Lp, 1)
        End If

        While Lp <= Len(InpStr)
            Tmp = Mid(InpStr, Lp, 1)
            If InStr(1, "0123456789." & _DP, Tmp, vbTextCompare) = 0 Then Exit While
            TmpSet = TmpSet + Tmp
            Lp = Lp + 1
            If InStr(1, "." & _DP, Tmp, vbTextCompare) Then Exit While
        End While

        While Lp <= Len(InpStr)
            Tmp = Mid(InpStr, Lp, 1)
            If InStr(1, "0123456789", Tmp, vbTextCompare) = 0 Then Exit While
            TmpSet = TmpSet + Tmp
            Lp = Lp + 1
        End While
Lp1:
        If TmpSet <> "" Then GetValue = Val(TmpSet) Else GetValue = 0

        If NegVal Then GetValue = -GetValue
    End Function

    ''' <summary>
    ''' The value of variable vNum in the store that SetExtendedSysVar fills. A variable that was
    ''' never set, or was set to "", is empty: it yields 0 with IsNull set.
    ''' </summary>
    Private Function GetVariable(ByVal vNum As Double, ByRef IsNull As Boolean) As Double
        Dim sVal As String = ""
        ' If XSysVarNum was never allocated the lookup is skipped and the variable reads as empty,
        ' because GetExtendedSysVar needs the array to exist.
        If Not IsNothing(XSysVarNum) Then sVal = GetExtendedSysVar(CInt(vNum))
        IsNull = (sVal = "")
        ' Val takes the leading numeric part of the stored text, so a stored value that is not
        ' numeric reads as 0 without being marked empty.
        Return Val(sVal)
    End Function

    ''' <summary>
    ''' Writes Base10V as exactly Rlen uppercase hex digits, highest first. Negative values wrap by
    ''' adding 16^Rlen, so -1 with Rlen 8 gives "FFFFFFFF", and values at or above 16^Rlen return
    ''' "0". The last Fix drops any fraction: 255.7 with Rlen 2 gives "FF".
    ''' </summary>
    Public Function Base10To16(ByVal Base10V As Double, ByVal Rlen As Integer) As String
        Dim i As Integer, m As Integer, tmp As String

        tmp = ""

        If Base10V >= 16 ^ Rlen Then
            Base10To16 = "0"
            Exit Function
        End If
        If Base10V < 0 Then Base10V = Base10V + 16 ^ Rlen

        For i = Rlen - 1 To 0 Step -1
            m = CInt(Fix(Base10V / 16 ^ i))
            tmp = tmp & Mid("0123456789ABCDEF", m + 1, 1)
            Base10V = Base10V - m * 16 ^ i
        Next

        Base10To16 = tmp
    End Function

    ''' <summary>
    ''' Removes every "&amp;" and "H", so "&amp;H1A" and "1A" both give 26, then adds each hex digit
    ''' times 16 to the power of its distance from the right end. Lower-case digits work because the
    ''' text is uppercased first.
    ''' </summary>
    Public Function Base16To10(ByVal iVal As String) As Double
        Const bse As String = "0123456789ABCDEF"
        Dim i As Integer, m As Integer, TmpVal As String
        Dim Result As Double

        TmpVal = Replace(iVal, "&", "").ToUpper
        Result = 0
        TmpVal = Replace(TmpVal, "H", "")
        For i = 0 To Len(TmpVal) - 1
            m = InStr(1, bse, Mid(TmpVal, Len(TmpVal) - i, 1), vbTextCompare) - 1
            Result = Result + m * 16 ^ i
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Keeps only characters with a code above 32, so tabs, line breaks and other control
    ''' characters go along with spaces: "a b" followed by a tab and "1" gives "AB1".
    ''' </summary>
    Public Function RemoveWhiteSpace(ByVal ast As String) As String
        '--Removes spaces from a value, then converts the
        '-- entire string to uppercase

        Dim i As Integer
        Dim tmp As String

        tmp = ""
        For i = 1 To Len(ast)
            If AscW(Mid(ast, i, 1)) > 32 Then tmp = tmp & ast.Substring(i - 1, 1).ToUpper
        Next

        Return tmp
    End Function

    ''' <summary>
    ''' Stores the value under vNum and under the linked numbers its range maps to, so reads of any
    ''' of them agree. 7005 is stored as 7005, 14005 and 70005; 14005 as 14005, 70005 and 7005;
    ''' 70005 as 70005 and 7005. The lower number is written only below 7950, so 14950 stores just
    ''' 14950 and 70950.
    ''' </summary>
    Public Sub SetExtendedSysVar(ByVal vNum As Integer, ByVal VVal As String)
        Dim tVal As Integer

        If vNum >= 7000 And vNum < 8000 Then
            AddExtendedSysVar(vNum, VVal)
            'Added random variables
            tVal = vNum + 7000
            AddExtendedSysVar(tVal, VVal)
            'Added temporary variables
            tVal = tVal + 56000
            AddExtendedSysVar(tVal, VVal)
        ElseIf vNum >= 14000 And vNum < 20000 Then
            AddExtendedSysVar(vNum, VVal)
            'Added tool parameters
            tVal = vNum + 56000
            AddExtendedSysVar(tVal, VVal)
            'Added tool wear
            tVal = tVal - 63000

            'The wear and geometry offset completion system variables are not the same
            'The geometry offsets go back to equivalent legacy macro variables #10000 and above
            'which complete the LW trailing edge tool definition
            'while the wear offsets do not have any variables above #7900
            If tVal < 7950 Then AddExtendedSysVar(tVal, VVal)
        ElseIf vNum >= 70000 And vNum < 76000 Then
            AddExtendedSysVar(vNum, VVal)
            'Added tool wear
            tVal = vNum - 56000
            tVal = tVal - 7000
            If tVal < 7950 Then AddExtendedSysVar(tVal, VVal)
        Else
            AddExtendedSysVar(vNum, VVal)
        End If
    End Sub

    ''' <summary>
    ''' Updates the entry for vNum if there is one and appends it otherwise, so each number appears
    ''' once. Entries start at index 1, and a UBound of 0 means only the unused slot 0 exists.
    ''' XSysVarNum must already be allocated, since UBound fails on Nothing, and each append grows
    ''' both arrays by one.
    ''' </summary>
    Public Sub AddExtendedSysVar(ByVal vNum As Integer, ByVal vVal As String)
        Dim i As Integer
        Dim LastIndx As Integer

        LastIndx = UBound(XSysVarNum)

        If LastIndx = 0 Then
            ReDim XSysVarNum(1)
            ReDim XSysVarVal(1)
            XSysVarNum(1) = vNum
            XSysVarVal(1) = vVal
        Else
            For i = 1 To LastIndx
                If XSysVarNum(i) = vNum Then
                    XSysVarVal(i) = vVal
                    Exit Sub
                End If
            Next

            ReDim Preserve XSysVarNum(LastIndx + 1)
            ReDim Preserve XSysVarVal(LastIndx + 1)
            XSysVarNum(LastIndx + 1) = vNum
            XSysVarVal(LastIndx + 1) = vVal
        End If

    End Sub

    ''' <summary>
    ''' Searches from index 1 in order; an unknown number, like an empty store, returns "", which
    ''' GetVariable treats as an empty variable.
    ''' </summary>
    Public Function GetExtendedSysVar(ByVal vNum As Integer) As String
        Dim i As Integer

        If UBound(XSysVarNum) = 0 Then Return ""

        For i = 1 To UBound(XSysVarNum)
            If XSysVarNum(i) = vNum Then Return XSysVarVal(i)
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Renames the entry that holds vNum, or appends a new one when none does; when the search
    ''' finds nothing the For leaves i at UBound + 1, which selects the append. Names are not
    ''' checked, so two numbers can share a name. NamedVars must exist first, and IsNamedVariable
    ''' creates it on first use.
    ''' </summary>
    Public Sub SetNamedVariable(ByVal vNum As Integer, ByVal vName As String)
        Dim i As Integer

        For i = 1 To UBound(NamedVars)
            If NamedVars(i).vNumber = vNum Then Exit For
        Next

        If i > UBound(NamedVars) Then
            ReDim Preserve NamedVars(UBound(NamedVars) + 1)
            NamedVars(UBound(NamedVars)).vNumber = vNum
            NamedVars(UBound(NamedVars)).vName = vName
        Else
            NamedVars(i).vName = vName
        End If
    End Sub

    ''' <summary>
    ''' Matches names regardless of case. When NamedVars has never been created it makes one with
    ''' only the unused slot 0, so the answer is False.
    ''' </summary>
    Public Function IsNamedVariable(ByVal vName As String) As Boolean
        Dim Lp As Integer

        If IsNothing(NamedVars) Then ReDim NamedVars(0)

        For Lp = 1 To UBound(NamedVars)
            If NamedVars(Lp).vName.ToUpper = vName.ToUpper Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Any code not listed, including 0, gives an empty string.
    ''' </summary>
    Public Function GetMsgString(ByVal MsgCode As Integer) As String
        Dim rVal As String
        rVal = ""

        Select Case MsgCode
            Case 1 : rVal = "Expression Syntax Error"
            Case 2 : rVal = "Grouping Mismatch"
            Case 3 : rVal = "Missing Operator"
            Case 4 : rVal = "Invalid Variable Number"
            Case 5 : rVal = "Sqr Operand Is Negative"
            Case 6 : rVal = "LN Operand Is Negative"
            Case 7 : rVal = "Division by Zero"
            Case 8 : rVal = "MOD Division by Zero"
            Case 9 : rVal = "Invalid Character"
            Case 10 : rVal = "Invalid Character in Expression"
            Case 11 : rVal = "Cannot Assign Variable #0"
            Case 12 : rVal = "Expected Variable Number"
            Case 13 : rVal = "Expected Expression"
            Case 14 : rVal = "Cannot change active plane while G68 is active"
            Case 15 : rVal = "ATAN Format Error"
            Case 16 : rVal = "Expected offset number ""P"""
            Case 17 : rVal = "Offset number out of range"
            Case 18 : rVal = "Operand Out Of Range"
            Case 102 : rVal = "Expected GOTO or THEN"
            Case 103 : rVal = "Block Number not Found"
            Case 104 : rVal = "Expected DO"
            Case 105 : rVal = "Invalid Loop Number"
            Case 106 : rVal = "Loop END not Found"
            Case 107 : rVal = "END Without DO"
            Case 108 : rVal = "Expected variable list"
            Case 109 : rVal = "Invalid variable name"
            Case 110 : rVal = "Expected ""]"""
            Case Else : rVal = ""
        End Select

        GetMsgString = rVal
    End Function

End Module
