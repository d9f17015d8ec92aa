Namespace ViewModels.Device
  ''' <summary>
  ''' CalibrationsHidden is value 0, so an unset field hides the calibration UI.
  ''' </summary>
  Public Enum CalibrationsComboboxState

    ''' <summary>
    ''' There are no calibrations found, so we do not show the UI
    ''' </summary>
    CalibrationsHidden

    ''' <summary>
    ''' We show the UI but disable it, that means we show which calibration has the device in action
    ''' </summary>
    CalibrationsAvailable

    ''' <summary>
    ''' We have more calibrations and the user can change the calibration
    ''' </summary>
    CanChangeCalibration

  End Enum
End Namespace
