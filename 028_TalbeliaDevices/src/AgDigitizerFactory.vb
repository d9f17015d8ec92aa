' Builds a digitizer for a measurement device by pairing the device with the standard raw
' configuration, cast to its concrete configuration type.
Imports Obdedex.MeasurementFramework.Device

Public Class AgDigitizerFactory
    Implements DigitizerFactory

    Public Function CreateDigitizer(ByVal mmfDevice As MeasurementDevice) As IDigitizer Implements DigitizerFactory.CreateDigitizer
        Dim rawConfiguration As DigitizerRawConfiguration = DirectCast(DigitizerRawConfigurationFactory.CreateStandard(), DigitizerRawConfiguration)
        Return New Digitizer(rawConfiguration, mmfDevice)
    End Function
End Class
