''' <summary>
''' Correction header variant that adds a template version number.
''' </summary>
Public Interface IMultisensorCorrectionHeaderVersion2
    Inherits IMultisensorCalibrationAndCorrectionHeaderBase

    Property TemplateVersion As Integer

End Interface
