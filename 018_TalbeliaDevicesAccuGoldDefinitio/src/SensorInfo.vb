''' <summary>
''' Plain data holder with one Sensor-typed property and six string properties, all freely settable,
''' with no validation or logic.
''' </summary>
Public Class SensorInfo
  Public Property Type As Sensor
  Public Property TypeLabel As String
  Public Property Serial As String
  Public Property Description As String
  Public Property DateCode As String
  Public Property CalibrationLab As String
  Public Property CalibrationReport As String
End Class
