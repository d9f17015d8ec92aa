''' <summary>
''' The header of a multi-sensor calibration or correction: its name, issue date, the sensor and
''' digitizer it belongs to, modality, filter and anode, identity and whether it is the default.
''' </summary>
Public Interface MultiSensorCalibrationHeader
    Property Name As String
    Property IssueDate As Date
    Property SensorSerial As String
    Property DigitizerSerial As String
    Property Modality As Modality
    Property FilterMaterial As AnodeFilterMaterial
    Property AnodeMaterial As AnodeFilterMaterial
    Property Guid As Guid
    Property IsDefault As Boolean
    ReadOnly Property Fingerprint As String
End Interface
