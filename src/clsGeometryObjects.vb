''' <summary>
''' Holds a three-dimensional point value type and the angle constants shared by geometry code.
''' </summary>
Public Class ClsGeometryObjects

  Public Structure dPoint
    Public X As Double
    Public Y As Double
    Public Z As Double

    ''' <summary>
    ''' Z defaults to zero, so 2D points need only X and Y.
    ''' </summary>
    Public Sub New(ByVal iX As Double, ByVal iY As Double, Optional ByVal iZ As Double = 0.0)
      X = iX
      Y = iY
      Z = iZ
    End Sub

    Public Sub New(ByVal iPt As dPoint)
      X = iPt.X
      Y = iPt.Y
      Z = iPt.Z
    End Sub


  End Structure

  ''' <summary>
  ''' Multiply degrees by this to get radians, e.g. 90 * RadCnvt equals hPI.
  ''' </summary>
  Public Const RadCnvt As Double = Math.PI / 180
  Public Const hPI As Double = Math.PI / 2
  Public Const PI As Double = Math.PI
  Public Const PIh As Double = Math.PI * 1.5
  Public Const TwoPI As Double = Math.PI * 2
End Class
