' Stand-in for ClearScript's VBScriptEngine (Windows-only; it drives the Windows VBScript engine, and
' no package serves it here). Only the members that modScripting.ExecuteVBScript uses are here.
' Execute runs the statements that call or set a member of an added host object:
'     SNC.Name arg, ...      SNC.Name(arg, ...)      SNC.Name(arg, ...) = value
' where each arg and value is a number or string literal ("" inside a string is one quote), or a
' member of a host object read with such arguments (SNC.Name or SNC.Name(arg, ...)).
' Blank lines are skipped. Any other statement raises a ScriptEngineException naming its line; the
' whole script is checked first, so a script with such a line runs none of it.
Namespace Global.Microsoft.ClearScript

    Public Class ScriptEngineException
        Inherits Exception

        ' The message keeps the layout that ExecuteVBScript's catch block reads: a line holding
        ' "--- Script error", then the error text, then the line number.
        Public Sub New(ByVal sMessage As String, ByVal iLine As Integer)
            MyBase.New("VBScript error" & vbLf & "--- Script error ---" & vbLf & sMessage & vbLf & "Line " & iLine)
        End Sub
    End Class

End Namespace

Namespace Global.Microsoft.ClearScript.Windows

    Public Class VBScriptEngine
        Private ReadOnly hostObjects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property DisableTypeRestriction As Boolean

        Public Sub AddHostObject(ByVal itemName As String, ByVal target As Object)
            hostObjects(itemName) = target
        End Sub

        Public Sub Execute(ByVal code As String)
            Dim sLines() As String = Split(Replace(code, vbCr, ""), vbLf)
            Dim i As Integer

            ' The first pass only checks every line; the second runs them.
            For Each bRun As Boolean In {False, True}
                For i = 0 To UBound(sLines)
                    If sLines(i).Trim <> "" Then RunStatement(sLines(i).Trim, i + 1, bRun)
                Next
            Next
        End Sub

        Private Sub RunStatement(ByVal s As String, ByVal iLine As Integer, ByVal bRun As Boolean)
            Dim ptr As Integer = 0
            Dim sHost As String = "", sMember As String = ""
            Dim args As New List(Of Object)

            If Not ReadMember(s, ptr, sHost, sMember) Then Throw New ScriptEngineException("Statement not supported: " & s, iLine)
            If sMember = "" Then Throw New ScriptEngineException("Expected a member name: " & s, iLine)

            If ReadBracketedArguments(s, ptr, args, iLine) Then
                ' SNC.Name(arg, ...)
                SkipSpaces(s, ptr)
            ElseIf ptr < s.Length AndAlso s(ptr) <> "="c Then
                ' SNC.Name arg, ...
                ReadArguments(s, ptr, args, Nothing, iLine)
            End If

            Dim callKind As CallType = CallType.Method
            If ptr < s.Length Then
                ' SNC.Name(arg, ...) = value: the value goes last, as CallByName takes it
                If s(ptr) <> "="c Then Throw New ScriptEngineException("Expected end of statement: " & s, iLine)
                ptr += 1
                args.Add(ReadValue(s, ptr, iLine))
                SkipSpaces(s, ptr)
                If ptr < s.Length Then Throw New ScriptEngineException("Expected end of statement: " & s, iLine)
                callKind = CallType.Let
            End If

            If Not bRun Then Exit Sub
            Try
                CallByName(hostObjects(sHost), sMember, callKind, Evaluate(args))
            Catch ex As Exception
                Throw New ScriptEngineException(sHost & "." & sMember & ": " & ex.Message, iLine)
            End Try
        End Sub

        ' Reads literals separated by commas up to the closing character (or the end of the line).
        Private Sub ReadArguments(ByVal s As String, ByRef ptr As Integer, ByVal args As List(Of Object), ByVal closeChr As Char, ByVal iLine As Integer)
            Do
                args.Add(ReadValue(s, ptr, iLine))
                SkipSpaces(s, ptr)
                If ptr >= s.Length Then
                    If closeChr = Nothing Then Exit Sub
                    Throw New ScriptEngineException("Expected "")"": " & s, iLine)
                End If
                If closeChr <> Nothing AndAlso s(ptr) = closeChr Then Exit Sub
                If s(ptr) <> ","c Then Throw New ScriptEngineException("Expected "","": " & s, iLine)
                ptr += 1
            Loop
        End Sub

        ' Reads "(arg, ...)" when the text at ptr (after spaces) opens one, and tells whether it did.
        Private Function ReadBracketedArguments(ByVal s As String, ByRef ptr As Integer, ByVal args As List(Of Object), ByVal iLine As Integer) As Boolean
            SkipSpaces(s, ptr)
            If ptr >= s.Length OrElse s(ptr) <> "("c Then Return False
            ptr += 1
            SkipSpaces(s, ptr)
            If ptr >= s.Length OrElse s(ptr) <> ")"c Then ReadArguments(s, ptr, args, ")"c, iLine)
            ptr += 1
            Return True
        End Function

        ' A literal, or a host member read (SNC.Name or SNC.Name(arg, ...)), which is kept as a
        ' function and read when the statement runs.
        Private Function ReadValue(ByVal s As String, ByRef ptr As Integer, ByVal iLine As Integer) As Object
            Dim sHost As String = "", sMember As String = ""
            Dim args As New List(Of Object)
            SkipSpaces(s, ptr)
            If Not ReadMember(s, ptr, sHost, sMember) Then Return ReadLiteral(s, ptr, iLine)
            ReadBracketedArguments(s, ptr, args, iLine)
            Return New Func(Of Object)(Function() CallByName(hostObjects(sHost), sMember, CallType.Get, Evaluate(args)))
        End Function

        ' Reads "Host.Member" when the text at ptr names an added host object, and tells whether it
        ' did; ptr moves only then.
        Private Function ReadMember(ByVal s As String, ByRef ptr As Integer, ByRef sHost As String, ByRef sMember As String) As Boolean
            Dim p As Integer = ptr
            sHost = ReadName(s, p)
            If Not hostObjects.ContainsKey(sHost) OrElse p >= s.Length OrElse s(p) <> "."c Then Return False
            p += 1
            sMember = ReadName(s, p)
            ptr = p
            Return True
        End Function

        Private Function Evaluate(ByVal args As List(Of Object)) As Object()
            Return args.Select(Function(a) If(TypeOf a Is Func(Of Object), DirectCast(a, Func(Of Object))(), a)).ToArray
        End Function

        ' A string literal ("" is one quote) or a number; whole numbers pass as Integer.
        Private Function ReadLiteral(ByVal s As String, ByRef ptr As Integer, ByVal iLine As Integer) As Object
            Dim sOut As String = ""
            Dim d As Double

            SkipSpaces(s, ptr)
            If ptr < s.Length AndAlso s(ptr) = """"c Then
                ptr += 1
                Do
                    If ptr >= s.Length Then Throw New ScriptEngineException("Unterminated string constant: " & s, iLine)
                    If s(ptr) = """"c Then
                        If ptr + 1 < s.Length AndAlso s(ptr + 1) = """"c Then
                            ptr += 1
                        Else
                            ptr += 1
                            Return sOut
                        End If
                    End If
                    sOut &= s(ptr)
                    ptr += 1
                Loop
            End If

            Do While ptr < s.Length AndAlso "0123456789.+-Ee".IndexOf(s(ptr)) >= 0
                sOut &= s(ptr)
                ptr += 1
            Loop
            If Not Double.TryParse(sOut, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                Throw New ScriptEngineException("Only number and string constants are supported as arguments: " & s, iLine)
            End If
            If d = Math.Floor(d) AndAlso Math.Abs(d) <= Integer.MaxValue AndAlso sOut.IndexOfAny(".Ee".ToCharArray) < 0 Then Return CInt(d)
            Return d
        End Function

        Private Function ReadName(ByVal s As String, ByRef ptr As Integer) As String
            Dim iStart As Integer = ptr
            Do While ptr < s.Length AndAlso (Char.IsLetterOrDigit(s(ptr)) OrElse s(ptr) = "_"c)
                ptr += 1
            Loop
            Return s.Substring(iStart, ptr - iStart)
        End Function

        Private Sub SkipSpaces(ByVal s As String, ByRef ptr As Integer)
            Do While ptr < s.Length AndAlso (s(ptr) = " "c OrElse s(ptr) = vbTab)
                ptr += 1
            Loop
        End Sub
    End Class

End Namespace
