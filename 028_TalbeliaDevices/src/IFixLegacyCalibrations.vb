Public Interface IFixLegacyCalibrations
    ''' <summary>
    ''' Fix the passed in calibration item. The resulting calibration
    ''' Item should pass proper validation with the current version of
    ''' software. 
    ''' </summary>
    Sub Fix(item As Digitizer.MultiSensorCalibration.KVStackCalibrationDTO)
End Interface
