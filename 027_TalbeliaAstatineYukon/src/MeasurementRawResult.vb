''' <summary>
''' Pairs a string key with a result stored as Object. The generic subclass passes its typed value
''' to the base constructor and casts it back on read, so the same entry can be read untyped or as
''' its declared type.
''' </summary>
Public MustInherit Class MeasurementRawResult
    Private ReadOnly _key As String
    Private ReadOnly _result As Object
    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property Result() As Object
        Get
            Return _result
        End Get
    End Property

    Protected Sub New(ByVal key As String, ByVal result As Object)
        _key = key
        _result = result
    End Sub
End Class

Public Class MeasurementRawResult(Of TValue)
    Inherits MeasurementRawResult

    ''' <summary>
    ''' This property shadows the base one instead of overriding it, so code holding a base-typed
    ''' reference still gets Object.
    ''' </summary>
    Public Shadows ReadOnly Property Result() As TValue
        Get
            Return CType(MyBase.Result, TValue)
        End Get
    End Property

    Public Sub New(ByVal key As String, ByVal value As TValue)
        MyBase.New(key, value)
    End Sub
End Class
