' Contract for building an IDigitizer from a framework MeasurementDevice.
Imports Obdedex.MeasurementFramework.Device

Public Interface DigitizerFactory
    Function CreateDigitizer(ByVal mmfDevice As MeasurementDevice) As IDigitizer
End Interface
