' Stand-in for the 3Dconnexion TDxInput device library (a 3-D mouse, a device that this machine
' does not have). Only the members that SketchNC calls are here. The device counts as present,
' never moves by itself, and ReportMotion lets a caller (a test) report one motion of the cap.
Namespace Global.TDxInput

    Public Class TDxInfo
    End Class

    Public Class Vector3D
        Public X, Y, Z As Double

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
    End Class

    Public Class AngleAxis
        Public X, Y, Z, Angle As Double
    End Class

    Public Class Sensor
        Public Event SensorInput()
        Public Property Translation As New Vector3D
        Public Property Rotation As New AngleAxis

        ''' <summary>Reports one motion of the device and raises SensorInput.</summary>
        Public Sub ReportMotion(translation As Vector3D, rotation As AngleAxis)
            Me.Translation = translation
            Me.Rotation = rotation
            RaiseEvent SensorInput()
        End Sub
    End Class

    Public Class Keyboard
    End Class

    Public Class Device
        Public ReadOnly Property Sensor As New Sensor
        Public ReadOnly Property Keyboard As New Keyboard

        Public Sub Connect()
        End Sub
    End Class

End Namespace
