' Splits calibration and correction metadata into layers. A common header holds identity,
' modality, anode and filter material, issue date and flags. A version-1 layer adds sensor and
' digitizer serials. A correction layer holds quadratic, linear and additive factors for kV, dose
' and HVL, and ties itself to a calibration by name and through MatchesCalibration.
Imports Obdedex.MeasurementFramework

Public Interface IMultisensorCalibrationAndCorrectionHeaderBase

    Property Name As String
    Property GroupName As String
    Property Modality As Modality
    Property FilterMaterial As AnodeFilterMaterial
    Property AnodeMaterial As AnodeFilterMaterial
    Property IssueDate As Date
    Property Guid As Guid
    Property IsDefault As Boolean
    ''' <summary>
    ''' The only header member without a setter through this interface.
    ''' </summary>
    ReadOnly Property Fingerprint As String


End Interface

Public Interface IMultisensorCalibrationAndCorrectionHeaderVersion1Base
    Inherits IMultisensorCalibrationAndCorrectionHeaderBase

    ''' <summary>
    ''' SensorSerial
    ''' </summary>
    Property SensorSerial As String
    Property DigitizerSerial As String

End Interface

Public Interface IMultisensorCorrectionBase
    Inherits IMultisensorCalibrationAndCorrectionHeaderBase
    Property BaseCalibrationName As String
    Property kVQuadraticFactor As Double
    Property kVLinearFactor As Double
    Property kVAdditiveFactor As Double
    Property DoseQuadraticFactor As Double
    Property DoseLinearFactor As Double
    Property DoseAdditiveFactor As Double
    Property HVLQuadraticFactor As Double
    Property HVLLinearFactor As Double
    Property HVLAdditiveFactor As Double
    ReadOnly Property IsIdentity As Boolean
    Function ToString() As String
    ''' <summary>
    ''' Takes the version-1 calibration header, the same type IDigitizer.ReadOnSensorCalibrations
    ''' yields, so corrections can be matched against calibrations read from a sensor.
    ''' </summary>
    Function MatchesCalibration(ByVal calibration As IMultisensorCalibrationHeaderVersion1) As Boolean
    Function IsVoltageIdentity() As Boolean
    Function IsDoseIdentity() As Boolean
    Function IsHvlIdentity() As Boolean
End Interface
