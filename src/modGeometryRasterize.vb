Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Math

Module modGeometryRasterize

    Public Enum RasterDirectionType
        ''# The RasterOrientation is BIDIRECTIONAL
        BIDIRECTIONAL = 0

        ''# The RasterOrientation is LEFT_TO_RIGHT
        LEFT_TO_RIGHT = 1

        ''# The RasterOrientation is RIGHT_TO_LEFT
        RIGHT_TO_LEFT = 2

    End Enum

    Private myFile() As GeometryEntity
    Private rsltFile() As GeometryEntity
    Private myRasterAngle As Double
    Private myRasterStepover As Double
    Private dProgressVal As Single
    Private myThreadRunning As Boolean

    ''' <summary>
    ''' Fills the profile with cut lines at RasterAngle, spaced RasterStepover apart. The results
    ''' are added to gFile unless the operation is cancelled.
    ''' </summary>
    Public Sub RasterizeProfile(ByVal iFile() As GeometryEntity, ByVal RasterAngle As Double, ByVal RasterStepover As Double)

        Const cUpdateThreshold As Integer = 100

        'Different thread runs the rasterize
        Dim sWatch As Stopwatch


        sWatch = New Stopwatch
        sWatch.Start()

        If IsNothing(iFile) Then Exit Sub
        ' Arrays are 1-based, so UBound 0 means no entities. A stepover of zero or less would give
        ' no finite number of cuts.
        If UBound(iFile) = 0 Then Exit Sub

        'sanity checks on angle and stepover
        If RasterStepover <= 0 Then Exit Sub

        'save angle and stepover as accessible values
        myRasterAngle = RasterAngle
        myRasterStepover = RasterStepover

        'Copy geometry to an internal private file
        myFile = CType(iFile.Clone, GeometryEntity())

        Dim t As New Thread(AddressOf RasterizeProfile_Thread)
        frmProgress.Message = "Rasterizing ... %"
        ShowForm(frmProgress)

        'start thread rasterizing the geometry
        dProgressVal = 0
        CancelOperation = False
        ' Set before the thread starts so the wait loop cannot see a stale False and exit early.
        myThreadRunning = True
        t.IsBackground = True
        t.Start()

        'Wait for the rasterize thread
        Do
            If sWatch.ElapsedMilliseconds > cUpdateThreshold Then

                frmProgress.Value = dProgressVal
                Application.DoEvents()
                sWatch.Restart()

            End If
        Loop Until myThreadRunning = False

        ' A cancelled run leaves gFile untouched.
        If CancelOperation = False Then
            CopyGeometry(rsltFile, gFile)
        End If

        frmProgress.Value = 100
        frmProgress.Close()

        ReDim myFile(0)
        ReDim rsltFile(0)

    End Sub

    Private Sub RasterizeProfile_Thread()

        Dim dExt As dRExtents
        Dim i As Integer
        Dim cnt As Integer
        Dim EndPoints As Integer
        Dim entCount As Integer
        Dim evenCycle As Boolean
        Dim thisLine As GeometryEntity
        Dim tLine As GeometryEntity
        Dim NumCuts As Integer

        evenCycle = False

        'First, get the extents of the geometry for which we are rastering
        dExt = GetRotatedExtents(myFile, -myRasterAngle)

        'reset counters
        cnt = 0
        entCount = 0

        'Lastly, create rasterlines that interset our geometry
        ReDim rsltFile(0)

        'Setup a temporary group for display and processing as a group
        'This group will be removed after processing
        Dim TempGroup As Integer = GetNextAvailableGroup(gFile)

        'Create the rasterline
        thisLine.Type = entType.Feed
        thisLine.StartPt = dExt.lL
        thisLine.EndPt = dExt.lR
        thisLine.Layer = ActiveLayer
        thisLine.Color = GetDefaultColor()
        thisLine.Group = TempGroup

        Dim Inters() As dPoint
        Dim baseLine As GeometryEntity = thisLine

        ReDim Inters(0)

        'Create the line that is used to find the intersections of each later bit
        NumCuts = Fix(dExt.lL.DistanceTo(dExt.uL) / myRasterStepover) + 1
        ' Example: an extent height of 1.0 with stepover 0.3 gives Fix(3.33) + 1 = 4 cuts.
        For cnt = 1 To NumCuts

            If CancelOperation Then Exit For

            dProgressVal = (cnt / NumCuts) * 100.0
            tLine = OffsetEntity(baseLine, cnt * myRasterStepover)

            'Sort by specified raster direction
            Select Case CurCFG.RasterDirection
                ' Left to right always passes False and right to left always passes True.
                ' Bidirectional alternates the flag from cut to cut.
                Case RasterDirectionType.BIDIRECTIONAL
                    EndPoints = GetProfileIntersections(tLine, myFile, Inters, evenCycle)
                Case RasterDirectionType.LEFT_TO_RIGHT
                    EndPoints = GetProfileIntersections(tLine, myFile, Inters, False)
                Case RasterDirectionType.RIGHT_TO_LEFT
                    EndPoints = GetProfileIntersections(tLine, myFile, Inters, True)
            End Select

            'INTERSECTION POINTS/ENDPOINTS

            'Add the lines to the file.
            i = 1
            ' Intersections are paired as entry and exit. A leftover single point at the end is
            ' not used.
            Do Until i >= UBound(Inters)
                thisLine = tLine
                thisLine.StartPt = Inters(i)
                thisLine.EndPt = Inters(i + 1)
                ' A pair shorter than 0.00001, such as a doubled crossing at a vertex, shifts
                ' pairing by one. Example: A, A, B gives the line A to B.
                If thisLine.Length > 0.00001 Then
                    Call AddEntity(rsltFile, thisLine, entCount)
                    i += 2
                Else
                    i += 1
                End If
            Loop

            evenCycle = Not evenCycle

        Next

        ' entCount is the number of lines added, so this trims the spare capacity.
        ReDim Preserve rsltFile(entCount)

        ' Exit For on cancel also reaches this line, so the waiting loop always ends.
        myThreadRunning = False

    End Sub

End Module
