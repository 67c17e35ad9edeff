Module modSpline
  Public Inp() As dPoint
  Public Outp() As dPoint

  ''' <summary>
  ''' Fills u(0 To n + t), so u must hold n + t + 1 values. A ByVal array is still written in place.
  ''' Knots rise by 1 from 0 to n - t + 2, with t repeats at each end. Example: n 3 and t 4 give
  ''' 0,0,0,0,1,1,1,1.
  ''' </summary>
  Public Sub SplineKnots(ByVal u() As Double, ByVal n As Integer, ByVal t As Integer)
    ' u is the returned knot vector with n points
    '   of order t (this determines the degree of continuity)

    Dim j As Integer

    ' this just sets up a normalized knot vector
    ' for a "clamped" curve;  meaning that it
    ' will start at the first control point, and
    ' end at the last one.

    For j = 0 To (n + t)
      If (j < t) Then
        u(j) = 0
      ElseIf (j <= n) Then
        u(j) = j - t + 1
      ElseIf (j > n) Then
        u(j) = n - t + 2
      End If

    Next
  End Sub

  ''' <summary>
  ''' Inp is read at indices 0 To n, so n is the last control index. Res must be at least 2. These
  ''' parameters shadow the module-level Inp and Outp.
  ''' </summary>
  Public Sub SplineCurve(ByVal Inp() As dPoint, ByVal n As Integer, _
       ByVal Knots() As Double, ByVal t As Integer, _
       ByVal Outp() As dPoint, ByVal Res As Integer)
    'Inp    is the polygon of control points (input)
    'n      is the number of control points (input)
    'Knots  is the knot vector from the SplineKnots() routine
    't      is the order of the spline (order 4 gives cubic splines) (input)
    'Outp   is the returned spline (output)
    'Res    is the number of points that are to describe the spline (input)

    Dim One_u As Single
    Dim u As Single
    Dim j As Integer

    u = 0
    ' The step lets Res samples cover 0 to n - t + 2. Example: n 3, t 4 and Res 11 give a step of
    ' 0.1.
    One_u = (n - t + 2) / (Res - 1)

    For j = 0 To Res - 1

      SplinePoint(Knots, n, t, u, Inp, Outp(j))
      u = u + One_u

    Next

    ' At or past the top knot the half-open order-1 interval holds for no k, so that sample would
    ' fall at the origin. The final control point is used instead.
    Outp(Res - 1) = Inp(n)

  End Sub

  Private Sub SplinePoint(ByVal u() As Double, ByVal n As Integer, _
      ByVal t As Integer, ByVal v As Single, _
      ByVal Control() As dPoint, ByRef output As dPoint)

    'u is the knot vector
    'n is the number of points
    't is the order of the spline curve
    'v is the value for which the spline curve is to be evaluated.
    '(zero <= v <= (n - t + 2))
    'control is the array of control points
    'output is the point on the curve at u = v.

    Dim k As Integer
    Dim basis As Single

    output.X = 0 : output.Y = 0

    For k = 0 To n
      basis = SplineBlend(k, t, u, v)
      output.X += Control(k).X * basis
      output.Y += Control(k).Y * basis
    Next

  End Sub

  Private Function SplineBlend(ByVal k As Integer, ByVal t As Integer, _
    ByVal u() As Double, ByVal v As Single) As Single

    Dim value As Single

    'calculate the blending value
    If t = 1 Then
      If (u(k) <= v) And (v < u(k + 1)) Then
        value = 1
      Else
        value = 0
      End If

    Else

      ' Zero-width knot spans would divide by zero, so their terms are dropped. The rest is the
      ' Cox-de Boor recursion.
      If ((u(k + t - 1) = u(k)) And (u(k + t) = u(k + 1))) Then
        value = 0
      ElseIf (u(k + t - 1) = u(k)) Then
        value = (u(k + t) - v) / (u(k + t) - u(k + 1)) * SplineBlend(k + 1, t - 1, u, v)
      ElseIf (u(k + t) = u(k + 1)) Then
        value = (v - u(k)) / (u(k + t - 1) - u(k)) * SplineBlend(k, t - 1, u, v)
      Else
        value = (v - u(k)) / (u(k + t - 1) - u(k)) * SplineBlend(k, t - 1, u, v) + _
            (u(k + t) - v) / (u(k + t) - u(k + 1)) * SplineBlend(k + 1, t - 1, u, v)
      End If

    End If

    Return value


  End Function

End Module
