Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Obdedex.LogWrapper

Namespace Klondike
''' <summary>
''' Converts the device's result dictionary into raw results, one per entry, keeping each entry's
''' key as the result name.
''' </summary>
Public Class KlondikeDataToRawResultsConverter

    ''' <summary>
    ''' Shared by every instance; it is used only to warn about entries whose value type has no
    ''' matching branch in ConvertSingleResult.
    ''' </summary>
    Private Shared ReadOnly _log As New Logger(GetType(KlondikeDataToRawResultsConverter).FullName)

#Region "public methods"

    ''' <summary>
    ''' Nested dictionaries are handled by ConvertSingleResult calling back into this method, so the
    ''' output mirrors the input's nesting depth.
    ''' </summary>
    Public Function Convert(results As KlondikeDataDictionary) As ReadOnlyRawResultDictionary

        Dim rawResults As New MeasurementRawResultCollection

        ' Entries that cannot be converted come back as Nothing and are left out, so the output
        ' can be shorter than the input. An empty input gives an empty result.
        For Each item As KeyValuePair(Of String, Object) In results
            Dim rawResult As MeasurementRawResult = Me.ConvertSingleResult(item)
            If (rawResult IsNot Nothing) Then
                rawResults.Add(rawResult)
            End If
        Next

        ' Results keep the order in which the input dictionary enumerates its entries.
        Return rawResults.ToReadOnly()
    End Function

#End Region

#Region "private methods"

    ''' <summary>
    ''' The TypeOf checks run in order and the first match wins; there is no widening between them,
    ''' so a boxed Short matches neither Integer nor Long and is dropped. A Nothing value fails
    ''' every check and is logged and dropped too.
    ''' </summary>
    Private Function ConvertSingleResult(ByVal input As KeyValuePair(Of String, Object)) As MeasurementRawResult

        If TypeOf (input.Value) Is DateTime Then
            Return New MeasurementRawResult(Of DateTime)(input.Key, DirectCast(input.Value, DateTime))
        ElseIf TypeOf (input.Value) Is Integer Then
            Return New MeasurementRawResult(Of Integer)(input.Key, DirectCast(input.Value, Integer))
        ElseIf TypeOf (input.Value) Is Double Then
            Return New MeasurementRawResult(Of Double)(input.Key, DirectCast(input.Value, Double))
        ElseIf TypeOf (input.Value) Is Boolean Then
            Return New MeasurementRawResult(Of Boolean)(input.Key, DirectCast(input.Value, Boolean))
        ElseIf TypeOf (input.Value) Is Long Then
            Return New MeasurementRawResult(Of Long)(input.Key, DirectCast(input.Value, Long))
        ElseIf TypeOf (input.Value) Is Single() Then
            Return New MeasurementRawResult(Of Single())(input.Key, DirectCast(input.Value, Single()))
        ElseIf TypeOf (input.Value) Is String Then
            Return New MeasurementRawResult(Of String)(input.Key, DirectCast(input.Value, String))
        ElseIf TypeOf (input.Value) Is KlondikeDataDictionary Then
            Dim dict As KlondikeDataDictionary = DirectCast(input.Value, KlondikeDataDictionary)
            ' The recursive call means an empty nested dictionary still yields an entry, holding
            ' an empty result dictionary, rather than being dropped.
            Dim converted As ReadOnlyRawResultDictionary = Me.Convert(dict)

            Return New MeasurementRawResult(Of ReadOnlyRawResultDictionary)(input.Key, converted)
        Else
            ' The text logged is the key/value pair's ToString, which shows both the key and the
            ' value.
            _log.Log(LogLevel.Warning, "Could not convert item {0}", input.ToString())
            Return Nothing
        End If

    End Function

#End Region

End Class
End Namespace
