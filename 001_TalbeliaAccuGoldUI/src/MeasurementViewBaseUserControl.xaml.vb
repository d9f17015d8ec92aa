''' <summary>
''' Declares an empty class that adds no fields, methods or event handlers.
''' </summary>
Public Class MeasurementViewBaseUserControl

End Class
