' Turns raw result values, looked up by their string keys, into typed framework values. Two shared
' tables map each key to a TypeAndUnit, and one of them also pairs it with a SensorType. Each
' table is created on the first read of its Default property and filled in one pass; the
' TypeAndUnit table then builds a reverse map from item type back to key. A TypeAndUnit holds an
' item type and a unit. Its GetValue picks a value kind first from the item type and then from the
' runtime type of the raw value. Equality and hashing use both fields, so two instances with the
' same pair match as dictionary keys.
Imports System.Runtime.Serialization
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' Immutable pair: both fields are set only in the constructor, which keeps GetHashCode stable
''' while an instance is used as a key.
''' </summary>
Public Class TypeAndUnit
    Implements IEquatable(Of TypeAndUnit)


    Private Shared ReadOnly _log As Logger = New Logger(GetType(TypeAndUnit).Name)

    Private ReadOnly _itemType As ItemType
    Private ReadOnly _unit As AtomUnit

    Public ReadOnly Property ItemType() As ItemType
        Get
            Return _itemType
        End Get
    End Property

    Public ReadOnly Property Unit() As AtomUnit
        Get
            Return _unit
        End Get
    End Property

    ''' <summary>
    ''' Either argument may be Nothing, since Equals and GetHashCode handle null fields, but
    ''' GetValue needs a non-null item type whenever it reaches its fallback, because the log
    ''' message reads its label.
    ''' </summary>
    Public Sub New(ByVal itemType As ItemType, ByVal unit As AtomUnit)
        _itemType = itemType
        _unit = unit
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order. Nothing gives an empty value. Next, the item type decides for
    ''' trigger sensors and user comments, whatever the raw type is. Only after that is the runtime
    ''' type of the value tested. Any value that no branch returns, including a trigger sensor key
    ''' missing from the sensor dictionary, ends in the logged string fallback.
    ''' </summary>
    Public Function GetValue(ByVal value As Object) As ValueBase
        If value Is Nothing Then
            Return New ValueEmpty
        End If
        If _itemType Is ItemTypes.TriggerSensor Then
            ' Trigger sensor values must be Strings; DirectCast throws InvalidCastException for
            ' any other type rather than converting it.
            Dim key As String = DirectCast(value, String)
            ' An unknown key leaves this branch without returning, so it drops to the fallback and
            ' comes back as the key text itself.
            If SensorDictionary.Default.ContainsKey(key) Then
                Return New ValueOfSensorType(SensorDictionary.Default(key))
            End If
        ElseIf _itemType Is ItemTypes.UserComment Then
            Return DecodeUserComment(value)
        ElseIf TypeOf value Is Boolean Then
            Return New ValueOfBoolean(CBool(value))
        ElseIf TypeOf value Is String Then
            Return New ValueOfString(CStr(value))
        ElseIf TypeOf value Is Date Then
            Return New ValueOfDateTime(CDate(value))
        ElseIf TypeOf value Is Double Then
            ' Floating values keep four significant digits and carry this entry's unit, while the
            ' integer, boolean, string and date kinds are built without a unit.
            Return New ValueOfDouble(CDbl(value), SignificantDigits.Four, Unit)
        ElseIf TypeOf value Is Single Then
            ' Single is widened to Double so it gets the same four-digit, unit-bearing value as a
            ' Double.
            Return New ValueOfDouble(CDbl(value), SignificantDigits.Four, Unit)
        ElseIf TypeOf value Is Integer Then
            Return New ValueOfInteger(CInt(value))
        ElseIf TypeOf value Is Long AndAlso CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue Then
            ' A Long outside the Integer range, for example 3000000000, skips this branch and
            ' reaches the string fallback.
            Return New ValueOfInteger(CInt(value))
        ElseIf TypeOf value Is Single() Then
            ' Wave arrays are not turned into a value here: they log a warning and yield an empty
            ' value instead of reaching the string fallback, which would only print the array's
            ' type name.
            _log.Log(LogLevel.Warn, "Cannot convert single arrays (wave) in this value converter.")
            Return New ValueEmpty()
        End If

        ' Fallback
        _log.Log(LogLevel.InfoMinor Or LogLevel.Debug, "Cannot convert {0}, falling back to string", _itemType.LabelResource.Label)
        ' Covers every other runtime type, such as Decimal or Short, by its ToString text; the log
        ' names the item type's label, not the value.
        Return New ValueOfString(value.ToString())
    End Function

    ''' <summary>
    ''' The comment must be a valid Base64 String, or Convert.FromBase64String throws
    ''' FormatException; the bytes are read as ASCII, so any byte above 127 comes out as a question
    ''' mark.
    ''' </summary>
    Private Function DecodeUserComment(ByVal value As Object) As ValueBase
        Dim decodedBytes = System.Convert.FromBase64String(DirectCast(value, String))
        Dim text As String = System.Text.Encoding.ASCII.GetString(decodedBytes)
        Return New ValueOfString(text)
    End Function

    ''' <summary>
    ''' Two instances are equal when both item type and unit are equal under Object.Equals, which
    ''' treats two Nothing fields as equal and otherwise defers to the field's own Equals.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As TypeAndUnit) As Boolean Implements IEquatable(Of TypeAndUnit).Equals

        If other Is Nothing Then Return False
        If ReferenceEquals(Me, other) Then Return True
        Return Equals(_itemType, other._itemType) AndAlso Equals(_unit, other._unit)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If ReferenceEquals(Me, obj) Then
            Return True
        End If
        ' The exact runtime type must match, so an instance of a derived class never equals a
        ' plain TypeAndUnit, even with the same fields.
        If obj.GetType IsNot Me.GetType Then
            Return False
        End If
        Return Equals(DirectCast(obj, TypeAndUnit))
    End Function

    ''' <summary>
    ''' Combines the two field hashes and skips a Nothing field, so pairs that Equals accepts always
    ''' hash alike.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Dim hash As Integer = 0
        If _itemType IsNot Nothing Then
            ' The product is formed as a Long and reduced modulo Integer.MaxValue, so its
            ' magnitude stays below Integer.MaxValue and CInt cannot overflow. On this first step
            ' hash is still 0, so the result is just the item type's hash.
            hash = CInt((hash * 397L) Mod Integer.MaxValue) Xor _itemType.GetHashCode()
        End If
        If _unit IsNot Nothing Then
            ' With an item type hash of 10 and a unit hash of 5, the running value becomes 10 *
            ' 397 = 3970, and 3970 Xor 5 gives 3975.
            hash = CInt((hash * 397L) Mod Integer.MaxValue) Xor _unit.GetHashCode()
        End If
        Return hash
    End Function
End Class

''' <summary>
''' The deserialization constructor below lets this Serializable Dictionary subclass be restored
''' through the base class.
''' </summary>
<Serializable>
Public NotInheritable Class TypeAndUnitAndSensorDictionary
    Inherits Dictionary(Of String, Tuple(Of TypeAndUnit, SensorType))
    Private Shared _singleton As TypeAndUnitAndSensorDictionary = Nothing

    ''' <summary>
    ''' Built on the first read and then reused, so later reads return the same instance.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As TypeAndUnitAndSensorDictionary
        Get
            If _singleton Is Nothing Then
                CreateStandard()
            End If
            Return _singleton
        End Get
    End Property

    ''' <summary>
    ''' Private constructors leave Default as the only way to get an instance in code, apart from
    ''' deserialization.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Private Shared Sub CreateStandard()
        ' _singleton must be assigned before the Add calls, because the shared Add writes into it.
        _singleton = New TypeAndUnitAndSensorDictionary
        ' Keys must be distinct; a repeat would make Dictionary.Add throw ArgumentException after
        ' _singleton is already set, leaving a partly filled table behind Default.
        Add("MsByDdDoseRatio", Sensors.Multi,
            ItemTypes.DoseRatioAgmsByDD, StandardUnits.Empty)
        Add("MsByIcDoseRatio", Sensors.Multi,
            ItemTypes.DoseRatioAgmsByIC, StandardUnits.Empty)
        Add("DdByMsDoseRatio", Sensors.DoseDiode,
            ItemTypes.DoseRatioDDByAgms, StandardUnits.Empty)
        Add("DdByIcDoseRatio", Sensors.DoseDiode,
            ItemTypes.DoseRatioDDByIC, StandardUnits.Empty)
        Add("IcByMsDoseRatio", Sensors.IonChamber,
            ItemTypes.DoseRatioICByAgms, StandardUnits.Empty)
        Add("IcByDdDoseRatio", Sensors.IonChamber,
            ItemTypes.DoseRatioICByDD, StandardUnits.Empty)
        Add("DpByDcDapRatio", Sensors.DapChamber,
            ItemTypes.DoseAreaProductRatioDapChamberByDapCheck, StandardUnits.Empty)
        Add("DcByDpDapRatio", Sensors.Dapcheckplus,
            ItemTypes.DoseAreaProductRatioDapCheckByDapChamber, StandardUnits.Empty)
        Add("MsCalModality", Sensors.Null,
            ItemTypes.Modality, StandardUnits.Empty)
        ' The Comment key carries the UserComment item type, whose values GetValue decodes from
        ' Base64.
        Add("Comment", Sensors.Null,
            ItemTypes.UserComment, StandardUnits.Empty)
    End Sub

    ''' <summary>
    ''' Wraps item and unit in a new TypeAndUnit and stores it with the sensor under the key, always
    ''' in the shared instance.
    ''' </summary>
    Private Shared Overloads Sub Add(ByVal key As String, ByVal sensor As SensorType, ByVal item As ItemType, ByVal unit As AtomUnit)
        _singleton.Add(key, New Tuple(Of TypeAndUnit, SensorType)(New TypeAndUnit(item, unit), sensor))
    End Sub
End Class

<Serializable>
Public NotInheritable Class TypeAndUnitDictionary
    Inherits Dictionary(Of String, TypeAndUnit)

    Private Shared _singleton As TypeAndUnitDictionary

    ''' <summary>
    ''' Filled once from the forward entries after the standard table is built; Add does not update
    ''' it, so only entries present at that point can be found by item type.
    ''' </summary>
    Private ReadOnly _itemKeyFromItemTypeDictionary As Dictionary(Of ItemType, String) = New Dictionary(Of ItemType, String)()

    ''' <summary>
    ''' Returns only after both the forward entries and the reverse map are filled.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As TypeAndUnitDictionary
        Get
            If _singleton Is Nothing Then
                CreateStandard()
            End If
            Return _singleton
        End Get
    End Property

    Private Sub New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Private Shared Sub CreateStandard()
        _singleton = New TypeAndUnitDictionary

        ' Units are stored as base units, with voltages in volts, filtration and half-value layers
        ' in meters, and rates in gray per second; a few entries use UnitDefinitions, such as
        ' ampere seconds or hectopascals.
        With _singleton
            .Add("Id", ItemTypes.NuggetRawId, StandardUnits.Empty)
            .Add("Duration", ItemTypes.Duration, StandardUnits.Second)
            .Add("Rate", ItemTypes.DoseRate, StandardUnits.GrayPerSecond)
            .Add("RateEnd", ItemTypes.DoseRateEnd, StandardUnits.GrayPerSecond)
            .Add("RateHold", ItemTypes.DoseRateHold, StandardUnits.GrayPerSecond)
            .Add("MinRate", ItemTypes.DoseRateMin, StandardUnits.GrayPerSecond)
            .Add("MaxRate", ItemTypes.DoseRateMax, StandardUnits.GrayPerSecond)
            .Add("Dose", ItemTypes.Dose, StandardUnits.Gray)
            .Add("AveVoltage", ItemTypes.KVAverage, StandardUnits.Volt)
            .Add("AveVoltageEnd", ItemTypes.KVAverageEnd, StandardUnits.Volt)
            .Add("AveVoltageHold", ItemTypes.KVAverageHold, StandardUnits.Volt)
            .Add("Filt", ItemTypes.Filtration, StandardUnits.Meter)
            .Add("FiltEnd", ItemTypes.FiltrationEnd, StandardUnits.Meter)
            .Add("FiltHold", ItemTypes.FiltrationHold, StandardUnits.Meter)
            .Add("Hvl", ItemTypes.HVL, StandardUnits.Meter)
            .Add("HvlEnd", ItemTypes.HVLEnd, StandardUnits.Meter)
            .Add("HvlHold", ItemTypes.HVLHold, StandardUnits.Meter)
            .Add("AvePeakVoltage", ItemTypes.KiloVoltPeak, StandardUnits.Volt)
            .Add("MaxVoltage", ItemTypes.KVMaximum, StandardUnits.Volt)
            .Add("MinVoltage", ItemTypes.KVMinimum, StandardUnits.Volt)
            .Add("TotalPulseCount", ItemTypes.TotalPulseCount, StandardUnits.Empty)
            .Add("PracticalPeakVoltage", ItemTypes.KVPPV, StandardUnits.Volt)
            .Add("Charge", ItemTypes.Current, UnitDefinitions.AmpereSecond)
            .Add("ChargePerPulse", ItemTypes.CurrentPerPulse, UnitDefinitions.AmpereSecond)
            .Add("Current", ItemTypes.CurrentRate, StandardUnits.Ampere)
            .Add("MinCurrent", ItemTypes.CurrentRateMin, StandardUnits.Ampere)
            .Add("MaxCurrent", ItemTypes.CurrentRateMax, StandardUnits.Ampere)
            .Add("CurrentPerPulse", ItemTypes.CurrentRatePerPulse, StandardUnits.Ampere)

            .Add("IsOutOfRange", ItemTypes.DeltaSigmaSignalBad, StandardUnits.Empty)
            .Add("IsSignalTooLow", ItemTypes.SignalIsTooLow, StandardUnits.Empty)
            .Add("WasLowDoseModeUsed", ItemTypes.WasLowDoseModeUsed, StandardUnits.Empty)
            .Add("IterationsHaveMaxed", ItemTypes.KVIterationsReachedMaxLimit, StandardUnits.Empty)
            .Add("IsFiltOutOfRange", ItemTypes.FiltrationIsOutOfRange, StandardUnits.Empty)
            .Add("IsVoltageOutOfRange", ItemTypes.AveragekVIsOutOfRange, StandardUnits.Empty)
            .Add("IsPartialMeasurement", ItemTypes.PartialMeasurement, StandardUnits.Empty)

            .Add("NuggetVersion", ItemTypes.NuggetVersion, StandardUnits.Empty)
            .Add("ControllerVersion", ItemTypes.NuggetControllerVersion, StandardUnits.Empty)
            .Add("NuggetName", ItemTypes.NuggetName, StandardUnits.Empty)

            .Add("TypeAndSerial", ItemTypes.SensorID, StandardUnits.Empty)
            .Add("FirmwareVersion", ItemTypes.FirmwareVersion, StandardUnits.Empty)
            .Add("CalDate", ItemTypes.CalibrationDate, StandardUnits.Empty)

            .Add("Serial", ItemTypes.Serial, StandardUnits.Empty)
            .Add("Description", ItemTypes.Description, StandardUnits.Empty)

            ' TriggerSource values go through the sensor lookup in GetValue because of the
            ' TriggerSensor item type.
            .Add("TriggerSource", ItemTypes.TriggerSensor, StandardUnits.Empty)
            .Add("TriggerLevel", ItemTypes.TriggerLevel, StandardUnits.Empty)
            .Add("EndDelaySeconds", ItemTypes.EndOfExposureDelay, StandardUnits.Second)
            .Add("Temp", ItemTypes.Temperature, StandardUnits.Celsius)
            .Add("AirPressure", ItemTypes.AirPressure, UnitDefinitions.HectoPascal)
            .Add("TempOutOfRange", ItemTypes.TemperatureIsOutOfRange, StandardUnits.Empty)
            .Add("AirPressureOutOfRange", ItemTypes.AirPressureIsOutOfRange, StandardUnits.Empty)

            .Add("CalLabel", ItemTypes.CalibrationTitle, StandardUnits.Empty)
            .Add("CalAnode", ItemTypes.TubeAnode, StandardUnits.Empty)
            .Add("CalFilter", ItemTypes.TubeFilter, StandardUnits.Empty)
            .Add("CalId", ItemTypes.CalibrationGuid, StandardUnits.Empty)

            ' If these wave keys carry Single arrays, GetValue returns an empty value with a
            ' warning for them.
            .Add("VoltageWave", ItemTypes.KVWave, StandardUnits.Volt)
            .Add("RateWave", ItemTypes.DoseRateWave, StandardUnits.GrayPerSecond)
            .Add("CurrentWave", ItemTypes.CurrentWave, StandardUnits.Ampere)

            .Add("DateTime", ItemTypes.StartTime, StandardUnits.Empty)
            .Add("IsWaveModeOn", ItemTypes.IsWaveModeEnabled, StandardUnits.Empty)
            .Add("IsLongerThanWaveBuffer", ItemTypes.IsLongerThanWaveBuffer, StandardUnits.Empty)


            .Add("WifiMac", ItemTypes.NuggetWifiMac, StandardUnits.Empty)
            .Add("WifiVersion", ItemTypes.NuggetWifiVersion, StandardUnits.Empty)

            .Add("IsMeasurementTooShort", ItemTypes.MeasurementTooShort, StandardUnits.Empty)

            ' standard wave analytics
            .Add("PulseCount", ItemTypes.PulseCount, StandardUnits.Empty)
            .Add("IsWaveTooNoisyForPulseDetection", ItemTypes.IsWaveTooNoisyForPulseDetection, StandardUnits.Empty)
            .Add("IsPulsed", ItemTypes.IsPulsed, StandardUnits.Empty)
            ' standard wave pulsed statistics
            .Add("PulseDuration", ItemTypes.PulseAverageDuration, StandardUnits.Second)
            .Add("PulseFrequency", ItemTypes.PulseRate, StandardUnits.Hertz)
            .Add("PulseDutyCycle", ItemTypes.PulseDutyCylce, StandardUnits.Empty)
            ' this should not have been out of a wave ..?
            .Add("DosePerPulse", ItemTypes.DosePerPulse, StandardUnits.Gray)
            ' useful values normally during X-ray procedures
            .Add("DoseByMaChargeRatio", ItemTypes.DosePermAs, UnitDefinitions.GrayPerMilliAs)
            ' useful values normally during mammography systems
            .Add("Luminance", ItemTypes.LuminanceRate, UnitDefinitions.CandelaPerSquareMeter)
            .Add("Illuminance", ItemTypes.IlluminanceRate, StandardUnits.Lux)

            .Add("IsPrePulseDetectionEnabled", ItemTypes.PrePulseDetectionEnabled, StandardUnits.Empty)
            .Add("WasPrepulseDetected", ItemTypes.PrePulseDetected, StandardUnits.Empty)
            .Add("PrepulseDuration", ItemTypes.PrePulseDuration, StandardUnits.Second)

            .Add("DoseAreaProduct", ItemTypes.DoseAreaProduct, UnitDefinitions.GraySquareMeter)
            .Add("DoseAreaProductRate", ItemTypes.DoseAreaProductRate, UnitDefinitions.GraySquareMeterPerSecond)
            .Add("DoseAreaProductRateEnd", ItemTypes.DoseAreaProductRateEnd, UnitDefinitions.GraySquareMeterPerSecond)
            .Add("DoseAreaProductRateHold", ItemTypes.DoseAreaProductRateHold, UnitDefinitions.GraySquareMeterPerSecond)
            .Add("DoseAreaProductPerPulse", ItemTypes.DoseAreaProductPerPulse, UnitDefinitions.GraySquareMeter)
            .Add("DoseAreaProductRateWave", ItemTypes.DoseAreaProductRateWave, UnitDefinitions.GraySquareMeterPerSecond)

            .Add("FwhmSeconds", ItemTypes.FullWidthHalfMax, StandardUnits.Second)

            .Add("ConnectionType", ItemTypes.ConnectionType, StandardUnits.Empty)

            .Add("DapByMaChargeRatio", ItemTypes.DoseAreaProductPermAs, UnitDefinitions.GraySquareMeterPermAs)
            .Add("DoseLengthProduct", ItemTypes.DoseLengthProduct, UnitDefinitions.GrayCentimeter)

            .Add("MeasurementProfileFilePath", ItemTypes.MeasurementProfileFilePath, StandardUnits.Empty)
        End With
        ' Must run after the last Add, because the reverse map is a snapshot of the entries at
        ' this point.
        _singleton.PopulateItemKeyFromItemTypeDictionary()
    End Sub

    ''' <summary>
    ''' Returns the key whose entry has this item type, for example "Dose" for ItemTypes.Dose; an
    ''' item type not in the table throws KeyNotFoundException from the dictionary indexer.
    ''' </summary>
    Public Function GetItemTypeKey(ByVal itemType As ItemType) As String
        Return _itemKeyFromItemTypeDictionary(itemType)
    End Function

    ''' <summary>
    ''' Builds the TypeAndUnit from the pair and stores it through the base Add, so a duplicate key
    ''' throws ArgumentException.
    ''' </summary>
    Private Shadows Sub Add(ByVal key As String, ByVal type As ItemType, ByVal unit As AtomUnit)
        Dim typeAndUnit As New TypeAndUnit(type, unit)
        MyBase.Add(key, typeAndUnit)
    End Sub

    Private Sub PopulateItemKeyFromItemTypeDictionary()
        For Each typeAndUnitEntry In Me
            ' Each item type must appear under one key only; a second key with an equal item type
            ' makes this Add throw ArgumentException.
            _itemKeyFromItemTypeDictionary.Add(typeAndUnitEntry.Value.ItemType, typeAndUnitEntry.Key)
        Next
    End Sub
End Class
