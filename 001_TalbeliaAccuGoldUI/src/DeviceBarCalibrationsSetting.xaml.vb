Partial Public Class DeviceBarCalibrationsSetting

End Class
