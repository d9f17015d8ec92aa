Imports System.Collections.ObjectModel

''' <summary>
''' Read-only wrapper for a raw result dictionary to be passed to a yukon protocol response.
''' </summary>
Public Class ReadOnlyRawResultDictionary
    Inherits ReadOnlyDictionary(Of String, MeasurementRawResult)

    ''' <summary>
    ''' Creates a new instance of the  <see cref="ReadOnlyRawResultDictionary" /> class.
    ''' </summary>
    ''' <param name="dictionary">The internal dictionary</param>
    Public Sub New(dictionary As IDictionary(Of String, MeasurementRawResult))
        ' ReadOnlyDictionary wraps the given dictionary without copying, so later changes to it
        ' show through.
        MyBase.New(dictionary)
    End Sub
End Class
