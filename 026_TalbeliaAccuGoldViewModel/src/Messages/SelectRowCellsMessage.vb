' Requests selecting the cells of the row belonging to the SingleMeasurement given as Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement

Namespace Messages
Public Class SelectRowCellsMessage : Inherits GenericMessage(Of SingleMeasurement)
    Public Sub New(content As SingleMeasurement)
        MyBase.New(content)
    End Sub
End Class
End Namespace
