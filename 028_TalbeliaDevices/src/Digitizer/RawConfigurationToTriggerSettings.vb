Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
    ''' <summary>
    ''' Converts digitizer configuration loaded from device to a trigger settings.
    ''' </summary>
    Friend Class RawConfigurationToTriggerSettings
        Private _configuration As IDigitizerRawConfiguration
        Private ReadOnly _settings As TriggerSettings

        Private Sub New()
            _settings = New TriggerSettings()
        End Sub

        Public Shared Function Convert(configuration As IDigitizerRawConfiguration) As TriggerSettings
            Dim conversion As New RawConfigurationToTriggerSettings() With {._configuration = configuration}
            conversion.Convert()
            Return conversion._settings
        End Function

        Private Sub Convert()
            ' Order matters: SetThresholds reads TriggerChannel, so SetTriggerChannel must run
            ' first.
            SetTriggerChannel()
            SetThresholds()
            SetTimeConstants()
        End Sub

        ''' <summary>
        ''' Quite hackish method but it's there to avoid expanding the protocol.  We take advantage of the fact that the
        ''' user's intended trigger channel typically has a stop threshold value set that is larger than the default and
        ''' it will apply that same multiplier to the configured thresholds.  We'll loop over each channel to find what
        ''' the relative multiplier factor was and assume that that is the trigger channel.  If there aren't any thresholds
        ''' set, we'll just return channel one.
        ''' </summary>
        Private Sub SetTriggerChannel()

            'The AccuGoldUSB spec defines that if you don't set the thresholds then they will
            ' be set to a default value for each channel, and if more than 1 channel is set to be triggering 
            ' then the default channel (1) is assumed to be the trigger channel. 
            ' This enumerates the channels in the order that we would expect them to occur 
            ' in the accugoldUSB spec. 
            Dim Values As Array = [Enum].GetValues(GetType(DigitizerInput))

            ' Enum.GetValues lists channels in ascending enum value order. The first channel with
            ' a raised relative stop threshold wins, and later channels are ignored.
            For Each Input As DigitizerInput In Values
                ' The test is strictly greater than 1, so a ratio of exactly 1 does not mark a
                ' channel.
                If _configuration.Thresholds.RelativeStopThreshold(Input) > 1 Then
                    _settings.TriggerChannel = Input
                    ' If no channel qualifies, TriggerChannel keeps the value New
                    ' TriggerSettings() gave it.
                    Return
                End If
            Next

        End Sub

        ''' <summary>
        ''' Only the trigger channel's thresholds are copied. Thresholds on other channels are
        ''' dropped.
        ''' </summary>
        Private Sub SetThresholds()
            _settings.StartThreshold = _configuration.Thresholds.StartThreshold(_settings.TriggerChannel)
            _settings.StopThreshold = _configuration.Thresholds.StopThreshold(_settings.TriggerChannel)
        End Sub

        Private Sub SetTimeConstants()
            _settings.StartTimeFilterSamples = _configuration.DigitizerSettings.MeasStartThresholdTimeConstant
            _settings.StopTimeFilterSamples = _configuration.DigitizerSettings.MeasStopThresholdTimeConstant
            _settings.InitialZeroInitBlockCount = _configuration.DigitizerSettings.ZeroInitialBufferSize
        End Sub
    End Class
End Namespace
