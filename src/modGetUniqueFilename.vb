Option Compare Text

Module modGetUniqueFilename

    ' Determine a unique filename by incrementing a suffix inside the filename
    ' 
    Public Function GetUniqueFileName(ByVal fPath As String) As String
        Dim sFileName As String = fPath
        ' On an error the function ends without a Return, so it gives Nothing.
        On Error GoTo L0
        'If there is not a file already at the path specified,
        'no need to keep increasing sFileName
        Do While (IO.File.Exists(sFileName) = True)
            sFileName = IncrementFileName(sFileName)
        Loop
        Return sFileName
L0:

    End Function

    Private Function IncrementFileName(ByVal fPath As String) As String

        Dim sPath As String = GetFilePath(fPath)
        Dim sFilename As String = GetFileName(fPath)
        Dim sExt As String = GetFileExtension(fPath)
        Dim sOut As String = ""
        Dim iNum As Integer
        Dim iPos As Integer

        ' The suffix is the text after the last underscore: "part_0003.nc" becomes "part_0004.nc".
        ' "part.nc", or a name with no number after its last underscore, gains "_0001". sFilename
        ' must end in "." & sExt, because that many characters are cut.
        iPos = InStrRev(sFilename, "_")
        If sPath <> "" Then sOut = sPath & "\"
        If iPos > 0 Then
            'see if there is a number after the underscore
            Dim iOldPos As Integer = iPos
            iNum = CInt(GetDblValue(sFilename, iPos, False))
            If iNum = 0 Then  'we did not find a number
                sOut = sOut & Left(sFilename, Len(sFilename) - (Len(sExt) + 1)) & "_0001" & "." & sExt
            Else
                sOut = sOut & Left(sFilename, iOldPos) & Format(iNum + 1, "0000") & "." & sExt
            End If
        Else
            sOut = sOut & Left(sFilename, Len(sFilename) - (Len(sExt) + 1)) & "_0001" & "." & sExt
        End If
        Return sOut
    End Function
End Module
