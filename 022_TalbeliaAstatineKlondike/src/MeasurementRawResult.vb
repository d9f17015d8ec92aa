' Holds measurement results under string keys. The abstract base stores key and value as Object,
' the generic subclass shadows Result to cast the value back to its type argument, and the
' collection indexes items by Key and can snapshot them into a read-only dictionary. Adding two
' results with the same key throws, as KeyedCollection rejects duplicate keys.
Imports System.Collections.ObjectModel
Imports Obdedex.LogWrapper

Public MustInherit Class MeasurementRawResult
    Private ReadOnly _key As String
    Private ReadOnly _result As Object

    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property Result As Object
        Get
            Return _result
        End Get
    End Property

    Protected Sub New(key As String, result As Object)
        _key = key
        _result = result
    End Sub
End Class

Public Class MeasurementRawResult(Of TValue)
    Inherits MeasurementRawResult
    Public Shadows ReadOnly Property Result As TValue
        Get
            ' The cast matches because the constructor below only accepts a TValue.
            Return CType(MyBase.Result, TValue)
        End Get
    End Property
    Public Sub New(key As String, value As TValue)
        MyBase.New(key, value)
    End Sub
End Class


Public Class MeasurementRawResultCollection
    Inherits KeyedCollection(Of String, MeasurementRawResult)
    Public Overloads Sub Add(Of TValue)(key As String, value As TValue)
        ' Wrapping in the typed subclass lets callers read Result back as TValue without casting.
        Dim rr As New MeasurementRawResult(Of TValue)(key, value)
        MyBase.Add(rr)
    End Sub

    Protected Overrides Function GetKeyForItem(item As MeasurementRawResult) As String
        If item Is Nothing Then
            Throw New ArgumentNullException(NameOf(item))
        End If
        Return item.Key
    End Function

    Public Function ToReadOnly() As ReadOnlyRawResultDictionary
        ' ToDictionary builds a new dictionary from the items present now, keyed by Key, so items
        ' added afterwards are not in it.
        Return New ReadOnlyRawResultDictionary(Me.ToDictionary(Function(p) p.Key))
    End Function
End Class
