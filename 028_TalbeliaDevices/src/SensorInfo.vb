''' <summary>
''' Plain holder for one sensor's metadata: its Sensor type, label, serial, description, date code,
''' and calibration lab and report.
''' </summary>
Public Class SensorInfo

    Public Property Type() As Sensor
    Public Property TypeLabel() As String
    Public Property Serial() As String
    Public Property Description() As String
    Public Property DateCode() As String
    Public Property CalibrationLab() As String
    Public Property CalibrationReport() As String
End Class
