' Stand-in for pocket.exe, the outside pocketing program that modPocket.CreatePocketToolpath_old
' runs from AppPath\Pocket (the older pocketing method, a preference). It takes the same
' arguments (-f input DXF, -o output text file; the others are ignored), reads the LINE
' entities of the DXF and writes the outline it read to the output file as G0/G1 moves. It makes
' no pocket passes.
Imports System.Globalization
Imports System.IO

Module Program

    Function Main(args As String()) As Integer
        Dim inFile As String = "input.dxf", outFile As String = "output.txt"
        For i As Integer = 0 To args.Length - 2
            If args(i) = "-f" Then inFile = args(i + 1)
            If args(i) = "-o" Then outFile = args(i + 1)
        Next

        ' A DXF is pairs of lines: a group code, then its value.
        Dim lines() As String = File.ReadAllLines(inFile)
        Dim gcode As New List(Of String)
        Dim last As String = ""
        Dim i2 As Integer = 0
        Do While i2 < lines.Length - 1
            If lines(i2).Trim() = "0" AndAlso lines(i2 + 1).Trim() = "LINE" Then
                Dim p As New Dictionary(Of String, String)
                i2 += 2
                Do While i2 < lines.Length - 1 AndAlso lines(i2).Trim() <> "0"
                    p(lines(i2).Trim()) = lines(i2 + 1).Trim()
                    i2 += 2
                Loop
                Dim startPt As String = "X" & Num(p("10")) & " Y" & Num(p("20"))
                If startPt <> last Then gcode.Add("G0 " & startPt)
                last = "X" & Num(p("11")) & " Y" & Num(p("21"))
                gcode.Add("G1 " & last)
            Else
                i2 += 1
            End If
        Loop

        gcode.Add("M30")
        File.WriteAllLines(outFile, gcode)
        Return 0
    End Function

    Private Function Num(s As String) As String
        Return Double.Parse(s, CultureInfo.InvariantCulture).ToString("0.0######", CultureInfo.InvariantCulture)
    End Function

End Module
