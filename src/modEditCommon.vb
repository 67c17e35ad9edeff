Option Compare Text
Option Strict Off
Option Explicit On
Module modEditCommon

    Public Function GetEOLSequence(ByVal fPath As String) As String

        Dim fstr As String, c As String

        Dim eolseq As String
        Dim eolflag As Boolean

        Dim i As Integer
        If fPath = "" Then
            GetEOLSequence = vbNewLine
            Exit Function
        End If

        If Not System.IO.File.Exists(fPath) Then
            GetEOLSequence = vbNewLine
            Exit Function
        End If

        eolseq = ""

        'Open the file for Binary I/O
        Dim iFileNum As Integer = FreeFile()
        FileOpen(iFileNum, fPath, OpenMode.Binary)

        'read buffer is big enough to decide the location...
        c = Space(1024) 'length = 1024
        FileGet(iFileNum, c)

        FileClose(iFileNum)

        'find out combination of LF and CR
        For i = 1 To Len(c) Step 1
            fstr = Mid(c, i, 1)

            If AscW(fstr) = &HA Or AscW(fstr) = &HD Then '0x0A = LF 0x0A=10, 0x0D=13
                eolseq = eolseq & fstr
                eolflag = True
            Else
                If eolflag Then
                    ' A run of one repeated character, such as blank lines in an LF-only file,
                    ' counts as that one character.
                    If eolseq = StrDup(Len(eolseq), Left(eolseq, 1)) Then eolseq = Left(eolseq, 1)
                    ' Other runs of four or more CR/LF characters, such as two CRLF blank lines, are
                    ' dropped; a run of one to three is returned.
                    If Len(eolseq) > 3 Then
                        eolseq = ""
                        eolflag = False
                    Else
                        GetEOLSequence = eolseq
                        Exit Function
                    End If
                End If
            End If
        Next

        ' Also reached when the buffer ends inside a run, since a run is returned only once a
        ' following character ends it.
        GetEOLSequence = vbNewLine

    End Function
End Module
