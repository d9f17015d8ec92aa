''' <summary>
''' Declares the class and adds no members of its own.
''' </summary>
Public Class MeasurementViewBaseUserControl
End Class
