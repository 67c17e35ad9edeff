' Builds a pocket toolpath for the current selection by running an external pocket.exe on a DXF
' export and reading its G-code result back as geometry. The selection is copied into TObjects(1),
' scaled up by zzScale and saved as temp.dxf. pocket.exe is then started with flags built from
' CurCFG, each value scaled by the same factor. Its temp.txt output is parsed into TObjects(2),
' scaled back down and appended to gFile as one new group. TObjects is the shared working area,
' and it is reset to a single element on both the success and the error path.
Option Strict Off
Option Explicit On

Module modPocketOLD

    Public Sub CreatePocketToolpath_old()

        On Error GoTo L0

        Dim PocketFilename As String = myDocsPath & "\Pocket\temp.dxf"
        Dim PocketOutputFilename As String = myDocsPath & "\Pocket\temp.txt"
        Dim ScriptFile As String = myDocsPath & "\Pocket\temp.shl"
        ' TObjects(1) holds the exported copy and TObjects(2) the imported toolpath; index 0 is
        ' not used here.
        ReDim TObjects(2)

        '----------------------------------------
        ' copy all geometry to first text object
        '
        CopySelected(gFile, TObjects(1).gFile)
        SelectAll(TObjects(1).gFile)
        BreakArcs(TObjects(1).gFile, 0.0005)

        ' Clamps the tool diameter to 0.032..100 drawing units and writes the limit back into
        ' CurCFG, so the stored setting changes too; after the ×100 scale below, pocket.exe
        ' receives a -d value between 3.2 and 10000.
        If CurCFG.PocketToolDiameter < 0.032 Then CurCFG.PocketToolDiameter = 0.032
        If CurCFG.PocketToolDiameter > 100 Then CurCFG.PocketToolDiameter = 100

        '-------------------------------------------------------------
        ' scale the object first, then save it to a DXF file
        '
        Dim zzCenter As DPoint
        ' The geometry and the finish, stepover and diameter values all go out multiplied by
        ' zzScale, and the result is divided by it, so pocket.exe works with larger numbers while
        ' the drawing keeps its own units.
        Dim zzScale As Double = 100
        SelectAll(TObjects(1).gFile)
        ScaleGeometry(TObjects(1).gFile, zzCenter, zzScale, zzScale, False)

        saveDXFFile(TObjects(1).gFile, PocketFilename, True)

        Dim PocketExtractPath As String = myDocsPath & "\Pocket\pocket.exe"
        Dim PocketParams As String = "-f " & Chr(34) & PocketFilename & Chr(34) & " "
        PocketParams = PocketParams & "-o " & Chr(34) & PocketOutputFilename & Chr(34) & " "
        PocketParams = PocketParams & "-r 1.0 "
        ' The format "###0.0###" keeps at least one and at most four decimals; for example, a
        ' stepover of 0.125 becomes 12.5 and is written "12.5", and a diameter of 0.25 is written
        ' "25.0".
        PocketParams = PocketParams & "-m " & Format(CurCFG.PocketFinishAmount * zzScale, "###0.0###") & " "
        PocketParams = PocketParams & "-s " & Format(CurCFG.PocketStepover * zzScale, "###0.0###") & " "
        PocketParams = PocketParams & "-c 1.0 -t 0.0 -i 1.0 -z -1.0 -q 1.0 "
        PocketParams = PocketParams & "-d " & Format(CurCFG.PocketToolDiameter * zzScale, "###0.0###") & " "
        PocketParams = PocketParams & "-n center "
        PocketParams = PocketParams & "-p 0 "

        ' Writes temp.shl with the quoted command line and a reference line for each flag; the
        ' process below is started directly with PocketParams, not from this file.
        Dim F As Integer
        F = FreeFile()
        FileOpen(F, ScriptFile, OpenMode.Output)
        PrintLine(F, Chr(34) & PocketExtractPath & Chr(34) & " " & PocketParams)
        PrintLine(F, "")
        PrintLine(F, " -f input file, defaults to input.dxf")
        PrintLine(F, " -o output file, defaults to output.txt ( simplified gcode text file )")
        PrintLine(F, " -r round corner value, default 1.0 ( 1.0 for round corners, 1.5 for square corners )")
        PrintLine(F, " -m material allowance, default 0.0")
        PrintLine(F, " -s step over, default half of tool diameter")
        PrintLine(F, " -c clearance height, default 5")
        PrintLine(F, " -t start depth ( top of material ), default 0")
        PrintLine(F, " -i step down, default 1")
        PrintLine(F, " -z final depth, default -3")
        PrintLine(F, " -q rapid down to height, default 2")
        PrintLine(F, " -d tool diameter, default 3")
        PrintLine(F, " -n from center, default center ( can be 'Center' or 'outside' )")
        PrintLine(F, " -p output style, 0 is like '3.141529', 1 is like '+00003.141'")
        PrintLine(F, "")
        FileClose(F)

        Dim PocketExtractProcess As New Process

        ' Remove any output left from an earlier run so only this run's result is read.
        System.IO.File.Delete(PocketOutputFilename)

        If System.IO.File.Exists(PocketExtractPath) Then
            With PocketExtractProcess
                .StartInfo.CreateNoWindow = True
                .StartInfo.UseShellExecute = False
                .StartInfo.FileName = PocketExtractPath
                .StartInfo.Arguments = PocketParams
                .Start()
            End With
        End If

        ' Blocks until pocket.exe exits, so the output file is complete before its existence is
        ' checked and it is read.
        PocketExtractProcess.WaitForExit()
        PocketExtractProcess.Dispose()
        ' Error 53 is VB's "file not found"; raising it sends control to L0, where the failure is
        ' logged.
        If Not System.IO.File.Exists(PocketOutputFilename) Then Err.Raise(53)

        ' Empties TObjects(2) so that GCodeToGeometry fills a fresh list.
        ReDim TObjects(2).gFile(0)
        GCodeToGeometry(TObjects(2).gFile, PocketOutputFilename)
        SelectAll(TObjects(2).gFile)
        ' Scaling by 1/zzScale about the same zzCenter undoes the export scale and returns the
        ' toolpath to drawing units.
        ScaleGeometry(TObjects(2).gFile, zzCenter, 1 / zzScale, 1 / zzScale, False)

        Dim i, k As Integer
        ' All imported entities get the active layer, the default color and one fresh group number
        ' k, so the toolpath can be handled as a unit; the loop starts at 1, as do the other gFile
        ' loops in this code.
        k = GetNextAvailableGroup(gFile)
        For i = 1 To UBound(TObjects(2).gFile)
            TObjects(2).gFile(i).SetProperties(ActiveLayer, GetDefaultColor(), k)
        Next
        CopyGeometry(TObjects(2).gFile, gFile)

        ' Resets the shared TObjects array, which releases both working copies.
        ReDim TObjects(0)
        Exit Sub

' Reached on any runtime error, including the raised error 53; it disposes the process object,
' clears TObjects and logs the error number and description instead of raising them.
L0:
        If PocketExtractProcess IsNot Nothing Then PocketExtractProcess.Dispose()
        ReDim TObjects(0)
        Dim E As String = "Error in modPocket::CreatePocketToolpath_old!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(E)

    End Sub

End Module
