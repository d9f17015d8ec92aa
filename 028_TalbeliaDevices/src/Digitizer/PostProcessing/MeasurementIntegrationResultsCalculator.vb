' Turns one integration window of digitizer samples into a duration, per-sensor integrals and
' rates, and pulse figures. Calculate first has the native library accumulate the window, then
' derives the duration and mean rates for four sensor channels. It then runs the native Dbuf step,
' seeded with the ion chamber and dose diode rates, and Dbuf's rates replace those two channels'
' rates. Both native calls run under a lock object supplied by the constructor, so they are
' serialized with any other code holding that same object.
Imports System.Diagnostics.CodeAnalysis
Imports Obdedex.LogWrapper

Namespace Digitizer.PostProcessing
    Friend Class MeasurementIntegrationResultsCalculator

#Region "Fields & Properties"

        Private Shared ReadOnly Logger As New Logger("Digitizer.PostProcessing.MeasurementIntegrationResultsCalculator")
        ''' <summary>
        ''' Lock object shared by the owner. Accumulate and Dbuf each take it separately, so other
        ''' holders of the lock can run between the two calls.
        ''' </summary>
        Private ReadOnly _agHostSyncLock As Object

        ''' <summary>
        ''' Read once from the configuration. Every duration and integral in this class is scaled by
        ''' it.
        ''' </summary>
        Private Shared ReadOnly SampleInterval As Double = DigitizerRawConfiguration.SampleInterval
        Private ReadOnly _sensorStates As DigitizerSensorStates

#End Region

#Region "Constructors"

        Friend Sub New(ByVal agHostSyncLock As Object,
                       ByVal sensorStates As DigitizerSensorStates)
            Me._agHostSyncLock = agHostSyncLock
            Me._sensorStates = sensorStates
        End Sub

#End Region

#Region "Friend Methods"

        ''' <summary>
        ''' Returns Nothing when the native accumulation reports no samples. Otherwise every result
        ''' comes from the same window shifts.
        ''' </summary>
        Friend Function Calculate(ByVal integrationStartSampleShift As Integer, ByVal integrationStopSampleShift As Integer) _
            As MeasurementIntegrationResults

            ' Read before the native calls. CreatePulseResults reads the same property again
            ' afterwards, so the two counts can differ if pulses arrive in between.
            Dim realTimePulseCount = Me._sensorStates.Pulses

            Dim accumulation = Me.RunAccumulationAlgorithm(integrationStartSampleShift, integrationStopSampleShift)
            Dim integratedSampleCount = accumulation.Item1
            Dim accumulationResults = accumulation.Item2

            ' Stopping here also avoids dividing by a zero duration in the rate calculation, and
            ' it skips the Dbuf call.
            If integratedSampleCount <= 0 Then
                Return Nothing
            End If

            Dim integratedDuration = CalculateDuration(integratedSampleCount)

            Dim ionChamberResults = CalculateSensorIntegrationResults(accumulationResults.IonChamberIntegral, integratedDuration)
            Dim doseDiodeResults = CalculateSensorIntegrationResults(accumulationResults.DoseDiodeIntegral, integratedDuration)
            Dim currentResults = CalculateSensorIntegrationResults(accumulationResults.CurrentIntegral, integratedDuration)
            Dim auxResults = CalculateSensorIntegrationResults(accumulationResults.AuxIntegral, integratedDuration)

            ' Dbuf receives the accumulation rates as starting values. Its returned rates then
            ' overwrite the ion chamber and dose diode rates, while the current and aux channels
            ' keep the rates they already have.
            Dim dbufResults = Me.RunDbufAlgorithm(integrationStartSampleShift, integrationStopSampleShift,
                                               ionChamberResults.Rate, doseDiodeResults.Rate)

            UpdateSensorRate(ionChamberResults, dbufResults.IonChamberRate)
            UpdateSensorRate(doseDiodeResults, dbufResults.DoseDiodeRate)

            Dim pulseResults = CreatePulseResults(dbufResults, realTimePulseCount)

            Return New MeasurementIntegrationResults(integratedDuration,
                                                     ionChamberResults, doseDiodeResults, currentResults, auxResults,
                                                     pulseResults)
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' The parameters are ByRef, so any change made to them here would flow back into
        ''' Calculate's shifts, which are later passed to RunDbufAlgorithm.
        ''' </summary>
        Private Function RunAccumulationAlgorithm(ByRef integrationStartSampleShift As Integer,
                                                  ByRef integrationStopSampleShift As Integer) As Tuple(Of Integer, AccumulationResults)

            Dim accumulationResults As New AccumulationResults
            Dim integratedSampleCount As Integer

            SyncLock Me._agHostSyncLock
                Logger.Log(LogLevel.Trace, "AgHost::Accumulate::Begin::" & Environment.TickCount)
                integratedSampleCount = NativeMethods.Accumulate(integrationStartSampleShift, integrationStopSampleShift, accumulationResults)
                Logger.Log(LogLevel.Trace, "AgHost::Accumulate::End::" & Environment.TickCount)
            End SyncLock

            Return Tuple.Create(integratedSampleCount, accumulationResults)
        End Function

        Private Shared Function CalculateDuration(ByVal integratedSampleCount As Integer) As Double
            ' The count is already positive when called from Calculate. For example, 1000 samples
            ' give 1000 times SampleInterval.
            Return Math.Abs(integratedSampleCount) * SampleInterval
        End Function

        Private Shared Function CalculateSensorIntegrationResults(ByVal integral As Double,
                                                                  ByVal integratedDuration As Double) _
            As SensorIntegrationResults

            ' Scales the raw accumulated value by the sample interval. The rate then divides by
            ' the duration, so the interval cancels out: an integral of 500 over 1000 samples
            ' gives a rate of 0.5 whatever SampleInterval is.
            Dim sampleIntegral As Double = integral * SampleInterval
            Dim rate As Double = sampleIntegral / integratedDuration

            Return New SensorIntegrationResults(sampleIntegral, rate)
        End Function

        Private Function RunDbufAlgorithm(ByVal startSampleShift As Integer,
                                          ByVal stopSampleShift As Integer,
                                          ByVal ionChamberRate As Double,
                                          ByVal doseDiodeRate As Double) _
            As DbufResults

            Dim initialDbufResults As New DbufResults
            initialDbufResults.IonChamberRate = ionChamberRate
            initialDbufResults.DoseDiodeRate = doseDiodeRate

            Dim result As Integer

            SyncLock Me._agHostSyncLock
                Logger.Log(LogLevel.Trace, "AgHost::Dbuf::Begin::" & Environment.TickCount)
                result = NativeMethods.Dbuf(startSampleShift, stopSampleShift, initialDbufResults)
                Logger.Log(LogLevel.Trace, "AgHost::Dbuf::End::" & Environment.TickCount)
            End SyncLock

            ' A non-positive result returns a fresh object holding only the two accumulation
            ' rates. Pulse rate and dose-per-pulse keep the defaults of a new DbufResults, and
            ' anything the native call wrote into initialDbufResults is discarded.
            If result <= 0 Then
                Dim dbufResult As New DbufResults
                dbufResult.IonChamberRate = ionChamberRate
                dbufResult.DoseDiodeRate = doseDiodeRate

                Return dbufResult
            End If

            Return initialDbufResults
        End Function

        ''' <summary>
        ''' The structure is read-only, so the rate is changed by replacing the caller's value
        ''' through ByRef while keeping its integral.
        ''' </summary>
        Private Shared Sub UpdateSensorRate(ByRef sensorResults As SensorIntegrationResults,
                                            ByVal rate As Double)
            sensorResults = New SensorIntegrationResults(sensorResults.Integral, rate)
        End Sub

        Private Function CreatePulseResults(ByVal dbufResults As DbufResults, ByVal realTimePulseCount As Integer) As PulseResults
            ' Second read of the pulse count, taken after both native calls.
            Dim totalPulseCount As Integer = Me._sensorStates.Pulses
            Dim pulseRate As Double = dbufResults.DosePulseRate
            Dim ionChamberDosePerPulse As Double = dbufResults.IonChamberDosePerPulse
            Dim doseDiodeDosePerPulse As Double = dbufResults.DoseDiodeDosePerPulse

            Return New PulseResults(realTimePulseCount, totalPulseCount, pulseRate, ionChamberDosePerPulse, doseDiodeDosePerPulse)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Immutable pair made of a channel's interval-scaled integral and its mean rate over the
    ''' integrated duration.
    ''' </summary>
    Friend Structure SensorIntegrationResults

#Region "Friend Properties"

        Friend ReadOnly Property Integral As Double
        Friend ReadOnly Property Rate As Double

#End Region

#Region "Constructors"

        Friend Sub New(ByVal integral As Double, ByVal rate As Double)
            Me.Integral = integral
            Me.Rate = rate
        End Sub

#End Region

    End Structure

    ''' <summary>
    ''' Immutable bundle of the two pulse counts read from the sensor states and the pulse rate and
    ''' per-pulse doses taken from Dbuf.
    ''' </summary>
    Friend Structure PulseResults

#Region "Friend Properties"

        Friend ReadOnly Property RealTimePulseCount As Integer
        Friend ReadOnly Property TotalPulseCount As Integer
        Friend ReadOnly Property PulseRate As Double
        Friend ReadOnly Property IonChamberDosePerPulse As Double
        Friend ReadOnly Property DoseDiodeDosePerPulse As Double

#End Region

#Region "Constructors"

        Friend Sub New(ByVal realTimePulseCount As Integer, ByVal totalPulseCount As Integer, ByVal pulseRate As Double,
                       ByVal ionChamberDosePerPulse As Double, ByVal doseDiodeDosePerPulse As Double)

            Me.RealTimePulseCount = realTimePulseCount
            Me.TotalPulseCount = totalPulseCount
            Me.PulseRate = pulseRate
            Me.IonChamberDosePerPulse = ionChamberDosePerPulse
            Me.DoseDiodeDosePerPulse = doseDiodeDosePerPulse
        End Sub

#End Region

    End Structure

End Namespace
