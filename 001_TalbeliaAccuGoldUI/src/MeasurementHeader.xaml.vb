''' <summary>
''' Declares the header type with no members, so it contributes no logic.
''' </summary>
Public Class MeasurementHeader

End Class
