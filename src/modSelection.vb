' Runs two selection operations on a background thread while the UI thread waits by pumping
' messages. ChainSelect grows a connected chain outward from one entity. SelectOpenChains selects
' every chain whose ends do not meet. Both share the module fields: myThreadRunning blocks a
' second start and tells the waiting loop the work is done, CancelOperation lets the UI stop the
' worker, and myChainCount carries the result back for the status bar.
Option Explicit On

Module modSelection

    Private myStartIndex, myEndIndex As Integer
    Private mySelectState As Boolean
    Private myChainCount As Integer
    Private dProgressVal As Single
    Private myThreadRunning As Boolean

    Public Sub ChainSelect(ByVal gIndex As Integer, ByVal selState As Boolean)

        ' Re-entry guard: while a worker is still running, a second request is ignored rather than
        ' queued.
        If myThreadRunning Then Exit Sub

        frmMain.SetStatusBarMessage("Selecting...")

        myStartIndex = gIndex

        mySelectState = selState

        myChainCount = 0

        myThreadRunning = True

        ' Cleared before the thread starts so that a cancel left over from an earlier operation
        ' does not stop this one at its first check.
        CancelOperation = False

        Dim th As New System.Threading.Thread(AddressOf ChainSelect_Thread)

        th.IsBackground = True
        th.Start()

        ' The UI thread spins here with DoEvents so the form keeps painting and can set
        ' CancelOperation; it returns when the worker clears myThreadRunning or a cancel is
        ' requested.
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While myThreadRunning And Not CancelOperation

        frmMain.SetStatusBarMessage("")

    End Sub

    ''' <summary>
    ''' StartPt and EndPt are the chain's two free ends. Each pass scans gFile from index 1 and
    ''' takes the first entity on an enabled layer that is still in the opposite state and has an
    ''' end within MaxJoinDistance of a free end. It flips that entity and moves the matched free
    ''' end to the entity's far end. For example, if EndPt is (5,0) and a line runs from (5,0.0001)
    ''' to (8,0), EndPt becomes (8,0) and the scan restarts.
    ''' </summary>
    Public Sub ChainSelect_Thread()

        Dim StartPt, EndPt, refStart, refEnd As dPoint
        Dim csEntity As GeometryEntity
        Dim i As Integer

        MaxJoinDistance = 0.0002

        csEntity = gFile(myStartIndex)

        StartPt = csEntity.StartPt
        EndPt = csEntity.EndPt

        gFile(myStartIndex).Selected = mySelectState

        ' Exit For leaves i at or below UBound(gFile), so the outer loop repeats. A full pass that
        ' finds no link leaves i at UBound + 1 and ends it.
        Do
            With gFile
                For i = 1 To UBound(gFile)

                    If CancelOperation Then
                        myThreadRunning = False
                        Exit Sub
                    End If

                    csEntity = gFile(i)

                    If DXFLayers(csEntity.Layer).Enable Then

                        ' Only entities not yet in the target state are candidates, so a closed
                        ' loop stops once every member has been flipped.
                        If csEntity.Selected = Not mySelectState Then

                            refStart = csEntity.StartPt
                            refEnd = csEntity.EndPt

                            'check if either start or end point of entity connects with current chain
                            If Math.Sqrt((refStart.X - EndPt.X) ^ 2 + (refStart.Y - EndPt.Y) ^ 2) < MaxJoinDistance Then
                                gFile(i).Selected = mySelectState
                                EndPt = csEntity.EndPt

                                Exit For

                            ElseIf Math.Sqrt((refEnd.X - EndPt.X) ^ 2 + (refEnd.Y - EndPt.Y) ^ 2) < MaxJoinDistance Then
                                gFile(i).Selected = mySelectState
                                EndPt = csEntity.StartPt

                                Exit For

                            ElseIf Math.Sqrt((refEnd.X - StartPt.X) ^ 2 + (refEnd.Y - StartPt.Y) ^ 2) < MaxJoinDistance Then
                                gFile(i).Selected = mySelectState
                                StartPt = csEntity.StartPt

                                Exit For

                            ElseIf Math.Sqrt((refStart.X - StartPt.X) ^ 2 + (refStart.Y - StartPt.Y) ^ 2) < MaxJoinDistance Then
                                gFile(i).Selected = mySelectState
                                StartPt = csEntity.EndPt

                                Exit For


                            End If

                        End If

                    End If

                Next

            End With

        Loop While i <= UBound(gFile)

        ' Clearing the flag releases the waiting loop in ChainSelect.
        myThreadRunning = False

    End Sub

    Public Sub SelectOpenChains()

        Dim th As System.Threading.Thread

        If myThreadRunning Then Exit Sub

        frmMain.SetStatusBarMessage("Selecting open chains...")

        th = New System.Threading.Thread(AddressOf SelectOpenChains_Thread)

        CancelOperation = False
        myThreadRunning = True

        myChainCount = 0

        th.IsBackground = True
        th.Start()

        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While myThreadRunning And Not CancelOperation

        frmMain.SetStatusBarMessage("Selected " & myChainCount & " open chains")

        ' Redraws after the worker finishes so the new selection becomes visible.
        DrawViewport(VP, frmMain.Pic1, Nothing)

    End Sub

    Public Sub SelectOpenChains_Thread()

        Dim csEntity As GeometryEntity
        Dim i, cStart, cEnd As Integer

        i = 1

        MaxJoinDistance = 0.0002

        myChainCount = 0

        'unselect all
        UnselectAll(gFile)

        Do

            If CancelOperation Then
                myThreadRunning = False
                Exit Sub
            End If

            csEntity = gFile(i)

            ' For an enabled entity, the whole chain range containing it is handled at once, and
            ' the scan jumps past it at the bottom of the loop.
            If DXFLayers(csEntity.Layer).Enable Then

                Call FindChain(i, cStart, cEnd)

                ' A chain counts as open when its last entity's end point differs from its first
                ' entity's start point.
                If gFile(cEnd).EndPt <> gFile(cStart).StartPt Then
                    'not closed chain
                    SelectRange(gFile, cStart, cEnd, True)
                    myChainCount = myChainCount + 1

                End If

            Else
                ' A disabled entity is stepped over one index at a time.
                cEnd = i

            End If

            i = cEnd + 1

        Loop Until i > UBound(gFile)

        myThreadRunning = False

    End Sub

    ''' <summary>
    ''' Sets the flag on indices sIndex through eIndex inclusive; if sIndex is greater than eIndex,
    ''' nothing changes.
    ''' </summary>
    Public Sub SelectRange(ByRef gFile() As GeometryEntity, ByVal sIndex As Integer, _
                           ByVal eIndex As Integer, ByVal bSelectState As Boolean)

        Dim j As Integer

        For j = sIndex To eIndex
            gFile(j).Selected = bSelectState
        Next

    End Sub

End Module
