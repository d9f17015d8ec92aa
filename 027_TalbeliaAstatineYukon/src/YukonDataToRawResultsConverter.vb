' Converts a Yukon data dictionary into a read-only keyed set of typed raw results. It recurses
' into nested dictionaries, so each nested entry carries its own ReadOnlyRawResultDictionary.
' Entries whose values have an unhandled type are logged as warnings and dropped, and the rest of
' the conversion continues.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class YukonDataToRawResultsConverter

    Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger(GetType(YukonDataToRawResultsConverter).FullName)

    Public Function Convert(ByVal results As YukonDataDictionary) As ReadOnlyRawResultDictionary
        Dim measurementRawResults = New MeasurementRawResultCollection()

        For Each currentItem As KeyValuePair(Of String, Object) In results
            Dim convertedItem = ConvertSingleResult(currentItem)
            If (convertedItem IsNot Nothing) Then
                measurementRawResults.Add(convertedItem)
            End If
        Next

        Return measurementRawResults.ToReadOnly()
    End Function

    Private Function ConvertSingleResult(ByVal input As KeyValuePair(Of String, Object)) As MeasurementRawResult
        ' Each TypeOf test matches only the exact boxed type. A boxed Int16 or Decimal, for
        ' example, matches no branch and is dropped, and so is a Nothing value.
        If (TypeOf input.Value Is DateTime) Then
            Return New MeasurementRawResult(Of DateTime)(input.Key, CType(input.Value, DateTime))
        ElseIf (TypeOf input.Value Is Int32) Then
            Return New MeasurementRawResult(Of Int32)(input.Key, CType(input.Value, Int32))
        ElseIf (TypeOf input.Value Is Double) Then
            Return New MeasurementRawResult(Of Double)(input.Key, CType(input.Value, Double))
        ElseIf (TypeOf input.Value Is Boolean) Then
            Return New MeasurementRawResult(Of Boolean)(input.Key, CType(input.Value, Boolean))
        ElseIf (TypeOf input.Value Is Long) Then
            Return New MeasurementRawResult(Of Long)(input.Key, CType(input.Value, Long))
        ElseIf (TypeOf input.Value Is Single()) Then
            Return New MeasurementRawResult(Of Single())(input.Key, CType(input.Value, Single()))
        ElseIf (TypeOf input.Value Is String) Then
            Return New MeasurementRawResult(Of String)(input.Key, CType(input.Value, String))
        ElseIf (TypeOf input.Value Is YukonDataDictionary) Then
            Dim content As YukonDataDictionary = CType(input.Value, YukonDataDictionary)
            ' Nested dictionaries are converted depth-first under the same rules, so an unhandled
            ' value deep inside is dropped only from its own level.
            Dim converted = Convert(content)
            Return New MeasurementRawResult(Of ReadOnlyRawResultDictionary)(input.Key, converted)
        Else
            _log.Log(LogLevel.Warning, "Could not convert item {0}", input.ToString())
            Return Nothing
        End If

    End Function
End Class
