' Imports a text DXF drawing into the program's geometry list gFile. It reads the file's
' group-code and value line pairs on a background thread while the calling UI thread shows
' progress and watches for a cancel. GetLayerNames makes a first pass that fills DXFLayers from
' the layer codes of the ENTITIES section. LoadDXFLayer then reads the header UCS origin, the
' layer colours and the entities; in block mode it instead fills DXFBlocks from the BLOCKS
' section, so that a later normal pass can expand INSERT entities. The parser keeps the entity
' being built in module fields, flushes it through ProcessEntity at each code 0, and passes every
' finished piece through AddEntity. Option Compare Text makes the string comparisons here ignore
' case.
Option Compare Text

Imports System.Math

Module modDXFImport
    Public DXFShiftX As Double
    Public DXFShiftY As Double
    Public DXFShiftCancel As Boolean
    Public DXFRotateX As Double
    Public DXFRotateY As Double
    Public DXFRotateAngle As Double
    Public DXFRotateCancel As Boolean
    Public DXFArcResolution As Double
    Private DXFHandle As Integer
    ''' <summary>
    ''' Shows which line of the current pair comes next: True means the next line is a group code,
    ''' False means it is that code's value.
    ''' </summary>
    Private bCode As Boolean = False
    ''' <summary>
    ''' Holds the current group code as text and its upper-cased value. The value is emptied
    ''' whenever a new code is read, so pair-level checks only act once both halves are present.
    ''' </summary>
    Private GrCode As String = ""
    Private GrData As String = ""
    ''' <summary>
    ''' Holds the upper-cased layer name of the entity being parsed, with layer "0" renamed DEFAULT.
    ''' While the LAYER table is being read, it holds the name of the table entry instead.
    ''' </summary>
    Private curLayer As String = ""
    Public DXFColors() As Long
    ''' <summary>
    ''' When GetLayerNames clears the list, slot 0 is the Default layer. GetLayerNumber returns 0
    ''' for any name it cannot find, so entities on unlisted layers fall back to that slot.
    ''' </summary>
    Public DXFLayers() As DXFLayerType
    ''' <summary>
    ''' Filled only by a BlocksOnly load. Slot 0 stays an empty placeholder and real blocks start at
    ''' index 1, which is where InsertBlock starts its search.
    ''' </summary>
    Public DXFBlocks() As DXFBlockType
    ''' <summary>
    ''' Never assigned in this module. It serves as the pivot for block scaling and rotation and as
    ''' the starting insertion point of each INSERT.
    ''' </summary>
    Private zP As dPoint
    ''' <summary>
    ''' Index of the last filled slot of gFile. The array itself is grown ahead of this index in
    ''' steps of 1000 and trimmed back to it when a load finishes.
    ''' </summary>
    Private gCount As Integer
    ''' <summary>
    ''' Section flags are set when code 2 names a section or table and cleared at ENDSEC. They
    ''' decide which handler in LoadDXFLayer_Thread sees each pair.
    ''' </summary>
    Private EntSection As Boolean
    Private HdrSection As Boolean
    Private TableSection As Boolean
    ''' <summary>
    ''' The layer to import, compared with the upper-cased curLayer; an empty value imports every
    ''' layer.
    ''' </summary>
    Private myReqLayer As String
    ''' <summary>
    ''' Holds the header's $UCSORG stored negated, so adding it in AddEntity moves the UCS origin to
    ''' 0,0. For example, an origin of (5,3) becomes (-5,-3), and a point at (5,3) lands on (0,0).
    ''' </summary>
    Private UCSOrg As dPoint
    ''' <summary>
    ''' Extrusion direction components. AddEntity mirrors an entity only when X and Y are zero and Z
    ''' is negative, and it resets GrCode230 after every added entity.
    ''' </summary>
    Private GrCode210 As Integer
    Private GrCode220 As Integer
    Private GrCode230 As Integer
    ''' <summary>
    ''' Type name of the entity being built. While the HEADER section is read, it holds the current
    ''' header variable name instead.
    ''' </summary>
    Private DXFEntType As String
    Private EntHandle As String
    Private EntP As dPoint
    ''' <summary>
    ''' EntL collects LINE ends and the current LWPOLYLINE segment. EntA packs ARC and CIRCLE data:
    ''' the centre in Center, the radius in EndPt.X, and the start and end angles in StartPt.X and
    ''' StartPt.Y.
    ''' </summary>
    Private EntL As GeometryEntity
    Private EntA As GeometryEntity
    ''' <summary>
    ''' End of the last emitted entity. Polyline segments start from it, and a vertex equal to it is
    ''' dropped. Each load starts it at -999999 so the first vertex cannot match it.
    ''' </summary>
    Private LastP As dPoint
    ''' <summary>
    ''' True until the first vertex of a POLYLINE has been seen, so that this vertex only sets a
    ''' position and adds no segment.
    ''' </summary>
    Private FirstP As Boolean
    ''' <summary>
    ''' Bulge read from code 42, which follows a vertex's coordinates. It is applied when the next
    ''' vertex completes the segment, and is then reset to 0.
    ''' </summary>
    Private dBulge As Double
    Private BArc As GeometryEntity
    Private gObj As GeometryEntity
    ''' <summary>
    ''' Entity colour. It is reset to ColorByLayer at each code 0 and replaced by -(value + 1) from
    ''' code 62, so colour number 7 is stored as -8.
    ''' </summary>
    Private cColor As Integer
    ''' <summary>
    ''' Value of code 1070 for the current entity. AddEntity resets it to 0 after each entity it
    ''' adds.
    ''' </summary>
    Private gGroup As Integer
    Private PLFirstP As Boolean
    ''' <summary>
    ''' PLClosed comes from bit 1 of a POLYLINE's code 70. PLStartP holds the first vertex, which
    ''' ClosePolyLine joins back to.
    ''' </summary>
    Private PLClosed As Boolean
    Private PLStartP As dPoint
    'LWPOLYLINE Stuff
    Private LWToggle As Boolean
    Private LWClosed As Boolean
    Private LWPolyCount As Integer
    Private LWVCount As Integer
    Private LWStartP As dPoint
    ' ELLIPSE
    Private ELMajorEnd As dPoint
    Private ELRatio As Double
    Private ELStart As Double
    Private ELEnd As Double
    Private ELCenter As dPoint
    Private ELMajor As Double
    Private ELMinor As Double
    ''' <summary>
    ''' The ellipse parameter loop variable. It is a Single, so the end test after the loop compares
    ''' values in single precision.
    ''' </summary>
    Private ELStep As Single
    Private ELPoint As dPoint
    Private ELAngle As Double
    'BLOCK
    Private myBlocksOnly As Boolean
    Private BlockName As String
    Private BlockInsPt As dPoint
    Private BlockScale As dPoint
    Private BlockRotation As Double
    'SPLINE Stuff
    Private DXFSpline() As dPoint
    Private Knots() As Double
    Private KnotCount As Integer
    Private KnotNum As Integer
    Private Sres As Integer
    'File Stuff
    Private dProgressVal As Single
    ''' <summary>
    ''' Set by the caller before the thread starts, and cleared by the thread when it finishes or
    ''' fails, which ends the caller's wait loop.
    ''' </summary>
    Private myThreadRunning As Boolean
    Private myReturnVal As Boolean
    Private filePath As String
    ''' <summary>
    ''' Number of lines in the file, used only as the denominator of the progress percentage.
    ''' </summary>
    Private fSize As Integer

    Structure DXFLayerType
        Dim Name As String
        Dim Enable As Boolean
        ''' <summary>
        ''' Color uses the same -(value + 1) encoding as cColor. A layer found only by GetLayerNames
        ''' keeps the default Color and GSettings.
        ''' </summary>
        Dim Color As Integer
        Dim GSettings As LayerData
    End Structure

    Structure DXFBlockType
        Dim BlockName As String
        Dim LayerName As String
        ''' <summary>
        ''' Slot 0 is an empty placeholder. The entities stored here are kept in block coordinates,
        ''' without the UCS shift, layer or colour.
        ''' </summary>
        Dim BFile() As GeometryEntity
    End Structure

    Public Sub ResetDXFHandle()
        DXFHandle = 1
    End Sub

    ''' <summary>
    ''' Reads only the first line of the file and returns True when that line contains BINARY in any
    ''' case. An empty path returns False without opening anything, and a read error is logged and
    ''' also returns False.
    ''' </summary>
    Public Function TestForBinaryDXF(fPath As String) As Boolean
        Dim KK As Integer
        Dim tmpStr As String

        'test for binary DXF file
        If fPath = "" Then Exit Function
        'check for ASCII DXF (read test line)

        On Error GoTo DXFReadError

        KK = FreeFile()
        FileOpen(KK, fPath, OpenMode.Input)
        tmpStr = LineInput(KK)
        tmpStr = UCase(tmpStr)
        If InStr(1, tmpStr, "BINARY", CompareMethod.Text) <> 0 Then TestForBinaryDXF = True
        FileClose(KK)
        Exit Function

DXFReadError:
        ' FileClose with no argument closes every file opened through FileOpen, which includes KK
        ' if the error came after it was opened.
        FileClose()
        Dim LogStr As String = "Error in modDXFImport::TestForBinaryDXF!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(LogStr)
        Exit Function
    End Function

    ''' <summary>
    ''' Searches linearly from index 1, without regard to case under Option Compare Text. A result
    ''' of 0 means the name was not found and also stands for the Default slot.
    ''' </summary>
    Public Function GetLayerNumber(layName As String) As Integer
        For i As Integer = 1 To UBound(DXFLayers)
            If layName = DXFLayers(i).Name Then
                Return i
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Runs GetLayerNames_Thread and pumps the UI until it ends. Every 100 ms it copies the
    ''' thread's percentage to frmProgress and calls DoEvents, so the form can repaint and set
    ''' CancelOperation. The result is the thread's result, which is False after a read error.
    ''' </summary>
    Public Function GetLayerNames(fPath As String, Optional clrLayers As Boolean = True) As Boolean

        Dim aSleepTime As Integer = 100
        Dim aStopWatch As New Stopwatch
        aStopWatch.Start()
        Dim ReadThread As New System.Threading.Thread(AddressOf GetLayerNames_Thread)

        filePath = fPath
        ' When clrLayers is False, the names found are appended to the existing list, and names
        ' already present are kept as they are.
        If clrLayers Then
            ReDim DXFLayers(0)
            DXFLayers(0).Enable = True
            DXFLayers(0).Name = "Default"
            DXFLayers(0).GSettings = defLayer
        End If
        ' The whole file is read here only to count its lines; the thread reads it again.
        fSize = IO.File.ReadAllLines(fPath).Count
        frmProgress.Message = "Reading layer names ... %"
        ShowForm(frmProgress)
        ' Cleared before the thread starts, so a cancel left over from an earlier operation does
        ' not end the wait at once.
        CancelOperation = False
        myThreadRunning = True
        ReadThread.IsBackground = True
        ReadThread.Start()
        ' The wait ends when the thread clears myThreadRunning or the progress form sets
        ' CancelOperation.
        Do
            If aStopWatch.ElapsedMilliseconds > aSleepTime Then
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                aStopWatch.Restart()
            End If
        Loop While myThreadRunning And Not CancelOperation
        ' On cancel the reader stops at its next line; wait so it no longer writes the drawing.
        ReadThread.Join()
        frmProgress.Value = 100
        frmProgress.Close()
        Return myReturnVal
    End Function

    ''' <summary>
    ''' Walks the code and value pairs and, between ENTITIES and the next ENDSEC, adds each new code
    ''' 8 layer name to DXFLayers with Enable set. Names are compared upper-cased and "0" becomes
    ''' DEFAULT, so layer 0 matches the Default slot instead of adding a new entry.
    ''' </summary>
    Private Sub GetLayerNames_Thread()
        Dim DXFStr As String, TblRec As String, TblData As String
        ' This local bCode starts True because the first line of each pair is a group code. It
        ' hides the module field, so this scan leaves LoadDXFLayer's parser state untouched.
        Dim bCode As Boolean = True, LNDone As Boolean = False
        Dim LNum As Integer
        Dim fCount As Integer = 0

        myReturnVal = False
        CancelOperation = False
        dProgressVal = 0

        On Error GoTo DXFReadError

        For Each DXFStr In IO.File.ReadAllLines(filePath)
            If CancelOperation Then Exit For
            fCount += 1
            dProgressVal = (fCount / fSize) * 100

            If bCode Then
                TblRec = DXFStr.Trim 'read a group code
                ' Emptying the value on each code line keeps the checks below from matching
                ' against the previous pair's value.
                TblData = ""
                bCode = False
            Else
                TblData = DXFStr.Trim.ToUpper 'read a group code value
                bCode = True
            End If

            ' Comparing TblRec with a number converts the code text to a number before the test.
            If TblRec = 2 And TblData = "ENTITIES" Then
                LNDone = True
            End If
            If TblRec = 0 And TblData = "ENDSEC" Then
                LNDone = False
            End If

            If LNDone Then
                If TblRec = 8 And TblData <> "" Then
                    If TblData = "0" Then
                        TblData = "DEFAULT"
                    End If
                    ' When no name matches, the loop leaves LNum one past the last index, and that
                    ' is how a new name is detected.
                    For LNum = 0 To UBound(DXFLayers)
                        If UCase(DXFLayers(LNum).Name) = UCase(TblData) Then
                            Exit For
                        End If
                    Next
                    If LNum > UBound(DXFLayers) Then
                        ReDim Preserve DXFLayers(UBound(DXFLayers) + 1)
                        DXFLayers(UBound(DXFLayers)).Name = TblData
                        DXFLayers(UBound(DXFLayers)).Enable = True
                    End If
                End If
            End If
        Next
        ' Also reached after a cancel, so a cancelled scan reports True with the names read so
        ' far.
        myReturnVal = True
        myThreadRunning = False
        Exit Sub

DXFReadError:
        myThreadRunning = False
        Dim LogStr As String = "Error in modDXFImport::GetLayerNames_Thread!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(LogStr)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Uses the same wait-and-pump pattern as GetLayerNames around LoadDXFLayer_Thread. BlocksOnly
    ''' reads the BLOCKS section into DXFBlocks instead of the ENTITIES section into gFile. INSERT
    ''' entities only find the blocks that an earlier BlocksOnly call loaded, and ClrGeometry
    ''' empties gFile first.
    ''' </summary>
    Public Function LoadDXFLayer(fPath As String, reqLayer As String, Optional ClrGeometry As Boolean = False, Optional BlocksOnly As Boolean = False) As Boolean
        'imports entities from DXF file on requested layer and adds them to gFile()

        Dim aSleepTime As Integer = 100
        Dim aStopWatch As New Stopwatch
        aStopWatch.Start()
        Dim ReadThread As New System.Threading.Thread(AddressOf LoadDXFLayer_Thread)

        filePath = fPath
        myBlocksOnly = BlocksOnly
        myReqLayer = reqLayer
        If ClrGeometry Then ReDim gFile(0)
        fSize = IO.File.ReadAllLines(fPath).Count
        With frmProgress
            If myReqLayer <> "" Then
                .Message = "Reading layer " & myReqLayer & " ... %"
            Else
                If myBlocksOnly Then
                    .Message = "Reading blocks ... %"
                Else
                    .Message = "Reading entities ... %"
                End If
            End If
            .Show()
        End With
        CancelOperation = False
        myThreadRunning = True
        ReadThread.IsBackground = True
        ReadThread.Start()
        Do
            If aStopWatch.ElapsedMilliseconds > aSleepTime Then
                frmProgress.Value = dProgressVal
                Application.DoEvents()
                aStopWatch.Restart()
            End If
        Loop While myThreadRunning And Not CancelOperation
        ' On cancel the reader stops at its next line; wait so it no longer writes the drawing.
        ReadThread.Join()
        frmProgress.Value = 100
        frmProgress.Close()
        Return myReturnVal
    End Function

    ''' <summary>
    ''' Parses the file as a state machine. Section flags choose the handler, module fields collect
    ''' the current entity's codes, and a new code 0 or an ENDSEC flushes the entity through
    ''' ProcessEntity. POLYLINE vertices, LWPOLYLINE vertices and INSERTs emit their geometry as the
    ''' codes arrive. Everything new is appended after the drawing's existing content.
    ''' </summary>
    Private Sub LoadDXFLayer_Thread()
        Dim DXFStr As String
        Dim i, ColMode As Integer
        Dim dDist, dRad As Double
        Dim fCount As Integer = 0

        myReturnVal = False
        CancelOperation = False
        dProgressVal = 0

        On Error GoTo DXFReadError

        LastP.X = -999999 : LastP.Y = -999999
        ' Entity state is reset so that nothing from a previous load carries into the first
        ' entity.
        GrCode210 = 0 : GrCode220 = 0 : GrCode230 = 0 : cColor = 0 : gGroup = 0 : DXFEntType = ""
        ' Entities are added after those the drawing already holds.
        gCount = UBound(gFile)
        bCode = True
        ReDim DXFSpline(0)
        ' A block load starts from a single empty placeholder block, so the first real block gets
        ' index 1.
        If myBlocksOnly Then
            ReDim DXFBlocks(0)
            ReDim DXFBlocks(0).BFile(0)
        End If

        For Each DXFStr In IO.File.ReadAllLines(filePath)
            If CancelOperation Then Exit For
            fCount += 1
            ' The percentage is only updated once every 100 lines.
            If (fCount Mod 100) = 0 Then
                dProgressVal = (fCount / fSize) * 100
            End If

            If bCode Then
                GrCode = DXFStr.Trim 'read a group code
                GrData = ""
                bCode = False
            Else
                GrData = DXFStr.Trim.ToUpper 'read a group code value
                bCode = True
            End If

            ' A pair is handled only after its value line has been read and when both halves are
            ' non-empty, so a pair with a blank value is skipped.
            If bCode And GrCode <> "" And GrData <> "" Then
                ' Flushing here keeps the last entity of a section. All section flags are then
                ' cleared, so the lines that follow are ignored until the next section or table is
                ' named.
                If GrCode = 0 And GrData = "ENDSEC" Then
                    'ensure no partially defined entities are processed
                    If EntSection Then ProcessEntity()
                    EntSection = False
                    TableSection = False
                    HdrSection = False
                End If
                'make sure last block is completed before exiting
                If GrCode = 0 And DXFEntType = "INSERT" Then InsertBlock()
                If GrCode = 2 And GrData = "LAYER" Then
                    TableSection = True
                End If
                ' Header and entity sections are read only in a normal load, and the BLOCKS
                ' section only in a block load. So a block load fills DXFBlocks and a normal load
                ' fills gFile.
                If GrCode = 2 And GrData = "HEADER" Then If Not myBlocksOnly Then HdrSection = True
                If GrCode = 2 And GrData = "ENTITIES" Then If Not myBlocksOnly Then EntSection = True
                If GrCode = 2 And GrData = "BLOCKS" Then If myBlocksOnly Then EntSection = True

                ' In the LAYER table, code 2 names the entry and code 62 sets its colour on the
                ' matching DXFLayers slot. A name that is not already in DXFLayers gets no colour,
                ' so GetLayerNames must fill the list first.
                If TableSection Then
                    Select Case GrCode
                        Case 2
                            curLayer = GrData
                        Case 62
                            i = GetLayerNumber(curLayer)
                            If i > 0 Then DXFLayers(i).Color = -(Val(GrData) + 1)
                    End Select
                    If GrCode = 0 And GrData = "ENDTAB" Then
                        TableSection = False
                    End If
                End If

                If HdrSection Then
                    ' Code 9 names a header variable, and the 10 and 20 values that follow are
                    ' kept only while that name is $UCSORG.
                    If GrCode = 9 Then DXFEntType = GrData
                    Select Case DXFEntType
                        Case "$UCSORG"
                            Select Case GrCode
                                Case 10
                                    UCSOrg.X = -Val(GrData)
                                Case 20
                                    UCSOrg.Y = -Val(GrData)
                            End Select
                    End Select
                End If

                If EntSection Then
                    'process the building blocks for the entity
                    If GrCode = 0 Then
                        'new entity - process the previous entity
                        ProcessEntity()
                        ' The colour falls back to ColorByLayer unless the new entity carries its
                        ' own code 62. The LWPOLYLINE flags are cleared so that each LWPOLYLINE
                        ' starts fresh.
                        cColor = ColorByLayer : DXFEntType = GrData
                        LWToggle = False : LWClosed = False 'make sure lwpolyline vars are set
                    End If
                    If GrCode = 5 Then EntHandle = GrData
                    ' Layer codes on VERTEX entities are skipped, so every vertex stays on its
                    ' POLYLINE's layer.
                    If GrCode = 8 And DXFEntType <> "VERTEX" Then
                        'layer
                        If Trim(GrData) = "0" Then GrData = "DEFAULT"
                        curLayer = GrData
                    End If
                    If GrCode = 62 Then cColor = -(Val(GrData) + 1)

                    ' Pairs on other layers are dropped only after layer and colour have been
                    ' tracked, so each entity's code 8 is seen before its geometry. A block load
                    ' ignores this filter.
                    If myReqLayer <> "" And curLayer <> myReqLayer And Not myBlocksOnly Then Continue For

                    Select Case DXFEntType
                        ' Code 8 opens a new last slot with an empty BFile, and code 2 names the
                        ' last slot. The layer therefore has to be read before the name for both
                        ' to land in the same new slot.
                        Case "BLOCK"
                            Select Case GrCode
                                Case 2
                                    DXFBlocks(UBound(DXFBlocks)).BlockName = GrData
                                Case 8
                                    ReDim Preserve DXFBlocks(UBound(DXFBlocks) + 1)
                                    ReDim DXFBlocks(UBound(DXFBlocks)).BFile(0)
                                    DXFBlocks(UBound(DXFBlocks)).LayerName = GrData
                            End Select

                        ' Marks the end of a POLYLINE. The pending entity is flushed, and the
                        ' closing segment is added if the polyline was marked closed. Clearing
                        ' DXFEntType makes the next code 0 flush nothing.
                        Case "SEQEND"
                            ProcessEntity()
                            If PLClosed Then ClosePolyLine()
                            FirstP = False
                            DXFEntType = ""

                        Case "POINT"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntP.X = Val(GrData)
                                Case 20
                                    EntP.Y = Val(GrData)
                                Case 30
                                    EntP.Z = Val(GrData)
                            End Select

                        Case "LINE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntL.StartPt.X = Val(GrData)
                                Case 20
                                    EntL.StartPt.Y = Val(GrData)
                                Case 30
                                    EntL.StartPt.Z = Val(GrData)
                                Case 11
                                    EntL.EndPt.X = Val(GrData)
                                Case 21
                                    EntL.EndPt.Y = Val(GrData)
                                Case 31
                                    EntL.EndPt.Z = Val(GrData)
                            End Select

                        ' Runs for every POLYLINE pair, so both first-vertex flags are set before
                        ' the VERTEX entities arrive. Only bit 1 of code 70 is tested: a value of
                        ' 1 or 129 closes the polyline, while 128 does not.
                        Case "POLYLINE"
                            FirstP = True : PLFirstP = True
                            If GrCode = 70 Then If Val(GrData) And 1 Then PLClosed = True

                        Case "VERTEX"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 42
                                    dBulge = Val(GrData)
                                Case 10
                                    EntP.X = Val(GrData)
                                ' A vertex is complete when its Y value arrives, so its X must
                                ' come first. The segment emitted here ends at this vertex and
                                ' uses the bulge read with the previous vertex.
                                Case 20
                                    EntP.Y = Val(GrData)
                                    If PLFirstP Then
                                        PLStartP = EntP
                                        PLFirstP = False
                                    End If
                                    If dBulge <> 0 Then
                                        'calc bulge
                                        If dBulge >= 0 Then
                                            BArc.Type = entType.CCWArc
                                        Else
                                            BArc.Type = entType.CWArc
                                        End If
                                        dBulge = Abs(dBulge)
                                        BArc.StartPt = LastP
                                        BArc.EndPt = EntP
                                        'calculate the chord distance between StartP and EndP of arc
                                        dDist = BArc.StartPt.DistanceTo(BArc.EndPt)
                                        'calculate radius from distance and bulge -
                                        'the KEY FORMULA relating chord, radius and bulge is:
                                        'radius = (chord/4)*(bulge+(1/bulge))
                                        dRad = dDist / 4 * (dBulge + 1 / dBulge)
                                        ' A bulge is the tangent of a quarter of the included
                                        ' angle, so a bulge above 1 means the arc turns more than
                                        ' half a circle; that case goes to GetArcCenterP as a
                                        ' negative radius. For example, a chord of 10 with bulge 1
                                        ' gives 10/4*(1+1) = 5, a half circle.
                                        If dBulge > 1 Then dRad = -dRad
                                        GetArcCenterP(BArc, dRad)
                                        gObj = BArc
                                        AddEntity()
                                        LastP = BArc.EndPt
                                        dBulge = 0
                                    Else
                                        ' The test uses exact equality, so points that are nearly
                                        ' equal still produce a short segment.
                                        If LastP.X = EntP.X And LastP.Y = EntP.Y Then
                                            'ignore duplicate points that are zero-length in the DXF file
                                            FirstP = False
                                        Else
                                            ' The first vertex only records its position; every
                                            ' later vertex emits a Feed from LastP.
                                            If FirstP Then
                                                gObj.EndPt = EntP
                                                FirstP = False
                                            Else
                                                gObj.Type = entType.Feed
                                                gObj.StartPt = LastP
                                                gObj.EndPt = EntP
                                                AddEntity()
                                            End If
                                            LastP = EntP
                                        End If
                                    End If
                            End Select

                        ' An LWPOLYLINE holds all its vertices in one entity. The first X and Y
                        ' fill EntL.StartPt and set LWToggle; each later pair fills EntL.EndPt,
                        ' emits a segment, and moves that end into StartPt for the next segment.
                        Case "LWPOLYLINE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 42
                                    dBulge = Val(GrData)
                                Case 90
                                    LWPolyCount = Val(GrData)
                                Case 70
                                    If Val(GrData) And 1 Then LWClosed = True
                                Case 10
                                    If Not LWToggle Then
                                        EntL.StartPt.X = Val(GrData)
                                    Else
                                        EntL.EndPt.X = Val(GrData)
                                    End If
                                Case 20
                                    If Not LWToggle Then
                                        EntL.StartPt.Y = Val(GrData)
                                        ' LWStartP keeps the first vertex for the closing segment
                                        ' that ProcessEntity adds.
                                        LWStartP = EntL.StartPt
                                        LWToggle = True
                                        LWVCount = 1
                                    Else
                                        EntL.EndPt.Y = Val(GrData)
                                        If dBulge = 0 Then
                                            gObj.Type = entType.Feed
                                            gObj.StartPt = EntL.StartPt
                                            gObj.EndPt = EntL.EndPt
                                            LastP = EntL.EndPt
                                            EntL.StartPt = EntL.EndPt
                                            AddEntity()
                                        Else
                                            'calc bulge
                                            If dBulge >= 0 Then
                                                BArc.Type = entType.CCWArc
                                            Else
                                                BArc.Type = entType.CWArc
                                            End If
                                            dBulge = Abs(dBulge)
                                            BArc.StartPt = EntL.StartPt
                                            BArc.EndPt = EntL.EndPt
                                            'calculate the chord distance between StartP and EndP of arc
                                            dDist = BArc.StartPt.DistanceTo(BArc.EndPt)
                                            'calculate radius from distance and bulge -
                                            'the KEY FORMULA relating chord, radius and bulge is:
                                            'radius = (chord/4)*(bulge+(1/bulge))
                                            dRad = dDist / 4 * (dBulge + 1 / dBulge)
                                            ' This is the same bulge-to-radius step as for VERTEX,
                                            ' with the chord measured from the previous LWPOLYLINE
                                            ' vertex.
                                            If dBulge > 1 Then dRad = -dRad
                                            GetArcCenterP(BArc, dRad)
                                            gObj = BArc
                                            AddEntity()
                                            LastP = BArc.EndPt
                                            EntL.StartPt = EntL.EndPt
                                            dBulge = 0
                                        End If
                                        LWVCount += 1
                                    End If
                            End Select

                        ' Only the control points are kept. Code 73 gives their count and restarts
                        ' LWVCount, and each 10 and 20 pair fills DXFSpline(LWVCount). Code 40
                        ' knot values are counted but not stored.
                        Case "SPLINE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 40
                                    KnotCount += 1
                                Case 71
                                    ColMode = Val(GrData)
                                Case 72
                                    KnotNum = Val(GrData)
                                Case 73
                                    LWPolyCount = Val(GrData)
                                    LWVCount = 0
                                Case 10
                                    DXFSpline(LWVCount).X = Val(GrData)
                                Case 20
                                    DXFSpline(LWVCount).Y = Val(GrData)
                                    LWVCount += 1
                                    If LWVCount < LWPolyCount Then
                                        ' Growing the array only while the index is below the
                                        ' count leaves exactly LWPolyCount points. For example, a
                                        ' count of 4 ends with indices 0 to 3.
                                        ReDim Preserve DXFSpline(LWVCount)
                                    End If
                            End Select

                        ' Codes 11 and 21 give the major axis end relative to the centre and are
                        ' stored here as an absolute point, so the centre must be read first.
                        ' Codes 41 and 42 are divided by RadCnvt, and multiplying by RadCnvt in
                        ' ProcessEntity restores them for Cos and Sin.
                        Case "ELLIPSE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    ELCenter.X = Val(GrData)
                                Case 20
                                    ELCenter.Y = Val(GrData)
                                Case 11
                                    ELMajorEnd.X = ELCenter.X + Val(GrData)
                                Case 21
                                    ELMajorEnd.Y = ELCenter.Y + Val(GrData)
                                Case 40
                                    ELRatio = Val(GrData)
                                Case 41
                                    ELStart = Val(GrData) / RadCnvt
                                Case 42
                                    ELEnd = Val(GrData) / RadCnvt
                            End Select

                        Case "ARC"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntA.Center.X = Val(GrData)
                                Case 20
                                    EntA.Center.Y = Val(GrData)
                                Case 40
                                    EntA.EndPt.X = Val(GrData)
                                Case 50
                                    EntA.StartPt.X = Val(GrData)
                                Case 51
                                    EntA.StartPt.Y = Val(GrData)
                                ' Code 230 is the extrusion Z; a negative value makes AddEntity
                                ' mirror the entity.
                                Case 230
                                    GrCode230 = Val(GrData)
                            End Select

                        ' A CIRCLE uses the same packing as ARC for its centre and radius, and has
                        ' no angles.
                        Case "CIRCLE"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 10
                                    EntA.Center.X = Val(GrData)
                                Case 20
                                    EntA.Center.Y = Val(GrData)
                                Case 40
                                    EntA.EndPt.X = Val(GrData)
                                Case 230
                                    GrCode230 = Val(GrData)
                            End Select

                        ' Code 2 starts a fresh insertion with the default position, unit scale
                        ' and no rotation, so any placement codes read before it are overwritten.
                        ' The block itself is expanded by InsertBlock at the next code 0.
                        Case "INSERT"
                            Select Case GrCode
                                Case 1070
                                    gGroup = Val(GrData)
                                Case 2
                                    BlockName = GrData
                                    BlockInsPt = zP
                                    BlockScale.X = 1
                                    BlockScale.Y = 1
                                    BlockRotation = 0
                                Case 10
                                    BlockInsPt.X = Val(GrData)
                                Case 20
                                    BlockInsPt.Y = Val(GrData)
                                Case 41
                                    BlockScale.X = Val(GrData)
                                Case 42
                                    BlockScale.Y = Val(GrData)
                                Case 50
                                    BlockRotation = Val(GrData)
                            End Select
                    End Select
                End If
            End If
        Next
        ' Drops the unused slack that AddEntity's growth steps left at the end of gFile.
        ReDim Preserve gFile(gCount)
        ' Also reached after a cancel, which keeps the entities read so far and reports True.
        myReturnVal = True
        myThreadRunning = False
        Exit Sub

DXFReadError:
        ' Clearing the flag releases the caller's wait loop, and myReturnVal stays False.
        myThreadRunning = False
        Dim LogStr As String = "Error in modDXFImport::LoadDXFLayer_Thread!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(LogStr)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Adds the closing segment of a closed POLYLINE from LastP back to PLStartP. It is an arc when
    ''' the last vertex carried a bulge and a Feed otherwise, and PLClosed is then cleared. Only the
    ''' type, ends, centre and group are set on gObj, so its other fields keep whatever they held
    ''' before.
    ''' </summary>
    Private Sub ClosePolyLine()

        If dBulge <> 0 Then
            'calc bulge
            If dBulge >= 0 Then
                BArc.Type = entType.CCWArc
            Else
                BArc.Type = entType.CWArc
            End If
            dBulge = Abs(dBulge)
            BArc.StartPt = LastP
            BArc.EndPt = PLStartP
            'calculate the chord distance between StartP and EndP of arc
            Dim dDist As Double = BArc.StartPt.DistanceTo(BArc.EndPt)
            'calculate radius from distance and bulge -
            'the KEY FORMULA relating chord, radius and bulge is:
            'radius = (chord/4)*(bulge+(1/bulge))
            Dim dRad As Double = dDist / 4 * (dBulge + 1 / dBulge)
            If dBulge > 1 Then dRad = -dRad
            GetArcCenterP(BArc, dRad)
            gObj.Type = BArc.Type
            gObj.StartPt = BArc.StartPt
            gObj.EndPt = BArc.EndPt
            gObj.Center = BArc.Center
            gObj.Group = gGroup
            dBulge = 0
        Else
            gObj.Type = entType.Feed
            gObj.StartPt = LastP
            gObj.EndPt = PLStartP
            gObj.Group = gGroup
        End If
        PLClosed = False
        AddEntity()
    End Sub

    ''' <summary>
    ''' Expands the pending INSERT. Each entity of every block with a matching name is scaled,
    ''' rotated and moved to the insertion point, then given to AddEntity, which adds the UCS shift
    ''' and the current layer and colour. It runs when a code 0 arrives while DXFEntType is INSERT,
    ''' before the new type is stored, and clearing DXFEntType keeps ProcessEntity from acting on
    ''' it.
    ''' </summary>
    Private Sub InsertBlock()
        Dim i, j As Integer
        'end of block insert
        'add all the block entities to gFile()
        For i = 1 To UBound(DXFBlocks)
            If DXFBlocks(i).BlockName = BlockName Then
                ' Index 0 of BFile is the empty placeholder, so copying starts at 1.
                For j = 1 To UBound(DXFBlocks(i).BFile)
                    gObj = DXFBlocks(i).BFile(j)
                    ' Scale and rotation are applied about the origin before the move to the
                    ' insertion point. Moving first would rotate and scale the offset as well.
                    ' Scaling comes first, so X and Y scales act along the block's own axes.
                    gObj = ScaleEntity(gObj, zP, BlockScale)
                    gObj = RotateEntity(zP, gObj, BlockRotation)
                    gObj = ShiftEntity(gObj, BlockInsPt)
                    AddEntity()
                Next
            End If
        Next
        DXFEntType = "" : BlockName = ""
    End Sub

    ''' <summary>
    ''' Turns the fields gathered for DXFEntType into geometry, passes each piece to AddEntity, and
    ''' updates LastP. It runs at each code 0, at ENDSEC and at SEQEND. Types not listed here add
    ''' nothing at this point, since their geometry was emitted during parsing or by InsertBlock.
    ''' </summary>
    Private Sub ProcessEntity()
        'build the gObj
        Select Case DXFEntType
            Case "POINT"
                gObj = New GeometryEntity(entType.Point, EntP, EntP, Nothing, 0, gGroup, -1)
                LastP = EntP
                AddEntity()
            Case "LINE"
                If EntL.Length > 0 Then
                    gObj = New GeometryEntity(entType.Feed, EntL.StartPt, EntL.EndPt, Nothing, 0, gGroup, -1)
                    LastP = EntL.EndPt
                    AddEntity()
                End If
            Case "SPLINE"
                ' This local KnotNum hides the module field set from code 72, so it starts at 0
                ' and the range check below always sets it to 3.
                Dim Segments, KnotNum As Integer
                Segments = LWVCount
                ' The output resolution is 25 points per control point. With 4 control points,
                ' Sres is 100, Outp holds indices 0 to 100, and the loop below adds 99 Feed
                ' segments from Outp(0) through Outp(99).
                Sres = 25 * LWVCount
                If KnotNum < 1 Or KnotNum > 5 Then KnotNum = 3
                ' Sized Segments + KnotNum + 1 entries for SplineKnots to fill.
                ReDim Knots(Segments + KnotNum)
                ' Both spline calls take the last control index, one less than the count.
                SplineKnots(Knots, Segments - 1, KnotNum)
                ReDim Outp(Sres)
                SplineCurve(DXFSpline, Segments - 1, Knots, KnotNum, Outp, Sres)
                For i As Integer = 1 To Sres - 1
                    gObj = New GeometryEntity(entType.Feed, Outp(i - 1), Outp(i), Nothing, 0, gGroup, -1)
                    AddEntity()
                Next
                LastP = gObj.EndPt

            Case "ELLIPSE"
                'ELLIPSE Processing!!!
                ELMajor = ELCenter.DistanceTo(ELMajorEnd)
                ELMinor = ELMajor * ELRatio
                ELAngle = GetAngle(ELCenter, ELMajorEnd) / RadCnvt
                gObj.SetDefaultProperties()

                gObj.StartPt = ELMajorEnd
                ' Each point is computed on an axis-aligned ellipse at the origin, rotated by the
                ' major axis angle, and then moved to the centre.
                ELPoint.X = Cos(ELStart * RadCnvt) * ELMajor
                ELPoint.Y = Sin(ELStart * RadCnvt) * ELMajor * ELRatio
                ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                gObj.Type = entType.Feed
                gObj.StartPt.X = ELCenter.X + ELPoint.X
                gObj.StartPt.Y = ELCenter.Y + ELPoint.Y
                ' The parameter advances in 3-degree steps, and each point becomes the end of one
                ' segment and the start of the next. An arc that runs through parameter 0 ends
                ' below its start, so its end is taken one turn on.
                If ELEnd <= ELStart Then ELEnd += 360
                For ELStep = ELStart To ELEnd Step 3
                    ELPoint.X = Cos(ELStep * RadCnvt) * ELMajor
                    ELPoint.Y = Sin(ELStep * RadCnvt) * ELMajor * ELRatio
                    ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                    gObj.EndPt.X = ELCenter.X + ELPoint.X
                    gObj.EndPt.Y = ELCenter.Y + ELPoint.Y
                    gObj.Group = gGroup
                    AddEntity()
                    gObj.StartPt = gObj.EndPt
                Next
                ' After the loop, ELStep is one step past the last value visited; if that is not
                ' ELEnd + 3, a final segment reaches ELEnd exactly. For example, a range of 0 to
                ' 100 visits 99, ends at 102, and adds the segment to 100. A range of 0 to 360
                ' visits 360 and adds none.
                If ELStep <> ELEnd + 3 Then
                    'make sure last point is added
                    ELStep = ELEnd
                    ELPoint.X = Cos(ELStep * RadCnvt) * ELMajor
                    ELPoint.Y = Sin(ELStep * RadCnvt) * ELMajor * ELRatio
                    ELPoint = RotatePoint(ZeroPt, ELPoint, ELAngle)
                    gObj.EndPt.X = ELCenter.X + ELPoint.X
                    gObj.EndPt.Y = ELCenter.Y + ELPoint.Y
                    gObj.Group = gGroup
                    AddEntity()
                End If
                LastP = gObj.EndPt
            Case "LWPOLYLINE"
                'process LW polyline bulge add last segment
                If LWClosed Then
                    If dBulge = 0 Then
                        gObj = New GeometryEntity(entType.Feed, EntL.EndPt, LWStartP, Nothing, 0, gGroup, -1)
                        AddEntity()
                    Else
                        'calc bulge
                        If dBulge >= 0 Then
                            BArc.Type = entType.CCWArc
                        Else
                            BArc.Type = entType.CWArc
                        End If
                        dBulge = Abs(dBulge)
                        BArc.StartPt = EntL.EndPt
                        BArc.EndPt = LWStartP
                        'calculate the chord distance between StartP and EndP of arc
                        Dim dDist As Double = BArc.StartPt.DistanceTo(BArc.EndPt)
                        'calculate radius from distance and bulge -
                        'the KEY FORMULA relating chord, radius and bulge is:
                        'radius = (chord/4)*(bulge+(1/bulge))
                        Dim dRad As Double = dDist / 4 * (dBulge + 1 / dBulge)
                        If dBulge > 1 Then dRad = -dRad
                        GetArcCenterP(BArc, dRad)
                        gObj = BArc
                        gObj.SetDefaultProperties()
                        gObj.Group = gGroup
                        AddEntity()
                        LastP = BArc.EndPt
                        EntL.StartPt = EntL.EndPt
                        dBulge = 0
                    End If
                End If
            Case "ARC"
                ' GetArcStartEndP turns the packed centre, radius and angles into end points. DXF
                ' arcs run counterclockwise from the start angle to the end angle, hence CCWArc.
                gObj = GetArcStartEndP(EntA)
                gObj.SetDefaultProperties()
                gObj.Type = entType.CCWArc
                gObj.Group = gGroup
                AddEntity() : LastP = EntA.EndPt
            Case "CIRCLE"
                ' A circle becomes a full counterclockwise arc whose start and end meet one radius
                ' to the right of the centre. For example, centre (1,1) with radius 3 starts and
                ' ends at (4,1).
                EntA.StartPt.X = EntA.Center.X + EntA.EndPt.X
                EntA.StartPt.Y = EntA.Center.Y
                EntA.EndPt = EntA.StartPt
                EntA.Type = entType.CCWArc
                gObj = EntA
                gObj.SetDefaultProperties()
                gObj.Group = gGroup
                AddEntity() : LastP = gObj.EndPt
        End Select
    End Sub

    ''' <summary>
    ''' This is the last step for every emitted entity. With a negative extrusion Z and zero X and
    ''' Y, every X coordinate is negated and the arc direction is swapped. A block load appends the
    ''' entity to the last block as it is, while a normal load shifts it by UCSOrg, sets its layer
    ''' index and colour, and stores it in gFile. The group and extrusion Z are reset afterwards.
    ''' </summary>
    Private Sub AddEntity()
        If GrCode210 = 0 And GrCode220 = 0 And GrCode230 < 0 Then
            'mirror entity about the X axis
            gObj.StartPt.X = -gObj.StartPt.X
            gObj.EndPt.X = -gObj.EndPt.X
            ' An arc's centre is mirrored with its ends, and the mirror turns its direction.
            gObj.Center.X = -gObj.Center.X
            If gObj.Type = entType.CCWArc Then
                gObj.Type = entType.CWArc
            ElseIf gObj.Type = entType.CWArc Then
                gObj.Type = entType.CCWArc
            End If
        End If
        If myBlocksOnly Then
            ReDim Preserve DXFBlocks(UBound(DXFBlocks)).BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile) + 1)
            DXFBlocks(UBound(DXFBlocks)).BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile)) = gObj
        Else
            gObj = ShiftEntity(gObj, UCSOrg)
            gObj.Layer = GetLayerNumber(curLayer)
            gObj.Color = cColor
            gCount += 1
            ' Growing by 1000 extra slots at a time avoids a resize for every entity.
            If gCount > UBound(gFile) Then
                'resize the array
                ReDim Preserve gFile(gCount + 1000)
            End If
            gFile(gCount) = gObj
        End If
        GrCode230 = 0 : gGroup = 0
    End Sub

    ''' <summary>
    ''' Stores gObj in the current block or in gFile as AddEntity does, but without the mirror, UCS
    ''' shift, layer, colour or reset steps.
    ''' </summary>
    Private Sub AddArcEntity(gObj As GeometryEntity, AddToBlock As Boolean)
        If AddToBlock Then
            ReDim Preserve DXFBlocks(UBound(DXFBlocks)).BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile) + 1)
            DXFBlocks(UBound(DXFBlocks)).BFile(UBound(DXFBlocks(UBound(DXFBlocks)).BFile)) = gObj
        Else
            gCount += 1
            If gCount > UBound(gFile) Then
                'resize the array
                ReDim Preserve gFile(gCount + 1000)
            End If
            gFile(gCount) = gObj
        End If
    End Sub

    ''' <summary>
    ''' Moves the start, end and centre by ShiftAmount in X and Y only; Z and every other field keep
    ''' gObj's values.
    ''' </summary>
    Private Function ShiftEntity(gObj As GeometryEntity, ShiftAmount As dPoint) As GeometryEntity
        Dim tmpObj As New GeometryEntity
        tmpObj = gObj
        tmpObj.StartPt.X = gObj.StartPt.X + ShiftAmount.X
        tmpObj.StartPt.Y = gObj.StartPt.Y + ShiftAmount.Y
        tmpObj.EndPt.X = gObj.EndPt.X + ShiftAmount.X
        tmpObj.EndPt.Y = gObj.EndPt.Y + ShiftAmount.Y
        tmpObj.Center.X = gObj.Center.X + ShiftAmount.X
        tmpObj.Center.Y = gObj.Center.Y + ShiftAmount.Y
        Return tmpObj
    End Function

    ''' <summary>
    ''' Decodes EntA's packing. StartPt.X and StartPt.Y hold the DXF start and end angles, which are
    ''' in degrees and are multiplied by RadCnvt for Cos and Sin, while EndPt.X holds the radius.
    ''' For example, centre (0,0), radius 2 and angles 0 and 90 give a start of (2,0) and an end of
    ''' (0,2), both with Z set to 0.
    ''' </summary>
    Private Function GetArcStartEndP(iArc As GeometryEntity) As GeometryEntity
        Dim SA, EA, R As Double
        Dim tmpObj As GeometryEntity
        SA = iArc.StartPt.X * RadCnvt
        EA = iArc.StartPt.Y * RadCnvt
        R = iArc.EndPt.X
        tmpObj = iArc
        tmpObj.StartPt = New dPoint(iArc.Center.X + Cos(SA) * R, iArc.Center.Y + Sin(SA) * R, 0)
        tmpObj.EndPt = New dPoint(iArc.Center.X + Cos(EA) * R, iArc.Center.Y + Sin(EA) * R, 0)
        Return tmpObj
    End Function
End Module
