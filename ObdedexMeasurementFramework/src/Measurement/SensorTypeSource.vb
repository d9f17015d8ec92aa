Namespace Measurement
    ''' <summary>
    ''' Where the sensor of a result comes from: reported by the device or set by hand.
    ''' </summary>
    Public Enum SensorTypeSource
        Device
        Manual
    End Enum
End Namespace
