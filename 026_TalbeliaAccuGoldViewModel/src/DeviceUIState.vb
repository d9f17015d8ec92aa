' Groups a message, a device state and a stabilizing flag into one object.
Imports Obdedex.MeasurementFramework.Device

Public Class DeviceUIState
    Public Property Message As String
    Property DeviceState As DeviceState
    Property IsStabilizing As Boolean
End Class
