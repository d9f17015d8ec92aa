' Typed view of a wrapped Excel range: Value reads and writes the native range's value as T
' instead of a two-dimensional object array, hiding the base property.
Imports [ME] = Microsoft.Office.Interop.Excel

Public Class Range(Of T)
    Inherits Range
    Implements IAmARange(Of T)

    Public Shadows Property Value As T Implements IAmARange(Of T).Value
        Get
            Return NativeRange.Value
        End Get
        Set(value As T)
            NativeRange.Value = value
        End Set
    End Property

    Friend Sub New(ByVal nativeRange As [ME].Range)
        MyBase.New(nativeRange)
    End Sub
End Class
