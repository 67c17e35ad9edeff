Option Compare Text

Module modRegistry

    ''' <summary>
    ''' Returns True when strKeyName matches a key in the given section, ignoring case; a Nothing
    ''' key or a missing section gives False.
    ''' </summary>
    Public Function RegSettingExists( _
        ByVal strAppName As String, _
        ByVal strSection As String, _
        ByVal strKeyName As String) As Boolean

        Dim i As Integer
        Dim allSettings(,) As String
        Dim sKeyName As String

        If IsNothing(strKeyName) Then Return False
        allSettings = GetAllSettings(strAppName, strSection)
        sKeyName = strKeyName.ToUpper

        If Not IsNothing(allSettings) Then
            For i = 0 To UBound(allSettings)
                If sKeyName = allSettings(i, 0).ToUpper Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    Public Function GetSavedVariables(Optional ByVal IncludeValue As Boolean = False) As String()

        ' returns an array of strings containing variable names
        '
        ' optionally includes "= value" after variable name

        Dim allsettings(,) As String
        Dim strVarName As String
        Dim strVarValue As String
        Dim MaxVar As Integer = MaxVarLength()
        Dim i As Integer
        Dim varCount As Integer = 0
        Dim varNames(0) As String

        allsettings = GetAllSettings("SketchNC.v1", "Script Variables")
        If Not IsNothing(allsettings) Then
            For i = 0 To UBound(allsettings)
                strVarName = allsettings(i, 0)
                strVarValue = allsettings(i, 1)
                If Not IsNothing(strVarName) Then
                    varCount += 1
                    ' The array grows in blocks as names arrive, and the final ReDim trims it so
                    ' that UBound equals the count; three variables give indices 0..3, with the
                    ' names in 1..3 and index 0 left Nothing, and an empty section gives a single
                    ' Nothing element.
                    If varCount > UBound(varNames) Then
                        ReDim Preserve varNames(varCount + 20)
                    End If
                    ' With IncludeValue, each name is padded via PadStringAfter to the longest
                    ' saved name length so the " = " parts line up; with a longest name of 6, "X"
                    ' is followed by spaces to width 6 before " = value".
                    If IncludeValue Then strVarName = PadStringAfter(strVarName, MaxVar, " ") & " = " & strVarValue
                    varNames(varCount) = strVarName
                End If
            Next
        End If

        ReDim Preserve varNames(varCount)
        Return varNames

    End Function

    ''' <summary>
    ''' Deletes every variable in the section and returns how many were removed; on error it logs
    ''' and returns 0, because the return value still holds its default when Exit Function runs.
    ''' </summary>
    Public Function DeleteAllSavedVariables() As Integer

        On Error GoTo L0

        Dim allsettings(,) As String
        Dim strVarName As String
        Dim i As Integer
        Dim varCount As Integer = 0

        allsettings = GetAllSettings("SketchNC.v1", "Script Variables")
        If Not IsNothing(allsettings) Then
            For i = 0 To UBound(allsettings)
                strVarName = allsettings(i, 0)
                DeleteSetting("SketchNC.v1", "Script Variables", strVarName)
                varCount += 1
            Next
        End If

        Return varCount

L0:
        AddToErrorLog("Error occurred in method """ & System.Reflection.MethodInfo.GetCurrentMethod.Name & """, " & Err.Description)
        Exit Function

    End Function

    Public Sub DeleteSavedVariable(ByVal strVarName As String)

        On Error GoTo L0

        If IsNothing(strVarName) Then Exit Sub
        ' Checking first keeps a name that is not saved from reaching DeleteSetting, which raises
        ' an error for an absent key; the match ignores case.
        If RegSettingExists("SketchNC.v1", "Script Variables", strVarName) Then
            DeleteSetting("SketchNC.v1", "Script Variables", strVarName)
        End If
        Exit Sub

L0:
        AddToErrorLog("Error occurred in method """ & System.Reflection.MethodInfo.GetCurrentMethod.Name & """, " & Err.Description)
        Exit Sub

    End Sub

    Public Function CreateSavedVariable(ByVal strVarName As String, _
                                  ByVal newValue As String) As Boolean

        ' saves indicated variable to registry and returns TRUE.
        ' (does not overwrite existing value if it exists, and returns FALSE)
        ' ( newValue may be set to Nothing to create a null string in the registry )

        If IsNothing(strVarName) Then Return False
        ' IsSavedVariable ignores case, so "Depth" is refused when "DEPTH" is already saved.
        If IsSavedVariable(strVarName) Then Return False
        If IsNothing(newValue) Then newValue = ""
        SaveSetting("SketchNC.v1", "Script Variables", strVarName, newValue)
        Return True

    End Function

    ''' <summary>
    ''' Returns the stored spelling of the name that matches iString ignoring case, optionally as
    ''' name = "value" with the value in double quotes; for example, input "depth" with a stored
    ''' "Depth" holding 5 gives Depth = "5". An unmatched name comes back unchanged, and Nothing
    ''' gives "".
    ''' </summary>
    Public Function GetSavedVariableName(ByVal iString As String, Optional ByVal IncludeValue As Boolean = False) As String

        Dim allsettings(,) As String
        Dim sVarName As String
        Dim i As Integer

        allsettings = GetAllSettings("SketchNC.v1", "Script Variables")
        If IsNothing(iString) Then Return ""
        If Not IsNothing(allsettings) Then
            For i = 0 To UBound(allsettings)
                sVarName = allsettings(i, 0)
                If sVarName.ToUpper = iString.ToUpper Then
                    If IncludeValue Then
                        Return sVarName & " = " & Chr(34) & allsettings(i, 1) & Chr(34)
                    Else
                        Return sVarName
                    End If
                End If
            Next
        End If
        Return iString

    End Function

    ''' <summary>
    ''' True only when a saved variable name equals iString, ignoring case; Nothing gives False.
    ''' </summary>
    Public Function IsSavedVariable(ByVal iString As String) As Boolean

        Dim allsettings(,) As String
        Dim sVarName As String
        Dim i As Integer

        If IsNothing(iString) Then Return False
        allsettings = GetAllSettings("SketchNC.v1", "Script Variables")
        If Not IsNothing(allsettings) Then
            For i = 0 To UBound(allsettings)
                sVarName = allsettings(i, 0)
                If sVarName.ToUpper = iString.ToUpper Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    ''' <summary>
    ''' Length of the longest saved variable name, or 0 when none are saved or on error;
    ''' GetSavedVariables uses it as the padding width.
    ''' </summary>
    Public Function MaxVarLength() As Integer

        On Error GoTo L0

        Dim allsettings(,) As String
        Dim strVarName As String
        Dim i As Integer
        Dim MaxLen As Integer = 0

        allsettings = GetAllSettings("SketchNC.v1", "Script Variables")
        If Not IsNothing(allsettings) Then
            For i = 0 To UBound(allsettings)
                strVarName = allsettings(i, 0)
                If strVarName.Length > MaxLen Then
                    MaxLen = strVarName.Length
                End If
            Next
        End If

        Return MaxLen

L0:
        AddToErrorLog("Error occurred in method """ & System.Reflection.MethodInfo.GetCurrentMethod.Name & """, " & Err.Description)
        Exit Function

    End Function

End Module
