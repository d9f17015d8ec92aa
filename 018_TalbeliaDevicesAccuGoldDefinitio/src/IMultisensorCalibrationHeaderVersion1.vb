''' <summary>
''' Header of a version 1 multisensor calibration: the common header with the sensor and digitizer
''' serials it was made for.
''' </summary>
Public Interface IMultisensorCalibrationHeaderVersion1
    Inherits IMultisensorCalibrationAndCorrectionHeaderVersion1Base

End Interface
