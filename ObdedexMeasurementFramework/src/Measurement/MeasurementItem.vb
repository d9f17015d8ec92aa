Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' One result of a measurement: a value, the device that gave it and the triple (item type,
    ''' sensor, device type) that names it.
    ''' </summary>
    Public Class MeasurementItem

        Public Sub New(result As ValueBase, identifierTriple As MeasurementItemIdentifierTriple)
            Me.New(result, MeasurementDevice.Empty(), identifierTriple)
        End Sub

        ''' <summary>
        ''' An item without a value yet: its result is empty until a value is set.
        ''' </summary>
        Public Sub New(measurementDevice As MeasurementDevice, identifierTriple As MeasurementItemIdentifierTriple)
            Me.New(New ValueEmpty(), measurementDevice, identifierTriple)
        End Sub

        Public Sub New(result As ValueBase, measurementDevice As MeasurementDevice, identifierTriple As MeasurementItemIdentifierTriple)
            Me.Result = result
            Me.MeasurementDevice = measurementDevice
            Me.IdentifierTriple = identifierTriple
        End Sub

        Public ReadOnly Property Result As ValueBase
        Public ReadOnly Property MeasurementDevice As MeasurementDevice
        Public ReadOnly Property IdentifierTriple As MeasurementItemIdentifierTriple
        Public Property MeasurementItemHealth As MeasurementHealth = MeasurementHealth.Unknown

        ''' <summary>
        ''' An item with an empty value whose triple consists of the empty item, sensor and device
        ''' types.
        ''' </summary>
        Public Shared Function Empty() As MeasurementItem
            Return New MeasurementItem(New ValueEmpty(), MeasurementDevice.Empty(),
                                       New MeasurementItemIdentifierTriple(ItemType.Empty(), SensorType.Empty(), DeviceType.Empty()))
        End Function

        Public Overrides Function ToString() As String
            Return $"{IdentifierTriple}: {Result}"
        End Function
    End Class
End Namespace
