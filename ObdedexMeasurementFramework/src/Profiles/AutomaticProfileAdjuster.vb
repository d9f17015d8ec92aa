Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Profiles
    ''' <summary>
    ''' Something that fits an automatic profile and can be told to show a preferred item type in
    ''' place of a default one (key: default type, value: preferred type).
    ''' </summary>
    Public Interface IAdjustTheAutoProfile
        ReadOnly Property PreferredItemTypes As Dictionary(Of ItemType, ItemType)
    End Interface

    ''' <summary>
    ''' Fits the automatic profile to the sensors and the kind of exposure of the measurements
    ''' shown: the mapper gives the layout, the preferred item types replace their defaults in it,
    ''' and the item types not to include are left out.
    ''' </summary>
    Public Class AutomaticProfileAdjuster
        Implements IAdjustTheAutoProfile

        Private ReadOnly _mapper As MeasurementPropertiesToProfileMapper
        Private ReadOnly _evaluator As MeasurementCharacteristicEvaluator

        Public Sub New(profile As ViewingProfile, mapper As MeasurementPropertiesToProfileMapper, evaluator As MeasurementCharacteristicEvaluator)
            Me.Profile = profile
            _mapper = mapper
            _evaluator = evaluator
        End Sub

        ''' <summary>
        ''' The profile that is adjusted (its id and name stay).
        ''' </summary>
        Public ReadOnly Property Profile As ViewingProfile

        Public ReadOnly Property DoNotIncludeTypes As New List(Of ItemType)

        Public ReadOnly Property PreferredItemTypes As New Dictionary(Of ItemType, ItemType) Implements IAdjustTheAutoProfile.PreferredItemTypes

        Public Sub AdjustProfileToMeasurement(measurement As SingleMeasurement)
            If measurement Is Nothing Then Return
            AdjustProfileToSensors(measurement.MeasurementItemCollection.SensorTypes, _evaluator.Evaluate(measurement))
        End Sub

        ''' <summary>
        ''' Fits the profile to the measurement's sensors together with the sensors given (those
        ''' connected now).
        ''' </summary>
        Public Sub AdjustProfileToMeasurement(measurement As SingleMeasurement, sensors As IEnumerable(Of SensorType))
            If measurement Is Nothing Then Return
            Dim allSensors = measurement.MeasurementItemCollection.SensorTypes.Union(If(sensors, Enumerable.Empty(Of SensorType)()))
            AdjustProfileToSensors(allSensors, _evaluator.Evaluate(measurement))
        End Sub

        ''' <summary>
        ''' Fits the profile to the sensors, with the kind of exposure most of the measurements
        ''' (an IEnumerable(Of SingleMeasurement)) show. Typed Object so that a call with Nothing
        ''' goes to the overload with a characteristic (the normal mode).
        ''' </summary>
        Public Sub AdjustProfileToSensors(sensors As IEnumerable(Of SensorType), measurements As Object)
            Dim list = TryCast(measurements, IEnumerable(Of SingleMeasurement))
            Dim characteristic = If(list Is Nothing, MeasurementCharacteristic.Nothing, _evaluator.Evaluate(list))
            AdjustProfileToSensors(sensors, characteristic)
        End Sub

        Public Sub AdjustProfileToSensors(sensors As IEnumerable(Of SensorType), characteristic As MeasurementCharacteristic)
            Dim mapped = _mapper.GetProfile(characteristic, If(sensors, Enumerable.Empty(Of SensorType)()))
            If mapped Is Nothing Then Return
            Dim items = mapped.Items.
                Select(Function(t) ApplyPreference(t)).
                Where(Function(t) Not DoNotIncludeTypes.Contains(t.ItemType)).
                ToList()
            If items.SequenceEqual(Profile.Items) AndAlso Profile.Rows = mapped.Rows AndAlso Profile.Columns = mapped.Columns Then
                Return
            End If
            Profile.SetLayout(items, mapped.Rows, mapped.Columns)
        End Sub

        Private Function ApplyPreference(triple As MeasurementItemIdentifierTriple) As MeasurementItemIdentifierTriple
            Dim preferred As ItemType = Nothing
            If triple.ItemType IsNot Nothing AndAlso PreferredItemTypes.TryGetValue(triple.ItemType, preferred) Then
                Return New MeasurementItemIdentifierTriple(preferred, triple.SensorType, triple.DeviceType)
            End If
            Return triple
        End Function
    End Class
End Namespace
