' Version-2 correction that records its base's group name, filter and anode materials, and
' modality beside BaseCalibrationName.
Imports Obdedex.MeasurementFramework

Public Interface IMultisensorCorrectionVersion2
    Inherits IMultisensorCorrectionHeaderVersion2, IMultisensorCorrectionBase

    Property BaseGroupName As String

    Property BaseFilterMaterial As AnodeFilterMaterial

    Property BaseAnodeMaterial As AnodeFilterMaterial

    Property BaseModality As Modality

End Interface
