Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
    ''' <summary>
    ''' Holds data which are stored as Talbelia files containing raw data.
    ''' </summary>
    Public Class RawExposureToExcelMacroFilesParameters
        ''' <summary>
        ''' All fields are public, with no defaults or checks. Each stays Nothing until the caller
        ''' assigns it, so readers must handle any field being unset.
        ''' </summary>
        Public Samples As Single(,)
        Public AgmsStackCalibration As MultiSensorCalibration.KVStackCalibration
        ''' <remarks>
        ''' parameter index:
        ''' 1 real time dose
        ''' 2 real time kV
        ''' 3 real time mA
        ''' 4 real time time
        ''' 5 real time dose rate
        ''' 6 dose from script
        ''' </remarks>
        Public RealtimeResults As Double()
        Public ThresholdsAndScaleFactors As ThresholdsAndScaleFactors
        Public BlockAverages As Double(,)
        Public Calibration As Byte(,)
        Public DigitizerProtocol As DigitizerProtocol
        Public DigitizerSettings As DigitizerSettings
        Public SensorStates As DigitizerSensorStates
        Public RunInfo As Int32()
    End Class
End Namespace
