Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

Namespace Values

    ''' <summary>
    ''' Built without data, the value holds 0.0 alongside its digits and unit; IsEqual also compares
    ''' units.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfDouble
        Inherits ValueWithPrecisionAndUnit(Of Double)

        Public Sub New(significantDigits As Integer, unit As AtomUnit)
            MyBase.New(significantDigits, unit)
        End Sub

        Public Sub New(data As Double, significantDigits As Integer, unit As AtomUnit)
            MyBase.New(data, significantDigits, unit)
        End Sub

    End Class

    ''' <summary>
    ''' IsEqual compares only the class and the integer, since this value carries no unit.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfInteger
        Inherits ValueBase(Of Integer)

        Public Sub New()
        End Sub

        Public Sub New(data As Integer)
            MyBase.New(data)
        End Sub

    End Class

    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfBoolean
        Inherits ValueBase(Of Boolean)

        Public Sub New()
        End Sub

        Public Sub New(data As Boolean)
            MyBase.New(data)
        End Sub

    End Class

    ''' <summary>
    ''' SetData with a non-string object goes through Convert.ChangeType in the invariant culture,
    ''' so 3.5 is stored as "3.5"; Nothing gives ToString an empty string.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfString
        Inherits ValueBase(Of String)

        Public Sub New()
        End Sub

        Public Sub New(data As String)
            MyBase.New(data)
        End Sub

    End Class

    ''' <summary>
    ''' A string passed to the untyped SetData is parsed in the invariant culture, not the current
    ''' one.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfDateTime
        Inherits ValueBase(Of Date)

        Public Sub New()
        End Sub

        Public Sub New(data As Date)
            MyBase.New(data)
        End Sub

    End Class

    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfSensorType
        Inherits ValueBase(Of SensorType)

        Public Sub New()
        End Sub

        Public Sub New(data As SensorType)
            MyBase.New(data)
        End Sub

    End Class

    ''' <summary>
    ''' A value that holds nothing.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueEmpty
        Inherits ValueBase

        ''' <summary>
        ''' Data is always Nothing and SetData drops its input, so IsEqual holds for any two
        ''' ValueEmpty objects.
        ''' </summary>
        Protected Overrides Function GetData() As Object
            Return Nothing
        End Function

        Protected Overrides Sub SetDataObject(data As Object)
        End Sub

    End Class

    ''' <summary>
    ''' Identity of a measurement; a link to another measurement holds that measurement's id.
    ''' Equal ids are equal.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class MeasurementId

        Public Sub New()
            ' Each parameterless construction gets a fresh random Guid.
            Me.New(Guid.NewGuid())
        End Sub

        Public Sub New(id As Guid)
            Me.Id = id
        End Sub

        ''' <summary>
        ''' The setter is public; changing Id on an object used as a dictionary key changes its hash
        ''' and equality.
        ''' </summary>
        <DataMember>
        Public Property Id As Guid

        ''' <summary>
        ''' Two distinct objects with the same Guid are equal, matching GetHashCode below, so ids
        ''' work as dictionary keys.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, MeasurementId)
            Return other IsNot Nothing AndAlso other.Id = Id
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Id.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return Id.ToString()
        End Function

    End Class

    ''' <summary>
    ''' IsEqual compares the ids through MeasurementId.Equals, that is by Guid.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfMeasurementId
        Inherits ValueBase(Of MeasurementId)

        Public Sub New()
        End Sub

        Public Sub New(data As MeasurementId)
            MyBase.New(data)
        End Sub

    End Class

    ''' <summary>
    ''' A span of time from StartTime to EndTime in seconds; either end may be infinite.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class TimeIntervalData

        Public Sub New(startTime As Double, endTime As Double)
            Me.StartTime = startTime
            Me.EndTime = endTime
        End Sub

        <DataMember>
        Public Property StartTime As Double
        <DataMember>
        Public Property EndTime As Double

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, TimeIntervalData)
            ' Uses Double equality: two infinite ends are equal, but a NaN end never equals
            ' itself, so such an interval is unequal even to itself.
            Return other IsNot Nothing AndAlso other.StartTime = StartTime AndAlso other.EndTime = EndTime
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Xor makes (1, 2) and (2, 1) share a hash; Equals still tells them apart.
            Return StartTime.GetHashCode() Xor EndTime.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            ' Formats with the current culture.
            Return $"{StartTime} - {EndTime}"
        End Function

    End Class

    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfTimeInterval
        Inherits ValueWithPrecisionAndUnit(Of TimeIntervalData)

        ''' <summary>
        ''' Built without data, Data stays Nothing.
        ''' </summary>
        Public Sub New(significantDigits As Integer, unit As AtomUnit)
            MyBase.New(significantDigits, unit)
        End Sub

        Public Sub New(data As TimeIntervalData, significantDigits As Integer, unit As AtomUnit)
            MyBase.New(data, significantDigits, unit)
        End Sub

    End Class

End Namespace
