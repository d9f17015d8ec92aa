Imports System.Collections.ObjectModel
Imports Obdedex.LogWrapper
Imports System.Linq


''' <summary>Keyed collection of MeasurementRawResults</summary>
Public Class MeasurementRawResultCollection
    Inherits KeyedCollection(Of String, MeasurementRawResult)

    ''' <summary>
    ''' Wraps the value under its key. A repeated key makes KeyedCollection throw
    ''' ArgumentException.
    ''' </summary>
    Public Overloads Sub Add(Of TValue)(key As String, value As TValue)
        MyBase.Add(New MeasurementRawResult(Of TValue)(key, value))

    End Sub

    ''' <summary>Required to implement keyed collection. We just return the result key</summary>
    ''' <param name="item">MeasurementResult item</param>
    ''' <returns>Key string for the item</returns>
    Protected Overrides Function GetKeyForItem(item As MeasurementRawResult) As String
        If (item Is Nothing) Then
            Throw New ArgumentNullException(NameOf(item))
        End If
        Return item.Key
    End Function

    Public Function ToReadOnly() As ReadOnlyRawResultDictionary
        ' Keys are already unique in this collection, so ToDictionary cannot hit a duplicate
        ' key here.
        Return New ReadOnlyRawResultDictionary(Me.ToDictionary(Function(p) p.Key))

    End Function
End Class
