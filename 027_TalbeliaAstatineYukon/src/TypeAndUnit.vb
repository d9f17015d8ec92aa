' Pairs an item type with a unit and turns raw device values into typed value objects. GetValue
' decides how to convert: trigger sensor names are looked up in the sensor dictionary and user
' comments are Base64-decoded. Other values are matched by their runtime type, and anything
' unmatched is logged and kept as a string. Equality and hashing use both fields, so instances can
' act as dictionary keys.
Imports System.Text
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

Public Class TypeAndUnit
    Implements IEquatable(Of TypeAndUnit)

    Public Sub New(itemType As ItemType, unit As AtomUnit)
        _itemType = itemType
        _unit = unit
    End Sub

    Public ReadOnly Property ItemType As ItemType
        Get
            Return _itemType
        End Get
    End Property

    Public ReadOnly Property Unit As AtomUnit
        Get
            Return _unit
        End Get
    End Property

    Public Function GetValue(value As Object) As ValueBase
        If value Is Nothing Then
            Return New ValueEmpty()
        End If
        ' For a trigger sensor the value must be a String, or DirectCast throws; a name missing
        ' from SensorDictionary.Default does not return here and falls through to the string
        ' fallback at the end.
        If _itemType Is Global.Talbelia.Devices.AccuGold.Definitions.ItemTypes.TriggerSensor Then
            Dim sn = DirectCast(value, String)
            If SensorDictionary.Default.ContainsKey(sn) Then _
                Return New ValueOfSensorType(SensorDictionary.Default(sn))
        ElseIf _itemType Is ItemTypes.UserComment Then
            Return DecodeUserComment(value)
        ElseIf TypeOf value Is Boolean Then
            Return New ValueOfBoolean(CBool(value))
        ElseIf TypeOf value Is String Then
            Return New ValueOfString(CStr(value))
        ElseIf TypeOf value Is DateTime Then
            Return New ValueOfDateTime(CDate(value))
        ElseIf TypeOf value Is Double Then
            ' Only the Double and Single branches carry this instance's Unit into the result.
            Return New ValueOfDouble(CDbl(value), 4, Unit)
        ElseIf TypeOf value Is Single Then
            Return New ValueOfDouble(CDbl(value), 4, Unit)
        ElseIf TypeOf value Is Integer Then
            Return New ValueOfInteger(CInt(value))
        ElseIf TypeOf value Is Long AndAlso CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue Then
            Return New ValueOfInteger(CInt(value))
        ElseIf TypeOf value Is Single() Then
            _log.Log(LogLevel.Warning, "Cannot convert single arrays (wave) in this value converter.")
            Return New ValueEmpty()
        End If
        _log.Log(LogLevel.Debug, "Cannot convert {0}, falling back to string", _itemType.LabelResource.Label)
        Return New ValueOfString(value.ToString())
    End Function

    Private Function DecodeUserComment(value As Object) As ValueBase
        ' The value is Base64 text whose bytes are read as ASCII; a non-string value or malformed
        ' Base64 throws rather than falling back.
        Dim buf = Convert.FromBase64String(DirectCast(value, String))
        Return New ValueOfString(Encoding.ASCII.GetString(buf))
    End Function

    Public Overloads Function Equals(other As TypeAndUnit) As Boolean Implements IEquatable(Of TypeAndUnit).Equals
        If other Is Nothing Then Return False
        If ReferenceEquals(Me, other) Then Return True
        ' Object.Equals tolerates Nothing, so two instances whose fields are both Nothing count as
        ' equal.
        Return Object.Equals(_itemType, other._itemType) AndAlso Object.Equals(_unit, other._unit)
    End Function

    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If ReferenceEquals(Me, obj) Then Return True
        ' Requires the exact same runtime type, so a derived instance never equals a base one.
        If obj.GetType() IsNot [GetType]() Then Return False
        Return Equals(DirectCast(obj, TypeAndUnit))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Dim hash = 0
        If _itemType IsNot Nothing Then
            ' Multiplying in Long avoids overflow and Mod keeps the value in Integer range for
            ' CInt; with only an item type hashing to 7, this gives 0 Xor 7 = 7.
            hash = CInt(hash * 397L Mod Integer.MaxValue) Xor _itemType.GetHashCode()
        End If
        If _unit IsNot Nothing Then
            hash = CInt(hash * 397L Mod Integer.MaxValue) Xor _unit.GetHashCode()
        End If
        Return hash
    End Function

    Private Shared ReadOnly _log As New Logger(GetType(TypeAndUnit).Name)
    Private ReadOnly _itemType As ItemType
    Private ReadOnly _unit As AtomUnit
End Class
