' Imports line and arc geometry from an SVG file into gFile, scanning each text line separately. A
' line with a LINE tag becomes a Feed entity built from its X1, Y1, X2 and Y2 values. A line with
' a PATH tag becomes a CW or CCW arc, built from the comma-separated fields of its first quoted
' value, with GetArcCenterP working out the center. AddEntity is given lyrPtr, and gFile is cut
' back to lyrPtr at the end on both the normal and the error path.
Option Strict Off
Option Explicit On

Imports System.IO

Module modSVGImport

    Public Sub LoadSVGFile(fPath As String)

    Dim idx, symLen, lyrPtr, i As Integer
    Dim s As String
    Dim linescan As String
    Dim dVal As Double
    Dim ent As GeometryEntity

    ' Any runtime error jumps to the label, which logs it and trims gFile to lyrPtr, so the
    ' entities read so far are kept, as in the DXF import.
    On Error GoTo EXITFUNCTION

    If File.Exists(fPath) = False Then Exit Sub
    Dim geodata() As String

    ' Starting from the current upper bound keeps the existing entities when gFile is resized to
    ' lyrPtr at the end.
    lyrPtr = UBound(gFile)

    'Read whole Drawing from file
        For Each linescan In File.ReadAllLines(fPath)
        ' Each text line is treated as at most one LINE and one PATH element, and only the first
        ' match of each tag and attribute name is read.
        s = linescan.ToUpper.Trim
        idx = InStr(s, "<LINE", CompareMethod.Text)
        ' The entity is added only when all four coordinates are found; if any one is missing, the
        ' element is dropped silently.
        If idx > 0 Then
            ent = New GeometryEntity(entType.Feed, ZeroPt, Nothing, Nothing, 0, 0, -1)
            idx = InStr(s, "X1", CompareMethod.Text)
            If idx > 0 Then
                ent.StartPt.X = GetValue(s, idx + 3)
                idx = InStr(s, "Y1", CompareMethod.Text)
                If idx > 0 Then
                    ' Y is negated to flip the SVG Y axis, which points down, so that it points up
                    ' in the drawing.
                    ent.StartPt.Y = -GetValue(s, idx + 3)
                    idx = InStr(s, "X2", CompareMethod.Text)
                    If idx > 0 Then
                        ent.EndPt.X = GetValue(s, idx + 3)
                        idx = InStr(s, "Y2", CompareMethod.Text)
                        If idx > 0 Then
                            ent.EndPt.Y = -GetValue(s, idx + 3)
                            AddEntity(gFile, ent, lyrPtr)
                        End If
                    End If
                End If
            End If
        End If

        idx = InStr(s.ToUpper, "<PATH", CompareMethod.Text)
        If idx > 0 Then
            ' The path data is the text between the first two double quotes; if there is no
            ' closing quote, the rest of the line is kept.
            idx = InStr(s, Chr(34), CompareMethod.Text)
            If idx > 0 Then
                s = Mid(s, idx + 1)
                idx = InStr(s, Chr(34), CompareMethod.Text)
                If idx > 0 Then
                    s = Left(s, idx - 1)
                End If
            End If
            geodata = Split(s, ",", -1, CompareMethod.Text)
            ' A path with fewer than five comma fields is skipped.
            If geodata.Length >= 5 Then
                i = 1
                dVal = GetValue(geodata(2), i)
                symLen = CInt(GetValue(geodata(2), i))
                symLen = CInt(GetValue(geodata(2), i))
                ' A zero from the last read of field 2 gives a CW arc whose start and end come
                ' from fields 3-4 and 0-1, the reverse of the CCW branch, which instead negates
                ' dVal before calling GetArcCenterP.
                If symLen = 0 Then
                    ent = New GeometryEntity(entType.CWArc, ZeroPt, Nothing, Nothing, 0, 0, -1)
                    ent.StartPt.X = GetValue(geodata(3), 2)
                    ent.StartPt.Y = -GetValue(geodata(4), 1)
                    ent.EndPt.X = GetValue(geodata(0), 1)
                    ent.EndPt.Y = -GetValue(geodata(1), 1)
                    GetArcCenterP(ent, dVal)
                Else
                    ent = New GeometryEntity(entType.CCWArc, ZeroPt, Nothing, Nothing, 0, 0, -1)
                    ent.StartPt.X = GetValue(geodata(0), 1)
                    ent.StartPt.Y = -GetValue(geodata(1), 1)
                    ent.EndPt.X = GetValue(geodata(3), 2)
                    ent.EndPt.Y = -GetValue(geodata(4), 1)
                    GetArcCenterP(ent, -dVal)
                End If
                AddEntity(gFile, ent, lyrPtr)
            End If
        End If
    Next linescan

    ReDim Preserve gFile(lyrPtr)

    Exit Sub

EXITFUNCTION:
    AddToErrorLog("Error in modSVGImport::LoadSVGFile!  " & Err.Number & ", " & Err.Description)
    ReDim Preserve gFile(lyrPtr)
Exit Sub

    End Sub

End Module
