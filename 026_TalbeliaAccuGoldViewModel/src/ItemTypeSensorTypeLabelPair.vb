''' <summary>
''' Holds two display labels and formats them as the item label alone, or as "item (sensor)" when a
''' sensor label is present.
''' </summary>
Public Class ItemTypeSensorTypeLabelPair
    Public Property ItemTypeLabel As String

    Public Property SensorTypeLabel As String

    Public Overrides Function ToString() As String
        If String.IsNullOrEmpty(SensorTypeLabel) Then Return ItemTypeLabel
        Return $"{ItemTypeLabel} ({SensorTypeLabel})"
    End Function
End Class
