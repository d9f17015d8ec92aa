Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Formats
    ''' <summary>
    ''' Formats by what they apply to. The format of an item is the one set for its triple, else
    ''' for its item type, else for the unit of its value, else the default for the kind of value
    ''' (numbers, waves, time intervals, anything else as text).
    ''' </summary>
    Public Class FormatDictionary

        Private ReadOnly _byTriple As New Dictionary(Of MeasurementItemIdentifierTriple, Format)
        Private ReadOnly _byItemType As New Dictionary(Of ItemType, Format)
        Private ReadOnly _byUnit As New Dictionary(Of AtomUnit, Format)

        Private ReadOnly _numericDefault As New FormatForValueOfNumeric()
        Private ReadOnly _waveDefault As New Lazy(Of Format)(Function() New FormatForValueOfWave())
        Private ReadOnly _timeIntervalDefault As New Lazy(Of Format)(Function() New FormatForValueOfTimeInterval())
        Private ReadOnly _textDefault As New FormatForValueAsText()

        Public Sub AddOrSet(itemIdentifier As MeasurementItemIdentifierTriple, format As Format)
            _byTriple(itemIdentifier) = format
        End Sub

        Public Sub AddOrSet(itemType As ItemType, format As Format)
            _byItemType(itemType) = format
        End Sub

        Public Sub AddOrSet(unit As AtomUnit, format As Format)
            _byUnit(unit) = format
        End Sub

        Public Function Format(item As MeasurementItem) As Format
            Dim result As Format = Nothing
            If item.IdentifierTriple IsNot Nothing Then
                If _byTriple.TryGetValue(item.IdentifierTriple, result) Then Return result
                If item.IdentifierTriple.ItemType IsNot Nothing AndAlso _byItemType.TryGetValue(item.IdentifierTriple.ItemType, result) Then Return result
            End If
            Dim unit = TryCast(item.Result, IHaveAUnit)?.Unit
            If unit IsNot Nothing AndAlso _byUnit.TryGetValue(unit, result) Then Return result
            Return DefaultFormat(item.Result)
        End Function

        Private Function DefaultFormat(value As ValueBase) As Format
            If TypeOf value Is ValueOfDouble OrElse TypeOf value Is ValueOfInteger Then Return _numericDefault
            If TypeOf value Is ValueOfWave Then Return _waveDefault.Value
            If TypeOf value Is ValueOfTimeInterval Then Return _timeIntervalDefault.Value
            Return _textDefault
        End Function
    End Class

    ''' <summary>
    ''' The unit conversions in force, one per original unit (the unit a value is stored in).
    ''' </summary>
    Public Class UnitConversionDictionary
        Inherits Dictionary(Of AtomUnit, ConversionUnit)

        ''' <summary>
        ''' Sets the conversion for its original unit, replacing the one set before.
        ''' </summary>
        Public Sub AddOrSet(conversion As ConversionUnit)
            Me(conversion.OriginalUnit) = conversion
        End Sub

        Public Sub RemoveEntriesForOriginalUnit(originalUnit As AtomUnit)
            Remove(originalUnit)
        End Sub
    End Class

    ''' <summary>
    ''' The formats of the screens, and the unit conversions every numeric format applies.
    ''' </summary>
    Public NotInheritable Class StandardFormatFactory
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property StandardFormats As New FormatDictionary()

        Public Shared ReadOnly Property UnitConverconversions As New UnitConversionDictionary()
    End Class

    ''' <summary>
    ''' The formats of the list of measurements.
    ''' </summary>
    Public NotInheritable Class ListFormatFactory
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ListFormats As New FormatDictionary()
    End Class

    ''' <summary>
    ''' The formats of exported results.
    ''' </summary>
    Public NotInheritable Class ExportFormatFactory
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property StandardFormats As New FormatDictionary()
    End Class
End Namespace
