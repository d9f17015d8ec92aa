Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Shows the text of the bound measurement in the device bar's status line.
''' </summary>
Public Class ScrollingTextBlock
    Inherits TextBlock

    ''' <summary>
    ''' The property is typed Object, so any bound value is accepted. Each change runs
    ''' OnMeasurementChanged, which sets Text from the new value.
    ''' </summary>
    Public Shared ReadOnly MeasurementProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(Measurement), GetType(Object), GetType(ScrollingTextBlock),
                                    New PropertyMetadata(Nothing, AddressOf OnMeasurementChanged))

    Public Property Measurement As Object
        Get
            Return GetValue(MeasurementProperty)
        End Get
        Set(value As Object)
            SetValue(MeasurementProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Text becomes the value's ToString. A Nothing value, or a ToString that returns Nothing,
    ''' gives an empty string.
    ''' </summary>
    Private Shared Sub OnMeasurementChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, ScrollingTextBlock).Text = If(e.NewValue?.ToString(), String.Empty)
    End Sub
End Class
