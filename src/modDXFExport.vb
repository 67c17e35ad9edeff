' Writes geometry entities to an ASCII DXF file, one group code or value per line. SaveDXFFile
' opens the target path, resets the shared handle counter, writes a TABLES section with one layer
' entry, then an ENTITIES section whose body comes from GeometryToDXF, and ends with EOF.
' GeometryToDXF writes the entity text to a temporary file and returns it through
' ReadAndDeleteTempFile, which also removes that file. DXFHandle is module state: ResetDXFHandle
' must run before an export so handles start at 1.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports SketchNC.modDXFImport
Imports SketchNC.modGeometry
Imports SketchNC.modGeometryDefinitions
Imports SketchNC.modMain

Module modDXFExport
    ''' <summary>
    ''' Next entity handle, written in hexadecimal under group code 5; it is zero until
    ''' ResetDXFHandle runs.
    ''' </summary>
    Private DXFHandle As Integer
    Public Sub ResetDXFHandle()
        DXFHandle = 1
    End Sub

    ''' <summary>
    ''' An empty path returns before any file is created; entities are read from index 1 of iFile
    ''' upward.
    ''' </summary>
    Public Sub SaveDXFFile(iFile As GeometryEntity(), fPath As String, Optional bSelectedOnly As Boolean = False)
        If fPath = "" Then Exit Sub

        'create output file
        Dim nF As Integer = FreeFile()
        ' OpenMode.Output truncates an existing file at this path.
        FileOpen(nF, fPath, OpenMode.Output)
        ResetDXFHandle()

        'file header
        PrintLine(nF, "0")
        PrintLine(nF, "SECTION")
        PrintLine(nF, "2")
        PrintLine(nF, "TABLES")
        'list of layers
        PrintLine(nF, "0")
        PrintLine(nF, "TABLE")
        PrintLine(nF, "2")
        PrintLine(nF, "LAYER")
        ' Group 70 in the table header gives the maximum number of entries, here 1 for the single
        ' layer below.
        PrintLine(nF, "70")
        PrintLine(nF, "1")
        PrintLine(nF, "0")
        'create a single layer here
        PrintLine(nF, "LAYER")
        PrintLine(nF, "2")
        PrintLine(nF, "LAYER_NAME")
        PrintLine(nF, "70")
        PrintLine(nF, "0")
        ' Colour number 1 under code 62, and CONTINUOUS as the linetype under code 6.
        PrintLine(nF, "62")
        PrintLine(nF, "1")
        PrintLine(nF, "6")
        PrintLine(nF, "CONTINUOUS")
        PrintLine(nF, "0")
        PrintLine(nF, "ENDTAB")
        PrintLine(nF, "0")
        PrintLine(nF, "ENDSEC")

        'features
        PrintLine(nF, " 0")
        PrintLine(nF, "SECTION")
        PrintLine(nF, " 2")
        PrintLine(nF, "ENTITIES")
        ' Print rather than PrintLine, since the returned text already ends with the line break of
        ' its last PrintLine; with no entities it is empty.
        Print(nF, GeometryToDXF(iFile, bSelectedOnly))
        PrintLine(nF, " 0")
        PrintLine(nF, "ENDSEC")

        'file footer
        PrintLine(nF, " 0")
        PrintLine(nF, "EOF")
        PrintLine(nF, "")
        FileClose(nF)

    End Sub

    ''' <summary>
    ''' Returns only the entity records, without the SECTION and ENDSEC wrappers that SaveDXFFile
    ''' adds.
    ''' </summary>
    Public Function GeometryToDXF(iFile As GeometryEntity(), Optional bSelectedOnly As Boolean = False) As String

        On Error GoTo ErrHandler

        Dim i As Integer
        Dim iEnt As GeometryEntity
        Dim dSA As Double, dEA As Double
        ' Custom numeric format that keeps at least one decimal and up to twelve, so 2 prints as
        ' 2.0 and 3.25 as 3.25.
        Dim vF As String = "######0.0###########"
        Dim sTmpFileName As String
        Dim nTFID As Integer = FreeFile()
        sTmpFileName = IO.Path.GetTempFileName
        FileOpen(nTFID, sTmpFileName, OpenMode.Output)

        ' Index 0 is skipped; an array whose upper bound is 0 produces no entities.
        For i = 1 To UBound(iFile)
            iEnt = iFile(i)
            ' With bSelectedOnly False every entity passes; with True only those marked Selected.
            If Not bSelectedOnly Or iEnt.Selected Then
                Select Case iEnt.Type
                    Case entType.Point
                        PrintLine(nTFID, " 0")
                        PrintLine(nTFID, "POINT")
                        PrintLine(nTFID, " 8")                                           'layer
                        PrintLine(nTFID, DXFLayers(iEnt.Layer).Name)
                        PrintLine(nTFID, " 5")                                           'handle
                        PrintLine(nTFID, Hex(DXFHandle))
                        ' The group number goes out as extended data under code 1070 only when it
                        ' is positive.
                        If iEnt.Group > 0 Then
                            PrintLine(nTFID, " 1070")
                            PrintLine(nTFID, CStr(iEnt.Group))
                        End If
                        PrintLine(nTFID, " 10")
                        PrintLine(nTFID, RegionalFormat(iEnt.StartPt.X, vF))
                        PrintLine(nTFID, " 20")
                        PrintLine(nTFID, RegionalFormat(iEnt.StartPt.Y, vF))
                        PrintLine(nTFID, " 30")
                        PrintLine(nTFID, "0.0")
                    ' Rapid and feed moves both become plain LINE entities, with both Z values
                    ' written as 0.0.
                    Case entType.Rapid, entType.Feed
                        PrintLine(nTFID, " 0")
                        PrintLine(nTFID, "LINE")
                        PrintLine(nTFID, " 8")                                           'layer
                        PrintLine(nTFID, DXFLayers(iEnt.Layer).Name)
                        PrintLine(nTFID, " 5")                                           'handle
                        PrintLine(nTFID, Hex(DXFHandle))
                        If iEnt.Group > 0 Then
                            PrintLine(nTFID, " 1070")
                            PrintLine(nTFID, CStr(iEnt.Group))
                        End If
                        PrintLine(nTFID, " 10")
                        PrintLine(nTFID, RegionalFormat(iEnt.StartPt.X, vF))
                        PrintLine(nTFID, " 20")
                        PrintLine(nTFID, RegionalFormat(iEnt.StartPt.Y, vF))
                        PrintLine(nTFID, " 30")
                        PrintLine(nTFID, "0.0")
                        PrintLine(nTFID, " 11")
                        PrintLine(nTFID, RegionalFormat(iEnt.EndPt.X, vF))
                        PrintLine(nTFID, " 21")
                        PrintLine(nTFID, RegionalFormat(iEnt.EndPt.Y, vF))
                        PrintLine(nTFID, " 31")
                        PrintLine(nTFID, "0.0")
                    Case entType.CWArc, entType.CCWArc
                        ' Exact equality of start and end points marks a full circle; a nearly
                        ' closed arc still goes through the ARC branch.
                        If iEnt.StartPt.X = iEnt.EndPt.X And iEnt.StartPt.Y = iEnt.EndPt.Y Then
                            PrintLine(nTFID, " 0")
                            PrintLine(nTFID, "CIRCLE")
                            PrintLine(nTFID, " 8")                                                   'layer
                            PrintLine(nTFID, DXFLayers(iEnt.Layer).Name)
                            PrintLine(nTFID, " 5")                                                   'handle
                            PrintLine(nTFID, Hex(DXFHandle))
                            If iEnt.Group > 0 Then
                                PrintLine(nTFID, " 1070")
                                PrintLine(nTFID, CStr(iEnt.Group))
                            End If
                            PrintLine(nTFID, " 10")
                            ' Circle and arc centers use the module-level modMain.vF rather than
                            ' the local vF format.
                            PrintLine(nTFID, RegionalFormat(iEnt.Center.X, modMain.vF))
                            PrintLine(nTFID, " 20")
                            PrintLine(nTFID, RegionalFormat(iEnt.Center.Y, modMain.vF))
                            PrintLine(nTFID, " 30")
                            PrintLine(nTFID, "0.0")
                            PrintLine(nTFID, " 40")
                            PrintLine(nTFID, RegionalFormat(iEnt.StartRadius, vF))
                        Else
                            PrintLine(nTFID, " 0")
                            PrintLine(nTFID, "ARC")
                            PrintLine(nTFID, " 8")                                                  'layer
                            PrintLine(nTFID, DXFLayers(iEnt.Layer).Name)
                            PrintLine(nTFID, " 5")                                                  'handle
                            PrintLine(nTFID, Hex(DXFHandle))
                            If iEnt.Group > 0 Then
                                PrintLine(nTFID, " 1070")
                                PrintLine(nTFID, CStr(iEnt.Group))
                            End If
                            ' The angles of the start and end points about the center, divided by
                            ' RadCnvt, are the values written under codes 50 and 51.
                            dSA = GetAngle(iEnt.Center, iEnt.StartPt) / RadCnvt
                            dEA = GetAngle(iEnt.Center, iEnt.EndPt) / RadCnvt
                            PrintLine(nTFID, " 10")
                            PrintLine(nTFID, RegionalFormat(iEnt.Center.X, modMain.vF))
                            PrintLine(nTFID, " 20")
                            PrintLine(nTFID, RegionalFormat(iEnt.Center.Y, modMain.vF))
                            PrintLine(nTFID, " 30")
                            PrintLine(nTFID, "0.0")
                            PrintLine(nTFID, " 40")
                            PrintLine(nTFID, RegionalFormat(iEnt.StartRadius, vF))
                            ' DXF arcs run counterclockwise from code 50 to code 51, so a
                            ' counterclockwise arc keeps its own start angle first.
                            If iEnt.Type = entType.CCWArc Then
                                'output the start and stop angles.  The start angle is the angle of the start point.
                                PrintLine(nTFID, " 50")
                                PrintLine(nTFID, RegionalFormat(dSA, vF))
                                PrintLine(nTFID, " 51")
                                PrintLine(nTFID, RegionalFormat(dEA, vF))
                            Else
                                'output the start and stop angles.  The start angle is the angle of the end point.
                                PrintLine(nTFID, " 50")
                                PrintLine(nTFID, RegionalFormat(dEA, vF))
                                PrintLine(nTFID, " 51")
                                PrintLine(nTFID, RegionalFormat(dSA, vF))
                            End If
                        End If
                End Select
            End If
            ' The handle advances for every element, including skipped or unhandled ones, so
            ' handles stay unique but may have gaps.
            DXFHandle += 1
        Next i

        FileClose(nTFID)

        frmMain.SetStatusBarMessage("DXF file writing was successful")

        ' Returning here keeps the normal path from falling into the error handler below.
        Return ReadAndDeleteTempFile(sTmpFileName)

' On error the failure is logged and whatever text was written before it is still returned, so the
' caller saves a partial ENTITIES section.
ErrHandler:

        Dim sErr As String
        sErr = "Error in modDXFExport::GeometryToDXF!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(sErr)
        ' The temp file must be closed before ReadAndDeleteTempFile can read it.
        FileClose(nTFID)

        Return ReadAndDeleteTempFile(sTmpFileName)

    End Function

    ''' <summary>
    ''' Reads the whole temporary file into memory and deletes it, so no temp file is left once the
    ''' text is returned.
    ''' </summary>
    Private Function ReadAndDeleteTempFile(sPath As String) As String
        Dim sText As String = File.ReadAllText(sPath)
        File.Delete(sPath)
        Return sText
    End Function

End Module
