''' <summary>
''' Derives ion chamber capabilities from the configuration and a duration: saving a wave needs a
''' standard chamber, and a rate is refused only for a lone chamber with wave mode off and a
''' duration of at most 1.0 (0.5 fails, 2.0 passes).
''' </summary>
Public Class IonChamberCapabilities

    Private ReadOnly _rawConfiguration As IDigitizerRawConfiguration
    Private ReadOnly _durationSecs As Double

    Public Sub New(ByVal rawConfiguration As IDigitizerRawConfiguration, ByVal durationSecs As Double)
        _rawConfiguration = rawConfiguration
        _durationSecs = durationSecs
    End Sub


    Public ReadOnly Property CanSaveWave As Boolean
        Get
            Return _rawConfiguration.IsStandardChamberConnected
        End Get
    End Property

    Public ReadOnly Property CanCalculateRate As Boolean
        Get
            Dim c1 = _rawConfiguration.IsOnlyThisSensorPresent(Sensor.IonChamber)
            Dim c2 = _rawConfiguration.IsWaveModeActive
            Dim c3 = _durationSecs > 1.0
            Return Not (c1 And Not c2 And Not c3)
        End Get
    End Property
End Class
