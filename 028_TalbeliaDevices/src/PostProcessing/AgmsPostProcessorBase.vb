' Holds the inputs and default dose computations shared by AGMS post-processors. The caller sets
' the properties, and the derived class calls CreateCorrector before any Calculate method, since
' each of them dereferences _corrector. Total dose defaults to RealtimeOutputs(12) divided by
' 1000. The rate and per-pulse defaults build on that total, so a derived override of the total
' also changes them.
Namespace PostProcessing
    Public MustInherit Class AgmsPostProcessorBase

#Region "Properties"

        Public Property MeasurementWrapper() As IMeasurementWrapper
        Public Property RawConfiguration() As IDigitizerRawConfiguration
        Public Property RealtimeOutputs() As Double()
        Public Property WaveRenderer() As BufferChannelWaveRenderer
        Public Property MultiSensorCorrection() As MultiSensorCorrection
        Public Property KvStackCalibration() As KVStackCalibration
        Public Property MainPulseDurationSeconds() As Double
        Public Property SensorStates() As DigitizerSensorStates

        ''' <summary>
        ''' Remains Nothing until CreateCorrector runs, so any dose or wave calculation called
        ''' earlier fails.
        ''' </summary>
        Protected _corrector As MultiSensorCorrector

#End Region

        Protected Function IsSensorRelevant() As Boolean
            Return _RawConfiguration.IsSensorRelevant(Sensor.kVStack)
        End Function

        Protected Sub HandleOutOfRange()
            MeasurementWrapper.SetAgmsIsOutOfRange()
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorAgmsOutOfRange)
        End Sub

        Protected Sub AddMultisensorCalibration()
            ' One object carries both the kV calibration and the correction, and it is passed to
            ' both wrapper calls.
            Dim multiSensorCalibration As New MultisensorCalibrationAndCorrection(_RawConfiguration.kVCalibration,
                                                                                  _MultiSensorCorrection)
            MeasurementWrapper.AddMultisensorBaseCalibrationInfo(multiSensorCalibration)
            MeasurementWrapper.AddMultisensorBaseCorrectionInfo(multiSensorCalibration)
        End Sub

        Protected Sub CreateCorrector()
            _corrector = New MultiSensorCorrector(_MultiSensorCorrection)
        End Sub

        Protected Overridable Function CalculateAgmsTotalDose() As Double
            Dim agmsTotalDose = _RealtimeOutputs(12) / 1000

            Return _corrector.CorrectDose(agmsTotalDose)
        End Function

        Protected Overridable Function CalculateAgmsRate() As Double
            ' Overridable total, so a derived override supplies the dose used here. A zero
            ' duration gives an infinite or NaN rate instead of an exception, because Double
            ' division is used.
            Return CalculateAgmsTotalDose() / _MainPulseDurationSeconds
        End Function

        Protected Overridable Function CalculateDosePerPulse() As Double
            Dim dosePerPulse As Double
            If IsPulsed Then
                ' The integer pulse count is widened for Double division; the total is already
                ' corrected, so no second correction is applied.
                dosePerPulse = CalculateAgmsTotalDose() / PulseCount
                Return dosePerPulse
            Else
                Return 0
            End If
        End Function

        Protected ReadOnly Property IsPulsed() As Boolean
            Get
                ' More than one pulse counts as pulsed, so a single pulse yields a per-pulse dose
                ' of 0.
                Return PulseCount > 1
            End Get
        End Property

        Protected ReadOnly Property PulseCount() As Integer
            Get
                Return _SensorStates.Pulses
            End Get
        End Property

        Protected Overridable Function CalculateDoseWave() As Single()
            Dim doseWave = _WaveRenderer.Render(DataRow.AGMS_DOSE)
            Return _corrector.CorrectDoseWave(doseWave)
        End Function
    End Class
End Namespace
