Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Namespace Digitizer
    ''' <summary>
    ''' Static factory of the configuration a digitizer starts with, before it is connected. The
    ''' private constructor prevents instances.
    ''' </summary>
    Public NotInheritable Class DigitizerRawConfigurationFactory
        ''' <summary>Calibration pages 0 to 5, 64 bytes each (SensorIdentificationConverter reads up to offset 62).</summary>
        Private Const CalibrationPageCount As Integer = 6
        Private Const CalibrationPageLength As Integer = 64

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A new configuration with empty protocol and settings records, blank calibration pages
        ''' for the native driver to fill, the standard kV stack calibration and the standard
        ''' thresholds.
        ''' </summary>
        Public Shared Function CreateStandard() As IDigitizerRawConfiguration
            Return New DigitizerRawConfiguration() With {
                .DigitizerProtocol = New DigitizerProtocol(),
                .DigitizerSettings = New DigitizerSettings(),
                .Calibration = New Byte(CalibrationPageCount - 1, CalibrationPageLength - 1) {},
                .kVCalibration = KVStackCalibrationFactory.CreateStandard(),
                .Thresholds = ThresholdsAndScaleFactorsFactory.CreateStandard()
            }
        End Function
    End Class
End Namespace
