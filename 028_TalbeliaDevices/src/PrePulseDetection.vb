Imports Obdedex.LogWrapper

''' <summary>
''' Wave is read from StartTriggerIndex to StopTriggerIndex - 1, so it must cover that range.
''' </summary>
Public Class PrePulseDetectionParameters

    ''' <summary>
    ''' Dose Waveform
    ''' </summary>
    Public Property Wave As Single()

    Public Property TriggerThreshold As Double

    Public Property StartTriggerIndex As Integer

    Public Property StopTriggerIndex As Integer
End Class

Public Class PrePulseDetector

    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.Devices.PrePulseDetector")

    ''' <summary>
    ''' These shared fields are read from settings once per process. Changing the settings
    ''' afterwards does not affect them.
    ''' </summary>
    Private Shared RelativeTriggerThreshold As Double =
            My.Settings.PrePulseRelativeTriggerThreshold
    Private Shared RateEnhancementFactor As Double = My.Settings.PrePulseRateEnhancementFactor
    Private Shared HoldOffSampleCount As Integer = My.Settings.PrePulseHoldOffSampleCount

    Private _parameters As PrePulseDetectionParameters

    Public Property WasPrePulseDetected As Boolean

    Private _currentSampleValue As Double

    Private _peakRate As Double

    Private _peakCount As Integer

    Private _rateThreshold As Double

    ''' <summary>
    ''' Detector state, including WasPrePulseDetected, is never reset, so each detection run needs a
    ''' new instance.
    ''' </summary>
    Public Sub New(param As PrePulseDetectionParameters)
        _parameters = param
        _currentSampleValue = 0.0

        'set to the default threshold for now
        _peakRate = _parameters.TriggerThreshold
        _peakCount = 0

        'initialize to a small value to prevent problems down the road
        _rateThreshold = 0.0
    End Sub

    Public Function FindMainPulseStartIndex() As Integer
        Dim possibleMainPulseStartIndex As Integer = 0
        ' Loop indices are relative to StartTriggerIndex. If StopTriggerIndex is at or below
        ' StartTriggerIndex, the loop never runs and StartTriggerIndex is returned.
        Dim latestPossibleIndex As Integer = _parameters.StopTriggerIndex - _parameters.StartTriggerIndex - 1

        For index As Integer = 0 To latestPossibleIndex
            ' The filter also runs during hold-off, so it has settled before detection starts.
            _currentSampleValue = GetCurrentFilteredSampleValue(index)

            If index > HoldOffSampleCount Then
                'This line changes the rate threshold arbitrarily to just above the noise for this ion chamber
                If index = HoldOffSampleCount + 195 And _rateThreshold = 0 Then
                    ' This runs once, at sample HoldOffSampleCount + 195, and only if no threshold
                    ' is set yet. The current level becomes the peak with a count of 3, so the
                    ' next non-rising sample sets the first threshold.
                    _peakRate = _currentSampleValue
                    _peakCount = 3
                End If

                'Look for a peak that is above the last one by at least a factor
                If _currentSampleValue > _peakRate Then
                    'If the current sample is greater than the previous, it becomes the peakRate
                    _peakRate = _currentSampleValue
                    'There must be three successive peaks above the last for the highest possible start
                    'index and the rateThreshold to be recalculated
                    If _peakCount < 3 Then
                        ' The count saturates at 3.
                        _peakCount = _peakCount + 1
                    End If
                Else
                    'When we detect a reversal in the peakRate curve, we know that the previous sample
                    'was a local maximum (a peak).
                    'If there are three peaks, then the rateThreshold is recalculated
                    'At this point we also check peakRate and rateThreshold against each other to see
                    'if we found a main pulse

                    If _peakCount > 2 Then
                        'Move the rateThreshold closer to the peakRate
                        UpdatePeakRateAndRateThreshold()
                    ElseIf _peakCount < 2 Then
                        'We did not have three successive peaks. The rate is decreasing. Reset the peakRate
                        'at the rateThreshold level
                        ResetPeakSearch()
                    End If

                    'moves possible MainPulseStartIndex up by one sample
                    possibleMainPulseStartIndex = index
                End If

                ' The threshold becomes positive only in UpdatePeakRateAndRateThreshold. If
                ' RateEnhancementFactor exceeds RelativeTriggerThreshold, this fires on the same
                ' sample as the first update.
                If _peakRate > _rateThreshold And _rateThreshold > 0 Then
                    'Main Pulse start is found. MainPulseStartIndex = possibleMainPulseStartIndex + 1
                    possibleMainPulseStartIndex = possibleMainPulseStartIndex + 1
                    WasPrePulseDetected = True
                    Exit For
                End If
            End If
        Next

        'return false if main pulse start isn't detected
        If Not WasPrePulseDetected Then
            possibleMainPulseStartIndex = 0
        End If

        'handle case where MainPulseStartIndex goes beyond measurement boundary.
        'If gone beyond measurement boundary, return false (0).
        'This condition can be combined with PrePulseTriggerStatus = false notification
        'to remove pulse from measurement

        Dim absoluteMainPulseStartIndex = possibleMainPulseStartIndex + _parameters.StartTriggerIndex
        ' Detection on the last sample gives an absolute index equal to StopTriggerIndex. That
        ' case returns StartTriggerIndex, while WasPrePulseDetected stays True.
        If absoluteMainPulseStartIndex >= _parameters.StopTriggerIndex Then
            possibleMainPulseStartIndex = 0
            Log.Log(LogLevel.Error, "Main Pulse Start Index is beyond measurement boundary!" _
                    & " TrigStart={0} TrigStop={1} MainPulseStart={2}", _
                    _parameters.StartTriggerIndex, _parameters.StopTriggerIndex, absoluteMainPulseStartIndex)
        End If
        'add back the solid-state trigger start position offset
        Return possibleMainPulseStartIndex + _parameters.StartTriggerIndex
    End Function

    Private Function GetCurrentFilteredSampleValue(sampleIndex As Integer) As Double
        'run a 5 sample smooth filter over the data -- iteratebacks
        Dim iterativeBackGain As Double = 5.0 'used to iterateback filter
        ' This is a single-pole recursive smoother, y += (x - y) / 5. For example, from 0 with
        ' input 1 it goes 0.2, then 0.36, then 0.488.
        Return _currentSampleValue +
            (_parameters.Wave(sampleIndex + _parameters.StartTriggerIndex) - _currentSampleValue) / iterativeBackGain
    End Function

    Private Sub ResetPeakSearch()
        _peakRate = _parameters.TriggerThreshold
        _peakCount = 0
    End Sub

    Private Sub UpdatePeakRateAndRateThreshold()
        ' Resetting the count to 2 means one more rising sample is needed before the next update.
        _rateThreshold = RelativeTriggerThreshold * _peakRate
        _peakRate = RateEnhancementFactor * _peakRate
        _peakCount = 2
    End Sub
End Class
