' Numeric helpers that parse newline-separated text into a Double array and compute summary
' statistics, medians, modes and snapping on it. Every array here is treated as 1-based: slot 0 is
' left unused and UBound is taken as the element count. ConvertStringListToDouble produces arrays
' in that shape, and each statistic assumes it. Arrays that are Nothing or hold only slot 0 make
' the statistics return 0 or Nothing.
Option Compare Text
Option Explicit On

Module modStatistics

    ''' <summary>
    ''' Returns Nothing for Nothing or "" input. If every line is blank, the result holds only slot
    ''' 0, which the statistics treat as empty.
    ''' </summary>
    Public Function ConvertStringListToDouble(ByVal iString As String) As Double()
        Dim iList() As String
        Dim i As Integer
        Dim oList() As Double
        Dim oIndex As Integer

        If IsNothing(iString) Then Return Nothing
        If iString = "" Then Return Nothing

        oIndex = 1

        iList = Split(iString, vbCrLf, , CompareMethod.Text)

        ' Over-allocates for the worst case where no line is blank; the ReDim Preserve after the
        ' loop trims it so UBound equals the count of non-blank lines.
        ReDim oList(UBound(iList) + 10)

        For i = 0 To UBound(iList)
            If iList(i) <> "" Then
                ' Val reads the leading numeric part of the line, so text that is not a number
                ' becomes 0 rather than raising an error.
                oList(oIndex) = Val(iList(i))
                oIndex = oIndex + 1
            End If
        Next

        ReDim Preserve oList(oIndex - 1)

        Return oList
    End Function

    ''' <summary>
    ''' Bubble sorts ascending in place over indexes 1 to UBound, repeating passes until one makes
    ''' no swap. The caller's array is modified because it is passed ByRef.
    ''' </summary>
    Public Sub SortArray(ByRef dArray() As Double)
        Dim i As Integer, bMoved As Boolean
        Dim d As Double

        If IsNothing(dArray) Then Exit Sub
        If UBound(dArray) = 0 Then Exit Sub

        bMoved = True
        While bMoved = True
            bMoved = False

            For i = 1 To UBound(dArray) - 1
                If dArray(i) > dArray(i + 1) Then
                    d = dArray(i)
                    dArray(i) = dArray(i + 1)
                    dArray(i + 1) = d
                    bMoved = True
                End If
            Next
        End While

    End Sub

    Public Function Stats_Average(ByVal dArray() As Double) As Double
        Dim dAvg As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        For i = 1 To UBound(dArray)
            dAvg = dAvg + dArray(i)
        Next i

        ' The divisor is the element count, because slot 0 is excluded from the sum.
        dAvg = dAvg / UBound(dArray)

        Return dAvg
    End Function


    Public Function Stats_StandardDeviation(ByVal dArray() As Double) As Double
        Dim dAvg As Double
        Dim dDeviation As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        dAvg = Stats_Average(dArray)

        For i = 1 To UBound(dArray)
            dDeviation = dDeviation + ((dAvg - dArray(i)) ^ 2)
        Next i

        ' Dividing by n rather than n-1 gives the population standard deviation.
        dDeviation = Math.Sqrt(dDeviation / UBound(dArray))

        Return dDeviation
    End Function

    Public Function Stats_RMS(ByVal dArray() As Double) As Double
        Dim dRMS As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        For i = 1 To UBound(dArray)
            dRMS = dRMS + (dArray(i) ^ 2)
        Next i

        dRMS = Math.Sqrt(dRMS / UBound(dArray))

        Return dRMS
    End Function

    Public Function Stats_Median(ByVal dArray() As Double) As Double
        Dim dRetVal As Double
        Dim iNum As Integer
        Dim iHalf As Integer
        Dim dSorted() As Double

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        iNum = UBound(dArray)
        iHalf = iNum \ 2

        ' Sorts a copy so the caller's order is preserved.
        dSorted = CType(dArray.Clone, Double())
        SortArray(dSorted)

        ' An even count averages the two middle values: with n=4, iHalf=2, it averages sorted(2)
        ' and sorted(3). With n=5, the else branch returns sorted(3).
        If Fix(iNum / 2) = iNum / 2 Then
            dRetVal = dSorted(iHalf)
            dRetVal = dRetVal + dSorted(iHalf + 1)
            dRetVal = dRetVal / 2
        Else
            dRetVal = dSorted(iHalf + 1)
        End If

        Return dRetVal

    End Function

    ''' <summary>
    ''' Result slot 0 holds the highest occurrence count, and slots 1 onward hold every value
    ''' reaching that count. For {2,3,3,5,5}, the result is {2,3,5}.
    ''' </summary>
    Public Function Stats_Mode(ByVal dArray() As Double) As Double()
        Dim i As Integer
        Dim j As Integer
        Dim bMoved As Boolean
        Dim iCountArray() As Integer
        Dim iMaxCount As Integer
        Dim dMaxCount As Double
        Dim iValArray() As Double
        Dim lIndex As Integer
        Dim iRetVal() As Double

        If IsNothing(dArray) Then Return Nothing
        If UBound(dArray) = 0 Then Return Nothing

        'First Create two correlating arrays.  One of the count for a particular value
        'other is the values array

        ReDim iValArray(0)
        ReDim iCountArray(0)

        For i = 1 To UBound(dArray)
            lIndex = UBound(iValArray)
            ' When no match is found, the loop exits with j = lIndex + 1, which the test below
            ' reads as a new value.
            For j = 1 To lIndex
                If dArray(i) = iValArray(j) Then Exit For
            Next
            If j <= UBound(iValArray) Then
                iCountArray(j) += 1
            Else
                ReDim Preserve iValArray(UBound(iValArray) + 1)
                iValArray(UBound(iValArray)) = dArray(i)
                ReDim Preserve iCountArray(UBound(iCountArray) + 1)
                iCountArray(UBound(iCountArray)) = 1
            End If
        Next

        'Sort array
        Do While True
            bMoved = False
            ' Sorts the count array ascending and swaps the value array in step with it. The
            ' strict > keeps tied values in their first-seen order.
            For i = 1 To UBound(iCountArray) - 1
                If iCountArray(i) > iCountArray(i + 1) Then
                    iMaxCount = iCountArray(i)
                    iCountArray(i) = iCountArray(i + 1)
                    iCountArray(i + 1) = iMaxCount

                    dMaxCount = iValArray(i)
                    iValArray(i) = iValArray(i + 1)
                    iValArray(i + 1) = dMaxCount

                    bMoved = True
                End If
            Next
            If bMoved = False Then Exit Do
        Loop

        'Move the top values to the front of the retval array
        ReDim iRetVal(0)
        iMaxCount = iCountArray(UBound(iCountArray))
        ' Walks down from the top until a lower count is found. If all counts are equal, i ends at
        ' 0 and every value is returned.
        For i = UBound(iCountArray) To 1 Step -1
            If iCountArray(i) <> iMaxCount Then Exit For
        Next
        iRetVal(0) = iMaxCount

        For j = (i + 1) To UBound(iCountArray)
            ReDim Preserve iRetVal(UBound(iRetVal) + 1)
            iRetVal(UBound(iRetVal)) = iValArray(j)
        Next

        Return iRetVal
    End Function


    Public Function Stats_Min(ByVal dArray() As Double) As Double
        Dim dMin As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        ' Seeds from slot 1 so that slot 0 never takes part.
        dMin = dArray(1)

        For i = 1 To UBound(dArray)
            If dArray(i) < dMin Then dMin = dArray(i)
        Next i

        Stats_Min = dMin
    End Function

    Public Function Stats_Max(ByVal dArray() As Double) As Double
        Dim dMax As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        dMax = dArray(1)

        For i = 1 To UBound(dArray)
            If dArray(i) > dMax Then dMax = dArray(i)
        Next i

        Stats_Max = dMax
    End Function

    Public Function Stats_Range(ByVal dArray() As Double) As Double
        Dim dMin As Double
        Dim dMax As Double
        Dim i As Integer

        If IsNothing(dArray) Then Return 0
        If UBound(dArray) = 0 Then Return 0

        dMin = dArray(1)
        dMax = dArray(1)

        For i = 1 To UBound(dArray)
            If dArray(i) < dMin Then dMin = dArray(i)
            If dArray(i) > dMax Then dMax = dArray(i)

        Next i

        Stats_Range = dMax - dMin
    End Function

    ''' <summary>
    ''' Rounds iVal to a multiple of dInterval by magnitude. A fractional part above 0.5 rounds away
    ''' from zero, and exactly 0.5 rounds toward zero. With interval 5, 8 gives 1.6, goes to 13, and
    ''' Fix(2.6)*5 = 10. A value of 7 gives 1.4 and ends at 5, and -8 gives -10.
    ''' </summary>
    Public Function SnapVal(ByVal iVal As Double, ByVal dInterval As Double) As Double
        Dim ans As Double
        On Error GoTo L0

        ans = iVal
        If Math.Abs(ans) / dInterval - Fix(Math.Abs(ans) / dInterval) > 0.5 Then
            If ans >= 0 Then
                ans = ans + dInterval
            Else
                ans = ans - dInterval
            End If
        End If
        SnapVal = Fix(ans / dInterval) * dInterval
        Exit Function

L0:
        ' Any runtime error returns the input unsnapped.
        SnapVal = iVal
    End Function

End Module
