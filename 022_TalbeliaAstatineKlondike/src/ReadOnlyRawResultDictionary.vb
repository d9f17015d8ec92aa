' Read-only view over a raw result dictionary, keyed by raw result key.
Imports System.Collections.ObjectModel

Public Class ReadOnlyRawResultDictionary
    Inherits ReadOnlyDictionary(Of String, MeasurementRawResult)

    Public Sub New(dictionary As IDictionary(Of String, MeasurementRawResult))
        MyBase.New(dictionary)
    End Sub
End Class
