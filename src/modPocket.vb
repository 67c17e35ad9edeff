' Builds a pocket-clearing toolpath from the chains in PocketChains by offsetting their combined
' outline by ever larger distances until no offset remains. The rings are then chained, short gaps
' are bridged with feed moves, and the result is appended to gFile under one new group.
' CreatePocketToolpath drives the offsets and calls JoinPocketGeometry last.
' CreatePocketToolpath_old instead scales the selection by 100, hands it as DXF to an external
' pocket.exe and reads its G-code back. Both read tool size, stepover and finish allowance from
' CurCFG.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Math
Imports SketchNC.modGeometry
Imports SketchNC.modGeometryChaining
Imports SketchNC.modGeometryDefinitions
Imports SketchNC.modGeometryOffsetting

Module modPocket

	''' <summary>
	''' Each pass offsets the original merged outline geo1 by a growing total distance k, not the
	''' previous ring.
	''' </summary>
	Public Sub CreatePocketToolpath()

		Dim k As Double
		Dim i As Integer
		' The group id is taken before anything is added, so every new entity can share it.
		Dim PocketGroupId As Integer = GetNextAvailableGroup(gFile)
		Dim ChainDir As Integer
		Dim Chain As Integer = 0
		Dim ChainEnd As Integer = UBound(gFile)
		Dim BaseChain As Integer = UBound(gFile)
		Dim BaseExtents As dExtents
		Dim CurrentExtents As dExtents
		Dim sw As Stopwatch = New Stopwatch
		Dim sw2 As Stopwatch = New Stopwatch
		sw2.Start()

		Dim geo1(0) As GeometryEntity
		Dim geo2(0) As GeometryEntity
		Dim geo3(0) As GeometryEntity

		' Index 0 is unused, so an upper bound of 0 means no chains were supplied.
		If UBound(PocketChains) = 0 Then Exit Sub

		' Only the first chain's extents serve as the reference for the check on the first offset.
		BaseExtents = GetExtents(PocketChains(1).gFile, False)

		frmMain.SetStatusBarMessage("Creating pocket offsets...")

		For i = 1 To UBound(PocketChains)
			CopyGeometry(PocketChains(i).gFile, geo1)
		Next i

		ChainDir = PocketChains(1).ChainDir
		' The input chains are cleared once their geometry and direction are read, so a second
		' call without new chains returns at the check above.
		ReDim PocketChains(0)

		sw.Start()

		Do
			' Every 250 ms the UI is pumped so a cancel request can end the loop; the rings made
			' so far are still output.
			If sw.ElapsedMilliseconds > 250 Then
				Application.DoEvents()
				If CancelOperation Then Exit Do
				sw.Restart()
			End If

			Chain += 1

			If Chain = 1 Then
				' For example, a 0.25 tool with 0.01 finish allowance and 0.1 stepover gives k of
				' 0.135, then 0.235, 0.335 and so on; Abs keeps a negative stepover growing k.
				k = CurCFG.PocketFinishAmount + (CurCFG.PocketToolDiameter / 2)
			Else
				k += Abs(CurCFG.PocketStepover)
			End If

			' The sign follows the chain direction, so both directions offset toward the same side
			' of the outline.
			If ChainDir = 2 Then 'counter clockwise
				geo2 = OffsetPath(geo1, -k, True, False)
			Else
				geo2 = OffsetPath(geo1, k, True, False)
			End If

			' An empty offset means the pocket has collapsed, which ends the loop normally.
			If UBound(geo2) = 0 Then Exit Do

			If Chain = 1 Then
				CurrentExtents = GetExtents(geo2, False)
				' A first offset wider and taller than the first chain grew outward, so the run
				' stops before anything reaches geo3.
				If CurrentExtents.Width > BaseExtents.Width And CurrentExtents.Height > BaseExtents.Height Then
					MyMsgBox("An error occured during toolpath creation!", vbExclamation, "SketchNC", FormStartPosition.CenterParent, 60000)
					Exit Do
				End If
			End If

			' Each ring is accumulated into geo3, which ends up holding every pass.
			CopyGeometry(geo2, geo3)

			frmMain.txtCMD.Text &= "."
			frmMain.txtCMD.Refresh()

		Loop

		ChainGeometry(geo3)

		JoinPocketGeometry(geo3, CurCFG.PocketDirection <> 0)

		' Every output entity gets the group id reserved at the start, so the whole pocket is
		' handled as one group.
		For i = 1 To UBound(geo3)
			geo3(i).Group = PocketGroupId
		Next i

		CopyGeometry(geo3, gFile)
		sw2.Stop()

		frmMain.SetStatusBarMessage("Pocket toolpath creation took " & Format(sw2.ElapsedMilliseconds, "###,###,##0") & " mS")

	End Sub

	Public Sub CreatePocketToolpath_old()

		On Error GoTo ErrHandler

		Dim iFile As String = Path.Combine(AppPath, "Pocket", "temp.dxf")
		Dim oFile As String = Path.Combine(AppPath, "Pocket", "temp.txt")
		Dim eFile As String = Path.Combine(AppPath, "Pocket", "temp.shl")

		'copy base geometry to text objects( pass by value )
		ReDim TObjects(2)
		Call CopySelected(gFile, TObjects(1).gFile)
		Call SelectAll(TObjects(1).gFile)

		'break all arcs down
		Call BreakArcs(TObjects(1).gFile, 0.0005)

		'check against min, max
		If CurCFG.PocketToolDiameter < 0.032 Then CurCFG.PocketToolDiameter = 0.032
		' The clamped diameter is written back to CurCFG, so it persists beyond this call.
		If CurCFG.PocketToolDiameter > 100 Then CurCFG.PocketToolDiameter = 100

		Dim BasePoint As dPoint
		' Geometry is scaled by 100 before export; every length argument below is multiplied by it
		' and the returned geometry is divided by it.
		Dim sf As Double = 1 * 100
		Dim p As Integer
		Dim rc As Integer
		Dim pPath As String
		Dim pArgs As String
		Dim oGeo As Integer
		Dim pp As Process = New Process
		Dim ee As String

		Call SelectAll(TObjects(1).gFile)
		Call ScaleGeometry(TObjects(1).gFile, BasePoint, sf, sf, False)

		' write dxf file for selected objects
		Call SaveDXFFile(TObjects(1).gFile, iFile, True)

		pPath = Path.Combine(AppPath, "Pocket", "pocket.exe")

		' arguments for argument list
		pArgs = "-f " & _QS & iFile & _QS & " "
		pArgs &= "-o " & _QS & oFile & _QS & " "
		pArgs &= "-r 1.0 "
		pArgs &= "-m " & Format(CurCFG.PocketFinishAmount * sf, vF) & " "
		pArgs &= "-s " & Format(CurCFG.PocketStepover * sf, vF) & " "
		pArgs &= "-c 1.0 -t 0.0 -i 1.0 -z -1.0 -q 1.0 "
		pArgs &= "-d " & Format(CurCFG.PocketToolDiameter * sf, vF) & " "
		pArgs &= "-n center "
		pArgs &= "-p 0 "

		' create a batch file
		rc = FreeFile()
		FileOpen(rc, eFile, OpenMode.Output)
		' The .shl file holds the exact command line followed by help text for each option; it is
		' only written here, not run.
		PrintLine(rc, Chr(34) & pPath & Chr(34) & " " & pArgs)

		PrintLine(rc, "")
		PrintLine(rc, " -f input file, defaults to input.dxf")
		PrintLine(rc, " -o output file, defaults to output.txt ( simplified gcode text file )")
		PrintLine(rc, " -r round corner value, default 1.0 ( 1.0 for round corners, 1.5 for square corners )")
		PrintLine(rc, " -m material allowance, default 0.0")
		PrintLine(rc, " -s step over, default half of tool diameter")
		PrintLine(rc, " -c clearance height, default 5")
		PrintLine(rc, " -t start depth ( top of material ), default 0")
		PrintLine(rc, " -i step down, default 1")
		PrintLine(rc, " -z final depth, default -3")
		PrintLine(rc, " -q rapid down to height, default 2")
		PrintLine(rc, " -d tool diameter, default 3")
		PrintLine(rc, " -n from center, default center ( can be 'Center' or 'outside' )")
		PrintLine(rc, " -p output style, 0 is like '3.141529', 1 is like '+00003.141'")
		PrintLine(rc, "")

		FileClose(rc)

		'execute headless pocket.exe
		' Remove any output left from an earlier run so only this run's result is read.
		File.Delete(oFile)
		With pp
			If File.Exists(pPath) Then
				With pp
					.StartInfo.CreateNoWindow = True
					.StartInfo.UseShellExecute = False
					.StartInfo.FileName = pPath
					.StartInfo.Arguments = pArgs
					.Start()
				End With
			End If
			.WaitForExit()
			.Dispose()
		End With

		' create geometry entity to load gcode into
		ReDim TObjects(2).gFile(0)

		' try to load gcode from output text file
		Call GCodeToGeometry(TObjects(2).gFile, oFile)

		' scale back to original size
		Call SelectAll(TObjects(2).gFile)
		' Scaling about the same default BasePoint by 1/sf restores the original units.
		Call ScaleGeometry(TObjects(2).gFile, BasePoint, 1.0 / sf, 1.0 / sf, False)

		oGeo = GetNextAvailableGroup(gFile)

		'set properties
		For p = 1 To UBound(TObjects(2).gFile)
			TObjects(2).gFile(p).SetProperties(ActiveLayer, GetDefaultColor(), oGeo)
		Next p

		' copy objects to gcode file
		Call CopyGeometry(TObjects(2).gFile, gFile)

		' clean up
		ReDim TObjects(0)

		Exit Sub

' Any failure clears the temporary objects and logs the error number and text instead of raising
' it.
ErrHandler:
		ReDim TObjects(0)
		If pp IsNot Nothing Then pp.Dispose()
		ee = "Error in modPocket::CreatePocketToolpath_old!  " & Err.Number & ", " & Err.Description
		AddToErrorLog(ee)

	End Sub

	''' <summary>
	''' Adds a feed entity across each gap between one entity's end and the next one's start when
	''' the gap is over 0.0001 but under three tool diameters; wider gaps stay open. After an insert
	''' the index is stepped back so the same position is checked again against the grown array. At
	''' least two entities are needed.
	''' </summary>
	Private Sub JoinPocketGeometry(ByRef iFile() As GeometryEntity, bPocketDir As Boolean)

		'joins line to arc and arc to arc, does not join/close pocket chains

		If UBound(iFile) <= 1 Then Exit Sub

		Dim i As Integer = 1
		Dim lLen As Double
		Dim bGeo As Boolean
		Dim oChain As ChainArrayStruct
		Dim nGeo As GeometryEntity
		Dim Reversed As Boolean
		Dim c As Integer
		Dim j As Integer

		Do
			'test feed moves
			lLen = iFile(i).EndPt.DistanceTo(iFile(i + 1).StartPt)

			If lLen > 0.0001 And lLen < CurCFG.PocketToolDiameter * 3 Then
				'join the break
				nGeo = New GeometryEntity(entType.Feed, iFile(i).EndPt, iFile(i + 1).StartPt, Nothing, 0, 0, -1)
				InsertEntity(iFile, nGeo, i)
				i -= 1
			End If

			i += 1

		Loop While i < UBound(iFile)

	End Sub

End Module
