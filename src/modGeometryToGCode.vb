' Turns lists of geometry entities (lines, arcs and points) into G-code text, and reads, writes
' and checks the settings that control it. The output follows the post-processor options in PosT
' and the current layer's Z heights and feed rates in GLayer. GeometryToGCode handles single-depth
' cutting and drilling, and VCarveGeometryToGCode emits straight moves whose depth comes from each
' point. GeometryToGCodeZStep splits the entities into contiguous shapes and hands each to
' GeometryToGCodeMultipleZStep, which repeats a shape at deeper and deeper Z levels. The
' generators build output one block at a time, number lines through the shared BlockNumber counter
' via BlockNum (set up by BlockNumInit), write to a temporary file and return its text, optionally
' spaced out by AddSpaces. Option Compare Text makes string comparisons here case-insensitive,
' including the Select Case keys in ImportGCodeSettings and the letter range test in
' AddSpacesToLine.
Option Compare Text
Option Explicit On
Imports System.IO

Module modGeometryToGCode

    ''' <summary>
    ''' Post-processor settings read by the G-code generators and by BlockNum; GeometryToGCode can
    ''' also write a default FastFeedRate back into it.
    ''' </summary>
    Public PosT As POST_SETTINGS
    ''' <summary>
    ''' Offset subtracted from each entity's X and Y before output, so coordinates come out relative
    ''' to this point; a zero component skips the subtraction.
    ''' </summary>
    Public WorkZeroPt As dPoint
    ''' <summary>
    ''' Layer settings in force for the current generation: Z heights, step, feed and plunge rates
    ''' and drilling template. GeometryToGCodeMultipleZStep makes ZStep non-negative in place, so
    ''' later readers see that change.
    ''' </summary>
    Public GLayer As LayerData
    Public defLayer As LayerData
    ''' <summary>
    ''' Last block number handed out by BlockNum; BlockNumInit sets it one increment below the first
    ''' number.
    ''' </summary>
    Public BlockNumber As Integer

    ''' <summary>
    ''' Emits single-depth G-code for iFile(1..UBound), skipping index 0. Before each entity whose
    ''' start differs from the last emitted end point it adds a transition. With ThreeAxisOutput
    ''' that is a retract, positioning move, optional approach and plunge; otherwise it is the cut
    ''' end code, a travel move and the cut start code. It then writes the motion word only when it
    ''' changes, followed by the end coordinates or drilling text, the arc radius or centre words,
    ''' and the feed only when it changes. On a runtime error it logs, closes all open files and
    ''' returns Nothing.
    ''' </summary>
    Public Function GeometryToGCode(iFile() As GeometryEntity) As String

        Dim Ent As GeometryEntity
        Dim E0, E1 As dPoint
        Dim iCount As Integer
        Dim XL, YL, ZL As String
        Dim sLast As String
        Dim sOut As String
        Dim sBlock As String
        Dim stitle As String
        Dim lType As Single
        Dim vScale As Single
        Dim dText As String
        Dim tmpFile As String
        Dim ef As Integer
        ' Minimum interval in milliseconds between progress form updates, so the form is redrawn
        ' at most about ten times a second.
        Dim timeoutLength As Integer = 100
        Dim sw As New Stopwatch

        sw.Start()

        On Error GoTo ErrHandler

        vScale = 0
        ' E0 holds the end point of the last emitted line or arc; the far-off sentinel makes the
        ' first entity differ from it in practice and so get the full approach transition.
        E0.X = -999999
        E0.Y = -999999
        E0.Z = -999999
        ' E1 is the tool position built up from the emitted incremental words; each delta is
        ' target minus E1, so E1 must start at the program origin.
        E1.X = 0
        E1.Y = 0
        E1.Z = 0
        sLast = ""
        sBlock = ""
        ' Coordinate format pattern: one required decimal plus Decimals-1 optional ones, e.g.
        ' Decimals 3 gives #####0.0##. vF is not declared in this method, so each generator
        ' rebuilds it before use.
        vF = "#####0.0"
        If PosT.Decimals > 1 Then vF &= StrDup(PosT.Decimals - 1, "#")

        ' Lines are written to a temp file with PrintLine and read back as one string at the end;
        ' the file is deleted after reading.
        tmpFile = Path.GetTempFileName()
        ef = FreeFile()
        FileOpen(ef, tmpFile, OpenMode.Output)

        frmProgress.Message = "Creating G-Code ... %"
        ShowForm(frmProgress)

        ' Entities are 1-based and element 0 is never output; an array holding only element 0
        ' produces just the closing retract.
        For iCount = 1 To UBound(iFile)

            ' Example: at entity 50 of 200 the form shows Fix(0.25 * 100) = 25 percent.
            If sw.ElapsedMilliseconds > timeoutLength Then
                'Update the progress form
                frmProgress.Value = Fix((iCount / UBound(iFile)) * 100)
                sw.Restart()
            End If

            Ent = iFile(iCount)

            'Remove the Work Zero Offset from the Geometry
            If WorkZeroPt.X <> 0 Then
                ' Center is shifted too, so absolute I/J words and the centre used for full-circle
                ' arcs match the shifted end points.
                Ent.StartPt.X -= WorkZeroPt.X
                Ent.EndPt.X -= WorkZeroPt.X
                Ent.Center.X -= WorkZeroPt.X
            End If
            If WorkZeroPt.Y <> 0 Then
                Ent.StartPt.Y -= WorkZeroPt.Y
                Ent.EndPt.Y -= WorkZeroPt.Y
                Ent.Center.Y -= WorkZeroPt.Y
            End If


            ' Every entity line opens with a block number; when a transition is added this number
            ' goes on its first line, and later lines call BlockNum again.
            sBlock = BlockNum()

            ' A new start point means the tool must travel there before cutting. Point entities
            ' never update E0, so each drilled point normally gets its own transition.
            If E0 <> Ent.StartPt Then
                If PosT.ThreeAxisOutput Then
                    'Add initial Z transition
                    If PosT.IncrementalOutput Then
                        'Retract to ZRetract
                        ZL = RegionalFormat(GLayer.ZRetract - E1.Z, vF)
                        If PosT.RapidAsG00 Then
                            sBlock &= "G00Z" & ZL & vbCrLf
                        Else
                            sBlock &= "G01Z" & ZL & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                        End If
                        ' E1 is advanced by the emitted text rather than the exact target, so the
                        ' next delta absorbs any rounding and the error does not build up over
                        ' many moves.
                        E1.Z += ZL

                        'Positioning move
                        XL = RegionalFormat(Ent.StartPt.X - E1.X, vF)
                        YL = RegionalFormat(Ent.StartPt.Y - E1.Y, vF)
                        ' No motion word here: the move runs in the mode the retract line just
                        ' set, G00 or G01.
                        sBlock &= BlockNum() & "X" & XL & "Y" & YL & vbCrLf
                        E1.X += XL
                        E1.Y += YL

                        'Move to ZApproach
                        If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                            ' The approach height is used only when it lies strictly between
                            ' ZDepth and ZRetract; otherwise the tool plunges straight from
                            ' ZRetract.
                            ZL = RegionalFormat(GLayer.ZApproach - E1.Z, vF)
                            sBlock &= BlockNum() & "Z" & ZL & vbCrLf
                            E1.Z += ZL
                        End If

                        'Plunge to ZDepth
                        ZL = RegionalFormat(GLayer.ZDepth - E1.Z, vF)
                        ' The plunge line is left open so the plunge feed rate can be appended
                        ' after both branches.
                        sBlock &= BlockNum() & "G01Z" & ZL
                        E1.Z += ZL

                    Else 'Absolute
                        'Retract to ZRetract
                        If PosT.RapidAsG00 Then
                            ' Absolute mode writes the target heights directly and needs no E1
                            ' tracking.
                            sBlock &= "G00Z" & RegionalFormat(GLayer.ZRetract, vF) & vbCrLf
                        Else
                            sBlock &= "G01Z" & RegionalFormat(GLayer.ZRetract, vF) & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                        End If

                        'Positioning move
                        sBlock &= BlockNum()
                        sBlock &= "X" & RegionalFormat(Ent.StartPt.X, vF)
                        sBlock &= "Y" & RegionalFormat(Ent.StartPt.Y, vF) & vbCrLf

                        'Move to ZApproach
                        If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                            sBlock &= BlockNum() & "Z" & RegionalFormat(GLayer.ZApproach, vF) & vbCrLf
                        End If

                        'Plunge to ZDepth
                        sBlock &= BlockNum() & "G01Z" & RegionalFormat(GLayer.ZDepth, vF)

                    End If

                    ' lType records the feed rate last written; holding PlungeR here makes the
                    ' first cutting move emit F with FeedR again when the two rates differ.
                    lType = GLayer.PlungeR
                    sBlock &= "F" & RegionalFormat(lType, vF) & vbCrLf
                    ' Opens the line for the entity's own move. vScale records the modal motion
                    ' code (1 = G01, 2 = G02, 3 = G03); the plunge was G01, so a following line
                    ' need not repeat it.
                    sBlock &= BlockNum()
                    vScale = 1
                Else
                    ' Without Z moves, travel between shapes is wrapped in the cut end and cut
                    ' start codes; each ^M marker inside those codes becomes a line break.
                    sBlock &= Replace(PosT.CutEndCode, "^M", vbCrLf)

                    If PosT.IncrementalOutput Then
                        XL = RegionalFormat(Ent.StartPt.X - E1.X, vF)
                        YL = RegionalFormat(Ent.StartPt.Y - E1.Y, vF)

                        'Starting point for next sub has to be updated in any case
                        'because len calculation in flood control may use this information
                        If PosT.RapidAsG00 Then
                            sBlock &= "G00X" & XL & "Y" & YL & vbCrLf
                        Else
                            sBlock &= "G01X" & XL & "Y" & YL & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                        End If
                        ' Val parses the formatted delta back to a number, so E1 follows the
                        ' position the machine will actually reach.
                        E1.X += Val(XL)
                        E1.Y += Val(YL)
                    Else
                        XL = RegionalFormat(Ent.StartPt.X, vF)
                        YL = RegionalFormat(Ent.StartPt.Y, vF)
                        If PosT.RapidAsG00 Then
                            sBlock &= "G00X" & XL & "Y" & YL & vbCrLf
                        Else
                            sBlock &= "G01X" & XL & "Y" & YL & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                        End If
                    End If

                    sBlock &= Replace(PosT.CutStartCode, "^M", vbCrLf)
                    sBlock &= BlockNum()
                    ' Setting vScale to 0 forces the next motion word to be written, because
                    ' nothing records which mode the cut start code leaves active.
                    vScale = 0
                End If

            End If

            ' The motion word is written only when it differs from vScale, so a run of lines
            ' shares one G01. Rapid entities are output as G01 at the layer feed rate here, not as
            ' G00.
            If Ent.Type = entType.Rapid Or Ent.Type = entType.Feed Then
                If vScale <> 1 Then
                    sBlock &= "G01"
                End If
                vScale = 1
            ElseIf Ent.Type = entType.CWArc Then
                If vScale <> 2 Then
                    sBlock &= "G02"
                End If
                vScale = 2
            ElseIf Ent.Type = entType.CCWArc Then
                If vScale <> 3 Then
                    sBlock &= "G03"
                End If
                vScale = 3
            ElseIf Ent.Type = entType.Point Then
                If vScale <> 1 Then
                    sBlock &= "G01"
                End If
                vScale = 1
            End If

            If (Ent.Type = entType.CWArc Or Ent.Type = entType.CCWArc) And PosT.CenterAsR Then
                If Ent.StartPt = Ent.EndPt Then
                    'Handle 360 degree arc - Can't output the same Radius for both start and end point
                    Dim ctrPt As dPoint
                    ' A full circle in R form is output as two half arcs. This block ends at the
                    ' point half a turn from the start, found from the angle of StartPt about
                    ' Center plus π, and the normal end-point output below closes the circle.
                    ctrPt = GetPointOnCircle(Ent, GetAngle(Ent.Center, Ent.StartPt) + Math.PI)

                    If PosT.IncrementalOutput Then
                        XL = RegionalFormat(ctrPt.X - E1.X, vF)
                        YL = RegionalFormat(ctrPt.Y - E1.Y, vF)
                        sBlock &= "X" & XL & "Y" & YL
                        E1.X += Val(XL)
                        E1.Y += Val(YL)
                    Else
                        sBlock &= "X" & RegionalFormat(ctrPt.X, vF)
                        sBlock &= "Y" & RegionalFormat(ctrPt.Y, vF)
                    End If

                    ' A negative R is the G-code convention for the arc longer than half a turn; a
                    ' SweepAngle above π selects it.
                    If Ent.SweepAngle > Math.PI Then
                        sBlock &= "R-" & RegionalFormat(Ent.StartRadius, vF)
                    Else
                        sBlock &= "R" & RegionalFormat(Ent.StartRadius, vF)
                    End If
                    ' The feed is written once per change: the first arc after a plunge adds F
                    ' FeedR, and later moves at the same rate do not.
                    If lType <> GLayer.FeedR Then
                        lType = GLayer.FeedR
                        sBlock &= "F" & RegionalFormat(lType, vF)
                    End If
                    sBlock &= vbCrLf
                    ' Starts a new numbered line, so the second half of the circle is its own
                    ' block under the modal G02/G03.
                    sBlock &= BlockNum()

                End If

            End If

            ' Drilled points use the layer's DrillingCode as a template: {n} becomes a line break
            ' and %X and %Y become the coordinate words. An empty template yields just the X and Y
            ' words.
            If Ent.Type = entType.Point Then
                dText = GLayer.DrillingCode
                dText = Replace(dText, "{n}", vbCrLf)
                If dText = "" Then dText = "%X%Y"
                If PosT.IncrementalOutput Then
                    XL = RegionalFormat(Ent.StartPt.X - E1.X, vF)
                    YL = RegionalFormat(Ent.StartPt.Y - E1.Y, vF)
                    dText = Replace(dText, "%X", "X" & XL)
                    dText = Replace(dText, "%Y", "Y" & YL)
                    sBlock &= dText
                    E1.X += Val(XL)
                    E1.Y += Val(YL)
                Else
                    XL = RegionalFormat(Ent.StartPt.X, vF)
                    YL = RegionalFormat(Ent.StartPt.Y, vF)
                    dText = Replace(dText, "%X", "X" & XL)
                    dText = Replace(dText, "%Y", "Y" & YL)
                    sBlock &= dText
                End If
            Else
                ' For lines and arcs the block ends at EndPt; in incremental mode the words are
                ' the distance from E1.
                If PosT.IncrementalOutput Then
                    XL = RegionalFormat(Ent.EndPt.X - E1.X, vF)
                    YL = RegionalFormat(Ent.EndPt.Y - E1.Y, vF)

                    sBlock &= "X" & XL & "Y" & YL
                    E1.X += Val(XL)
                    E1.Y += Val(YL)
                Else

                    sBlock &= "X" & RegionalFormat(Ent.EndPt.X, vF)
                    sBlock &= "Y" & RegionalFormat(Ent.EndPt.Y, vF)

                End If
                If Ent.Type = entType.CWArc Or Ent.Type = entType.CCWArc Then
                    If PosT.CenterAsR Then
                        If Ent.SweepAngle > Math.PI Then
                            sBlock &= "R-" & RegionalFormat(Ent.StartRadius, vF)
                        Else
                            sBlock &= "R" & RegionalFormat(Ent.StartRadius, vF)
                        End If
                    Else
                        If PosT.CenterAbsolute Then
                            XL = RegionalFormat(Ent.Center.X, vF)
                            YL = RegionalFormat(Ent.Center.Y, vF)
                            sBlock &= "I" & XL & "J" & YL
                        Else
                            ' Both points carry the same work-zero shift, so the relative form is
                            ' unaffected by it.
                            XL = RegionalFormat(Ent.Center.X - Ent.StartPt.X, vF)
                            YL = RegionalFormat(Ent.Center.Y - Ent.StartPt.Y, vF)
                            sBlock &= "I" & XL & "J" & YL
                        End If
                    End If

                End If
                If lType <> GLayer.FeedR Then
                    lType = GLayer.FeedR
                    sBlock &= "F" & RegionalFormat(lType, vF)
                End If

                ' Only lines and arcs update E0; an entity starting here continues the cut without
                ' a transition.
                E0 = Ent.EndPt
            End If

            ' PrintLine ends the block with a line break, so every entity adds at least one line,
            ' possibly holding only a block number or nothing.
            FileSystem.PrintLine(ef, sBlock)
            sBlock = ""
        Next

        ' The closing retract follows only three-axis output; in incremental mode its distance is
        ' measured from E1.
        If PosT.ThreeAxisOutput Then
            ' Return to ZRetract
            If PosT.IncrementalOutput Then
                ZL = RegionalFormat(GLayer.ZRetract - E1.Z, vF)
                If PosT.RapidAsG00 Then
                    FileSystem.PrintLine(ef, BlockNum() & "G00Z" & ZL)
                Else
                    FileSystem.PrintLine(ef, BlockNum() & "G01Z" & ZL & "F" & RegionalFormat(PosT.FastFeedRate, vF))
                End If
            Else
                ZL = RegionalFormat(GLayer.ZRetract, vF)
                If PosT.RapidAsG00 Then
                    FileSystem.PrintLine(ef, BlockNum() & "G00Z" & ZL)
                Else
                    ' A zero fast feed is replaced by 100 and stored in the shared PosT, so later
                    ' output uses it too.
                    If PosT.FastFeedRate = 0 Then PosT.FastFeedRate = 100
                    FileSystem.PrintLine(ef, BlockNum() & "G01Z" & ZL & "F" & RegionalFormat(PosT.FastFeedRate, vF))
                End If
            End If
        End If

        ' The file is closed before ReadAllText so that everything written is on disk when it is
        ' read.
        FileClose(ef)

        'Read the entire file into a string variable to return
        sOut = File.ReadAllText(tmpFile)
        File.Delete(tmpFile)

        ' Spacing is applied to the whole text after generation, one line at a time.
        If PosT.AddSpaces Then
            sOut = AddSpaces(sOut)
        End If
        frmProgress.Value = 100
        frmProgress.Close()
        Return sOut

ErrHandler:
        ' Errors from any step land here: the message is logged, FileClose with no argument closes
        ' every file opened through FileOpen, and the function returns Nothing.
        stitle = "Error in modGeometryToGCode::GeometryToGCode!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(stitle)
        FileClose()
        Exit Function

    End Function

    ''' <summary>
    ''' Splits the entities into runs joined end to start and sends each run to
    ''' GeometryToGCodeMultipleZStep, so each shape is cut to full depth before the next begins.
    ''' With ZLevelOutput the whole list goes in one call instead. Each result is written to a temp
    ''' file and the combined text is returned.
    ''' </summary>
    Public Function GeometryToGCodeZStep(iFile() As GeometryEntity) As String

        On Error GoTo ErrHandler

        Dim iLower As Integer
        Dim jFile() As GeometryEntity
        Dim lccode As String
        Dim ef As Integer
        Dim tmpFile As String

        tmpFile = Path.GetTempFileName()

        ef = FreeFile()
        FileOpen(ef, tmpFile, OpenMode.Output)


        ' A single entity needs no splitting; the temp file opened above is closed and deleted
        ' unused.
        If UBound(iFile) = 1 Then
            'Closed shape
            'Since this is only one shape - just call GeometryToGCodeMultipleZStep and not worry about sort order
            lccode = GeometryToGCodeMultipleZStep(iFile)
            FileClose(ef)
            File.Delete(tmpFile)

            Return lccode
        End If

        ' jFile collects the current shape from index 1, matching the 1-based layout the callee
        ' expects.
        ReDim jFile(0)

        ' ZLevelOutput sends all entities as one list, so each Z pass visits every shape before
        ' stepping down; the moves between shapes come from the callee's start point test.
        If GLayer.ZLevelOutput Then
            'Reorder the file such that we can cut one Z level all the way around the picture before stepping down

            FileSystem.PrintLine(ef, GeometryToGCodeMultipleZStep(iFile))

        Else
            'Reorder the file such that we can step down and cut a pass around the sub - Assume one contiguous shape
            'or walk around a closed shape until we get to the next sub

            For i = 1 To UBound(iFile)
                ' Example: entities 1, 2 and 3 chain end to start and entity 4 starts elsewhere;
                ' at i = 3 the run 1..3 is output and cleared, and 4 begins a new run.
                iLower += 1
                ReDim Preserve jFile(iLower)
                jFile(iLower) = iFile(i)
                If i < UBound(iFile) Then
                    If iFile(i).EndPt <> iFile(i + 1).StartPt Then
                        'Reached the end of a shape
                        FileSystem.PrintLine(ef, GeometryToGCodeMultipleZStep(jFile))
                        iLower = 0
                        ReDim jFile(0)
                    End If
                End If
            Next

            ' The last run never meets a break inside the loop, so it is output here.
            If UBound(jFile) > 0 Then
                FileSystem.PrintLine(ef, GeometryToGCodeMultipleZStep(jFile))
            End If

        End If

        FileClose(ef)

        lccode = File.ReadAllText(tmpFile)
        File.Delete(tmpFile)
        Return lccode

ErrHandler:
        ' On error the message is logged, all FileOpen files are closed and Nothing is returned.
        Dim etitle As String = "Error in modGeometryToGCode::GeometryToGCodeZStep!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(etitle)
        FileClose()
        Exit Function

    End Function

    ''' <summary>
    ''' Cuts the same entity list repeatedly, one pass per depth from ZTop - ZStep down to ZDepth,
    ''' and returns the text of all passes plus a closing retract. Each pass walks pFile(1..UBound).
    ''' A retract, positioning move and approach are added where an entity does not start at the
    ''' previous end point. A plunge is added whenever the tracked Z differs from the pass depth,
    ''' which happens at the start of each pass and after each retract. For a closed contour the
    ''' last end equals the first start, so later passes plunge in place by one step.
    ''' </summary>
    Public Function GeometryToGCodeMultipleZStep(pFile() As GeometryEntity) As String

        On Error GoTo ErrHandler

        Dim Ent As GeometryEntity
        Dim stitle As String
        Dim CutLayer As LayerData
        Dim E0, E1 As dPoint
        Dim L1, L2 As String
        Dim iCount As Integer
        Dim sLast As String
        Dim sOut As String
        Dim sBlock As String
        Dim lType As Single
        Dim lType1 As Single

        ' lType is the modal motion code last written (0 after a G00 retract, 1 for G01, 2 and 3
        ' for arcs); lType1 is the feed rate last written.
        lType = 0
        ' E1.Z is kept current in both modes here, because the plunge test below compares it with
        ' the pass depth.
        E1.X = 0
        E1.Y = 0
        E1.Z = 0
        sLast = ""
        sBlock = ""
        vF = "#####0.0"
        If PosT.Decimals > 1 Then vF &= StrDup(PosT.Decimals - 1, "#")
        Dim tmpFile As String
        tmpFile = Path.GetTempFileName()
        Dim ef As Integer
        ef = FreeFile()
        FileOpen(ef, tmpFile, OpenMode.Output)

        ' A negative ZStep is made positive in GLayer itself, so the depth arithmetic below steps
        ' downward or not at all.
        GLayer.ZStep = Math.Abs(GLayer.ZStep)


        'Set CutLayer.ZDepth to the highest point for this pass
        CutLayer = GLayer
        ' Example: ZTop 0, ZStep 1.5 and ZDepth -4 give passes at -1.5, -3.0 and -4.0; the clamp
        ' catches a first step that is already below the final depth.
        CutLayer.ZDepth = GLayer.ZTop - GLayer.ZStep
        If CutLayer.ZDepth < GLayer.ZDepth Then
            CutLayer.ZDepth = GLayer.ZDepth
        End If

        E0.X = -999999
        E0.Y = -999999
        E0.Z = -999999

        ' Each pass of the Do loop walks the whole list at CutLayer.ZDepth; the loop ends after
        ' the pass that ran at GLayer.ZDepth.
        Do
            For iCount = 1 To UBound(pFile)
                Ent = pFile(iCount)

                'Remove the Work Zero Offset from the Geometry
                If WorkZeroPt.X <> 0 Then
                    Ent.StartPt.X = Ent.StartPt.X - WorkZeroPt.X
                    Ent.EndPt.X = Ent.EndPt.X - WorkZeroPt.X
                    Ent.Center.X = Ent.Center.X - WorkZeroPt.X
                End If
                If WorkZeroPt.Y <> 0 Then
                    Ent.StartPt.Y = Ent.StartPt.Y - WorkZeroPt.Y
                    Ent.EndPt.Y = Ent.EndPt.Y - WorkZeroPt.Y
                    Ent.Center.Y = Ent.Center.Y - WorkZeroPt.Y
                End If

                ' sBlock starts with a block number even when no transition follows.
                sBlock = BlockNum()
                'Add initial Z transition


                If E0 <> Ent.StartPt Then
                    'Have to retract down to the next starting point
                    If PosT.IncrementalOutput Then
                        'Retract to ZRetract
                        L2 = RegionalFormat(CutLayer.ZRetract - E1.Z, vF)
                        If PosT.RapidAsG00 Then
                            sBlock = sBlock & "G00Z" & L2 & vbCrLf
                            ' Resetting lType makes the plunge below write G01 after a G00
                            ' retract, and rely on the mode already set after a G01 retract.
                            lType = 0 ' reset feed rate
                        Else
                            sBlock = sBlock & "G01Z" & L2 & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                            lType = 1 ' reset feed rate
                        End If
                        ' Val turns the formatted delta back into a number, so E1 follows what the
                        ' machine will do, including rounding.
                        E1.Z = E1.Z + Val(L2)

                        'Positioning move
                        L1 = RegionalFormat(Ent.StartPt.X - E1.X, vF)
                        L2 = RegionalFormat(Ent.StartPt.Y - E1.Y, vF)

                        'Starting point for next sub has to be updated in any case
                        'because len calculation in flood control may use this information
                        sBlock = sBlock & BlockNum() & "X" & L1 & "Y" & L2 & vbCrLf
                        E1.X = E1.X + Val(L1)
                        E1.Y = E1.Y + Val(L2)

                        'Move to ZApproach
                        If CutLayer.ZApproach < CutLayer.ZRetract And CutLayer.ZApproach > CutLayer.ZDepth Then
                            ' The approach move applies only when ZApproach lies strictly between
                            ' the pass depth and ZRetract, so passes still above ZApproach skip
                            ' it.
                            L2 = RegionalFormat(CutLayer.ZApproach - E1.Z, vF)
                            sBlock = sBlock & BlockNum() & "Z" & L2 & vbCrLf
                            E1.Z = E1.Z + Val(L2)
                        End If

                    Else 'Absolute g-code positioning
                        'Retract to ZRetract
                        If PosT.RapidAsG00 Then
                            sBlock &= "G00Z" & RegionalFormat(CutLayer.ZRetract, vF) & vbCrLf
                            lType = 0 ' reset feed rate
                        Else
                            sBlock &= "G01Z" & RegionalFormat(CutLayer.ZRetract, vF) & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                            lType = 1 ' reset feed rate
                        End If
                        ' Absolute mode still records Z in E1 so the plunge test sees where the
                        ' tool is.
                        E1.Z = CutLayer.ZRetract

                        'Positioning move
                        sBlock &= BlockNum()
                        sBlock &= "X" & RegionalFormat(Ent.StartPt.X, vF)
                        sBlock &= "Y" & RegionalFormat(Ent.StartPt.Y, vF) & vbCrLf

                        'Move to ZApproach
                        If CutLayer.ZApproach < CutLayer.ZRetract And CutLayer.ZApproach > CutLayer.ZDepth Then
                            sBlock &= BlockNum() & "Z" & RegionalFormat(CutLayer.ZApproach, vF) & vbCrLf
                            E1.Z = CutLayer.ZApproach
                        End If

                    End If
                End If

                'Plunge of ZStep depth
                If Math.Abs(E1.Z - CutLayer.ZDepth) > 0.001 Then
                    ' The 0.001 tolerance avoids a zero-length plunge when the tool already sits
                    ' at the pass depth, as between joined entities within one pass.
                    If PosT.IncrementalOutput Then
                        L2 = RegionalFormat(CutLayer.ZDepth - E1.Z, vF)
                        sBlock &= BlockNum()
                        If lType <> 1 Then
                            sBlock &= "G01"
                            lType = 1
                        End If
                        sBlock &= "Z" & L2
                        E1.Z += Val(L2)

                        ' lType1 takes the plunge rate, so the next cutting move writes F FeedR
                        ' again when the two rates differ.
                        lType1 = CutLayer.PlungeR
                        sBlock &= "F" & RegionalFormat(lType1, vF) & vbCrLf
                        ' Opens the line for the entity's own move after the plunge line.
                        sBlock &= BlockNum()
                    Else
                        sBlock &= BlockNum()
                        If lType <> 1 Then
                            sBlock &= "G01"
                            lType = 1
                        End If
                        sBlock &= "Z" & RegionalFormat(CutLayer.ZDepth, vF)
                        E1.Z = CutLayer.ZDepth

                        lType1 = CutLayer.PlungeR
                        sBlock &= "F" & RegionalFormat(lType1, vF) & vbCrLf
                        sBlock &= BlockNum()

                    End If
                End If


                ' The motion word is written only when lType changes, so a chain of lines carries
                ' one G01.
                If Ent.Type = entType.Rapid Or Ent.Type = entType.Feed Then
                    If lType <> 1 Then
                        sBlock &= "G01"
                    End If
                    lType = 1
                ElseIf Ent.Type = entType.CWArc Then
                    If lType <> 2 Then
                        sBlock &= "G02"
                    End If
                    lType = 2
                ElseIf Ent.Type = entType.CCWArc Then
                    If lType <> 3 Then
                        sBlock &= "G03"
                    End If
                    lType = 3
                End If

                ' Here and below, Ent.Type > 1 selects the arc branches, where GeometryToGCode
                ' names CWArc and CCWArc; this depends on entType's numeric order.
                If Ent.Type > 1 And PosT.CenterAsR Then
                    If Ent.StartPt = Ent.EndPt Then
                        'Handle 360 degree arc - Can't output the same Radius for both start and end point
                        Dim ctrPt As dPoint
                        ' As in GeometryToGCode, a full circle in R form becomes two half arcs:
                        ' this block goes half a turn round, and the end-point block below closes
                        ' it.
                        ctrPt = GetPointOnCircle(Ent, GetAngle(Ent.Center, Ent.StartPt) + Math.PI)

                        If PosT.IncrementalOutput Then
                            L1 = RegionalFormat(ctrPt.X - E1.X, vF)
                            L2 = RegionalFormat(ctrPt.Y - E1.Y, vF)
                            sBlock &= "X" & L1 & "Y" & L2
                            E1.X += Val(L1)
                            E1.Y += Val(L2)
                        Else
                            sBlock &= "X" & RegionalFormat(ctrPt.X, vF)
                            sBlock &= "Y" & RegionalFormat(ctrPt.Y, vF)
                        End If

                        If Ent.SweepAngle > Math.PI Then
                            sBlock &= "R-" & RegionalFormat(Ent.StartRadius, vF)
                        Else
                            sBlock &= "R" & RegionalFormat(Ent.StartRadius, vF)
                        End If
                        If lType1 <> GLayer.FeedR Then
                            lType1 = GLayer.FeedR
                            sBlock &= "F" & RegionalFormat(lType1, vF)
                        End If

                        sBlock &= vbCrLf
                        sBlock &= BlockNum()

                    End If

                End If

                If PosT.IncrementalOutput Then
                    L1 = RegionalFormat(Ent.EndPt.X - E1.X, vF)
                    L2 = RegionalFormat(Ent.EndPt.Y - E1.Y, vF)
                    'Starting point for next sub has to be updated in any case
                    'because len calculation in flood control may use this information
                    sBlock &= "X" & L1 & "Y" & L2
                    E1.X += Val(L1)
                    E1.Y += Val(L2)
                Else
                    sBlock &= "X" & RegionalFormat(Ent.EndPt.X, vF)
                    sBlock &= "Y" & RegionalFormat(Ent.EndPt.Y, vF)
                End If

                If Ent.Type > 1 Then
                    'Uses arc center block
                    If PosT.CenterAsR Then
                        If Ent.SweepAngle > Math.PI Then
                            sBlock &= "R-" & RegionalFormat(Ent.StartRadius, vF)
                        Else
                            sBlock &= "R" & RegionalFormat(Ent.StartRadius, vF)
                        End If
                    Else
                        If PosT.CenterAbsolute Then
                            L1 = RegionalFormat(Ent.Center.X, vF)
                            L2 = RegionalFormat(Ent.Center.Y, vF)
                            sBlock &= "I" & L1 & "J" & L2
                        Else
                            L1 = RegionalFormat(Ent.Center.X - Ent.StartPt.X, vF)
                            L2 = RegionalFormat(Ent.Center.Y - Ent.StartPt.Y, vF)
                            sBlock &= "I" & L1 & "J" & L2
                        End If
                    End If
                End If
                ' The feed is written only on change, so the first move after each plunge restores
                ' FeedR.
                If lType1 <> CutLayer.FeedR Then
                    lType1 = CutLayer.FeedR
                    sBlock &= "F" & RegionalFormat(lType1, vF)
                End If

                ' E0 is kept across passes, so a closed shape starts the next pass without a
                ' retract.
                E0 = Ent.EndPt
                FileSystem.PrintLine(ef, sBlock)
                sBlock = ""
            Next

            'Increase the ZDepth to the next level for the next pass
            If CutLayer.ZDepth > GLayer.ZDepth Then
                'The next pass is above the final depth so this is not the last pass - CutLayer.ZDepth - GLayer.ZStep
                CutLayer.ZDepth -= GLayer.ZStep
                ' The last step is shortened so the final pass lands exactly on ZDepth. A
                ' zero ZStep goes straight to ZDepth on the next pass.
                If CutLayer.ZDepth < GLayer.ZDepth Or GLayer.ZStep = 0 Then
                    CutLayer.ZDepth = GLayer.ZDepth
                End If
            Else
                ' Leaving here means the pass just written was at GLayer.ZDepth.
                Exit Do
            End If
        Loop

        ' Return to ZRetract
        If PosT.IncrementalOutput Then
            ' The closing retract is written unconditionally here, whereas GeometryToGCode ties it
            ' to ThreeAxisOutput.
            L2 = RegionalFormat(CutLayer.ZRetract - E1.Z, vF)
            If PosT.RapidAsG00 Then
                FileSystem.PrintLine(ef, BlockNum() & "G00Z" & L2)
            Else
                FileSystem.PrintLine(ef, BlockNum() & "G01Z" & L2 & "F" & RegionalFormat(PosT.FastFeedRate, vF))
            End If
            E1.Z += Val(L2)
        Else
            If PosT.RapidAsG00 Then
                FileSystem.PrintLine(ef, BlockNum() & "G00Z" & RegionalFormat(CutLayer.ZRetract, vF))
            Else
                FileSystem.PrintLine(ef, BlockNum() & "G01Z" & RegionalFormat(CutLayer.ZRetract, vF) & "F" & RegionalFormat(PosT.FastFeedRate, vF))
            End If
        End If

        FileClose(ef)

        'Read the entire file into a string variable to return
        sOut = File.ReadAllText(tmpFile)
        File.Delete(tmpFile)

        ' When called through GeometryToGCodeZStep, each shape's text is spaced here before the
        ' texts are joined.
        If PosT.AddSpaces Then
            sOut = AddSpaces(sOut)
        End If
        Return sOut

ErrHandler:
        ' On error the message is logged, this method's file handle is closed and Nothing is
        ' returned.
        stitle = "Error in modGeometryToGCode::GeometryToGCodeMultipleZStep!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(stitle)
        FileClose(ef)
        Exit Function

    End Function

    ''' <summary>
    ''' Emits straight-line moves carrying X, Y and Z from each entity's end point, for toolpaths
    ''' whose depth varies along the path. Like GeometryToGCode, it inserts a retract, positioning
    ''' move, optional approach and plunge to ZDepth whenever an entity does not start at the last
    ''' end point. Here that happens regardless of ThreeAxisOutput, while the closing retract still
    ''' depends on it. Only Rapid and Feed entities produce motion; any other type leaves at most
    ''' its transition and a block number.
    ''' </summary>
    Public Function VCarveGeometryToGCode(iFile() As GeometryEntity) As String

        Dim Ent As GeometryEntity
        Dim E0, E1 As dPoint
        Dim iCount As Integer
        Dim XL, YL, ZL As String
        Dim sLast As String
        Dim sOut As String
        Dim sBlock As String
        Dim stitle As String
        Dim lType As Single
        Dim vScale As Single
        Dim tmpFile As String
        Dim ef As Integer
        Dim timeoutLength As Integer = 100
        Dim sw As New Stopwatch

        sw.Start()

        On Error GoTo ErrHandler

        vScale = 0
        E0.X = -999999
        E0.Y = -999999
        E0.Z = -999999
        E1.X = 0
        E1.Y = 0
        E1.Z = 0
        sLast = ""
        sBlock = ""
        vF = "#####0.0"
        If PosT.Decimals > 1 Then vF &= StrDup(PosT.Decimals - 1, "#")

        tmpFile = Path.GetTempFileName()
        ef = FreeFile()
        FileOpen(ef, tmpFile, OpenMode.Output)

        frmProgress.Message = "Creating G-Code ... %"
        ShowForm(frmProgress)

        For iCount = 1 To UBound(iFile)

            If sw.ElapsedMilliseconds > timeoutLength Then
                'Update the progress form
                frmProgress.Value = Fix((iCount / UBound(iFile)) * 100)
                sw.Restart()
            End If

            Ent = iFile(iCount)

            'Remove the Work Zero Offset from the Geometry
            If WorkZeroPt.X <> 0 Then
                Ent.StartPt.X -= WorkZeroPt.X
                Ent.EndPt.X -= WorkZeroPt.X
            End If
            If WorkZeroPt.Y <> 0 Then
                Ent.StartPt.Y -= WorkZeroPt.Y
                Ent.EndPt.Y -= WorkZeroPt.Y
            End If


            sBlock = BlockNum()

            ' The transition matches GeometryToGCode's; E0 changes only after a line, so other
            ' entity types do not move it.
            If E0 <> Ent.StartPt Then
                'Add initial Z transition
                If PosT.IncrementalOutput Then
                    'Retract to ZRetract
                    ZL = RegionalFormat(GLayer.ZRetract - E1.Z, vF)
                    If PosT.RapidAsG00 Then
                        sBlock &= "G00Z" & ZL & vbCrLf
                    Else
                        sBlock &= "G01Z" & ZL & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                    End If
                    E1.Z += ZL

                    'Positioning move
                    XL = RegionalFormat(Ent.StartPt.X - E1.X, vF)
                    YL = RegionalFormat(Ent.StartPt.Y - E1.Y, vF)
                    sBlock &= BlockNum() & "X" & XL & "Y" & YL & vbCrLf
                    E1.X += XL
                    E1.Y += YL

                    'Move to ZApproach
                    If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                        ZL = RegionalFormat(GLayer.ZApproach - E1.Z, vF)
                        sBlock &= BlockNum() & "Z" & ZL & vbCrLf
                        E1.Z += ZL
                    End If

                    'Plunge to ZDepth
                    ZL = RegionalFormat(GLayer.ZDepth - E1.Z, vF)
                    sBlock &= BlockNum() & "G01Z" & ZL
                    E1.Z += ZL

                Else 'Absolute
                    'Retract to ZRetract
                    If PosT.RapidAsG00 Then
                        sBlock &= "G00Z" & RegionalFormat(GLayer.ZRetract, vF) & vbCrLf
                    Else
                        sBlock &= "G01Z" & RegionalFormat(GLayer.ZRetract, vF) & "F" & RegionalFormat(PosT.FastFeedRate, vF) & vbCrLf
                    End If

                    'Positioning move
                    sBlock &= BlockNum()
                    sBlock &= "X" & RegionalFormat(Ent.StartPt.X, vF)
                    sBlock &= "Y" & RegionalFormat(Ent.StartPt.Y, vF) & vbCrLf

                    'Move to ZApproach
                    If GLayer.ZApproach < GLayer.ZRetract And GLayer.ZApproach > GLayer.ZDepth Then
                        sBlock &= BlockNum() & "Z" & RegionalFormat(GLayer.ZApproach, vF) & vbCrLf
                    End If

                    'Plunge to ZDepth
                    sBlock &= BlockNum() & "G01Z" & RegionalFormat(GLayer.ZDepth, vF)

                End If

                ' The plunge rate is noted as the last feed, so the first line move writes FeedR
                ' when it differs.
                lType = GLayer.PlungeR
                sBlock &= "F" & RegionalFormat(lType, vF) & vbCrLf
                sBlock &= BlockNum()
                vScale = 1

            End If

            ' This test and the next have the same condition: the first writes G01 if needed, the
            ' second the coordinates and feed.
            If Ent.Type = entType.Rapid Or Ent.Type = entType.Feed Then
                If vScale <> 1 Then
                    sBlock &= "G01"
                End If
                vScale = 1
            End If

            If Ent.Type = entType.Rapid Or Ent.Type = entType.Feed Then
                If PosT.IncrementalOutput Then
                    XL = RegionalFormat(Ent.EndPt.X - E1.X, vF)
                    YL = RegionalFormat(Ent.EndPt.Y - E1.Y, vF)
                    ' Z comes from each end point rather than the layer depth, so every line can
                    ' change depth; in incremental mode E1.Z follows these changes.
                    ZL = RegionalFormat(Ent.EndPt.Z - E1.Z, vF)
                    sBlock &= "X" & XL & "Y" & YL & "Z" & ZL
                    E1.X += Val(XL)
                    E1.Y += Val(YL)
                    E1.Z += Val(ZL)
                Else
                    sBlock &= "X" & RegionalFormat(Ent.EndPt.X, vF)
                    sBlock &= "Y" & RegionalFormat(Ent.EndPt.Y, vF)
                    sBlock &= "Z" & RegionalFormat(Ent.EndPt.Z, vF)
                End If

                If lType <> GLayer.FeedR Then
                    lType = GLayer.FeedR
                    sBlock &= "F" & RegionalFormat(lType, vF)
                End If

                E0 = Ent.EndPt
            End If

            FileSystem.PrintLine(ef, sBlock)
            sBlock = ""
        Next

        ' The closing retract comes only with ThreeAxisOutput, even though the loop above writes Z
        ' moves in either case.
        If PosT.ThreeAxisOutput Then
            ' Return to ZRetract
            If PosT.IncrementalOutput Then
                ZL = RegionalFormat(GLayer.ZRetract - E1.Z, vF)
                If PosT.RapidAsG00 Then
                    FileSystem.PrintLine(ef, BlockNum() & "G00Z" & ZL)
                Else
                    FileSystem.PrintLine(ef, BlockNum() & "G01Z" & ZL & "F" & RegionalFormat(PosT.FastFeedRate, vF))
                End If
            Else
                If PosT.RapidAsG00 Then
                    FileSystem.PrintLine(ef, BlockNum() & "G00Z" & RegionalFormat(GLayer.ZRetract, vF))
                Else
                    FileSystem.PrintLine(ef, BlockNum() & "G01Z" & RegionalFormat(GLayer.ZRetract, vF) & "F" & RegionalFormat(PosT.FastFeedRate, vF))
                End If
            End If
        End If

        FileClose(ef)

        'Read the entire file into a string variable to return
        sOut = File.ReadAllText(tmpFile)
        File.Delete(tmpFile)

        If PosT.AddSpaces Then
            sOut = AddSpaces(sOut)
        End If
        frmProgress.Value = 100
        frmProgress.Close()
        Return sOut

ErrHandler:
        stitle = "Error in modGeometryToGCode::VCarveGeometryToGCode!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(stitle)
        FileClose(ef)
        Exit Function

    End Function


    ''' <summary>
    ''' Puts the counter one increment below NumFirstBlock, so the next BlockNum call returns
    ''' exactly NumFirstBlock. Example: first block 10 and increment 10 set the counter to 0, and
    ''' the first block is N10.
    ''' </summary>
    Public Sub BlockNumInit()
        BlockNumber = PosT.NumFirstBlock - PosT.NumBlockInc
    End Sub

    ''' <summary>
    ''' Returns the next line number prefix. It is empty when NumStyle is 0 or any value other than
    ''' 1; otherwise it is N followed by the counter advanced by NumBlockInc. Each call consumes a
    ''' number, so calls that only start a line still advance the sequence.
    ''' </summary>
    Public Function BlockNum() As String

        Dim S As String

        Select Case PosT.NumStyle

            Case 0 'None
                Return ""

            Case 1 'Auto
                BlockNumber += PosT.NumBlockInc
                S = CStr(BlockNumber)
                ' When the number outgrows NumMaxDigits, numbering restarts at NumFirstBlock.
                ' Example: with 4 digits, increment 10 and first block 10, the value after 9990 is
                ' 10000, which has 5 digits, so N10 is returned instead.
                If S.Length > PosT.NumMaxDigits Then
                    BlockNumber = PosT.NumFirstBlock
                    S = CStr(BlockNumber)
                End If
                Return "N" & S

        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Checks the Z and rate settings of layer iLayer and shows a message for the first problem
    ''' found; the caller gets no result, so a failure shows only in the message box. For three-axis
    ''' output the Z order must be ZDepth ≤ ZApproach ≤ ZRetract, and with Z stepping ZStep &gt; 0
    ''' and ZTop no higher than ZApproach and ZRetract. The plunge rate must also be positive in
    ''' that case, and the feed rate is checked last.
    ''' </summary>
    Public Sub ValidateGCodeSettings(iLayer As Integer)

        Dim SetData As LayerData
        SetData = DXFLayers(iLayer).GSettings

        If PosT.ThreeAxisOutput Then

            ' ElseIf chain: a Z order failure jumps to the shared message and skips every later
            ' check.
            If SetData.ZDepth > SetData.ZApproach Then
                GoTo ErrHandler
            ElseIf SetData.ZDepth > SetData.ZRetract Then
                GoTo ErrHandler
            ElseIf SetData.ZApproach > SetData.ZRetract Then
                GoTo ErrHandler
            ElseIf SetData.EnableZStep Then
                If SetData.ZStep <= 0 Then
                    MsgBox("Z Step value must be greater than zero", MsgBoxStyle.Exclamation, "SketchNC")
                    Exit Sub
                ElseIf SetData.ZTop > SetData.ZApproach Then
                    GoTo ErrHandler
                ElseIf SetData.ZTop > SetData.ZRetract Then
                    GoTo ErrHandler
                End If
            End If

            If SetData.PlungeR <= 0 Then
                MsgBox("The plunge rate must be greater than zero", MsgBoxStyle.Exclamation, "SketchNC")
                Exit Sub
            End If

        End If

        If SetData.FeedR <= 0 Then
            MsgBox("The feedrate must be greater than zero", MsgBoxStyle.Exclamation, "SketchNC")
            Exit Sub
        End If

        Return

' Shared exit for all Z ordering failures.
ErrHandler:
        MsgBox("The Z axis settings are out of order", MsgBoxStyle.Exclamation, "SketchNC")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Splits on CRLF, spaces each line with AddSpacesToLine and joins again, so the line count and
    ''' breaks are kept.
    ''' </summary>
    Public Function AddSpaces(ast As String) As String

        Dim i As Integer
        Dim AstLines() As String

        AstLines = Split(ast, vbCrLf)
        For i = LBound(AstLines) To UBound(AstLines)
            AstLines(i) = AddSpacesToLine(AstLines(i))
        Next

        Return Join(AstLines, vbCrLf)

    End Function

    ''' <summary>
    ''' Removes existing whitespace outside comments, then puts one space before each letter and
    ''' before each opening parenthesis, leaving text inside parentheses untouched; the leading
    ''' space is trimmed. Example: N10G01X1.5Y2 becomes N10 G01 X1.5 Y2.
    ''' </summary>
    Public Function AddSpacesToLine(ast As String) As String

        Dim bComment As Boolean
        Dim relast As String
        Dim ua As String

        bComment = False
        relast = RemoveSpaces(ast)
        ' Lines of zero or one character have nothing to separate and are returned after
        ' whitespace removal.
        If Len(relast) < 2 Then
            Return relast
        End If
        Dim retval As String
        retval = ""

        Dim ac As String

        For i = 1 To Len(relast)
            ac = Mid(relast, i, 1)
            ua = UCase(ac)
            ' A parenthesis starts a comment whose letters are not spaced; the closing bracket
            ' ends it and is copied as it stands.
            If ac = "(" Then
                bComment = True
                If Right(retval, 1) <> " " Then
                    retval &= " "
                End If
            ElseIf ac = ")" Then
                bComment = False
            ElseIf Not bComment Then
                If ua >= "A" And ua <= "Z" Then
                    If Right(retval, 1) <> " " Then
                        retval &= " "
                    End If
                End If
            End If
            retval &= ac
        Next

        Return LTrim(retval)

    End Function

    ''' <summary>
    ''' Drops each character below code 33 (space, tab, line breaks and other control characters)
    ''' outside parentheses, keeping comment text as written. The opening parenthesis turns comment
    ''' mode on before it is copied and the closing one turns it off afterwards, so both brackets
    ''' are kept.
    ''' </summary>
    Public Function RemoveSpaces(ast As String) As String

        Dim bComment As Boolean
        Dim c1 As String

        bComment = False
        Dim relast As String
        relast = ast
        Dim retval As String
        retval = ""

        Dim i As Integer
        i = 1
        Do While i <= Len(relast)
            c1 = Mid(relast, i, 1)
            If Not bComment Then
                If AscW(c1) < 33 Then
                    c1 = ""
                End If

                If c1 = "(" Then
                    bComment = True
                End If
            End If
            i += 1
            retval = retval & c1
            If (bComment And c1 = ")") Then
                bComment = False
            End If
        Loop

        Return retval
    End Function

    ''' <summary>
    ''' Reads an INI-style settings file and updates iPost in place (ByRef), so fields read before
    ''' an error stay changed and keys absent from the file keep their earlier values. Only lines
    ''' under a [G-Code Settings] header count. Keys are matched on the trimmed, upper-cased line,
    ''' while text values are cut from the original line to keep their case.
    ''' </summary>
    Public Sub ImportGCodeSettings(fPath As String, ByRef iPost As POST_SETTINGS)
        On Error GoTo ErrHandler

        Dim dlgOpenFile As New OpenFileDialog()
        Dim sTitle As String
        Dim sLine, usLine As String
        Dim equalsIndex As Integer
        Dim section As String = ""
        Dim key As String
        Dim sval As Double
        Dim lcount As Integer = 0

        For Each sLine In File.ReadAllLines(fPath)
            usLine = sLine.Trim.ToUpper
            If usLine = "" Then Continue For
            ' A bracketed line sets the section; the header line itself then falls through to the
            ' Select below, where without an = it is ignored.
            If usLine.Substring(0, 1) = "[" Then
                section = Mid(usLine, 2)
                If Right(section, 1) = "]" Then
                    section = section.Substring(0, Len(section) - 1)
                End If
            End If

            Select Case section
                Case "G-CODE SETTINGS"
                    ' InStr is 1-based, so Substring(0, equalsIndex - 1) is the key text before
                    ' the =.
                    equalsIndex = InStr(1, usLine, "=")
                    If equalsIndex > 0 Then
                        key = Trim(usLine.Substring(0, equalsIndex - 1))
                        ' An = at the end of the line blanks the key, so an empty value leaves
                        ' that setting unchanged, text settings included.
                        If equalsIndex < Len(usLine) Then
                            ' Val reads the leading number and gives 0 when there is none. Flags
                            ' are True for any nonzero value, so the -1 written by
                            ' ExportGCodeSettings reads back as True.
                            sval = Val(Trim(Mid(usLine, equalsIndex + 1)))
                        Else
                            key = ""
                        End If

                        Select Case key

                            Case "DECIMALS"
                                iPost.Decimals = sval
                            Case "THREE AXIS OUTPUT"
                                iPost.ThreeAxisOutput = CBool(sval)
                            Case "INCREMENTAL OUTPUT"
                                iPost.IncrementalOutput = CBool(sval)
                            Case "ARC CENTER ABSOLUTE"
                                iPost.CenterAbsolute = CBool(sval)
                            Case "ARC CENTER AS R"
                                iPost.CenterAsR = CBool(sval)
                            Case "OUTPUT RAPID AS G00"
                                iPost.RapidAsG00 = CBool(sval)
                            Case "FAST FEED RATE"
                                iPost.FastFeedRate = Val(sval)
                            Case "BLOCK NUMBERING STYLE"
                                iPost.NumStyle = sval
                            Case "NUMBER START BLOCK"
                                iPost.NumFirstBlock = sval
                            Case "NUMBER BLOCK INCREMENT"
                                iPost.NumBlockInc = sval
                            Case "NUMBER MAX DIGITS"
                                iPost.NumMaxDigits = sval
                            Case "NUMBER COMMENT BLOCKS"
                                iPost.NumComments = CBool(sval)
                            Case "INSERT SPACES"
                                iPost.AddSpaces = CBool(sval)
                            Case "CUT START CODE"
                                ' Text value from the original line: everything after the first =,
                                ' with leading spaces removed and trailing ones kept.
                                iPost.CutStartCode = LTrim(Mid(sLine, InStr(1, sLine, "=") + 1))
                            Case "CUT END CODE"
                                iPost.CutEndCode = LTrim(Mid(sLine, InStr(1, sLine, "=") + 1))
                            Case "G-CODE HEADER"
                                iPost.GHeader = LTrim(Mid(sLine, InStr(1, sLine, "=") + 1))
                            Case "G-CODE FOOTER"
                                iPost.GFooter = LTrim(Mid(sLine, InStr(1, sLine, "=") + 1))
                            Case "TOOL CHANGE CODE"
                                iPost.ToolChangeCode = LTrim(Mid(sLine, InStr(1, sLine, "=") + 1))
                        End Select
                    End If
            End Select

        Next

        Exit Sub

ErrHandler:
        sTitle = "Error in modGeometryToGCode::ImportGCodeSettings!" & Err.Number & ", " & Err.Description
        AddToErrorLog(sTitle)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Writes iPost as a [G-Code Settings] section that ImportGCodeSettings reads back. Flags go
    ''' through CLng, which gives -1 for True and 0 for False. Each value follows " = " on its own
    ''' line, so a value has to fit on one line to survive the round trip.
    ''' </summary>
    Public Sub ExportGCodeSettings(fPath As String, iPost As POST_SETTINGS)

        On Error GoTo ErrHandler

        Dim ef As Integer

        ef = FreeFile()
        FileOpen(ef, fPath, OpenMode.Output)
        FileSystem.PrintLine(ef, "[G-Code Settings]")
        FileSystem.PrintLine(ef, " Decimals = " & iPost.Decimals)
        FileSystem.PrintLine(ef, " Three Axis Output = " & CLng(iPost.ThreeAxisOutput))
        FileSystem.PrintLine(ef, " Incremental Output = " & CLng(iPost.IncrementalOutput))
        FileSystem.PrintLine(ef, " Arc Center Absolute = " & CLng(iPost.CenterAbsolute))
        FileSystem.PrintLine(ef, " Arc Center As R = " & CLng(iPost.CenterAsR))
        FileSystem.PrintLine(ef, " Output Rapid as G00 = " & CLng(iPost.RapidAsG00))
        FileSystem.PrintLine(ef, " Fast Feed Rate = " & RegionalFormat(iPost.FastFeedRate, pVF))
        FileSystem.PrintLine(ef, " Block Numbering Style = " & CLng(iPost.NumStyle))
        FileSystem.PrintLine(ef, " Number Comment Blocks = " & CLng(iPost.NumComments))
        FileSystem.PrintLine(ef, " Number Start Block = " & CLng(iPost.NumFirstBlock))
        FileSystem.PrintLine(ef, " Number Block Increment = " & CLng(iPost.NumBlockInc))
        FileSystem.PrintLine(ef, " Number Max Digits = " & CLng(iPost.NumMaxDigits))
        FileSystem.PrintLine(ef, " Insert Spaces = " & CLng(iPost.AddSpaces))
        FileSystem.PrintLine(ef, " Cut Start Code = " & iPost.CutStartCode)
        FileSystem.PrintLine(ef, " Cut End Code = " & iPost.CutEndCode)
        FileSystem.PrintLine(ef, " G-Code Header = " & iPost.GHeader)
        FileSystem.PrintLine(ef, " G-Code Footer = " & iPost.GFooter)
        FileSystem.PrintLine(ef, " Tool Change Code = " & iPost.ToolChangeCode)
        FileSystem.PrintLine(ef, "")
        FileClose(ef)
        Exit Sub

ErrHandler:
        Dim estring As String = "Error in modGeometryToGCode::ExportGCodeSettings!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(estring)

    End Sub

    ''' <summary>
    ''' Post-processor options that shape the output text; each field maps to one key in the
    ''' settings file.
    ''' </summary>
    Structure POST_SETTINGS
        ''' <summary>
        ''' Number of decimal places in coordinates and feeds, with at least one: a value of 1 or
        ''' less gives the pattern #####0.0.
        ''' </summary>
        Dim Decimals As Integer
        Dim ThreeAxisOutput As Boolean
        Dim IncrementalOutput As Boolean
        Dim CenterAbsolute As Boolean
        Dim CenterAsR As Boolean
        Dim RapidAsG00 As Boolean
        ''' <summary>
        ''' Feed used for travel and retract moves when RapidAsG00 is off.
        ''' </summary>
        Dim FastFeedRate As Double
        ''' <summary>
        ''' The cut codes may contain ^M, which the generators turn into line breaks.
        ''' </summary>
        Dim CutStartCode, CutEndCode As String
        Dim GHeader, GFooter As String
        Dim ToolChangeCode As String
        ''' <summary>
        ''' 0 means no block numbers and 1 means automatic numbering; BlockNum treats any other
        ''' value like 0.
        ''' </summary>
        Dim NumStyle As Integer
        Dim NumComments As Boolean
        ''' <summary>
        ''' Numbering wraps back to NumFirstBlock once a number would have more digits than this.
        ''' </summary>
        Dim NumMaxDigits As Integer
        Dim NumFirstBlock As Integer
        Dim NumBlockInc As Integer
        Dim AddSpaces As Boolean
    End Structure

    ''' <summary>
    ''' Per-layer cutting parameters; ValidateGCodeSettings expects ZDepth ≤ ZApproach ≤ ZRetract.
    ''' </summary>
    Structure LayerData
        ''' <summary>
        ''' EnableZStep turns on the step checks in ValidateGCodeSettings; ZLevelOutput makes
        ''' GeometryToGCodeZStep run each depth across all shapes instead of finishing one shape
        ''' first.
        ''' </summary>
        Dim EnableZStep As Boolean
        Dim ZLevelOutput As Boolean
        Dim ZRetract As Double
        Dim ZApproach As Double
        ''' <summary>
        ''' ZTop is the level the first pass steps down from; ZStep is the depth per pass, used as
        ''' an absolute value.
        ''' </summary>
        Dim ZTop As Double
        Dim ZStep As Double
        Dim ZDepth As Double
        ''' <summary>
        ''' PlungeR is the feed for Z plunges, FeedR the feed for cutting moves.
        ''' </summary>
        Dim PlungeR As Double
        Dim FeedR As Double
        Dim WorkZeroPt As dPoint
        ''' <summary>
        ''' Drilling template with {n}, %X and %Y placeholders; an empty template means just the X
        ''' and Y words.
        ''' </summary>
        Dim DrillingCode As String
    End Structure

End Module
