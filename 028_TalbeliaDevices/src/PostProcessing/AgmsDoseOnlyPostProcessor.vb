' Adds the dose-only results of the multisensor after an exposure. It skips the work when the
' sensor is not relevant, and reports out-of-range instead of results when the dose is out of
' range. Otherwise it adds the calibration, builds the corrector and hands dose, rate, dose per
' pulse and waveform to the measurement in a single call.
Namespace PostProcessing
Public Class AgmsDoseOnlyPostProcessor
    Inherits AgmsPostProcessorBase

    Public Sub AddResults()
        If IsSensorRelevant() Then
            If SensorStates.IsAgmsDoseOutOfRange() Then
                HandleOutOfRange()
            Else
                AddMultisensorCalibration()
                AddAgmsResults()
            End If
        End If
    End Sub

    Private Sub AddAgmsResults()
        Try
            TryAddAgmsResults()
        Catch e As NativeCallToKvCalcFailedException
            MeasurementWrapper.SetFaultAndAddToErrorDescription(e.Message)
        End Try
    End Sub

    Private Sub TryAddAgmsResults()
        CalculateAgmsResults()
    End Sub

    Private Sub CalculateAgmsResults()
        ' The corrector is created before any of the dose values below are calculated.
        CreateCorrector(0)
        CalculateMultisensorDoseResults()
    End Sub

    Private Sub CalculateMultisensorDoseResults()
        Dim multisensorDose As Double = CalculateAgmsTotalDose()
        Dim multisensorDoseRate As Double = CalculateAgmsRate()
        Dim dosePerPulse As Double = CalculateDosePerPulse()
        Dim multisensorDoseWave() As Single = CalculateDoseWave()
        ' For example, a PostDisplayStart setting of 2500 is passed as 0.25.
        Dim postDisplayStart As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000.0
        MeasurementWrapper.SetDoseSensorResults(Sensors.Multi, multisensorDose, multisensorDoseRate, multisensorDoseWave, dosePerPulse, postDisplayStart)
    End Sub

End Class
End Namespace
