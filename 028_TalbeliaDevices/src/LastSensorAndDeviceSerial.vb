''' <summary>
''' Exposes the last device serial, the last AGMS serial and an FTDI driver version, all read from
''' the application settings; the Overridable properties let a subclass supply other values.
''' </summary>
Public Class LastSensorAndDeviceSerial
  Public Overridable ReadOnly Property LastDeviceSerial As String
    Get
      Return My.Settings.LastDeviceSerial
    End Get
  End Property

  Public Overridable ReadOnly Property FtdiDriverVersion As String
    Get
      Return My.Settings.FtdiDriverVersion
    End Get
  End Property

  Public Overridable ReadOnly Property LastAgmsSerial As String
    Get
      Return My.Settings.LastAgmsSerial
    End Get
  End Property

  Public Sub New()
  End Sub

  Public Shared Function Create() As LastSensorAndDeviceSerial
    Return New LastSensorAndDeviceSerial()
  End Function
End Class
