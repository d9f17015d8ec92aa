Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' Tells from a measurement's items what kind of exposure it shows (normal, fluoroscopy,
    ''' mammography), and lists the sensors of measurements.
    ''' </summary>
    Public Class MeasurementCharacteristicEvaluator

        ''' <summary>
        ''' An exposure longer than this many seconds counts as fluoroscopy.
        ''' </summary>
        Private Const FluoroscopyMinimumDuration As Double = 3.0

        Private ReadOnly _modalityItemType As ItemType
        Private ReadOnly _mammoModality As String
        Private ReadOnly _durationItemType As ItemType
        Private ReadOnly _comboModeItemType As ItemType
        Private ReadOnly _comboModality As String

        ''' <summary>
        ''' A measurement whose modality item reads mammoModality is a mammography; one that lasts
        ''' longer than FluoroscopyMinimumDuration is a fluoroscopy.
        ''' </summary>
        Public Sub New(modalityItemType As ItemType, mammoModality As String, durationItemType As ItemType)
            _modalityItemType = modalityItemType
            _mammoModality = mammoModality
            _durationItemType = durationItemType
        End Sub

        ''' <summary>
        ''' A measurement taken in combo mode (its combo mode item is True) with the modality
        ''' comboModality, or one that lasts longer than FluoroscopyMinimumDuration, is a
        ''' fluoroscopy.
        ''' </summary>
        Public Sub New(modalityItemType As ItemType, durationItemType As ItemType, comboModeItemType As ItemType, comboModality As String)
            _modalityItemType = modalityItemType
            _durationItemType = durationItemType
            _comboModeItemType = comboModeItemType
            _comboModality = comboModality
        End Sub

        Public Function Evaluate(measurement As SingleMeasurement) As MeasurementCharacteristic
            If measurement Is Nothing Then Return MeasurementCharacteristic.NonFluoroNonMammo
            Dim items = measurement.MeasurementItemCollection
            Dim modality = GetText(items, _modalityItemType)

            If _mammoModality IsNot Nothing AndAlso String.Equals(modality, _mammoModality, StringComparison.OrdinalIgnoreCase) Then
                Return MeasurementCharacteristic.Mammo
            End If
            If _comboModeItemType IsNot Nothing AndAlso String.Equals(modality, _comboModality, StringComparison.OrdinalIgnoreCase) Then
                Dim comboMode = TryCast(items.Items(_comboModeItemType).FirstOrDefault()?.Result, ValueOfBoolean)
                If comboMode IsNot Nothing AndAlso comboMode.Data Then
                    Return MeasurementCharacteristic.FluoroNonMammo
                End If
            End If
            Dim duration = TryCast(items.Items(_durationItemType).FirstOrDefault()?.Result, ValueOfDouble)
            If duration IsNot Nothing AndAlso duration.Data > FluoroscopyMinimumDuration Then
                Return MeasurementCharacteristic.FluoroNonMammo
            End If
            Return MeasurementCharacteristic.NonFluoroNonMammo
        End Function

        ''' <summary>
        ''' The characteristic most of the measurements show (the first one found on a tie); the
        ''' normal one for no measurement.
        ''' </summary>
        Public Function Evaluate(measurements As IEnumerable(Of SingleMeasurement)) As MeasurementCharacteristic
            Dim counted = measurements.Select(Function(m) Evaluate(m)).
                GroupBy(Function(c) c).
                OrderByDescending(Function(g) g.Count()).
                FirstOrDefault()
            If counted Is Nothing Then Return MeasurementCharacteristic.NonFluoroNonMammo
            Return counted.Key
        End Function

        Private Shared Function GetText(items As MeasurementItemCollection, itemType As ItemType) As String
            If itemType Is Nothing Then Return Nothing
            Dim item = items.Items(itemType).FirstOrDefault()
            If item Is Nothing OrElse item.Result Is Nothing Then Return Nothing
            Dim data As Object = item.Result.Data
            Return If(data Is Nothing, Nothing, data.ToString())
        End Function

        ''' <summary>
        ''' The distinct sensors of all items of the measurements, in the order met.
        ''' </summary>
        Public Shared Function GetSensors(measurements As IEnumerable(Of SingleMeasurement)) As IEnumerable(Of SensorType)
            Return measurements.Where(Function(m) m IsNot Nothing).
                SelectMany(Function(m) m.MeasurementItemCollection.SensorTypes).
                Distinct().ToList()
        End Function
    End Class
End Namespace
