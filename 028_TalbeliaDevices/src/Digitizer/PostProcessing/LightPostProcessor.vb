' Sets the light result of a measurement based on which light sensor the raw configuration marks
' relevant and whether the aux channel is out of range. AddResult is the entry point. The
' photodiode yields a luminance result and the spectral response diode an illuminance result, each
' read from AglsReadingsCache. The opposite rate item is then removed, so at most one light rate
' remains. MeasurementWrapper, SensorStates, RawConfiguration and AglsReadingsCache must be set
' before AddResult is called.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Public Class LightPostProcessor
        Private Const AuxRate As Integer = 2

        Public Property MeasurementWrapper As IMeasurementWrapper
        Public Property SensorStates As DigitizerSensorStates
        Public Property RawConfiguration As DigitizerRawConfiguration
        Friend Property AglsReadingsCache As AglsReadingsCache

        Public Sub AddResult()

            ' If neither diode is relevant, the measurement is left untouched.
            If RawConfiguration.IsSensorRelevant(Sensor.PhotoDiode) OrElse
                RawConfiguration.IsSensorRelevant(Sensor.SpectralResponseDiode) Then
                If SensorStates.IsAuxOutOfRange() Then
                    HandleOutOfRange()
                Else
                    HandleInRange()

                End If
            End If
        End Sub
        Private Sub HandleOutOfRange()
            MeasurementWrapper.SetSensorOutOfRange(Sensors.Light)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorLightOutOfRange)
            ' Both rates are removed so that no stale light value remains beside the fault.
            ClearAll()
        End Sub

        Private Sub ClearAll()
            MeasurementWrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
            MeasurementWrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
        End Sub

        Private Sub HandleInRange()
            ' The photodiode is checked first, so when both sensors are relevant only luminance is
            ' produced.
            If RawConfiguration.IsSensorRelevant(Sensor.PhotoDiode) Then
                ConvertLuminance()
            ElseIf RawConfiguration.IsSensorRelevant(Sensor.SpectralResponseDiode) Then
                ConvertIlluminance()
            Else
                ClearAll()
            End If
        End Sub


        Private Sub ConvertIlluminance()
            Dim subAverageIlluminance As Double = AglsReadingsCache.GetFinalReading()
            MeasurementWrapper.SetIlluminanceResult(subAverageIlluminance)
            MeasurementWrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
        End Sub

        Private Sub ConvertLuminance()
            Dim subAverageLuminance As Double = AglsReadingsCache.GetFinalReading()
            MeasurementWrapper.SetLuminanceResult(subAverageLuminance)
            MeasurementWrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
        End Sub

    End Class
End Namespace
