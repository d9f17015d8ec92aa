' Decides what the ion chamber can deliver, based on the raw configuration and the pulse duration
' given at construction. A wave can be saved only with a standard chamber. Rate is withheld only
' when three things hold together: the ion chamber is the sole sensor, wave mode is off, and the
' duration is 1 s or less.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Public Class IonChamberCapabilities

        Private ReadOnly _rawConfiguration As IDigitizerRawConfiguration
        Private ReadOnly _durationSecs As Double


        Public Sub New(ByVal rawConfiguration As IDigitizerRawConfiguration, durationSecs As Double)
            _rawConfiguration = rawConfiguration
            _durationSecs = durationSecs
        End Sub

        Public ReadOnly Property CanSaveWave As Boolean
            Get
                Return _rawConfiguration.IsStandardChamberConnected
            End Get
        End Property

        ''' <summary>
        ''' Depends on the chamber, wave mode setting and pulse duration.
        ''' </summary>
        Public ReadOnly Property CanCalculateRate As Boolean
            Get
                Dim isOnlyIonChamber As Boolean = _rawConfiguration.IsOnlyThisSensorPresent(Sensor.IonChamber)
                Dim waveModeActive As Boolean = _rawConfiguration.IsWaveModeActive
                ' A duration of exactly 1 s counts as short.
                Dim pulseLong As Boolean = _durationSecs > 1

                ' Example: ion chamber alone, wave mode off, 0.5 s gives False. The same setup at
                ' 1.5 s, or with wave mode on, gives True.
                Return Not (isOnlyIonChamber And (Not waveModeActive) And (Not pulseLong))
            End Get
        End Property

    End Class
End Namespace
