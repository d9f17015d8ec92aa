Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement

Namespace Formats
    ''' <summary>
    ''' How the result of a measurement item is shown. Formats that give text (value and unit)
    ''' say so by SupportsStringRepresentation; the others only carry drawing settings.
    ''' </summary>
    Public MustInherit Class Format

        Public MustOverride ReadOnly Property SupportsStringRepresentation As Boolean

        ''' <summary>
        ''' The item's value and unit as text in the culture given.
        ''' </summary>
        ''' <exception cref="NotSupportedException">The format gives no text.</exception>
        Public Overridable Function FormatToStringRepresentation(item As MeasurementItem, culture As CultureInfo) As FormattedMeasurementItemForStringRepresentation
            Throw New NotSupportedException($"{Me.GetType().Name} gives no text.")
        End Function
    End Class

    ''' <summary>
    ''' A measurement item's value and unit as text, and the format that made them.
    ''' </summary>
    Public Class FormattedMeasurementItemForStringRepresentation
        Implements IDisposable

        Public Sub New(item As MeasurementItem, format As Format, value As String, unit As String)
            Me.Item = item
            Me.Format = format
            Me.Value = value
            Me.Unit = unit
        End Sub

        Public ReadOnly Property Item As MeasurementItem
        Public ReadOnly Property Format As Format
        Public ReadOnly Property Value As String
        Public ReadOnly Property Unit As String

        ''' <summary>
        ''' Holds nothing to release; callers use it in a Using block.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
