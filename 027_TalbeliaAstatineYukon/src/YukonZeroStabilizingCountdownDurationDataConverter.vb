' Maps a data dictionary to raw results, then copies the remaining zero-stabilizing duration into
' raw data, which is wrapped as countdown data.
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonZeroStabilizingCountdownDurationDataConverter
    Const DgRemainingZeroStabilizingDurationIdentifier As String = "DgRemainingZeroStabilizingDuration"

    Private Sub New()
    End Sub

    Public Shared Function Convert(zeroStabilizingCountdownDurationData As YukonDataDictionary) As YukonZeroStabilizingCountdownDurationData
        ' An empty dictionary yields Nothing, so callers must handle a missing result.
        If zeroStabilizingCountdownDurationData.Count = 0 Then
            Return Nothing
        End If

        Dim converter = New YukonDataToRawResultsConverter
        Dim results = converter.Convert(zeroStabilizingCountdownDurationData)

        Dim rawData = New RawZeroStabilizingCountdownDurationData
        ' A missing key leaves RemainingStabilizingSeconds unset, yet a wrapper is still returned.
        If results.ContainsKey(DgRemainingZeroStabilizingDurationIdentifier) Then
            rawData.RemainingStabilizingSeconds = CInt(results(DgRemainingZeroStabilizingDurationIdentifier).Result)
        End If

        Return New YukonZeroStabilizingCountdownDurationData(rawData)
    End Function
End Class
