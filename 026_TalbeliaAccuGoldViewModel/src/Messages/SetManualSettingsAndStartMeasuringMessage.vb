' Requests starting measurement with manual settings passed as item type and value pairs; the
' caller's list is kept by reference.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Messages
Public Class SetManualSettingsAndStartMeasuringMessage : Inherits MessageBase
    Public Sub New(settings As List(Of (ItemType, ValueBase)))
        Me.Settings = settings
    End Sub
    Public ReadOnly Property Settings As List(Of (ItemType, ValueBase))
End Class
End Namespace
