' Wraps a native Excel range, exposing its value to any caller as a two-dimensional object array
' and the native range itself only inside this assembly, where the exporters format it.
Imports [ME] = Microsoft.Office.Interop.Excel

Public Class Range
    Implements IAmARange

    Private ReadOnly _range As [ME].Range

    Public Property Value As Object(,) Implements IAmARange.Value
        Get
            Return _range.Value
        End Get
        Set(value As Object(,))
            _range.Value = value
        End Set
    End Property

    Friend ReadOnly Property NativeRange As [ME].Range
        Get
            Return _range
        End Get
    End Property

    Friend Sub New(ByVal nativeRange As [ME].Range)
        _range = nativeRange
    End Sub
End Class
