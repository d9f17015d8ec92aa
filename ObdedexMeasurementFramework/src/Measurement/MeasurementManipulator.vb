Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' Changes one measurement: its items, its state and its health.
    ''' </summary>
    Public Class MeasurementManipulator

        Private ReadOnly _measurement As SingleMeasurement

        Public Sub New(measurement As SingleMeasurement)
            _measurement = measurement
        End Sub

        ''' <summary>
        ''' Sets the state and raises the measurement's MeasurementStateChanged, also when the state
        ''' stays the same.
        ''' </summary>
        Public Sub SetState(state As MeasurementState)
            _measurement.SetState(state)
        End Sub

        Public Sub SetHealth(health As MeasurementHealth)
            _measurement.SetHealth(health)
        End Sub

        ''' <summary>
        ''' Puts the value into the item of this triple: a new item replaces an existing one.
        ''' </summary>
        Public Function GetOrCreateItemWithValue(itemType As ItemType, sensorType As SensorType, deviceType As DeviceType, value As ValueBase) As MeasurementItem
            Dim triple As New MeasurementItemIdentifierTriple(itemType, sensorType, deviceType)
            Dim collection = _measurement.MeasurementItemCollection
            Dim device = MeasurementDevice.Empty()
            If collection.Contains(triple) Then
                device = collection(triple).MeasurementDevice
            End If
            Dim item As New MeasurementItem(value, device, triple)
            collection.AddOrSetRange({item})
            Return item
        End Function

        Public Function GetOrCreateItemWithValueType(item As MeasurementItem, valueType As Type) As MeasurementItem
            Return GetOrCreateItemWithValueType(item.IdentifierTriple, item.MeasurementDevice, valueType)
        End Function

        Public Function GetOrCreateItemWithValueType(identifierTriple As MeasurementItemIdentifierTriple, valueType As Type) As MeasurementItem
            Return GetOrCreateItemWithValueType(identifierTriple, MeasurementDevice.Empty(), valueType)
        End Function

        ''' <summary>
        ''' The item of this triple when its value already has the given type; else a new item
        ''' with a new value of that type (made by its parameterless constructor) that replaces it.
        ''' </summary>
        Public Function GetOrCreateItemWithValueType(identifierTriple As MeasurementItemIdentifierTriple, device As MeasurementDevice, valueType As Type) As MeasurementItem
            Return GetOrCreate(identifierTriple, device, valueType, Function() DirectCast(Activator.CreateInstance(valueType), ValueBase))
        End Function

        ''' <summary>
        ''' As above, for values made with significant digits and a unit (ValueOfDouble,
        ''' ValueOfWave ...).
        ''' </summary>
        Public Function GetOrCreateItemWithValueType(identifierTriple As MeasurementItemIdentifierTriple, valueType As Type, significantDigits As Integer, unit As AtomUnit) As MeasurementItem
            Return GetOrCreateItemWithValueType(identifierTriple, MeasurementDevice.Empty(), valueType, significantDigits, unit)
        End Function

        Public Function GetOrCreateItemWithValueType(identifierTriple As MeasurementItemIdentifierTriple, device As MeasurementDevice, valueType As Type, significantDigits As Integer, unit As AtomUnit) As MeasurementItem
            Return GetOrCreate(identifierTriple, device, valueType, Function() DirectCast(Activator.CreateInstance(valueType, significantDigits, unit), ValueBase))
        End Function

        Private Function GetOrCreate(identifierTriple As MeasurementItemIdentifierTriple, device As MeasurementDevice, valueType As Type, createValue As Func(Of ValueBase)) As MeasurementItem
            Dim collection = _measurement.MeasurementItemCollection
            If collection.Contains(identifierTriple) Then
                Dim existing = collection(identifierTriple)
                If existing.Result IsNot Nothing AndAlso existing.Result.GetType() Is valueType Then
                    Return existing
                End If
            End If
            Dim item As New MeasurementItem(createValue(), device, identifierTriple)
            collection.AddOrSetRange({item})
            Return item
        End Function

        Public Sub RemoveItem(itemType As ItemType, sensorType As SensorType, deviceType As DeviceType)
            _measurement.MeasurementItemCollection.Remove(New MeasurementItemIdentifierTriple(itemType, sensorType, deviceType))
        End Sub
    End Class
End Namespace
