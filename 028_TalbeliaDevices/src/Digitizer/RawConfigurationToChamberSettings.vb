' Copies two chamber values from a raw digitizer configuration into a new ChamberSettings. The
' shared Convert makes a one-use instance holding the configuration, fills its settings and
' returns them.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
    ''' <summary>
    ''' Converts digitizer configuration loaded from device to a chamber settings.
    ''' </summary>
    Friend Class RawConfigurationToChamberSettings
        Private _configuration As IDigitizerRawConfiguration
        Private ReadOnly _settings As ChamberSettings

        Private Sub New()
            _settings = New ChamberSettings()
        End Sub

        Public Shared Function Convert(configuration As IDigitizerRawConfiguration) As ChamberSettings
            Dim conversion As New RawConfigurationToChamberSettings() With {._configuration = configuration}
            conversion.Convert()
            Return conversion._settings
        End Function

        Private Sub Convert()
            _settings.AveragesInPeaks = _configuration.DigitizerSettings.MeasChamberAveragesInPeak
            ' The time constant is stored as the rise time unchanged, with no unit conversion.
            _settings.RiseTimeMicroseconds = _configuration.DigitizerSettings.MeasChamberTimeConstant
        End Sub
    End Class
End Namespace
