' Holds the shared inputs and helpers for multisensor post-processors that derive from it. A
' caller fills the public properties: wrapper, raw configuration, realtime outputs, wave renderer,
' correction, pulse duration and sensor states. Derived classes then use the protected helpers to
' report out-of-range faults, record calibration info and compute dose values. CreateCorrector
' must run before any of the Calculate methods, because each of them passes its raw value through
' Corrector. Total dose comes from the realtime outputs divided by 1000 and corrected. Rate and
' dose per pulse are built on top of that total.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Namespace Digitizer.PostProcessing

    Public MustInherit Class AgmsPostProcessorBase

        Public Property MeasurementWrapper As IMeasurementWrapper

        ''' <summary>
        ''' Provides calibration data in uC/bit
        ''' </summary>
        Public Property RawConfiguration As IDigitizerRawConfiguration

        ''' <summary>
        ''' Should be read from PCB 100ms before the measurement is stopped
        ''' </summary>
        Public Property RealtimeOutputs As Double()

        Public Property WaveRenderer As BufferChannelWaveRenderer

        Public Property MultiSensorCorrection As IMultisensorCorrectionBase

        Public Property KvStackCalibration As KvStackCalibration

        ''' <summary>
        ''' [s]
        ''' </summary>
        Public Property MainPulseDurationSeconds As Double

        ''' <summary>
        ''' Physical status on the digitizer.
        ''' They are calculated in DAQ PCB.
        ''' </summary>
        Public Property SensorStates As DigitizerSensorStates

        ''' <summary>
        ''' Calculates the multisensor min/max values.
        ''' </summary>
        Public Property EndResultsIntervalCalculator As EndResultsIntervalCalculator

        ''' <summary>
        ''' Stays Nothing until CreateCorrector is called, so calling any Calculate method first
        ''' fails on a null reference.
        ''' </summary>
        Protected Corrector As MultiSensorCorrector

        Protected Function IsSensorRelevant() As Boolean
            Return RawConfiguration.IsSensorRelevant(Sensor.Multisensor)
        End Function

        Protected Sub HandleOutOfRange()
            Me.MeasurementWrapper.SetSensorOutOfRange(Sensors.Multi)
            Me.MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorAgmsOutOfRange)
        End Sub

        Protected Sub AddMultisensorCalibration()
            ' One object carries both the kV calibration and the correction, and the same instance
            ' is handed to both wrapper methods below.
            Dim info = New MultisensorCalibrationAndCorrection(RawConfiguration.kVCalibration, MultiSensorCorrection)
            Me.MeasurementWrapper.AddMultisensorBaseCalibrationInfo(info)
            Me.MeasurementWrapper.AddMultisensorBaseCorrectionInfo(info)
        End Sub

        Protected Sub CreateCorrector(hvlInMeter As Double)
            Corrector = New MultiSensorCorrector(MultiSensorCorrection, hvlInMeter)
        End Sub

        Protected Overridable Function CalculateAgmsTotalDose() As Double
            ' The raw AGMS dose is divided by 1000 before correction. For example, 2500 in the
            ' realtime output becomes 2.5, which then goes to CorrectDose.
            Dim agmsTotalDose As Double = RealtimeOutputs(RealTimePostProcessorResults.AGMSDose) / 1000
            Return Corrector.CorrectDose(agmsTotalDose)
        End Function

        Protected Overridable Function CalculateAgmsRate() As Double
            ' Uses Double division, so a MainPulseDurationSeconds of zero gives Infinity or NaN
            ' instead of an exception. Example: a corrected dose of 2.0 over 0.5 s gives 4.0.
            Return CalculateAgmsTotalDose() / MainPulseDurationSeconds
        End Function

        Protected Overridable Function CalculateDosePerPulse() As Double
            ' A measurement with one pulse or none reports 0. With 4 pulses and a corrected dose
            ' of 2.0, the result is 0.5.
            If IsPulsed Then
                Return CalculateAgmsTotalDose() / PulseCount
            End If
            Return 0
        End Function

        Protected ReadOnly Property IsPulsed As Boolean
            Get
                Return PulseCount > 1
            End Get
        End Property

        Protected ReadOnly Property PulseCount As Integer
            Get
                ' The pulse count is taken as reported by the PCB in SensorStates, not counted
                ' from the wave.
                Return SensorStates.Pulses
            End Get
        End Property

        Protected Overridable Function CalculateDoseWave() As Single()
            ' Renders buffer page 10 and applies the multisensor wave correction to it, so the
            ' wave and the total dose go through the same corrector.
            Dim dosewaveInIntegerMicroGray As Single() = WaveRenderer.Render(10)
            Return Corrector.CorrectDoseWave(dosewaveInIntegerMicroGray)
        End Function

    End Class


End Namespace
