Namespace Types

    ''' <summary>
    ''' Names one measurement item: its item type, sensor type and device type. Two triples are
    ''' equal when their three ids are, so a triple serves as a dictionary key.
    ''' </summary>
    Public Class MeasurementItemIdentifierTriple
        Implements IEquatable(Of MeasurementItemIdentifierTriple)

        Public Sub New(itemType As ItemType, sensorType As SensorType, deviceType As DeviceType)
            Me.ItemType = itemType
            Me.SensorType = sensorType
            Me.DeviceType = deviceType
        End Sub

        Public ReadOnly Property ItemType As ItemType
        Public ReadOnly Property SensorType As SensorType
        Public ReadOnly Property DeviceType As DeviceType

        Public Overloads Function Equals(other As MeasurementItemIdentifierTriple) As Boolean Implements IEquatable(Of MeasurementItemIdentifierTriple).Equals
            Return other IsNot Nothing AndAlso
                Object.Equals(ItemType, other.ItemType) AndAlso
                Object.Equals(SensorType, other.SensorType) AndAlso
                Object.Equals(DeviceType, other.DeviceType)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return Equals(TryCast(obj, MeasurementItemIdentifierTriple))
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Shifts, not products: VB checks integer overflow.
            Return If(ItemType Is Nothing, 0, ItemType.GetHashCode()) Xor
                (If(SensorType Is Nothing, 0, SensorType.GetHashCode()) << 7) Xor
                (If(DeviceType Is Nothing, 0, DeviceType.GetHashCode()) << 14)
        End Function

        Public Overrides Function ToString() As String
            Return $"{ItemType}, {SensorType}, {DeviceType}"
        End Function

    End Class

End Namespace
