' Builds a ChamberSettings by copying the measuring chamber's peak-average count and time constant
' out of a raw digitizer configuration.
Option Strict On
Imports Obdedex.LogWrapper

Friend Class RawConfigurationToChamberSettings
    Private _configuration As IDigitizerRawConfiguration
    Private _settings As ChamberSettings

    Private Sub New()
        _settings = New ChamberSettings()
    End Sub

    Public Shared Function Convert(ByVal configuration As IDigitizerRawConfiguration) As ChamberSettings
        ' The private constructor means a fresh converter exists only for the length of this one
        ' call.
        Dim raw = New RawConfigurationToChamberSettings() With {._configuration = configuration}
        raw.Convert()
        Return raw._settings
    End Function

    Private Sub Convert()
        _settings.AveragesInPeaks = _configuration.DigitizerSettings.MeasChamberAveragesInPeak
        _settings.RiseTimeMicroSeconds = _configuration.DigitizerSettings.MeasChamberTimeConstant
    End Sub
End Class
