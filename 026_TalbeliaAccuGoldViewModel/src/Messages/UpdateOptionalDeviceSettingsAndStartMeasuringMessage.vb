' Requests updating optional device settings, given as item type and value pairs, then starting
' measurement; the caller's list is kept by reference.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Messages
Public Class UpdateOptionalDeviceSettingsAndStartMeasuringMessage : Inherits MessageBase
    Public Sub New(settings As List(Of (ItemType, ValueBase)))
        Me.Settings = settings
    End Sub
    Public ReadOnly Property Settings As List(Of (ItemType, ValueBase))
End Class
End Namespace
