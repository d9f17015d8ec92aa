''' <summary>
''' Exposes a license store, the available multisensor calibrations, the selected one, and whether
''' it may be changed.
''' </summary>
Public Interface IHaveACalibratableMultisensor
    Property LicenseStore As IStoreLicenses
    ReadOnly Property MultiSensorCalibrations As IEnumerable(Of MultisensorCalibrationAndCorrection)
    Property SelectedMultiSensorCalibration As MultisensorCalibrationAndCorrection
    ReadOnly Property CanChangeMultiSensorCalibration As Boolean
End Interface
