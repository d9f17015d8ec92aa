' Immutable row of additional measurement information: a group label, the sensor and item types it
' belongs to, and its value already formatted as text. Only the constructor sets the fields.
' SingleMeasurementToAdditionalInfoItemsConverter builds these rows, and
' MeasurementAdditionalViewModel turns Sensor, Item and Value into clipboard text.
Imports Obdedex.MeasurementFramework.Types

Namespace ViewModels.MeasurementViewModels.Additional
  Public Class AdditionalInfoItem
    Private _Group As String
    Private _Sensor As SensorType
    Private _Item As ItemType
    Private _Value As String

    Public ReadOnly Property Group As String
      Get
        Return _Group
      End Get
    End Property

    Public ReadOnly Property Sensor As SensorType
      Get
        Return _Sensor
      End Get
    End Property

    Public ReadOnly Property Item As ItemType
      Get
        Return _Item
      End Get
    End Property

    Public ReadOnly Property Value As String
      Get
        Return _Value
      End Get
    End Property

    Public Sub New(group As String, sensor As SensorType, item As ItemType, value As String)
      _Group = group
      _Sensor = sensor
      _Item = item
      _Value = value
    End Sub
  End Class
End Namespace
