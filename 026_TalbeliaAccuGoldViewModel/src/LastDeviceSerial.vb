''' <summary>
''' Reads the last device serial from application settings through an overridable property, and
''' Create returns a new instance.
''' </summary>
Public Class LastDeviceSerial
    Public Overridable ReadOnly Property FromSettings As String
        Get
            Return My.Settings.LastDeviceSerial
        End Get
    End Property

    Public Shared Function Create() As LastDeviceSerial
        Return New LastDeviceSerial()
    End Function
End Class
